namespace ZALDETIA.QuickBooksMerchantServicesIntegration
{
    partial class FormVoiceAuthorization
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormVoiceAuthorization));
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.lblInstructions = new System.Windows.Forms.Label();
            this.txtAuthCode = new System.Windows.Forms.TextBox();
            this.lblAuthCode = new System.Windows.Forms.Label();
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
            this.splitPnlMain.Panel1.Controls.Add(this.lblInstructions);
            this.splitPnlMain.Panel1.Controls.Add(this.txtAuthCode);
            this.splitPnlMain.Panel1.Controls.Add(this.lblAuthCode);
            // 
            // splitPnlMain.Panel2
            // 
            this.splitPnlMain.Panel2.Controls.Add(this.btnAccept);
            this.splitPnlMain.Panel2.Controls.Add(this.btnCancel);
            // 
            // lblInstructions
            // 
            resources.ApplyResources(this.lblInstructions, "lblInstructions");
            this.lblInstructions.Name = "lblInstructions";
            // 
            // txtAuthCode
            // 
            resources.ApplyResources(this.txtAuthCode, "txtAuthCode");
            this.txtAuthCode.Name = "txtAuthCode";
            this.txtAuthCode.TextChanged += new System.EventHandler(this.txtAuthCode_TextChanged);
            // 
            // lblAuthCode
            // 
            resources.ApplyResources(this.lblAuthCode, "lblAuthCode");
            this.lblAuthCode.Name = "lblAuthCode";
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
            // FormVoiceAuthorization
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitPnlMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "FormVoiceAuthorization";
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel1.PerformLayout();
            this.splitPnlMain.Panel2.ResumeLayout(false);
            this.splitPnlMain.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer splitPnlMain;
        private System.Windows.Forms.Label lblInstructions;
        private System.Windows.Forms.TextBox txtAuthCode;
        private System.Windows.Forms.Label lblAuthCode;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
    }
}
