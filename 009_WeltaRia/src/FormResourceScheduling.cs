/*
 * Hosts a ResourceScheduleControl in a window with File and Setup menus, and each menu click hands
 * its work straight to the control. Callers construct the form and then call Initialize, which
 * loads the control, hooks its search-completed event and hides setup menus the user lacks rights
 * for. Closing is deferred while the control's background search is being cancelled, and the close
 * is retried when that search reports completion. The form also records whether it was last shown
 * maximized.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using WeltaRia.ProgrammingPoints;
using ResourceScheduling;
using System;
using System.Windows.Forms;

namespace WeltaRia
{
    public class FormResourceScheduling : System.Windows.Forms.Form
    {
        /// <summary>
        /// Created in the constructor after InitializeComponent rather than by the designer, so it
        /// is not part of the components container.
        /// </summary>
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// Resolved by the help provider as the help file that the Help button and F1 open.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Set when a close was refused because a background search was still being cancelled, and
        /// read by the search-completed handler to retry the close.
        /// </summary>
        private bool m_CancelFormClose =false;
        System.ComponentModel.IContainer components;
        private MenuStrip menuMain;
        private ToolStripMenuItem mnuFile;
        private ToolStripMenuItem mnuSetup;
        private ToolStripMenuItem mnuPrintPreview;
        private ToolStripMenuItem mnuPrint;
        private ToolStripMenuItem mnuPreviewReport;
        private ToolStripMenuItem mnuResourceGroups;
        private ToolStripMenuItem mnuSchedulableUsers;
        private ToolStripMenuItem mnuCancellationReasons;
        private ResourceScheduleControl ctrlResourceSchedule;

        #region Constructor
        /// <summary>
        /// Wires the form itself to a fixed topic in the help file, shown as a topic page.
        /// </summary>
        public FormResourceScheduling()
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }
        #endregion

        /// <summary>
        /// Must be called after construction and before the form is used: the control is
        /// initialized and then loaded in that order, and only then is the completion event hooked.
        /// The Setup drop-down holds all three setup items, so hiding mnuSetup hides them together;
        /// cancellation reasons also has its own right to check.
        /// </summary>
        public void Initialize(ResourceSchedulingConfiguration config, ApplicationTypes applicationType
            ,clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            ctrlResourceSchedule.Initialize(config, applicationType, appObject, programmingPoints);
            ctrlResourceSchedule.InitialLoad();

            ctrlResourceSchedule.SearchBackgroundWorkerCompleted += new ResourceScheduleControl.OnSearchBackgroundWorkerCompleted(ctrlResourceSchedule_SearchBackgroundWorkerCompleted);

            mnuSetup.Visible = ctrlResourceSchedule.CheckUserSecurity("SetupResourceGroups");
            mnuCancellationReasons.Visible = ctrlResourceSchedule.CheckUserSecurity("SetupAppointmentCancellationReasons");
        }

        #region Window was maximized
        /// <summary>
        /// Keeps the last non-minimized state: minimizing matches neither branch below, so a form
        /// minimized from maximized still reads true.
        /// </summary>
        public bool WasMaximized { get; private set; }

        private void FormResourceScheduling_Resize(object sender, EventArgs e)
        {
            if (this.WindowState == FormWindowState.Maximized)
            {
                WasMaximized = true;
            }
            else if (this.WindowState == FormWindowState.Normal)
            {
                WasMaximized = false;
            }
        }
        #endregion

        #region Printing
        private void mnuPrint_Click(object sender, EventArgs e)
        {
            ctrlResourceSchedule.PrintCalendar();
        }

        private void mnuPrintPreview_Click(object sender, EventArgs e)
        {
            ctrlResourceSchedule.PrintPreview();
        }

        private void mnuPreviewReport_Click(object sender, EventArgs e)
        {
            ctrlResourceSchedule.PreviewReport();
        }
        #endregion

        #region Setup Menu Items
        private void mnuResourceGroups_Click(object sender, EventArgs e)
        {
            ctrlResourceSchedule.EditResourceGroups();
        }

        private void mnuSchedulableUsers_Click(object sender, EventArgs e)
        {
            ctrlResourceSchedule.EditUsersSchedulability();
        }

        private void mnuCancellationReasons_Click(object sender, EventArgs e)
        {
            ctrlResourceSchedule.EditCancellationReasons();
        }
        #endregion

        #region private void FormResourceScheduling_FormClosing(object sender, FormClosingEventArgs e)
        /// <summary>
        /// If CancelSearchBackgroundWorker returns true, this close is refused and marked pending.
        /// Any later Close runs through this handler again, so it only completes once that call
        /// returns false.
        /// </summary>
        private void FormResourceScheduling_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (ctrlResourceSchedule.CancelSearchBackgroundWorker())
            {
                m_CancelFormClose = true;
                e.Cancel = true;
            }
        }
        #endregion

        #region ResourceScheduleControl
        /// <summary>
        /// Runs when the control's background search finishes; if a close was refused while the
        /// search was cancelling, it is tried again here.
        /// </summary>
        void ctrlResourceSchedule_SearchBackgroundWorkerCompleted()
        {
            if (m_CancelFormClose)
            {
                this.Close();
            }
        }
        #endregion

        /// <summary>
        /// Runs the normal scaling first, then passes the same factor to
        /// UIHelper.ScaleRemainingControls for this form.
        /// </summary>
        protected override void ScaleControl(System.Drawing.SizeF factor, System.Windows.Forms.BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);
            UIHelper.ScaleRemainingControls(this, factor);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormResourceScheduling));
            this.menuMain = new System.Windows.Forms.MenuStrip();
            this.mnuFile = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuPrint = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuPrintPreview = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuPreviewReport = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSetup = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuResourceGroups = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSchedulableUsers = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuCancellationReasons = new System.Windows.Forms.ToolStripMenuItem();
            this.ctrlResourceSchedule = new ResourceScheduling.ResourceScheduleControl();
            this.menuMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // menuMain
            // 
            this.menuMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuFile,
            this.mnuSetup});
            resources.ApplyResources(this.menuMain, "menuMain");
            this.menuMain.Name = "menuMain";
            // 
            // mnuFile
            // 
            this.mnuFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuPrint,
            this.mnuPrintPreview,
            this.mnuPreviewReport});
            this.mnuFile.Name = "mnuFile";
            resources.ApplyResources(this.mnuFile, "mnuFile");
            // 
            // mnuPrint
            // 
            this.mnuPrint.Name = "mnuPrint";
            resources.ApplyResources(this.mnuPrint, "mnuPrint");
            this.mnuPrint.Click += new System.EventHandler(this.mnuPrint_Click);
            // 
            // mnuPrintPreview
            // 
            this.mnuPrintPreview.Name = "mnuPrintPreview";
            resources.ApplyResources(this.mnuPrintPreview, "mnuPrintPreview");
            this.mnuPrintPreview.Click += new System.EventHandler(this.mnuPrintPreview_Click);
            // 
            // mnuPreviewReport
            // 
            this.mnuPreviewReport.Name = "mnuPreviewReport";
            resources.ApplyResources(this.mnuPreviewReport, "mnuPreviewReport");
            this.mnuPreviewReport.Click += new System.EventHandler(this.mnuPreviewReport_Click);
            // 
            // mnuSetup
            // 
            this.mnuSetup.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuResourceGroups,
            this.mnuSchedulableUsers,
            this.mnuCancellationReasons});
            this.mnuSetup.Name = "mnuSetup";
            resources.ApplyResources(this.mnuSetup, "mnuSetup");
            // 
            // mnuResourceGroups
            // 
            this.mnuResourceGroups.Name = "mnuResourceGroups";
            resources.ApplyResources(this.mnuResourceGroups, "mnuResourceGroups");
            this.mnuResourceGroups.Click += new System.EventHandler(this.mnuResourceGroups_Click);
            // 
            // mnuSchedulableUsers
            // 
            this.mnuSchedulableUsers.Name = "mnuSchedulableUsers";
            resources.ApplyResources(this.mnuSchedulableUsers, "mnuSchedulableUsers");
            this.mnuSchedulableUsers.Click += new System.EventHandler(this.mnuSchedulableUsers_Click);
            // 
            // mnuCancellationReasons
            // 
            this.mnuCancellationReasons.Name = "mnuCancellationReasons";
            resources.ApplyResources(this.mnuCancellationReasons, "mnuCancellationReasons");
            this.mnuCancellationReasons.Click += new System.EventHandler(this.mnuCancellationReasons_Click);
            // 
            // ctrlResourceSchedule
            // 
            resources.ApplyResources(this.ctrlResourceSchedule, "ctrlResourceSchedule");
            this.ctrlResourceSchedule.Name = "ctrlResourceSchedule";
            // 
            // FormResourceScheduling
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ctrlResourceSchedule);
            this.Controls.Add(this.menuMain);
            this.MainMenuStrip = this.menuMain;
            this.Name = "FormResourceScheduling";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormResourceScheduling_FormClosing);
            this.Resize += new System.EventHandler(this.FormResourceScheduling_Resize);
            this.menuMain.ResumeLayout(false);
            this.menuMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
