/*
 * A modal dialog for assigning reports to a client, with all reports on one side and the client's
 * reports on the other. After construction the caller must call one of the Initialize overloads
 * with a client ID and a client list. That loads every report through the data access layer and
 * moves the client's current reports into the right-hand list. Add and Remove, or a double-click,
 * move the selected report between lists. Submit saves the right-hand list for the current client,
 * or for every client in the stored list when the all-clients box is checked, then closes with OK.
 */
namespace ZALDETIA.UserManagement
{
    using ZALDETIA.ApplicationConfiguration;
    using WeltaRia.WebCommon;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    public class ClientsReports : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Client_Management/General_Tab.htm";
        private clsApplicationConfiguration m_ConfigObject;
        private ZALDETIA.User.clsUser m_User;
        private Guid m_CurrentClientID;
        /// <summary>
        /// Only one of these two lists is set, by whichever Initialize overload was called; the
        /// other stays null, and Submit checks this one first.
        /// </summary>
        private ClientDataList m_oAllClients;
        private UserClientDataList m_oAllClients2;
        private Label label1;
        private Label label2;
        private Button button_Remove;
        private Button button_Add;
        private ListBox listBox_AvailableReports;
        private ListBox listBox_ClientsReports;
        private Button button_Cancel;
        private Button button_Submit;
        private CheckBox checkBoxAllClients;
        private Container components;

