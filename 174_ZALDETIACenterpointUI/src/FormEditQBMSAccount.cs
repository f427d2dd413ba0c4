/*
 * Dialog for editing a QBMSAccount's name and connection ticket. The constructor copies the
 * account's integration group, name and ticket into text boxes, and the group box is read-only.
 * Accept writes only name and ticket back into the same object the caller passed, so the caller
 * sees the change without a result property. Cancel closes through its designer-set DialogResult
 * and leaves the account untouched. Register opens a modal browser on a connection-ticket URL
 * chosen by BetaMode, and nothing from that browser is copied back into the form.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI;
using ZALDETIA.QuickBooksMerchantServicesIntegration;

namespace ZALDETIA.CenterpointUI
{
    public class FormEditQBMSAccount : Form
    {
        #region FormEditQBMSAccount Private constants
        /*  Help File*/
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// Help file and topic that hpHelpProvider opens from the Help button or F1.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        #endregion

        #region Private properties
        /// <summary>
        /// Caller-owned account object; it is edited in place rather than copied.
        /// </summary>
        QBMSAccount m_oAccount;
        /// <summary>
        /// Picks which URL Register opens, via Constants.GetConnectionTicketURL.
        /// </summary>
        bool BetaMode { get; set; }
        #endregion

        #region Designer fields
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.SplitContainer splitPnlMain;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.TextBox txtConnectionTicket;
        private System.Windows.Forms.Label lblConnectionTicket;
        private System.Windows.Forms.Label lblAccountName;
        private System.Windows.Forms.TextBox txtAccountName;
        private System.Windows.Forms.Label lblIntegrationGroup;
        private System.Windows.Forms.TextBox txtIntegrationGroup;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnRegister;
        #endregion

        #region Constructors
        public FormEditQBMSAccount(QBMSAccount account, bool BetaMode)
        {
            InitializeComponent();

            #region HelpProvider
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;

            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            #endregion

            m_oAccount = account;
            this.BetaMode = BetaMode;

            // The account must be non-null here; its values prefill the fields, and the
            // integration group is shown but never written back.
            this.txtIntegrationGroup.Text = m_oAccount.IntegrationGroup;
            this.txtAccountName.Text = m_oAccount.AccountName;
            this.txtConnectionTicket.Text = m_oAccount.ConnectionTicket;
        }
        #endregion

        #region Event handlers
        private void btnAccept_Click(object sender, EventArgs e)
        {
            // Setting DialogResult on a modal form closes it after this handler returns; the
            // writes below still run first.
            this.DialogResult = DialogResult.OK;

            m_oAccount.AccountName = this.txtAccountName.Text;
            m_oAccount.ConnectionTicket = this.txtConnectionTicket.Text;
        }

        private void btnRegister_Click(object sender, EventArgs e)
        {
            var browserURI = Constants.GetConnectionTicketURL(this.BetaMode);
            // The empty list and false are passed straight to the browser form; it is shown
            // modally and its result is ignored.
            Form oForm = new FormFENMEROWebBrowser(this.Icon, new Uri(browserURI), new List<string>(), false);
            oForm.TopMost = false;
            oForm.ShowDialog();
        }
        #endregion

        #region Private methods
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Forms Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditQBMSAccount));
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.btnRegister = new System.Windows.Forms.Button();
            this.txtConnectionTicket = new System.Windows.Forms.TextBox();
            this.lblConnectionTicket = new System.Windows.Forms.Label();
            this.lblAccountName = new System.Windows.Forms.Label();
            this.txtAccountName = new System.Windows.Forms.TextBox();
            this.lblIntegrationGroup = new System.Windows.Forms.Label();
            this.txtIntegrationGroup = new System.Windows.Forms.TextBox();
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
            this.splitPnlMain.Panel1.Controls.Add(this.btnRegister);
            this.splitPnlMain.Panel1.Controls.Add(this.txtConnectionTicket);
            this.splitPnlMain.Panel1.Controls.Add(this.lblConnectionTicket);
            this.splitPnlMain.Panel1.Controls.Add(this.lblAccountName);
            this.splitPnlMain.Panel1.Controls.Add(this.txtAccountName);
            this.splitPnlMain.Panel1.Controls.Add(this.lblIntegrationGroup);
            this.splitPnlMain.Panel1.Controls.Add(this.txtIntegrationGroup);
            // 
            // splitPnlMain.Panel2
            // 
            this.splitPnlMain.Panel2.Controls.Add(this.btnAccept);
            this.splitPnlMain.Panel2.Controls.Add(this.btnCancel);
            // 
            // btnRegister
            // 
            resources.ApplyResources(this.btnRegister, "btnRegister");
            this.btnRegister.Name = "btnRegister";
            this.btnRegister.UseVisualStyleBackColor = true;
            this.btnRegister.Click += new System.EventHandler(this.btnRegister_Click);
            // 
            // txtConnectionTicket
            // 
            resources.ApplyResources(this.txtConnectionTicket, "txtConnectionTicket");
            this.txtConnectionTicket.Name = "txtConnectionTicket";
            // 
            // lblConnectionTicket
            // 
            resources.ApplyResources(this.lblConnectionTicket, "lblConnectionTicket");
            this.lblConnectionTicket.Name = "lblConnectionTicket";
            // 
            // lblAccountName
            // 
            resources.ApplyResources(this.lblAccountName, "lblAccountName");
            this.lblAccountName.Name = "lblAccountName";
            // 
            // txtAccountName
            // 
            resources.ApplyResources(this.txtAccountName, "txtAccountName");
            this.txtAccountName.Name = "txtAccountName";
            // 
            // lblIntegrationGroup
            // 
            resources.ApplyResources(this.lblIntegrationGroup, "lblIntegrationGroup");
            this.lblIntegrationGroup.Name = "lblIntegrationGroup";
            // 
            // txtIntegrationGroup
            // 
            resources.ApplyResources(this.txtIntegrationGroup, "txtIntegrationGroup");
            this.txtIntegrationGroup.Name = "txtIntegrationGroup";
            this.txtIntegrationGroup.ReadOnly = true;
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
            // FormEditQBMSAccount
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitPnlMain);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormEditQBMSAccount";
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel1.PerformLayout();
            this.splitPnlMain.Panel2.ResumeLayout(false);
            this.splitPnlMain.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
        #endregion
    }
}
