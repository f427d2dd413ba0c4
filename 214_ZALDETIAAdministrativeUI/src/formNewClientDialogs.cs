// Small windows and types that formNewClient and the client windows beside it open or keep; missing from the first
// commit and written from their callers (formNewClient*.cs, ClientPKVendors.cs, CtrlClientGroupingManagement.cs,
// FormClientExtraData.cs, FormAddNewClientShipping.cs).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.AdministrativeUI
{
    /// <summary>The discount a row of formNewClient's discount list stands for (the row's Tag).</summary>
    public class ClientDiscountInfo
    {
        public Guid DiscountID;
        public Guid PresetID;
        /// <summary>The percent shown in the list (0-100).</summary>
        public float Discount;
    }

    /// <summary>Stored ClientData.ReleaseScreensOption values (formNewClient writes 0, 1 or 3).</summary>
    public enum ReleaseScreensOptions
    {
        No = 0,
        ReleaseOnOrderCompletion = 1,
        ReleaseAndStageOnProductionCompletion = 3
    }

    /// <summary>The columns of formNewClient's ship-to address list.</summary>
    public enum ShippingColumns
    {
        Name = 0,
        Default = 1
    }

    /// <summary>A two-step company listed under its parent client, taking the parent's sales rep when it has none.</summary>
    public class ChildCompanyData : TwoStepCompanyData
    {
        public ChildCompanyData(TwoStepCompanyData company, Guid parentSalesRepID)
        {
            LoadSerialization(company.GetSerialization());
            Discounts = company.Discounts;
            TwoStepMarkupAmt = company.TwoStepMarkupAmt;
            TwoStepMarkupPct = company.TwoStepMarkupPct;
            IsDefault = company.IsDefault;
            IsAssociated = company.IsAssociated;
            WasDeleted = company.WasDeleted;
            WasAltered = company.WasAltered;
            CompanyIntegrationID2 = company.CompanyIntegrationID2;
            SalesRepID = parentSalesRepID;
        }
    }

    /// <summary>Adds or edits one client contact in place.</summary>
    public class FormEditClientContact : Form
    {
        private ClientContact m_oContact;
        private readonly TextBox txtName = new TextBox(), txtRole = new TextBox(), txtFax = new TextBox(),
            txtPhone = new TextBox(), txtMobilePhone = new TextBox(), txtEmail = new TextBox();
        private readonly CheckBox chkSendOrderAck = new CheckBox();

        public FormEditClientContact()
        {
            Text = "Client Contact";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            ClientSize = new Size(340, 250);
            int y = 10;
            foreach (var pair in new[] { Tuple.Create("Name", txtName), Tuple.Create("Role", txtRole), Tuple.Create("Fax", txtFax),
                Tuple.Create("Phone", txtPhone), Tuple.Create("Mobile Phone", txtMobilePhone), Tuple.Create("Email", txtEmail) })
            {
                Controls.Add(new Label { Text = pair.Item1, Location = new Point(10, y + 3), AutoSize = true });
                pair.Item2.SetBounds(110, y, 220, 20);
                Controls.Add(pair.Item2);
                y += 28;
            }
            chkSendOrderAck.Text = "Send order acknowledgement to this fax";
            chkSendOrderAck.SetBounds(110, y, 220, 20);
            Controls.Add(chkSendOrderAck);
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(170, y + 32) };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(255, y + 32) };
            ok.Click += (s, e) => Save();
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>Shows the contact; OK writes the fields back into it.</summary>
        public void Initialize(ClientContact contact, bool allowEdit)
        {
            m_oContact = contact;
            txtName.Text = contact.Name;
            txtRole.Text = contact.Role;
            txtFax.Text = contact.Fax;
            txtPhone.Text = contact.Phone;
            txtMobilePhone.Text = contact.MobilePhone;
            txtEmail.Text = contact.Email;
            chkSendOrderAck.Checked = contact.SendOrderAckToThisFax;
            foreach (Control c in Controls)
                if (c is TextBox || c is CheckBox)
                    c.Enabled = allowEdit;
        }

        private void Save()
        {
            m_oContact.Name = txtName.Text;
            m_oContact.Role = txtRole.Text;
            m_oContact.Fax = txtFax.Text;
            m_oContact.Phone = txtPhone.Text;
            m_oContact.MobilePhone = txtMobilePhone.Text;
            m_oContact.Email = txtEmail.Text;
            m_oContact.SendOrderAckToThisFax = chkSendOrderAck.Checked;
        }
    }

    /// <summary>
    /// Lists the existing clients a new client matches. OK: open the selected one (JumpToClientID); Ignore: save anyway;
    /// Cancel: go back.
    /// </summary>
    public class FormDuplicateClient : Form
    {
        private readonly ListView listClients = new ListView { View = View.Details, FullRowSelect = true, MultiSelect = false, HideSelection = false };
        private readonly Button butOpen = new Button { Text = "Open Existing", DialogResult = DialogResult.OK };

        public FormDuplicateClient()
        {
            Text = "Possible Duplicate Client";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(520, 300);
            listClients.Columns.Add("Client", 220);
            listClients.Columns.Add("Integration ID", 120);
            listClients.Columns.Add("Match", 160);
            listClients.SetBounds(10, 10, 500, 240);
            listClients.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            listClients.SelectedIndexChanged += (s, e) => butOpen.Enabled = listClients.SelectedItems.Count == 1;
            Controls.Add(listClients);
            butOpen.Enabled = false;
            Button butSave = new Button { Text = "Save Anyway", DialogResult = DialogResult.Ignore };
            Button butCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            butOpen.SetBounds(190, 262, 100, 25);
            butSave.SetBounds(300, 262, 100, 25);
            butCancel.SetBounds(410, 262, 100, 25);
            foreach (Button b in new[] { butOpen, butSave, butCancel })
            {
                b.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
                Controls.Add(b);
            }
            CancelButton = butCancel;
        }

        public void Initialize(DuplicateClientList duplicates)
        {
            listClients.Items.Clear();
            foreach (DuplicateClient client in duplicates)
            {
                ListViewItem item = new ListViewItem(client.ClientName);
                item.SubItems.Add(client.IntegrationID);
                item.SubItems.Add(client.Match);
                item.Tag = client.ClientID;
                listClients.Items.Add(item);
            }
        }

        /// <summary>The client picked to open instead (Guid.Empty when none is selected).</summary>
        public Guid JumpToClientID
        {
            get { return listClients.SelectedItems.Count == 1 ? (Guid)listClients.SelectedItems[0].Tag : Guid.Empty; }
        }
    }

    /// <summary>Shows a client's notes, newest first, and deletes the selected ones.</summary>
    public class FormClientNoteList : Form
    {
        private readonly ARemoteDataAccessSQL m_RDA;
        private readonly Guid m_gClientID;
        private readonly ListView listNotes = new ListView { View = View.Details, FullRowSelect = true, HideSelection = false };

        public FormClientNoteList(ARemoteDataAccessSQL RDA, Icon icon, Guid ClientID, ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration ConfigObject)
        {
            m_RDA = RDA;
            m_gClientID = ClientID;
            Icon = icon;
            Text = "Client Notes";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(520, 320);
            listNotes.Columns.Add("Date", 130);
            listNotes.Columns.Add("Note", 360);
            listNotes.SetBounds(10, 10, 500, 265);
            listNotes.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            Controls.Add(listNotes);
            Button butDelete = new Button { Text = "Delete" };
            Button butClose = new Button { Text = "Close", DialogResult = DialogResult.Cancel };
            butDelete.SetBounds(320, 285, 90, 25);
            butClose.SetBounds(420, 285, 90, 25);
            butDelete.Anchor = butClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            butDelete.Click += (s, e) => DeleteSelected();
            Controls.Add(butDelete);
            Controls.Add(butClose);
            CancelButton = butClose;
            LoadNotes();
        }

        private void LoadNotes()
        {
            List<ClientNote> notes = new List<ClientNote>();
            foreach (ClientNote note in m_RDA.GetClientNotes(m_gClientID))
                notes.Add(note);
            notes.Sort((x, y) => y.EntryDate.CompareTo(x.EntryDate));
            listNotes.BeginUpdate();
            listNotes.Items.Clear();
            foreach (ClientNote note in notes)
            {
                ListViewItem item = new ListViewItem(note.EntryDate.ToString());
                item.SubItems.Add(note.Note);
                item.Tag = note.ID;
                listNotes.Items.Add(item);
            }
            listNotes.EndUpdate();
        }

        private void DeleteSelected()
        {
            if (listNotes.SelectedItems.Count == 0)
                return;
            foreach (ListViewItem item in listNotes.SelectedItems)
                m_RDA.DeleteClientNote((Guid)item.Tag);
            LoadNotes();
        }
    }

    /// <summary>Picks client groupings from a checked list; SelectedIDs holds the checked ones after OK.</summary>
    public class FormSelectClientGroupings : Form
    {
        private readonly CheckedListBox listGroupings = new CheckedListBox { CheckOnClick = true };

        public FormSelectClientGroupings()
        {
            Text = "Select Client Groupings";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 360);
            listGroupings.SetBounds(10, 10, 340, 305);
            listGroupings.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            Controls.Add(listGroupings);
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.SetBounds(180, 325, 80, 25);
            cancel.SetBounds(270, 325, 80, 25);
            ok.Anchor = cancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public void Initialize(ClientGroupingForAdminList groupings)
        {
            listGroupings.Items.Clear();
            foreach (ClientGroupingForAdmin grouping in groupings)
                listGroupings.Items.Add(new KeyValuePair<Guid, string>(grouping.ClientGroupingID, grouping.GroupBackendName));
            listGroupings.DisplayMember = "Value";
        }

        public List<Guid> SelectedIDs
        {
            get
            {
                List<Guid> ids = new List<Guid>();
                foreach (KeyValuePair<Guid, string> item in listGroupings.CheckedItems)
                    ids.Add(item.Key);
                return ids;
            }
        }
    }

    /// <summary>Picks one of a PK vendor's ship addresses (ID, name); the Guid.Empty entry stands for none.</summary>
    public class FormPKVendorShipAddresses : Form
    {
        private readonly ListBox listAddresses = new ListBox();

        public FormPKVendorShipAddresses(Dictionary<Guid, string> addresses)
        {
            Text = "Ship Addresses";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 300);
            listAddresses.SetBounds(10, 10, 340, 245);
            listAddresses.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            listAddresses.DisplayMember = "Value";
            foreach (KeyValuePair<Guid, string> address in addresses)
                listAddresses.Items.Add(address);
            if (listAddresses.Items.Count > 0)
                listAddresses.SelectedIndex = 0;
            listAddresses.DoubleClick += (s, e) => { DialogResult = DialogResult.OK; };
            Controls.Add(listAddresses);
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.SetBounds(180, 265, 80, 25);
            cancel.SetBounds(270, 265, 80, 25);
            ok.Anchor = cancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public KeyValuePair<Guid, string> SelectedAddress
        {
            get { return listAddresses.SelectedItem == null ? new KeyValuePair<Guid, string>(Guid.Empty, string.Empty) : (KeyValuePair<Guid, string>)listAddresses.SelectedItem; }
        }
    }

    /// <summary>One labelled extra data field of a client (FormClientExtraData stacks them).</summary>
    public class CtrlExtraDataField : UserControl
    {
        private readonly Label lblField = new Label { AutoSize = false, TextAlign = ContentAlignment.MiddleLeft };
        private readonly TextBox txtField = new TextBox();

        public CtrlExtraDataField()
        {
            Size = new Size(352, 26);
            lblField.SetBounds(3, 3, 140, 20);
            txtField.SetBounds(148, 3, 200, 20);
            txtField.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            Controls.Add(lblField);
            Controls.Add(txtField);
        }

        /// <summary>The field's 1-based slot among the client's extra fields.</summary>
        public int FieldIndex { get; set; }
        public string FieldLabel { get { return lblField.Text; } set { lblField.Text = value; } }
        public int FieldMaxLength { get { return txtField.MaxLength; } set { txtField.MaxLength = value; } }
        public string FieldText { get { return txtField.Text; } set { txtField.Text = value; } }
    }

    /// <summary>Picks the distributor folder of the FTP server to download from (FormFTPUploadDownloadFile, several folders).</summary>
    public class FormDistributorOption : Form
    {
        private readonly ListBox listFolders = new ListBox();

        public FormDistributorOption(List<string> folders)
        {
            Text = "Select Distributor";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(320, 280);
            listFolders.SetBounds(10, 10, 300, 225);
            listFolders.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            foreach (string folder in folders)
                listFolders.Items.Add(folder);
            if (listFolders.Items.Count > 0)
                listFolders.SelectedIndex = 0;
            Controls.Add(listFolders);
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.SetBounds(140, 245, 80, 25);
            cancel.SetBounds(230, 245, 80, 25);
            ok.Anchor = cancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        /// <summary>True unless the user closed the window with OK.</summary>
        public bool IsCancel { get { return DialogResult != DialogResult.OK; } }

        /// <summary>The chosen distributor folder (its backend name).</summary>
        public string BackendName { get { return listFolders.SelectedItem as string; } }
    }

    /// <summary>Picks the FOB (free on board) point of a client address's shipping method.</summary>
    public class FormEditFOB : Form
    {
        private readonly ComboBox cmbFOB = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };

        public FormEditFOB()
        {
            Text = "FOB";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            ClientSize = new Size(260, 80);
            cmbFOB.SetBounds(10, 10, 240, 21);
            foreach (FOB fob in Enum.GetValues(typeof(FOB)))
                cmbFOB.Items.Add(fob);
            Controls.Add(cmbFOB);
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.SetBounds(80, 45, 80, 25);
            cancel.SetBounds(170, 45, 80, 25);
            Controls.Add(ok);
            Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public void Initialize(ARemoteDataAccessSQL RDA, FOB fob)
        {
            cmbFOB.SelectedItem = fob;
        }

        public FOB FOB { get { return cmbFOB.SelectedItem == null ? FOB.NONE : (FOB)cmbFOB.SelectedItem; } }
    }
}