        public ClientsReports(clsApplicationConfiguration ConfigObject, ZALDETIA.User.clsUser User)
        {
            InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            // The title-bar help button appears only because InitializeComponent turns off the
            // maximize and minimize boxes; pressing it or F1 opens the topic below in the help
            // file.
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            m_ConfigObject = ConfigObject;
            m_User = User;
            m_oAllClients = null;
            m_oAllClients2 = null;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            base.Dispose( disposing );
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClientsReports));
            this.listBox_AvailableReports = new System.Windows.Forms.ListBox();
            this.listBox_ClientsReports = new System.Windows.Forms.ListBox();
            this.button_Remove = new System.Windows.Forms.Button();
            this.button_Add = new System.Windows.Forms.Button();
            this.button_Cancel = new System.Windows.Forms.Button();
            this.button_Submit = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.checkBoxAllClients = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // listBox_AvailableReports
            // 
            resources.ApplyResources(this.listBox_AvailableReports, "listBox_AvailableReports");
            this.listBox_AvailableReports.Name = "listBox_AvailableReports";
            this.listBox_AvailableReports.DoubleClick += new System.EventHandler(this.button_Add_Click);
            // 
            // listBox_ClientsReports
            // 
            resources.ApplyResources(this.listBox_ClientsReports, "listBox_ClientsReports");
            this.listBox_ClientsReports.Name = "listBox_ClientsReports";
            this.listBox_ClientsReports.DoubleClick += new System.EventHandler(this.button_Remove_Click);
            // 
            // button_Remove
            // 
            resources.ApplyResources(this.button_Remove, "button_Remove");
            this.button_Remove.Name = "button_Remove";
            this.button_Remove.Click += new System.EventHandler(this.button_Remove_Click);
            // 
            // button_Add
            // 
            resources.ApplyResources(this.button_Add, "button_Add");
            this.button_Add.Name = "button_Add";
            this.button_Add.Click += new System.EventHandler(this.button_Add_Click);
            // 
            // button_Cancel
            // 
            resources.ApplyResources(this.button_Cancel, "button_Cancel");
            this.button_Cancel.Name = "button_Cancel";
            this.button_Cancel.Click += new System.EventHandler(this.button_Cancel_Click);
            // 
            // button_Submit
            // 
            resources.ApplyResources(this.button_Submit, "button_Submit");
            this.button_Submit.Name = "button_Submit";
            this.button_Submit.Click += new System.EventHandler(this.button_Submit_Click);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // checkBoxAllClients
            // 
            resources.ApplyResources(this.checkBoxAllClients, "checkBoxAllClients");
            this.checkBoxAllClients.Name = "checkBoxAllClients";
            // 
            // ClientsReports
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.checkBoxAllClients);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.button_Submit);
            this.Controls.Add(this.button_Cancel);
            this.Controls.Add(this.button_Add);
            this.Controls.Add(this.button_Remove);
            this.Controls.Add(this.listBox_ClientsReports);
            this.Controls.Add(this.listBox_AvailableReports);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ClientsReports";
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Both overloads store the client ID and the list that Submit uses for the all-clients
        /// case, then fill the list boxes.
        /// </summary>
        public void Initialize(Guid ClientID, UserClientDataList AllClients)
        {
            m_oAllClients2 = AllClients;
            m_CurrentClientID = ClientID;
            InitializeLocal();
        }

        public void Initialize(Guid ClientID, ClientDataList AllClients)
        {
            m_oAllClients = AllClients;
            m_CurrentClientID = ClientID;
            InitializeLocal();
        }

        /// <summary>
        /// Reports are matched by ReportID rather than by reference because the two data access
        /// calls return separate objects. For example, with all reports A, B, C and client reports
        /// B, the available list ends as A, C and the client list as B.
        /// </summary>
        private void InitializeLocal()
        {
            IUserManagementDataAccess dataAccess = ClassLibrary.CreateDataAccess(m_ConfigObject, m_User);
            var oAllReports = dataAccess.GetAllReports();
            for (var i=0; i<oAllReports.Count; i++)
            {
                Report oAddReport = oAllReports[i];
                this.listBox_AvailableReports.Items.Add(oAddReport);
            }
            var oClientsReports = dataAccess.GetReportsForClient(m_CurrentClientID);
            for (var j = 0; j < oClientsReports.Count; j++)
            {
                Report oRemoveReport = oClientsReports[j];
                for (int k = 0; k < this.listBox_AvailableReports.Items.Count; k++)
                {
                    Report tempReport = (Report) this.listBox_AvailableReports.Items[k];
                    if (oRemoveReport.ReportID == tempReport.ReportID)
                    {
                        // The client list receives the instance from GetReportsForClient, so a
                        // client report with no matching ID in the full list is not shown at all.
                        this.listBox_ClientsReports.Items.Add(oRemoveReport);
                        this.listBox_AvailableReports.Items.Remove(tempReport);
                    }
                }
            }
        }

        private void button_Cancel_Click(object sender, EventArgs e)
        {

            // Setting DialogResult on a modal form closes it; no data is written.
            DialogResult = DialogResult.Cancel;
        }

        private void button_Submit_Click(object sender, EventArgs e)
        {
            // The assigned list is built in the order the items appear on screen.
            ReportList oAssignedReports = new ReportList();
            for (int i = 0; i < this.listBox_ClientsReports.Items.Count; i++)
            {
                oAssignedReports.Add((Report)this.listBox_ClientsReports.Items[i]);
            }
            var da = ClassLibrary.CreateDataAccess(m_ConfigObject, m_User);
            // When the box is unchecked, only the client passed to Initialize is updated.
            if (this.checkBoxAllClients.Checked == false)
            {
                da.SetReportsForClient(m_CurrentClientID, oAssignedReports);
            }
            else if (m_oAllClients != null)
            {
                for (int j = 0; j < m_oAllClients.Count; j++)
                {
                    ClientData oTempClient = m_oAllClients[j];
                    // The same ReportList instance is passed for every client.
                    da.SetReportsForClient(oTempClient.ClientID, oAssignedReports);
                }
            }
            else if (m_oAllClients2 != null)
            {
                for (int j = 0; j < m_oAllClients2.Count; j++)
                {
                    UserClientData oTempClient = m_oAllClients2[j];
                    da.SetReportsForClient(oTempClient.ClientID, oAssignedReports);
                }
            }
            DialogResult = DialogResult.OK;
        }

        private void button_Remove_Click(object sender, EventArgs e)
        {
            // This guard returns early when nothing is selected, including a double-click on empty
            // space.
            if (this.listBox_ClientsReports.SelectedItems.Count == 0)
            {
                return;
            }
            // Only SelectedItem moves, and it is appended at the end of the other list, so the
            // original order is not restored.
            Report oRemoveReport = (Report) this.listBox_ClientsReports.SelectedItem;
            this.listBox_AvailableReports.Items.Add(oRemoveReport);
            this.listBox_ClientsReports.Items.Remove(oRemoveReport);
        }

        private void button_Add_Click(object sender, EventArgs e)
        {
            if (this.listBox_AvailableReports.SelectedItems.Count == 0)
            {
                return;
            }
            // This mirrors Remove: the selected available report is appended to the client's list
            // and removed from the available one.
            Report oAddReport = (Report) this.listBox_AvailableReports.SelectedItem;
            this.listBox_ClientsReports.Items.Add(oAddReport);
            this.listBox_AvailableReports.Items.Remove(oAddReport);
        }
    }
}
