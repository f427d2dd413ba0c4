using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.StockUnits;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Edits one installer (FormInstaller's Add and Edit): its name and address, and the clients it installs
    /// for with their charges (the ClientsToInstallers rows). OK saves both and closes with DialogResult.OK.
    /// </summary>
    public class FormClientsToInstaller : Form
    {
        private readonly clsApplicationObject m_oAppObject;
        private readonly Installer m_oInstaller;
        private DataSet m_dsClients;
        private readonly Dictionary<string, TextBox> m_Fields = new Dictionary<string, TextBox>();
        private readonly DataGridView dgvClients = new DataGridView();

        public FormClientsToInstaller(clsApplicationObject AppObject, Installer InstallerToEdit, Icon AppIcon)
        {
            m_oAppObject = AppObject;
            m_oInstaller = InstallerToEdit;
            if (AppIcon != null)
            {
                Icon = AppIcon;
            }
            InitializeComponent();

            m_Fields["Name"].Text = m_oInstaller.Name;
            m_Fields["Address1"].Text = m_oInstaller.Address1;
            m_Fields["Address2"].Text = m_oInstaller.Address2;
            m_Fields["City"].Text = m_oInstaller.City;
            m_Fields["State"].Text = m_oInstaller.State;
            m_Fields["Zip"].Text = m_oInstaller.Zip;
            m_Fields["Phone"].Text = m_oInstaller.Phone;
            m_Fields["Fax"].Text = m_oInstaller.Fax;
            m_Fields["Email"].Text = m_oInstaller.Email;

            SetClients(m_oAppObject.RemoteDataAccessSQL.GetInstallerClientList(m_oInstaller.ID));
        }

        /// <summary>
        /// Shows the installer's clients (GetInstallerClientList); only the charges and the installer type are edited.
        /// </summary>
        private void SetClients(DataSet Clients)
        {
            m_dsClients = Clients;
            dgvClients.DataSource = m_dsClients.Tables[0];
            foreach (DataGridViewColumn col in dgvClients.Columns)
            {
                col.ReadOnly = col.Name == "ClientName" || col.Name == "IntegrationID";
                col.Visible = col.Name != "ClientID";
            }
        }

        /// <summary>
        /// Adds each client not yet on the list, with no charges, for windows.
        /// </summary>
        private static void AddClients(DataTable dt, IEnumerable<ClientSearchInformation> Clients)
        {
            foreach (ClientSearchInformation oClient in Clients)
            {
                if (dt.Select(string.Format("ClientID = '{0}'", oClient.ClientID)).Length > 0)
                {
                    continue;
                }
                DataRow dr = dt.NewRow();
                dr["ClientName"] = oClient.ClientName;
                dr["IntegrationID"] = oClient.IntegrationID;
                dr["ClientID"] = oClient.ClientID;
                dr["Charge"] = 0;
                dr["CustomerCharge"] = 0;
                dr["ManufacturerCharge"] = 0;
                dr["InstallerType"] = (int)InstallationLineType.Windows;
                dt.Rows.Add(dr);
            }
        }

        private void btnAddClient_Click(object sender, EventArgs e)
        {
            using (frmSelectClient frm = new frmSelectClient(m_oAppObject.AppConfig, Icon, m_oAppObject.RemoteDataAccessSQL, false, true, false))
            {
                if (frm.ShowDialog(this) == DialogResult.OK)
                {
                    AddClients(m_dsClients.Tables[0], frm.SelectedClientNameGuids);
                }
            }
        }

        private void btnRemoveClient_Click(object sender, EventArgs e)
        {
            foreach (DataGridViewRow row in dgvClients.SelectedRows)
            {
                if (!row.IsNewRow)
                {
                    dgvClients.Rows.Remove(row);
                }
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            m_oInstaller.Name = m_Fields["Name"].Text;
            m_oInstaller.Address1 = m_Fields["Address1"].Text;
            m_oInstaller.Address2 = m_Fields["Address2"].Text;
            m_oInstaller.City = m_Fields["City"].Text;
            m_oInstaller.State = m_Fields["State"].Text;
            m_oInstaller.Zip = m_Fields["Zip"].Text;
            m_oInstaller.Phone = m_Fields["Phone"].Text;
            m_oInstaller.Fax = m_Fields["Fax"].Text;
            m_oInstaller.Email = m_Fields["Email"].Text;
            dgvClients.EndEdit();
            // SaveClientsToInstallers replaces the installer's rows with every row given: removed rows go first.
            m_dsClients.AcceptChanges();
            m_oAppObject.RemoteDataAccessSQL.SaveInstaller(m_oInstaller);
            m_oAppObject.RemoteDataAccessSQL.SaveClientsToInstallers(m_oInstaller.ID, m_dsClients);
            DialogResult = DialogResult.OK;
            Close();
        }

        private void InitializeComponent()
        {
            TableLayoutPanel tlpFields = new TableLayoutPanel { Dock = DockStyle.Top, ColumnCount = 2, AutoSize = true };
            foreach (string sField in new[] { "Name", "Address1", "Address2", "City", "State", "Zip", "Phone", "Fax", "Email" })
            {
                TextBox txt = new TextBox { Name = "txt" + sField, Width = 300 };
                m_Fields[sField] = txt;
                tlpFields.Controls.Add(new Label { Text = sField, AutoSize = true, Anchor = AnchorStyles.Left });
                tlpFields.Controls.Add(txt);
            }
            dgvClients.Name = "dgvClients";
            dgvClients.Dock = DockStyle.Fill;
            dgvClients.AllowUserToAddRows = false;
            dgvClients.SelectionMode = DataGridViewSelectionMode.FullRowSelect;

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            Button btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel };
            Button btnOK = new Button { Name = "btnOK", Text = "OK" };
            Button btnRemoveClient = new Button { Name = "btnRemoveClient", Text = "Remove Client", AutoSize = true };
            Button btnAddClient = new Button { Name = "btnAddClient", Text = "Add Client", AutoSize = true };
            btnOK.Click += btnOK_Click;
            btnAddClient.Click += btnAddClient_Click;
            btnRemoveClient.Click += btnRemoveClient_Click;
            pnlButtons.Controls.AddRange(new Control[] { btnCancel, btnOK, btnRemoveClient, btnAddClient });

            Controls.Add(dgvClients);
            Controls.Add(tlpFields);
            Controls.Add(pnlButtons);
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(640, 560);
            StartPosition = FormStartPosition.CenterParent;
            Name = "FormClientsToInstaller";
            Text = "Installer";
        }
    }
}
