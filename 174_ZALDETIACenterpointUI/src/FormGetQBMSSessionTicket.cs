/*
 * Collects a session ticket typed in by the user. When the dialog is first shown, it opens a modal
 * web browser at the session-ticket address chosen by BetaMode. After that browser closes, the
 * user pastes the ticket into the text box. Accept stays disabled until the box holds text, and it
 * closes the dialog with OK; the caller then reads SessionTicket.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.QuickBooksMerchantServicesIntegration;

namespace ZALDETIA.CenterpointUI
{
    public class FormGetQBMSSessionTicket : Form
    {
        HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        #region Properties

        private bool BetaMode { get; set; }

        #endregion Properties

        #region Constructors

        /// <summary>
        /// BetaMode is stored for the Shown handler, which picks the browser address from it.
        /// Accept starts disabled because the text box is empty.
        /// </summary>
        public FormGetQBMSSessionTicket(bool BetaMode)
            : base()
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            // The caption help button can appear because MaximizeBox and MinimizeBox are false in
            // InitializeComponent; that button or F1 opens HELP_FILE_TOPIC inside HELP_FILE_NAME.
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            this.BetaMode = BetaMode;
            btnAccept.Enabled = false;
        }

        #endregion Constructors

        #region Public Methods

        /// <summary>
        /// Returns the raw box text without any checks. It is meaningful only after the dialog
        /// returned OK, since Accept cannot be pressed while the box is empty.
        /// </summary>
        public string SessionTicket
        {
            get
            {
                return txtSessionTicket.Text;
            }
        }

        #endregion Public Methods

        #region Events
        private void FormGetQBMSSessionTicket_Shown(object sender, EventArgs e)
        {
            btnAccept.Enabled = false;
            // new Uri throws UriFormatException if the returned address is not a valid absolute
            // URI.
            string url = Constants.GetSessionTicketURL(BetaMode);

            Form webBrowserForm = new ZALDETIA.CommonLibrary.FormFENMEROWebBrowser(this.Icon, new Uri(url), new List<String>(), false);
            webBrowserForm.TopMost = false;
            // ShowDialog blocks here until the browser window closes, so the ticket box only takes
            // input after the user leaves the browser.
            webBrowserForm.ShowDialog();
        }

        private void txtSessionTicket_TextChanged(object sender, EventArgs e)
        {
            // Only null or empty disables Accept, so a box holding just spaces still enables it.
            if (string.IsNullOrEmpty(txtSessionTicket.Text))
                btnAccept.Enabled = false;
            else
                btnAccept.Enabled = true;
        }
        #endregion Events

        #region InitializeComponents()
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormGetQBMSSessionTicket));
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.txtSessionTicket = new System.Windows.Forms.TextBox();
            this.lblSessionTicket = new System.Windows.Forms.Label();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.splitPnlMain.Panel1.SuspendLayout();
            this.splitPnlMain.Panel2.SuspendLayout();
            this.splitPnlMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitPnlMain
            // 
            resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
            this.splitPnlMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPnlMain.Name = "splitPnlMain";
            // 
            // splitPnlMain.Panel1
            // 
            this.splitPnlMain.Panel1.Controls.Add(this.txtSessionTicket);
            this.splitPnlMain.Panel1.Controls.Add(this.lblSessionTicket);
            // 
            // splitPnlMain.Panel2
            // 
            this.splitPnlMain.Panel2.Controls.Add(this.btnAccept);
            this.splitPnlMain.Panel2.Controls.Add(this.btnCancel);
            // 
            // txtSessionTicket
            // 
            resources.ApplyResources(this.txtSessionTicket, "txtSessionTicket");
            this.txtSessionTicket.Name = "txtSessionTicket";
            this.txtSessionTicket.TextChanged += new System.EventHandler(this.txtSessionTicket_TextChanged);
            // 
            // lblSessionTicket
            // 
            resources.ApplyResources(this.lblSessionTicket, "lblSessionTicket");
            this.lblSessionTicket.Name = "lblSessionTicket";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // FormGetQBMSSessionTicket
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitPnlMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormGetQBMSSessionTicket";
            this.Shown += new System.EventHandler(this.FormGetQBMSSessionTicket_Shown);
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel1.PerformLayout();
            this.splitPnlMain.Panel2.ResumeLayout(false);
            this.splitPnlMain.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.SplitContainer splitPnlMain;
        private System.Windows.Forms.TextBox txtSessionTicket;
        private System.Windows.Forms.Label lblSessionTicket;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        #endregion
    }
}
