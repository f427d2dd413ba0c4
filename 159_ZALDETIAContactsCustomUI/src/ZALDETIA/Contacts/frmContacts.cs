// frmContacts, used by 078 QuoteHeaderControl2 and clsContacts: the form that shows one contact (ContactsData) for
// adding or editing; OK keeps the changes. An optional extra button (such as "New Quote...") also closes it with OK
// and sets ExtraButtonClicked.
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.User;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.Contacts
{
    /// <summary>
    /// Builds its whole layout in code: twelve captioned text boxes in a two-column table above a
    /// button strip. The caller sets ContactsData, and optionally the extra button, before
    /// ShowDialog, then reads ContactsData and ExtraButtonClicked after it returns OK.
    /// </summary>
    public class frmContacts : Form
    {
        /// <summary>
        /// Two columns, so each caption and box pair from AddField fills one row. AutoScroll lets
        /// the rows scroll when the form is too short to show all twelve.
        /// </summary>
        private readonly TableLayoutPanel m_oFields = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoScroll = true };
        /// <summary>
        /// Right-to-left flow puts the first control added at the right edge: Cancel, then OK, then
        /// the extra button, then the check box further left.
        /// </summary>
        private readonly FlowLayoutPanel m_oButtons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, Height = 36 };
        /// <summary>
        /// Hidden until ExtraButtonText is given a non-empty text.
        /// </summary>
        private readonly Button m_btnExtra = new Button { Visible = false, AutoSize = true };
        private readonly TextBox txtName = new TextBox(), txtFirstName = new TextBox(), txtLastName = new TextBox(), txtAddr1 = new TextBox(),
            txtAddr2 = new TextBox(), txtCity = new TextBox(), txtState = new TextBox(), txtZip = new TextBox(), txtPhone = new TextBox(),
            txtMobile = new TextBox(), txtFax = new TextBox(), txtEmail = new TextBox();
        private readonly CheckBox m_chkCreateContact = new CheckBox { Text = "Save as a contact", AutoSize = true, Visible = false };
        /// <summary>
        /// Holds the object passed to ContactsData, so members the form does not show, such as
        /// ClientID, come back unchanged.
        /// </summary>
        private ClientsStruct m_oContact = new ClientsStruct();

        public frmContacts(Icon FormIcon, clsDataAccess DataAccess, clsUser User, bool DiscountCodesVisible, bool UseCustomerListPriceCodes,
            string ContactName, clsApplicationObject AppObject, AProgrammingPoints ProgrammingPoints)
        {
            Icon = FormIcon;
            Text = string.IsNullOrEmpty(ContactName) ? "Contact" : ContactName;
            StartPosition = FormStartPosition.CenterParent;
            Size = new Size(460, 420);
            // Captions take their own width and the boxes the rest of the row.
            m_oFields.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            m_oFields.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            AddField("Name", txtName);
            AddField("First name", txtFirstName);
            AddField("Last name", txtLastName);
            AddField("Address 1", txtAddr1);
            AddField("Address 2", txtAddr2);
            AddField("City", txtCity);
            AddField("State", txtState);
            AddField("Zip", txtZip);
            AddField("Phone", txtPhone);
            AddField("Mobile phone", txtMobile);
            AddField("Fax", txtFax);
            AddField("E-mail", txtEmail);

            // Cancel closes through its own DialogResult. OK and the extra button have none and
            // close through Close(bool) instead, so ExtraButtonClicked is set before ShowDialog
            // returns.
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            Button btnOK = new Button { Text = "OK" };
            btnOK.Click += (s, e) => Close(false);
            m_btnExtra.Click += (s, e) => Close(true);
            m_oButtons.Controls.Add(btnCancel);
            m_oButtons.Controls.Add(btnOK);
            m_oButtons.Controls.Add(m_btnExtra);
            // Added before the Bottom-docked strip, so docking lays out the strip first and the
            // table fills what is left above it.
            Controls.Add(m_oFields);
            Controls.Add(m_oButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        /// <summary>
        /// With ShowCreateContact a check box beside the buttons asks whether the contact is also to be saved
        /// (CreateContactChecked, off at first); 009's new quote reads it after OK.
        /// </summary>
        public frmContacts(Icon FormIcon, clsDataAccess DataAccess, clsUser User, bool DiscountCodesVisible, bool UseCustomerListPriceCodes,
            string ContactName, clsApplicationObject AppObject, AProgrammingPoints ProgrammingPoints, bool ShowCreateContact)
            : this(FormIcon, DataAccess, User, DiscountCodesVisible, UseCustomerListPriceCodes, ContactName, AppObject, ProgrammingPoints)
        {
            m_chkCreateContact.Visible = ShowCreateContact;
            // Added to the strip after the three buttons, so it sits to their left. With the first
            // constructor it is never added and CreateContactChecked stays false.
            m_oButtons.Controls.Add(m_chkCreateContact);
        }

        /// <summary>Whether the user ticked the check box to save the contact.</summary>
        public bool CreateContactChecked
        {
            get { return m_chkCreateContact.Checked; }
        }

        /// <summary>The contact shown; read back after OK for the edited values.</summary>
        public ClientsStruct ContactsData
        {
            get
            {
                // Reading the property writes the trimmed box texts into the held object and
                // returns that same object, so any read already changes the caller's
                // ClientsStruct.
                m_oContact.ShipName = txtName.Text.Trim();
                m_oContact.ShipFirstName = txtFirstName.Text.Trim();
                m_oContact.ShipLastName = txtLastName.Text.Trim();
                m_oContact.ShipAddr1 = txtAddr1.Text.Trim();
                m_oContact.ShipAddr2 = txtAddr2.Text.Trim();
                m_oContact.ShipCity = txtCity.Text.Trim();
                m_oContact.ShipState = txtState.Text.Trim();
                m_oContact.ShipZip = txtZip.Text.Trim();
                m_oContact.ShipPhone = txtPhone.Text.Trim();
                m_oContact.ShipMobilePhone = txtMobile.Text.Trim();
                m_oContact.ShipFax = txtFax.Text.Trim();
                m_oContact.ShipEmail = txtEmail.Text.Trim();
                return m_oContact;
            }
            set
            {
                // A null value starts an empty contact, so the getter never returns null.
                m_oContact = value ?? new ClientsStruct();
                txtName.Text = m_oContact.ShipName;
                txtFirstName.Text = m_oContact.ShipFirstName;
                txtLastName.Text = m_oContact.ShipLastName;
                txtAddr1.Text = m_oContact.ShipAddr1;
                txtAddr2.Text = m_oContact.ShipAddr2;
                txtCity.Text = m_oContact.ShipCity;
                txtState.Text = m_oContact.ShipState;
                txtZip.Text = m_oContact.ShipZip;
                txtPhone.Text = m_oContact.ShipPhone;
                txtMobile.Text = m_oContact.ShipMobilePhone;
                txtFax.Text = m_oContact.ShipFax;
                txtEmail.Text = m_oContact.ShipEmail;
            }
        }

        /// <summary>Text of the extra closing button; none when null or empty.</summary>
        public string ExtraButtonText
        {
            get { return m_btnExtra.Text; }
            set
            {
                // A null text is stored as empty, so the getter returns an empty string rather
                // than null.
                m_btnExtra.Text = value ?? string.Empty;
                m_btnExtra.Visible = !string.IsNullOrEmpty(value);
            }
        }

        public int ExtraButtonWidth
        {
            get { return m_btnExtra.Width; }
            // AutoSize is turned off so the given width sticks; clsContacts sets it only for
            // widths above 0.
            set { m_btnExtra.AutoSize = false; m_btnExtra.Width = value; }
        }

        /// <summary>
        /// Set only when OK or the extra button closes the form, and true only for the extra
        /// button.
        /// </summary>
        public bool ExtraButtonClicked { get; private set; }

        private void AddField(string caption, TextBox box)
        {
            // Fill stretches the box across the percent column.
            box.Dock = DockStyle.Fill;
            // At the top of its row beside its box: the last row takes the table's spare height, where a centred caption fell below its box.
            m_oFields.Controls.Add(new Label { Text = caption, AutoSize = true, Anchor = AnchorStyles.Left | AnchorStyles.Top, Margin = new Padding(3, 6, 3, 0) });
            m_oFields.Controls.Add(box);
        }

        private void Close(bool extraButton)
        {
            ExtraButtonClicked = extraButton;
            // Setting DialogResult on a form shown with ShowDialog closes it; Form.Close is not
            // called.
            DialogResult = DialogResult.OK;
        }
    }
}
