/*
 * Dialog that tells the user which vendor processes still have background work running at exit and
 * lets them refresh the list or continue. VendorsStillProcessing scans the process list, rewrites
 * the label and buttons to match, and reports whether anything is still busy. The caller can use
 * that result, and Refresh reruns the same check while the dialog stays open.
 */
namespace WeltaRia
{
    using System;
    using System.Windows.Forms;

    /// <summary>
    /// Form listing the vendors whose quotes are still being saved.
    /// </summary>
    public class StopVendors : Form
    {
        private HelpProvider hpHelpProvider;

        #region - Constant Values -

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        #endregion

        #region - Private Variables -

        private DealerVendorProcessList m_lVendors;

        #endregion

        #region - WinForms Designer Components -
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Button btnRefresh;
        private System.Windows.Forms.Label lblMessage;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel pnlMessage;
        #endregion

        private readonly string VENDORS_RUNNING = "The following vendors currently have quotes that have not finished saving: ";
        private readonly string USER_OPTION = "You may wait for all saves to finish or continue exiting and cancel any remaining saves.";
        private readonly string PROCESSING_FINISHED = "All vendor quotes have been saved.";

        /// <summary>Public Constructor</summary>
        public StopVendors(DealerVendorProcessList Vendors)
        {
            // A null list is replaced with an empty one, so the scan below reports that nothing is
            // still processing.
            m_lVendors = Vendors ?? new DealerVendorProcessList();
            InitializeComponent();
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;

            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        #region - Public Methods -
        /// <summary>
        /// Only vendors that are both running and report background work are named. The names are
        /// joined with ", ", so two busy vendors, A and B, give "A, B". Returns true when at least
        /// one vendor was named.
        /// </summary>
        public bool VendorsStillProcessing()
        {
            string vendorsToStop = string.Empty;

            foreach (DealerVendorProcess vendor in m_lVendors)
            {
                if (vendor.IsRunning && vendor.HasBackgroundProcesses)
                {
                    vendorsToStop += string.IsNullOrEmpty(vendorsToStop) ? vendor.Name : ", " + vendor.Name;
                }
            }

            if (!string.IsNullOrEmpty(vendorsToStop))
            {
                lblMessage.Text = VENDORS_RUNNING + vendorsToStop + Environment.NewLine + Environment.NewLine + USER_OPTION;
                // Refresh is shown only while something is still saving, and OK becomes "Continue"
                // so that closing reads as leaving the remaining saves behind.
                btnRefresh.Visible = true;
                btnOk.Text = "Continue";
            }
            else
            {
                lblMessage.Text = PROCESSING_FINISHED;
                btnRefresh.Visible = false;
                btnOk.Text = "OK";
            }

            return !string.IsNullOrEmpty(vendorsToStop);
        }
        #endregion

        #region - Events -

        /// <summary>
        /// Refresh has no DialogResult, so clicking it only updates the message and leaves the
        /// dialog open.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            VendorsStillProcessing();
        }
        #endregion

        #region - Windows Form Designer generated code -
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StopVendors));
            btnOk = new Button();
            btnRefresh = new Button();
            lblMessage = new Label();
            pnlButtons = new Panel();
            pnlMessage = new Panel();
            pnlButtons.SuspendLayout();
            pnlMessage.SuspendLayout();
            SuspendLayout();
            // 
            // btnOk
            // 
            resources.ApplyResources(btnOk, "btnOk");
            btnOk.DialogResult = DialogResult.OK;
            btnOk.Name = "btnOk";
            btnOk.UseVisualStyleBackColor = true;
            // 
            // btnRefresh
            // 
            resources.ApplyResources(btnRefresh, "btnRefresh");
            btnRefresh.Name = "btnRefresh";
            btnRefresh.UseVisualStyleBackColor = true;
            btnRefresh.Click += new EventHandler(btnRefresh_Click);
            // 
            // lblMessage
            // 
            resources.ApplyResources(lblMessage, "lblMessage");
            lblMessage.Name = "lblMessage";
            // 
            // pnlButtons
            // 
            pnlButtons.Controls.Add(btnOk);
            pnlButtons.Controls.Add(btnRefresh);
            resources.ApplyResources(pnlButtons, "pnlButtons");
            pnlButtons.Name = "pnlButtons";
            // 
            // pnlMessage
            // 
            pnlMessage.Controls.Add(lblMessage);
            resources.ApplyResources(pnlMessage, "pnlMessage");
            pnlMessage.Name = "pnlMessage";
            // 
            // StopVendors
            // 
            AcceptButton = btnOk;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(pnlMessage);
            Controls.Add(pnlButtons);
            FormBorderStyle = FormBorderStyle.SizableToolWindow;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "StopVendors";
            TopMost = true;
            pnlButtons.ResumeLayout(false);
            pnlMessage.ResumeLayout(false);
            ResumeLayout(false);
        }
        #endregion
    }
}
