/*
 * Cancels one appointment after asking for a reason and optional notes. The caller builds the
 * form, calls Initialize with the appointment, the user and the data access, then shows it.
 * Initialize binds the licence's reasons to the combo box, or, when there are none, puts in a
 * single fixed entry and disables the box. m_bHasReasons records which of the two it did, and both
 * the Shown handler and OK read it. OK fills a CancellationInformation, attaches it to the
 * appointment, passes the appointment to CancelAppointment and closes with OK.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using ResourceSchedulingClassLibrary;

namespace ResourceScheduling
{
    /// <summary>
    /// Cancels one appointment: the user picks one of the set-up cancellation reasons and may add
    /// notes; OK records who cancelled it, when and why, and cancels it through the data access.
    /// </summary>
    public class AppointmentCancellationForm : Form
    {
        #region "Class Variables"
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        /// <summary>
        /// F1 or the title bar help button opens this topic of the help file named above.
        /// </summary>
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        // The reason table's columns, as CancellationInformation names them.
        private const string REASON_ID_COLUMN = "ReasonID";
        private const string REASON_COLUMN = "Reason";
        private AppointmentObject m_oAppointment;
        private clsUser m_oUser;
        private IResourceSchedulingDataAccess m_oDataAccess;
        /// <summary>
        /// True only when the reason table is non-null and has rows; it decides how the combo box
        /// is filled, whether OK demands a pick and whether Shown warns.
        /// </summary>
        private bool m_bHasReasons;
        #endregion "Class Variables"

        private IContainer components = null;
        private Label lblReason;
        private ComboBox cboReason;
        private Label lblNotes;
        private TextBox txtNotes;
        private Button btnOK;
        private Button btnCancel;

        public AppointmentCancellationForm()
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
        /// Loads the reasons of the user's scheduling licence (0 without one, as the schedule control does).
        /// </summary>
        public void Initialize(AppointmentObject oAppointment, clsUser oUser, IResourceSchedulingDataAccess oDataAccess)
        {
            this.m_oAppointment = oAppointment;
            this.m_oUser = oUser;
            this.m_oDataAccess = oDataAccess;

            int iLicenseID = 0;
            // LicenseIDs is keyed by the module's name; the entry's Value must parse as an
            // integer, or Int32.Parse throws.
            if (oUser.LicenseIDs[LicensedModules.ResourceScheduling.ToString()] != null)
                iLicenseID = Int32.Parse(oUser.LicenseIDs[LicensedModules.ResourceScheduling.ToString()].Value);

            DataTable dtReasons = oDataAccess.GetAppointmentCancellationReasons(iLicenseID);
            this.m_bHasReasons = dtReasons != null && dtReasons.Rows.Count > 0;
            if (this.m_bHasReasons)
            {
                this.cboReason.DisplayMember = REASON_COLUMN;
                this.cboReason.ValueMember = REASON_ID_COLUMN;
                this.cboReason.DataSource = dtReasons;
                // Binding a DataSource selects the first row, so the selection is cleared here to
                // make the user choose a reason; btnOK_Click enforces the choice.
                this.cboReason.SelectedIndex = -1;
            }
            else
            {
                // Without reasons the appointment can still be cancelled, under "No Reason Selected".
                this.cboReason.Items.Add(ResourceSchedulingResource.Strings.NoReasonSelected);
                this.cboReason.SelectedIndex = 0;
                // The single fixed entry stays selected and cannot be changed.
                this.cboReason.Enabled = false;
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // With reasons and none picked, OK shows a warning and returns, leaving the form open.
            if (this.m_bHasReasons && this.cboReason.SelectedIndex < 0)
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.ACancellationReasonMustBeSelected, ResourceSchedulingResource.Strings.NoReasonSelected, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            CancellationInformation oInfo = new CancellationInformation();
            if (this.m_bHasReasons)
            {
                // With a DataTable as DataSource, each item is a DataRowView, so the columns are
                // read by name. Without reasons, ReasonID is never set.
                DataRowView oReason = (DataRowView)this.cboReason.SelectedItem;
                oInfo.ReasonID = Convert.ToInt32(oReason[REASON_ID_COLUMN]);
                oInfo.Reason = oReason[REASON_COLUMN].ToString();
            }
            else
            {
                oInfo.Reason = ResourceSchedulingResource.Strings.NoReasonSelected;
            }
            oInfo.Notes = this.txtNotes.Text;
            oInfo.UserID = this.m_oUser.UserID;
            oInfo.UserName = this.m_oUser.UserName;
            oInfo.Date = DateTime.Now;

            this.Cursor = Cursors.WaitCursor;
            // The information is attached before the call so that it is saved together with the
            // appointment.
            this.m_oAppointment.CancellationInformation = oInfo;
            // Sets the status to Cancelled and saves the appointment.
            this.m_oDataAccess.CancelAppointment(this.m_oAppointment, (int)this.m_oUser.UserContext);
            // An exception from CancelAppointment skips these last steps: the form stays open.
            this.Cursor = Cursors.Default;
            // OK tells the caller the appointment was cancelled; the Cancel button closes with
            // Cancel and writes nothing.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void AppointmentCancellationForm_Shown(object sender, EventArgs e)
        {
            // Shown fires only when the form is displayed, so Initialize must be called before
            // that for this flag to be set.
            if (!this.m_bHasReasons)
            {
                MessageBox.Show(this, ResourceSchedulingResource.Strings.ThereAreNoCancellationReasonsCurrentlySetup, ResourceSchedulingResource.Strings.NoCancellationReasons, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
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
            this.lblReason = new Label();
            this.cboReason = new ComboBox();
            this.lblNotes = new Label();
            this.txtNotes = new TextBox();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            // 
            // lblReason
            // 
            this.lblReason.AutoSize = true;
            this.lblReason.Location = new Point(12, 15);
            this.lblReason.Name = "lblReason";
            this.lblReason.Text = "Reason:";
            // 
            // cboReason
            // 
            this.cboReason.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.cboReason.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboReason.Location = new Point(70, 12);
            this.cboReason.Name = "cboReason";
            this.cboReason.Size = new Size(302, 21);
            this.cboReason.TabIndex = 0;
            // 
            // lblNotes
            // 
            this.lblNotes.AutoSize = true;
            this.lblNotes.Location = new Point(12, 45);
            this.lblNotes.Name = "lblNotes";
            this.lblNotes.Text = "Notes:";
            // 
            // txtNotes
            // 
            this.txtNotes.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.txtNotes.Location = new Point(70, 42);
            this.txtNotes.Multiline = true;
            this.txtNotes.Name = "txtNotes";
            this.txtNotes.ScrollBars = ScrollBars.Vertical;
            this.txtNotes.Size = new Size(302, 100);
            this.txtNotes.TabIndex = 1;
            // 
            // btnOK
            // 
            this.btnOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnOK.Location = new Point(216, 152);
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
            this.btnCancel.Location = new Point(297, 152);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            // 
            // AppointmentCancellationForm
            // 
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(384, 187);
            this.Controls.Add(this.lblReason);
            this.Controls.Add(this.cboReason);
            this.Controls.Add(this.lblNotes);
            this.Controls.Add(this.txtNotes);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AppointmentCancellationForm";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Cancel Appointment";
            this.Shown += new EventHandler(this.AppointmentCancellationForm_Shown);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
