/*
 * Lists every user of the licence in a grid bound straight to a DataTable, so cell edits change
 * the table's rows and their row states. Initialize must run before the dialog is shown: it loads
 * and binds the table, hides the user ID column and locks the name column. The button or a
 * double-click opens the current row's user in SchedulableUserInfoForm, and both paths are gated
 * by the same right. OK commits any pending edit and hands the table to SaveUsers only when it has
 * changes. HasChanges tells the caller whether either path reported a change.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using ResourceSchedulingClassLibrary;

namespace ResourceScheduling
{
    /// <summary>
    /// Edits which users can be scheduled: the users of the licence in a grid whose flags can be
    /// changed (OK writes the changed rows back), and, with the SetResourceSchedulingUserInfo right,
    /// one user's availability and contact type in SchedulableUserInfoForm.
    /// </summary>
    public class SchedulableUsersForm : Form
    {
        #region "Class Variables"
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        // The user table's columns that the form reads (the same as ResourceGroupsForm reads).
        private const string USER_ID_COLUMN = "userid";
        private const string NAME_COLUMN = "Name";
        private IResourceSchedulingDataAccess m_oDataAccess = null;
        private AProgrammingPoints m_oProgrammingPoints;
        private clsApplicationObject m_oAppObject;
        private string m_sCurrentUserEmail;
        private int m_iLicenseID;
        /// <summary>
        /// Also the grid's data source; its row states record the edits that btnOK_Click looks for
        /// with GetChanges.
        /// </summary>
        private DataTable m_dtUsers = null;
        /// <summary>
        /// Never set back to false, so an OK from SchedulableUserInfoForm still counts when this
        /// dialog is then cancelled.
        /// </summary>
        private bool m_HasChanges = false;
        #endregion "Class Variables"

        private IContainer components = null;
        private DataGridView dgvUsers;
        private Button btnUserInfo;
        private Button btnOK;
        private Button btnCancel;

        public SchedulableUsersForm()
        {
            InitializeComponent();

            //set up the help provider
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// The grid's columns are generated from the table, so the Contains checks keep a table
        /// without userid or Name from throwing here.
        /// </summary>
        public void Initialize(IResourceSchedulingDataAccess oDataAccess, Color AlternateRowColor, AProgrammingPoints programmingPoints, clsApplicationObject appObject,
            bool canSetUserInfo, string currentUserEmail, bool allowExternalUsers, int licenseID)
        {
            this.m_oDataAccess = oDataAccess;
            this.m_oProgrammingPoints = programmingPoints;
            this.m_oAppObject = appObject;
            this.m_sCurrentUserEmail = currentUserEmail;
            this.m_iLicenseID = licenseID;
            this.dgvUsers.AlternatingRowsDefaultCellStyle.BackColor = AlternateRowColor;
            // This flag also gates the double-click path, because EditSelectedUserInfo checks the
            // button's Enabled state.
            this.btnUserInfo.Enabled = canSetUserInfo;

            // Group 0: every user, not only those of one resource group.
            this.m_dtUsers = oDataAccess.GetAllUsers(0, allowExternalUsers, licenseID);
            this.dgvUsers.DataSource = this.m_dtUsers;
            if (this.dgvUsers.Columns.Contains(USER_ID_COLUMN))
                this.dgvUsers.Columns[USER_ID_COLUMN].Visible = false;
            if (this.dgvUsers.Columns.Contains(NAME_COLUMN))
                this.dgvUsers.Columns[NAME_COLUMN].ReadOnly = true;
        }

        /// <summary>
        /// True once a user's information was saved, or OK saved changed rows.
        /// </summary>
        public bool HasChanges
        {
            get { return this.m_HasChanges; }
        }

        /// <summary>
        /// Reads the user from the bound DataRowView of the current row. Email and ContactType are
        /// optional, defaulting to an empty string and NoAction, and a DBNull contact type also
        /// gives NoAction. userid must hold a Guid for the cast to succeed, and Name must be
        /// present.
        /// </summary>
        private void EditSelectedUserInfo()
        {
            if (!this.btnUserInfo.Enabled || this.dgvUsers.CurrentRow == null)
                return;
            DataRowView oRow = this.dgvUsers.CurrentRow.DataBoundItem as DataRowView;
            if (oRow == null)
                return;

            string sEmail = this.m_dtUsers.Columns.Contains("Email") ? oRow["Email"].ToString() : string.Empty;
            ContactType eContactType = ContactType.NoAction;
            if (this.m_dtUsers.Columns.Contains("ContactType") && oRow["ContactType"] != DBNull.Value)
                eContactType = (ContactType)Convert.ToInt32(oRow["ContactType"]);

            using (SchedulableUserInfoForm oForm = new SchedulableUserInfoForm())
            {
                oForm.Initialize(this.m_oDataAccess, (Guid)oRow[USER_ID_COLUMN], this.m_oProgrammingPoints, this.m_oAppObject,
                    oRow[NAME_COLUMN].ToString(), sEmail, eContactType, this.m_sCurrentUserEmail, this.m_iLicenseID);
                // Only an OK from the info dialog sets the flag.
                if (oForm.ShowDialog(this) == DialogResult.OK)
                    this.m_HasChanges = true;
            }
        }

        private void btnUserInfo_Click(object sender, EventArgs e)
        {
            this.EditSelectedUserInfo();
        }

        private void dgvUsers_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            // RowIndex is -1 for the column header.
            if (e.RowIndex >= 0)
                this.EditSelectedUserInfo();
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Both commits are needed before GetChanges. EndEdit pushes a cell still being edited
            // into its row, and EndCurrentEdit ends that row's pending edit so it is marked
            // modified. Without them the last edited cell would be left out of the changes.
            this.dgvUsers.EndEdit();
            this.BindingContext[this.m_dtUsers].EndCurrentEdit();
            // Only rows whose state changed are written.
            if (this.m_dtUsers.GetChanges() != null)
            {
                this.Cursor = Cursors.WaitCursor;
                this.m_oDataAccess.SaveUsers(this.m_dtUsers);
                this.m_HasChanges = true;
                this.Cursor = Cursors.Default;
            }
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Adding and deleting rows are turned off, so only values of existing users can change.
        /// btnCancel carries DialogResult.Cancel and is the CancelButton, so clicking it or
        /// pressing Escape closes without calling SaveUsers.
        /// </summary>
        private void InitializeComponent()
        {
            this.dgvUsers = new DataGridView();
            this.btnUserInfo = new Button();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            ((ISupportInitialize)(this.dgvUsers)).BeginInit();
            this.SuspendLayout();
            // 
            // dgvUsers
            // 
            this.dgvUsers.AllowUserToAddRows = false;
            this.dgvUsers.AllowUserToDeleteRows = false;
            this.dgvUsers.AllowUserToResizeRows = false;
            this.dgvUsers.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.dgvUsers.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvUsers.BackgroundColor = SystemColors.Window;
            this.dgvUsers.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvUsers.Location = new Point(12, 12);
            this.dgvUsers.MultiSelect = false;
            this.dgvUsers.Name = "dgvUsers";
            this.dgvUsers.RowHeadersVisible = false;
            this.dgvUsers.Size = new Size(460, 308);
            this.dgvUsers.TabIndex = 0;
            this.dgvUsers.CellDoubleClick += new DataGridViewCellEventHandler(this.dgvUsers_CellDoubleClick);
            // 
            // btnUserInfo
            // 
            this.btnUserInfo.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.btnUserInfo.Location = new Point(12, 330);
            this.btnUserInfo.Name = "btnUserInfo";
            this.btnUserInfo.Size = new Size(100, 23);
            this.btnUserInfo.TabIndex = 1;
            this.btnUserInfo.Text = "User Info...";
            this.btnUserInfo.Click += new EventHandler(this.btnUserInfo_Click);
            // 
            // btnOK
            // 
            this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOK.Location = new Point(316, 330);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(397, 330);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            // 
            // SchedulableUsersForm
            // 
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(484, 365);
            this.Controls.Add(this.dgvUsers);
            this.Controls.Add(this.btnUserInfo);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SchedulableUsersForm";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Schedulable Users";
            ((ISupportInitialize)(this.dgvUsers)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
