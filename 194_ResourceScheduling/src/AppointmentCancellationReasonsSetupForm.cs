/*
 * Shows a licence's cancellation reasons in a grid bound directly to the DataTable from the data
 * access, so the user's additions, changes and deletions change that table's rows in place.
 * Initialize must run before the form is shown: it loads the table, sets the licence as the
 * default for new rows and binds the grid to it. OK commits any pending edit, then hands the table
 * to SaveAppointmentCancellationReasons only when it holds changes. Cancel closes without saving.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.IDataAccess;

namespace ResourceScheduling
{
    /// <summary>
    /// Sets up the reasons an appointment can be cancelled for: the licence's reasons in an editable
    /// grid (add, change, delete rows); OK writes the changed rows back.
    /// </summary>
    public class AppointmentCancellationReasonsSetupForm : Form
    {
        #region "Class Variables"
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private IResourceSchedulingDataAccess m_oDataAccess = null;
        private DataTable m_dtReasons = null;
        #endregion "Class Variables"

        private IContainer components = null;
        private DataGridView dgvReasons;
        private Button btnOK;
        private Button btnCancel;

        public AppointmentCancellationReasonsSetupForm()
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

        public void Initialize(IResourceSchedulingDataAccess oDataAccess, Color AlternateRowColor, int licenseID)
        {
            this.m_oDataAccess = oDataAccess;
            this.dgvReasons.AlternatingRowsDefaultCellStyle.BackColor = AlternateRowColor;
            this.m_dtReasons = oDataAccess.GetAppointmentCancellationReasons(licenseID);
            // New reasons belong to the licence the form was opened for.
            if (this.m_dtReasons.Columns.Contains("LicenseID"))
                this.m_dtReasons.Columns["LicenseID"].DefaultValue = licenseID;
            this.dgvReasons.DataSource = this.m_dtReasons;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // EndEdit pushes the cell being edited into its row, and EndCurrentEdit ends the
            // current row's edit, so a row still being typed shows in GetChanges; without these,
            // the last edit would not be saved.
            this.dgvReasons.EndEdit();
            this.BindingContext[this.m_dtReasons].EndCurrentEdit();
            // Only rows whose state changed are written.
            if (this.m_dtReasons.GetChanges() != null)
            {
                this.Cursor = Cursors.WaitCursor;
                // The whole table is passed, not the GetChanges copy, so the data access sees
                // every row with its added, modified or deleted state.
                this.m_oDataAccess.SaveAppointmentCancellationReasons(this.m_dtReasons);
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

        private void InitializeComponent()
        {
            this.dgvReasons = new DataGridView();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            ((ISupportInitialize)(this.dgvReasons)).BeginInit();
            this.SuspendLayout();
            // 
            // dgvReasons
            // 
            this.dgvReasons.AllowUserToResizeRows = false;
            this.dgvReasons.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.dgvReasons.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvReasons.BackgroundColor = SystemColors.Window;
            this.dgvReasons.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvReasons.Location = new Point(12, 12);
            this.dgvReasons.Name = "dgvReasons";
            this.dgvReasons.RowHeadersWidth = 25;
            this.dgvReasons.Size = new Size(410, 238);
            this.dgvReasons.TabIndex = 0;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOK.Location = new Point(266, 260);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(347, 260);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            // 
            // AppointmentCancellationReasonsSetupForm
            // 
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(434, 295);
            this.Controls.Add(this.dgvReasons);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AppointmentCancellationReasonsSetupForm";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Cancellation Reasons";
            ((ISupportInitialize)(this.dgvReasons)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
