/*
 * Shows one appointment in a dialog, and Initialize must run before ShowDialog. Initialize ticks
 * the given contacts, fills the fields from the appointment or from the given times, and locks
 * past appointments for users who may not back-date. OK runs ValidateForm, whose field checks and
 * then the resource group's constraint check can stop the close. Only after that does it copy the
 * fields into the appointment object, creating the object first when none was given. The
 * cancel-appointment button hands that same object to AppointmentCancellationForm and closes with
 * OK when that dialog reports OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using WeltaRia.ProgrammingPoints;
using ResourceSchedulingClassLibrary;

namespace ResourceScheduling
{
    /// <summary>
    /// Creates or edits one appointment: subject, details, start and end, the contacts it is for and
    /// whether it is completed; an existing one can be cancelled from here (with the right to). OK
    /// checks the entries and the resource group's constraints; the caller saves.
    /// </summary>
    public class AppointmentForm : Form
    {
        #region "Class Variables"
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private IResourceSchedulingDataAccess m_oDataAccess;
        /// <summary>
        /// Null for a new appointment until OK creates one. For an existing appointment the same
        /// object is edited in place, so the caller's reference sees the changes.
        /// </summary>
        private AppointmentObject m_oAppointment;
        private ResourceGroup m_oGroup;
        private clsUser m_oUser;
        /// <summary>
        /// Passed on to CheckConstraints in ValidateForm; the read-only lock in Initialize uses its
        /// own parameter instead.
        /// </summary>
        private bool m_CanBackDateAppointment;
        /// <summary>
        /// Used only as a CheckConstraints argument in ValidateForm.
        /// </summary>
        private bool m_bAllowApptToExceedMaxTime;
        #endregion "Class Variables"

        private IContainer components = null;
        private Label lblSubject;
        private TextBox txtSubject;
        private Label lblStart;
        private DateTimePicker dtpStart;
        private Label lblEnd;
        private DateTimePicker dtpEnd;
        private Label lblContacts;
        private CheckedListBox clbContacts;
        private Label lblDetails;
        private TextBox txtDetails;
        private CheckBox chkCompleted;
        private Button btnCancelAppointment;
        private Button btnOK;
        private Button btnCancel;

        /// <summary>
        /// The Help button in the caption shows only because InitializeComponent turns off
        /// MaximizeBox and MinimizeBox. With the Topic navigator, F1 or that button opens
        /// HELP_FILE_TOPIC inside HELP_FILE_NAME.
        /// </summary>
        public AppointmentForm()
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
        /// A null appointment makes a new one from dtStartDate to dtEndDate; an existing one is shown
        /// with its own times and contacts and edited in place on OK. The contacts in
        /// selectedContacts are ticked among allContacts.
        /// </summary>
        public void Initialize(IResourceSchedulingDataAccess oDataAccess, ResourceSchedulingConfiguration oConfig, AppointmentObject oAppointment,
            List<ContactObject> allContacts, List<ContactObject> selectedContacts, DateTime dtStartDate, DateTime dtEndDate, ResourceGroup oGroup,
            clsUser oUser, bool canBackDateAppointment, bool canCancelAppointment, bool allowApptToExceedMaxTime, IDataAccess oIDataAccess,
            clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            this.m_oDataAccess = oDataAccess;
            this.m_oAppointment = oAppointment;
            this.m_oGroup = oGroup;
            this.m_oUser = oUser;
            this.m_CanBackDateAppointment = canBackDateAppointment;
            this.m_bAllowApptToExceedMaxTime = allowApptToExceedMaxTime;

            // Contacts are matched by Id rather than by reference, so a selected contact held in a
            // different instance of the same record is still ticked. The list keeps the order of
            // allContacts.
            foreach (ContactObject oContact in allContacts)
            {
                bool bSelected = false;
                foreach (ContactObject oSelected in selectedContacts)
                {
                    if (oSelected.Id == oContact.Id)
                    {
                        bSelected = true;
                        break;
                    }
                }
                this.clbContacts.Items.Add(oContact, bSelected);
            }

            // A new appointment cannot be cancelled yet, so the cancel-appointment button is off
            // and subject and details start empty.
            if (oAppointment == null)
            {
                this.dtpStart.Value = dtStartDate;
                this.dtpEnd.Value = dtEndDate;
                this.btnCancelAppointment.Enabled = false;
            }
            else
            {
                this.txtSubject.Text = oAppointment.Subject;
                this.txtDetails.Text = oAppointment.Details;
                this.dtpStart.Value = oAppointment.StartTime;
                this.dtpEnd.Value = oAppointment.EndTime;
                this.chkCompleted.Checked = oAppointment.Status == AppointmentStatus.Completed;
                // Cancelling needs the right and an appointment that is neither cancelled nor
                // completed. For example, a Completed appointment leaves the button disabled even
                // for a user who has the right.
                this.btnCancelAppointment.Enabled = canCancelAppointment &&
                    oAppointment.Status != AppointmentStatus.Cancelled && oAppointment.Status != AppointmentStatus.Completed;

                // A past appointment stays as it is unless the user may back-date appointments.
                if (oAppointment.StartTime < DateTime.Today && !canBackDateAppointment)
                {
                    // The comparison is with midnight today, so at 10:00 an appointment that
                    // started at 08:00 today stays editable and only earlier days lock.
                    // chkCompleted is not disabled here.
                    this.txtSubject.ReadOnly = true;
                    this.txtDetails.ReadOnly = true;
                    this.dtpStart.Enabled = false;
                    this.dtpEnd.Enabled = false;
                    this.clbContacts.Enabled = false;
                }
            }
        }

        /// <summary>
        /// The appointment the dialog made or edited (after OK).
        /// </summary>
        public AppointmentObject Appointment
        {
            // After OK on a new appointment this is the object btnOK_Click created; if the dialog
            // was cancelled it is still null.
            get { return this.m_oAppointment; }
        }

        /// <summary>
        /// The checks run in order, and the first failure shows its message and returns false, so
        /// the user sees one problem at a time. Trim makes a subject or details of only spaces
        /// count as empty.
        /// </summary>
        private bool ValidateForm()
        {
            if (string.IsNullOrEmpty(this.txtSubject.Text.Trim()))
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.PleaseFillInASubjectForThisAppointment, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            if (string.IsNullOrEmpty(this.txtDetails.Text.Trim()))
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.PleaseFillInDetailsForThisAppointment, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            if (this.clbContacts.CheckedItems.Count == 0)
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.PleaseAssociateAContactWithThisAppointment, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            // The date check comes first so it gives the clearer message. For example, start 3
            // March 14:00 with end 2 March 16:00 fails here. End 3 March 14:00 passes this check
            // and fails the next one, because equal times would make a zero-length appointment.
            if (this.dtpEnd.Value.Date < this.dtpStart.Value.Date)
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.TheEndDateHasToBeAfterTheStartDate, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            if (this.dtpEnd.Value <= this.dtpStart.Value)
            {
                MessageBox.Show(ResourceSchedulingResource.Strings.TheEndTimeHasToBeAfterTheStartTime, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            // With no resource group the constraint check is skipped and the entries alone decide.
            // CheckConstraints fills strConstraintMessage through ref, and any result other than
            // Warning or Failed passes.
            if (this.m_oGroup != null)
            {
                // As for a new blank appointment in the schedule: 0 for both skill and crew.
                string strConstraintMessage = "";
                ConstraintCheck oResult = this.m_oGroup.CheckConstraints(this.dtpStart.Value, this.dtpEnd.Value, 0, 0, this.m_CanBackDateAppointment, this.m_bAllowApptToExceedMaxTime, ref strConstraintMessage);
                if (oResult == ConstraintCheck.Warning)
                {
                    // Yes returns true and OK goes on despite the warning. No leaves the dialog
                    // open with nothing copied into the appointment.
                    return MessageBox.Show(strConstraintMessage + ResourceSchedulingResource.Strings.ContinueAnyway, ResourceSchedulingResource.Strings.AppointmentWarning, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes;
                }
                if (oResult == ConstraintCheck.Failed)
                {
                    MessageBox.Show(strConstraintMessage, ResourceSchedulingResource.Strings.Appointment, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Validation comes first, so a failed check leaves m_oAppointment untouched. btnOK carries
        /// no DialogResult of its own, so the form closes only through the last two lines.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (!this.ValidateForm())
                return;

            if (this.m_oAppointment == null)
            {
                // Status, creation time and creator are set only on this path, so an edited
                // existing appointment keeps its original values. m_oUser must not be null here.
                this.m_oAppointment = new AppointmentObject();
                this.m_oAppointment.Status = AppointmentStatus.Scheduled;
                this.m_oAppointment.CreationDate = DateTime.Now;
                this.m_oAppointment.CreatedByUserID = this.m_oUser.UserID;
            }
            this.m_oAppointment.Subject = this.txtSubject.Text.Trim();
            this.m_oAppointment.Details = this.txtDetails.Text.Trim();
            this.m_oAppointment.StartTime = this.dtpStart.Value;
            this.m_oAppointment.EndTime = this.dtpEnd.Value;
            // Clearing first makes the ticked items the complete list, so unticking a contact
            // removes it from the appointment.
            this.m_oAppointment.Contacts.Clear();
            foreach (ContactObject oContact in this.clbContacts.CheckedItems)
            {
                this.m_oAppointment.Contacts.Add(oContact);
            }
            // Completion is stamped only on the change into Completed, so saving an already
            // completed appointment keeps its first completer and completion date.
            if (this.chkCompleted.Checked && this.m_oAppointment.Status != AppointmentStatus.Completed)
            {
                this.m_oAppointment.Status = AppointmentStatus.Completed;
                this.m_oAppointment.CompletedByUserID = this.m_oUser.UserID;
                this.m_oAppointment.CompletionDate = DateTime.Now;
            }
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Reachable only for an existing appointment, since Initialize disables the button
        /// otherwise. If the cancellation dialog closes with anything but OK, this form stays open.
        /// </summary>
        private void btnCancelAppointment_Click(object sender, EventArgs e)
        {
            using (AppointmentCancellationForm oForm = new AppointmentCancellationForm())
            {
                oForm.Initialize(this.m_oAppointment, this.m_oUser, this.m_oDataAccess);
                // The cancellation is saved there; OK here lets the schedule show it.
                if (oForm.ShowDialog(this) == DialogResult.OK)
                {
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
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

        /// <summary>
        /// btnCancel carries DialogResult.Cancel and is the CancelButton, so clicking it or
        /// pressing Escape closes with Cancel and never touches the appointment. btnOK carries no
        /// result, which lets btnOK_Click keep the dialog open after a failed check. clbContacts
        /// shows each ContactObject by its Name and ticks on a single click.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblSubject = new Label();
            this.txtSubject = new TextBox();
            this.lblStart = new Label();
            this.dtpStart = new DateTimePicker();
            this.lblEnd = new Label();
            this.dtpEnd = new DateTimePicker();
            this.lblContacts = new Label();
            this.clbContacts = new CheckedListBox();
            this.lblDetails = new Label();
            this.txtDetails = new TextBox();
            this.chkCompleted = new CheckBox();
            this.btnCancelAppointment = new Button();
            this.btnOK = new Button();
            this.btnCancel = new Button();
            this.SuspendLayout();
            // 
            // lblSubject
            // 
            this.lblSubject.AutoSize = true;
            this.lblSubject.Location = new Point(12, 15);
            this.lblSubject.Name = "lblSubject";
            this.lblSubject.Text = "Subject:";
            // 
            // txtSubject
            // 
            this.txtSubject.Location = new Point(80, 12);
            this.txtSubject.Name = "txtSubject";
            this.txtSubject.Size = new Size(392, 20);
            this.txtSubject.TabIndex = 0;
            // 
            // lblStart
            // 
            this.lblStart.AutoSize = true;
            this.lblStart.Location = new Point(12, 45);
            this.lblStart.Name = "lblStart";
            this.lblStart.Text = "Start:";
            // 
            // dtpStart
            // 
            this.dtpStart.CustomFormat = "g";
            this.dtpStart.Format = DateTimePickerFormat.Custom;
            this.dtpStart.Location = new Point(80, 42);
            this.dtpStart.Name = "dtpStart";
            this.dtpStart.Size = new Size(150, 20);
            this.dtpStart.TabIndex = 1;
            // 
            // lblEnd
            // 
            this.lblEnd.AutoSize = true;
            this.lblEnd.Location = new Point(250, 45);
            this.lblEnd.Name = "lblEnd";
            this.lblEnd.Text = "End:";
            // 
            // dtpEnd
            // 
            this.dtpEnd.CustomFormat = "g";
            this.dtpEnd.Format = DateTimePickerFormat.Custom;
            this.dtpEnd.Location = new Point(322, 42);
            this.dtpEnd.Name = "dtpEnd";
            this.dtpEnd.Size = new Size(150, 20);
            this.dtpEnd.TabIndex = 2;
            // 
            // lblContacts
            // 
            this.lblContacts.AutoSize = true;
            this.lblContacts.Location = new Point(12, 75);
            this.lblContacts.Name = "lblContacts";
            this.lblContacts.Text = "Contacts:";
            // 
            // clbContacts
            // 
            this.clbContacts.CheckOnClick = true;
            this.clbContacts.DisplayMember = "Name";
            this.clbContacts.Location = new Point(80, 72);
            this.clbContacts.Name = "clbContacts";
            this.clbContacts.Size = new Size(392, 94);
            this.clbContacts.TabIndex = 3;
            // 
            // lblDetails
            // 
            this.lblDetails.AutoSize = true;
            this.lblDetails.Location = new Point(12, 179);
            this.lblDetails.Name = "lblDetails";
            this.lblDetails.Text = "Details:";
            // 
            // txtDetails
            // 
            this.txtDetails.Location = new Point(80, 176);
            this.txtDetails.Multiline = true;
            this.txtDetails.Name = "txtDetails";
            this.txtDetails.ScrollBars = ScrollBars.Vertical;
            this.txtDetails.Size = new Size(392, 110);
            this.txtDetails.TabIndex = 4;
            // 
            // chkCompleted
            // 
            this.chkCompleted.AutoSize = true;
            this.chkCompleted.Location = new Point(80, 296);
            this.chkCompleted.Name = "chkCompleted";
            this.chkCompleted.TabIndex = 5;
            this.chkCompleted.Text = "Completed";
            // 
            // btnCancelAppointment
            // 
            this.btnCancelAppointment.Location = new Point(12, 326);
            this.btnCancelAppointment.Name = "btnCancelAppointment";
            this.btnCancelAppointment.Size = new Size(130, 23);
            this.btnCancelAppointment.TabIndex = 6;
            this.btnCancelAppointment.Text = "Cancel Appointment...";
            this.btnCancelAppointment.Click += new EventHandler(this.btnCancelAppointment_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new Point(316, 326);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new Size(75, 23);
            this.btnOK.TabIndex = 7;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnCancel.Location = new Point(397, 326);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new Size(75, 23);
            this.btnCancel.TabIndex = 8;
            this.btnCancel.Text = "Cancel";
            // 
            // AppointmentForm
            // 
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(484, 361);
            this.Controls.Add(this.lblSubject);
            this.Controls.Add(this.txtSubject);
            this.Controls.Add(this.lblStart);
            this.Controls.Add(this.dtpStart);
            this.Controls.Add(this.lblEnd);
            this.Controls.Add(this.dtpEnd);
            this.Controls.Add(this.lblContacts);
            this.Controls.Add(this.clbContacts);
            this.Controls.Add(this.lblDetails);
            this.Controls.Add(this.txtDetails);
            this.Controls.Add(this.chkCompleted);
            this.Controls.Add(this.btnCancelAppointment);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AppointmentForm";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Appointment";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
