/*
 * A modal dialog that edits one workflow task in place. A constructor fills the type list and the
 * fields from the task. Changing the type shows one bottom-docked detail panel and resizes the
 * form to fit it. Accepting copies the fields back into the same task object, marks it altered and
 * sets DialogResult.OK. Callers read the result through the Task property after the dialog closes.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Drawing;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;

namespace ZALDETIA.WorkflowProject
{
    public class FormEditTask : System.Windows.Forms.Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;

        /// <summary>
        /// Pressing F1 or the caption help button opens this topic inside this compiled help file.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        #region members
        /// <summary>
        /// The task being edited; accept writes into this instance, and cancel writes nothing.
        /// </summary>
        private Task m_oTask;
        private bool m_bReadOnly = false;
        /// <summary>
        /// Set for a custom process; it limits the type list to Custom and leaves the detail panel
        /// out of the height calculation.
        /// </summary>
        private bool m_bCustom = false;

        // Height of basic info panel
        private const int BASIC_INFO_HEIGHT = 190;
        #endregion members

        #region controls
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.ComboBox cmbxType;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Label lblType;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel pnlMessage;
        private System.Windows.Forms.GroupBox gbxDescription;
        private System.Windows.Forms.TextBox txtDescription;
        private System.Windows.Forms.Panel pnlQuoteStatus;
        private System.Windows.Forms.ComboBox cmbxQuoteStatus;
        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.Panel pnlLineItemProcess;
        private System.Windows.Forms.CheckBox chbxEmailGroup;
        private System.Windows.Forms.Panel pnlMain;
        private System.Windows.Forms.Panel pnlAppointment;
        private System.Windows.Forms.CheckBox chbxJustForThisQuote;
        private System.Windows.Forms.GroupBox gbxMessage;
        private System.Windows.Forms.TextBox txtMessage;
        private System.Windows.Forms.Panel pnlBasicInfo;
        private TextBox txtApptSubject;
        private ComboBox cmbApptType;
        private Label lblApptSubject;
        private Label lblApptType;
        private GroupBox gbxEmailTask;
        private ComboBox cboEmailStatus;
        private Label lblEmailStatus;
        #endregion

        #region constructors

        /// <summary>
        /// A blank, editable, non-ad-hoc task; the chained constructor runs first, so this title
        /// replaces the designer title.
        /// </summary>
        public FormEditTask()
            : this(new Task(),
                   false,
                   false)
        {
            this.Text = WorkflowProjectResource.Strings.NewTask;
        }

        public FormEditTask(bool isAdHoc)
            : this(new Task(),
                   isAdHoc,
                   false)
        {
            this.Text = WorkflowProjectResource.Strings.NewTask;
        }

        /// <summary>
        /// The second argument reaches the main constructor as bCanCreateStartEng, which adds the
        /// start-engineering-folder type.
        /// </summary>
        public FormEditTask(bool bCustomProcess, bool bEnableCustomProcessWF)
            : this(new Task(), false, false, bCustomProcess, bEnableCustomProcessWF)
        { }

        public FormEditTask(Task task)
            : this(task,
            false,
            false)
        { }

        public FormEditTask(bool isAdHoc, bool bCustomProcess, bool bCanCreateStartEng)
            : this(new Task(), isAdHoc, false, bCustomProcess, bCanCreateStartEng)
        { }


        public FormEditTask(Task task, bool isAdHoc, bool readOnly)
            : this(task, isAdHoc, readOnly, false, false)
        { }

        /// <summary>
        /// Every other constructor chains here. The order matters because setting the selected type
        /// raises cmbxType_SelectedIndexChanged, which reads m_oTask.
        /// </summary>
        public FormEditTask(Task task, bool isAdHoc, bool readOnly, bool bCustomProcess, bool bCanCreateStartEng)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
          
            // A custom process overwrites whatever type the given task had, so Custom is the only
            // choice.
            m_bCustom = bCustomProcess;
            if (bCustomProcess)
            {
                cmbxType.Items.Add(TaskTypes.Custom);
                task.Type = TaskTypes.Custom;
            }
            else
            {
                // Only types added here can be chosen; a task whose type is missing shows no
                // selection.
                cmbxType.Items.Add(TaskTypes.Email);
                cmbxType.Items.Add(TaskTypes.ScheduleAppointment);
                cmbxType.Items.Add(TaskTypes.SQL);
                cmbxType.Items.Add(TaskTypes.Tasklist);
               

                if (bCanCreateStartEng)
                {
                    cmbxType.Items.Add(TaskTypes.CreateStartEngineeringFolder);
                }
            }

            // Assigned before the controls are filled, because the type selection below may run
            // the appointment branch of the handler, which reads m_oTask.AppointmentType.
            m_oTask = task;

            txtName.Text = task.Name;
            // Setting this raises SelectedIndexChanged, which shows the matching panel and sizes
            // the form. A type that is not in the list changes no index, so no panel is shown and
            // the form keeps its size.
            cmbxType.SelectedItem = task.Type;
            txtDescription.Text = task.Description;
            txtMessage.Text = task.Message;
            chbxEmailGroup.Checked = task.EmailGroup;

            // BeginUpdate stops the combo from repainting while the five status options are added.
            cboEmailStatus.BeginUpdate();
            cboEmailStatus.Items.Add(new QuoteTaskStatusOption(QuoteTaskStatuses.Added));
            cboEmailStatus.Items.Add(new QuoteTaskStatusOption(QuoteTaskStatuses.Checked));
            cboEmailStatus.Items.Add(new QuoteTaskStatusOption(QuoteTaskStatuses.Unchecked));
            cboEmailStatus.Items.Add(new QuoteTaskStatusOption(QuoteTaskStatuses.Created));
            cboEmailStatus.Items.Add(new QuoteTaskStatusOption(QuoteTaskStatuses.Deleted));
            cboEmailStatus.EndUpdate();

            // Picks the option whose status equals the task's stored status. If none matches,
            // nothing is selected, and accept then leaves EmailOnStatus unchanged.
            foreach (QuoteTaskStatusOption oOption in cboEmailStatus.Items)
            {
                if (oOption.TaskStatus == task.EmailOnStatus)
                {
                    cboEmailStatus.SelectedItem = oOption;
                    break;
                }
            }

            // An ad hoc task shows the checkbox, checked by default. Otherwise the checkbox is
            // hidden and the description box grows by its height to fill the gap.
            if (isAdHoc)
            {
                chbxJustForThisQuote.Visible = true;
                chbxJustForThisQuote.Checked = true;

            }
            else
            {
                chbxJustForThisQuote.Visible = false;
                gbxDescription.Height += chbxJustForThisQuote.Height;
            }

            // Read-only mode disables every panel except pnlLineItemProcess, so the email-group
            // settings stay editable.
            if (readOnly)
            {
                this.Text = WorkflowProjectResource.Strings.ViewTaskInfo;
                pnlBasicInfo.Enabled = false;
                pnlAppointment.Enabled = false;
                pnlQuoteStatus.Enabled = false;
                pnlMessage.Enabled = false;
                m_bReadOnly = true;
            }
        }
        #endregion constructors

        #region events

        /// <summary>
        /// Returning without setting DialogResult keeps the dialog open so the user can correct the
        /// input.
        /// </summary>
        private void btnAccept_Click(object sender, System.EventArgs e)
        {
            if (!m_bReadOnly)
            {
                if (txtName.Text.Length == 0)
                {
                    ZALDETIABox.Show(WorkflowProjectResource.Strings.PleaseEnterATaskName, WorkflowProjectResource.Strings.Warning);
                    return;
                }

                // Name and message are written before the message check, so a rejected accept has
                // already placed them in the task.
                m_oTask.Name = txtName.Text;
                // A type that is not offered in the list leaves nothing selected; the stored type is kept.
                TaskTypes eType = cmbxType.SelectedItem != null ? (TaskTypes)cmbxType.SelectedItem : m_oTask.Type;
                if (eType == TaskTypes.Email)
                {
                    m_oTask.Message = txtMessage.Text;
                    if (m_oTask.Message.Length == 0)
                    {
                        ZALDETIABox.Show(WorkflowProjectResource.Strings.PleaseEnterAMessage, WorkflowProjectResource.Strings.Warning);
                        return;
                    }
                }
                m_oTask.Type = eType;

                m_oTask.JustForOneQuote = chbxJustForThisQuote.Checked;
                m_oTask.Description = txtDescription.Text;

                // Stores the numeric value of the chosen appointment enum.
                if (cmbApptType.SelectedItem != null)
                    m_oTask.AppointmentType = Convert.ToInt32(cmbApptType.SelectedItem);
            }

            // Runs in read-only mode too. The status is taken only when group email is on and an
            // option is selected.
            m_oTask.EmailGroup = chbxEmailGroup.Checked;
            if (m_oTask.EmailGroup && cboEmailStatus.SelectedItem != null)
                m_oTask.EmailOnStatus = ((QuoteTaskStatusOption)cboEmailStatus.SelectedItem).TaskStatus;

            // Setting DialogResult on a modal form closes it, and ShowDialog returns OK.
            m_oTask.Altered = true;
            DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Hides each bottom-docked panel in pnlMain except pnlLineItemProcess, shows the one for
        /// the chosen type, and sets the form height. Example: with message panel 120, line item
        /// panel 80 and buttons 40, an Email task gives 190+120+80+40 = 430; a custom process omits
        /// the 120 and gives 310.
        /// </summary>
        private void cmbxType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            Panel selectedControl;
            TaskTypes taskType = (TaskTypes)cmbxType.SelectedItem;
            // turn off all the bottom docked panels
            foreach (Control oControl in pnlMain.Controls)
            {
                if (oControl.Dock == DockStyle.Bottom && oControl.Name != "pnlLineItemProcess")
                {
                    oControl.Visible = false;
                }
            }

            // depending on the type selected turn make one visible
            switch (taskType)
            {
                case TaskTypes.Email:
                    selectedControl = pnlMessage;
                    break;

                case TaskTypes.SetQuoteStatus:
                    selectedControl = pnlQuoteStatus;
                    break;

                case TaskTypes.ScheduleAppointment:
                    selectedControl = pnlAppointment;
                    lblApptSubject.Visible = false; // not used. set appointment type instead.
                    txtApptSubject.Visible = false;
                    // Rebinds all enum values on each selection, then selects the value stored in
                    // the task as an int.
                    cmbApptType.DataSource = Enum.GetValues(typeof(ResourceSchedulingClassLibrary.AppointmentType));
                    cmbApptType.SelectedItem = (ResourceSchedulingClassLibrary.AppointmentType)m_oTask.AppointmentType;
                    break;


                default:
                    // A fresh panel not added to the form, so making it visible shows nothing; its
                    // height still enters the non-custom height sum.
                    selectedControl = new Panel();
                    break;
            }

            selectedControl.Visible = true;

            if (m_bCustom)
            {
                this.Height = BASIC_INFO_HEIGHT + pnlLineItemProcess.Height + pnlButtons.Height;
            }
            else
            {
                this.Height = (BASIC_INFO_HEIGHT + selectedControl.Height + pnlLineItemProcess.Height + pnlButtons.Height);
            }
        }

        /// <summary>
        /// The status combo is enabled only while group email is checked.
        /// </summary>
        private void chbxEmailGroup_CheckedChanged(object sender, EventArgs e)
        {
            cboEmailStatus.Enabled = chbxEmailGroup.Checked;
        }
        #endregion events

        #region properties

        /// <summary>
        /// Returns the same instance passed in or created by the constructor, with any accepted
        /// edits.
        /// </summary>
        public Task Task
        {
            get { return m_oTask; }
        }
        #endregion properties

        #region infrastructure
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Components are disposed only on an explicit Dispose, not during finalization.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditTask));
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.cmbxType = new System.Windows.Forms.ComboBox();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblType = new System.Windows.Forms.Label();
            this.lblName = new System.Windows.Forms.Label();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.gbxDescription = new System.Windows.Forms.GroupBox();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.pnlMessage = new System.Windows.Forms.Panel();
            this.gbxMessage = new System.Windows.Forms.GroupBox();
            this.txtMessage = new System.Windows.Forms.TextBox();
            this.pnlLineItemProcess = new System.Windows.Forms.Panel();
            this.gbxEmailTask = new System.Windows.Forms.GroupBox();
            this.cboEmailStatus = new System.Windows.Forms.ComboBox();
            this.lblEmailStatus = new System.Windows.Forms.Label();
            this.chbxEmailGroup = new System.Windows.Forms.CheckBox();
            this.pnlQuoteStatus = new System.Windows.Forms.Panel();
            this.cmbxQuoteStatus = new System.Windows.Forms.ComboBox();
            this.lblStatus = new System.Windows.Forms.Label();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.pnlBasicInfo = new System.Windows.Forms.Panel();
            this.chbxJustForThisQuote = new System.Windows.Forms.CheckBox();
            this.pnlAppointment = new System.Windows.Forms.Panel();
            this.txtApptSubject = new System.Windows.Forms.TextBox();
            this.cmbApptType = new System.Windows.Forms.ComboBox();
            this.lblApptSubject = new System.Windows.Forms.Label();
            this.lblApptType = new System.Windows.Forms.Label();
            this.pnlButtons.SuspendLayout();
            this.gbxDescription.SuspendLayout();
            this.pnlMessage.SuspendLayout();
            this.gbxMessage.SuspendLayout();
            this.pnlLineItemProcess.SuspendLayout();
            this.gbxEmailTask.SuspendLayout();
            this.pnlQuoteStatus.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.pnlBasicInfo.SuspendLayout();
            this.pnlAppointment.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // cmbxType
            // 
            resources.ApplyResources(this.cmbxType, "cmbxType");
            this.cmbxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbxType.FormattingEnabled = true;
            this.cmbxType.Name = "cmbxType";
            this.cmbxType.SelectedIndexChanged += new System.EventHandler(this.cmbxType_SelectedIndexChanged);
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            // 
            // lblType
            // 
            resources.ApplyResources(this.lblType, "lblType");
            this.lblType.Name = "lblType";
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnCancel);
            this.pnlButtons.Controls.Add(this.btnAccept);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // gbxDescription
            // 
            resources.ApplyResources(this.gbxDescription, "gbxDescription");
            this.gbxDescription.Controls.Add(this.txtDescription);
            this.gbxDescription.Name = "gbxDescription";
            this.gbxDescription.TabStop = false;
            // 
            // txtDescription
            // 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.Name = "txtDescription";
            // 
            // pnlMessage
            // 
            this.pnlMessage.Controls.Add(this.gbxMessage);
            resources.ApplyResources(this.pnlMessage, "pnlMessage");
            this.pnlMessage.Name = "pnlMessage";
            // 
            // gbxMessage
            // 
            this.gbxMessage.Controls.Add(this.txtMessage);
            resources.ApplyResources(this.gbxMessage, "gbxMessage");
            this.gbxMessage.Name = "gbxMessage";
            this.gbxMessage.TabStop = false;
            // 
            // txtMessage
            // 
            resources.ApplyResources(this.txtMessage, "txtMessage");
            this.txtMessage.Name = "txtMessage";
            // 
            // pnlLineItemProcess
            // 
            this.pnlLineItemProcess.Controls.Add(this.gbxEmailTask);
            resources.ApplyResources(this.pnlLineItemProcess, "pnlLineItemProcess");
            this.pnlLineItemProcess.Name = "pnlLineItemProcess";
            // 
            // gbxEmailTask
            // 
            this.gbxEmailTask.Controls.Add(this.cboEmailStatus);
            this.gbxEmailTask.Controls.Add(this.lblEmailStatus);
            this.gbxEmailTask.Controls.Add(this.chbxEmailGroup);
            resources.ApplyResources(this.gbxEmailTask, "gbxEmailTask");
            this.gbxEmailTask.Name = "gbxEmailTask";
            this.gbxEmailTask.TabStop = false;
            // 
            // cboEmailStatus
            // 
            this.cboEmailStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboEmailStatus, "cboEmailStatus");
            this.cboEmailStatus.FormattingEnabled = true;
            this.cboEmailStatus.Name = "cboEmailStatus";
            // 
            // lblEmailStatus
            // 
            resources.ApplyResources(this.lblEmailStatus, "lblEmailStatus");
            this.lblEmailStatus.Name = "lblEmailStatus";
            // 
            // chbxEmailGroup
            // 
            resources.ApplyResources(this.chbxEmailGroup, "chbxEmailGroup");
            this.chbxEmailGroup.Name = "chbxEmailGroup";
            this.chbxEmailGroup.UseVisualStyleBackColor = true;
            this.chbxEmailGroup.CheckedChanged += new System.EventHandler(this.chbxEmailGroup_CheckedChanged);
            // 
            // pnlQuoteStatus
            // 
            this.pnlQuoteStatus.Controls.Add(this.cmbxQuoteStatus);
            this.pnlQuoteStatus.Controls.Add(this.lblStatus);
            resources.ApplyResources(this.pnlQuoteStatus, "pnlQuoteStatus");
            this.pnlQuoteStatus.Name = "pnlQuoteStatus";
            // 
            // cmbxQuoteStatus
            // 
            this.cmbxQuoteStatus.FormattingEnabled = true;
            resources.ApplyResources(this.cmbxQuoteStatus, "cmbxQuoteStatus");
            this.cmbxQuoteStatus.Name = "cmbxQuoteStatus";
            // 
            // lblStatus
            // 
            resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
            // 
            // pnlMain
            // 
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Controls.Add(this.pnlBasicInfo);
            this.pnlMain.Controls.Add(this.pnlAppointment);
            this.pnlMain.Controls.Add(this.pnlQuoteStatus);
            this.pnlMain.Controls.Add(this.pnlMessage);
            this.pnlMain.Controls.Add(this.pnlLineItemProcess);
            this.pnlMain.Name = "pnlMain";
            // 
            // pnlBasicInfo
            // 
            this.pnlBasicInfo.Controls.Add(this.chbxJustForThisQuote);
            this.pnlBasicInfo.Controls.Add(this.txtName);
            this.pnlBasicInfo.Controls.Add(this.gbxDescription);
            this.pnlBasicInfo.Controls.Add(this.cmbxType);
            this.pnlBasicInfo.Controls.Add(this.lblName);
            this.pnlBasicInfo.Controls.Add(this.lblType);
            resources.ApplyResources(this.pnlBasicInfo, "pnlBasicInfo");
            this.pnlBasicInfo.Name = "pnlBasicInfo";
            // 
            // chbxJustForThisQuote
            // 
            resources.ApplyResources(this.chbxJustForThisQuote, "chbxJustForThisQuote");
            this.chbxJustForThisQuote.Name = "chbxJustForThisQuote";
            this.chbxJustForThisQuote.UseVisualStyleBackColor = true;
            // 
            // pnlAppointment
            // 
            this.pnlAppointment.Controls.Add(this.txtApptSubject);
            this.pnlAppointment.Controls.Add(this.cmbApptType);
            this.pnlAppointment.Controls.Add(this.lblApptSubject);
            this.pnlAppointment.Controls.Add(this.lblApptType);
            resources.ApplyResources(this.pnlAppointment, "pnlAppointment");
            this.pnlAppointment.Name = "pnlAppointment";
            // 
            // txtApptSubject
            // 
            resources.ApplyResources(this.txtApptSubject, "txtApptSubject");
            this.txtApptSubject.Name = "txtApptSubject";
            // 
            // cmbApptType
            // 
            resources.ApplyResources(this.cmbApptType, "cmbApptType");
            this.cmbApptType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbApptType.FormattingEnabled = true;
            this.cmbApptType.Name = "cmbApptType";
            // 
            // lblApptSubject
            // 
            resources.ApplyResources(this.lblApptSubject, "lblApptSubject");
            this.lblApptSubject.Name = "lblApptSubject";
            // 
            // lblApptType
            // 
            resources.ApplyResources(this.lblApptType, "lblApptType");
            this.lblApptType.Name = "lblApptType";
            // 
            // FormEditTask
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlButtons);
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormEditTask";
            this.pnlButtons.ResumeLayout(false);
            this.gbxDescription.ResumeLayout(false);
            this.gbxDescription.PerformLayout();
            this.pnlMessage.ResumeLayout(false);
            this.gbxMessage.ResumeLayout(false);
            this.gbxMessage.PerformLayout();
            this.pnlLineItemProcess.ResumeLayout(false);
            this.gbxEmailTask.ResumeLayout(false);
            this.gbxEmailTask.PerformLayout();
            this.pnlQuoteStatus.ResumeLayout(false);
            this.pnlQuoteStatus.PerformLayout();
            this.pnlMain.ResumeLayout(false);
            this.pnlBasicInfo.ResumeLayout(false);
            this.pnlBasicInfo.PerformLayout();
            this.pnlAppointment.ResumeLayout(false);
            this.pnlAppointment.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion Windows Form Designer generated code

        #endregion infrastructure

    }
}
