namespace ZALDETIA.CommonLibrary
{
    partial class TrainingControl
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrainingControl));
            this.scBrowser = new System.Windows.Forms.SplitContainer();
            this.wbLink = new System.Windows.Forms.WebBrowser();
            this.pnlTitle = new System.Windows.Forms.Panel();
            this.lnkClear = new System.Windows.Forms.LinkLabel();
            this.lblLinkTitle = new System.Windows.Forms.Label();
            this.btnEmail = new System.Windows.Forms.Button();
            this.btnMoreDetails = new System.Windows.Forms.Button();
            this.scMain = new System.Windows.Forms.SplitContainer();
            this.pnlGroups = new System.Windows.Forms.TableLayoutPanel();
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.ttpTraining = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.scBrowser)).BeginInit();
            this.scBrowser.Panel1.SuspendLayout();
            this.scBrowser.Panel2.SuspendLayout();
            this.scBrowser.SuspendLayout();
            this.pnlTitle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scMain)).BeginInit();
            this.scMain.Panel1.SuspendLayout();
            this.scMain.Panel2.SuspendLayout();
            this.scMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // scBrowser
            // 
            resources.ApplyResources(this.scBrowser, "scBrowser");
            this.scBrowser.Name = "scBrowser";
            // 
            // scBrowser.Panel1
            // 
            this.scBrowser.Panel1.Controls.Add(this.wbLink);
            this.scBrowser.Panel1.Controls.Add(this.pnlTitle);
            resources.ApplyResources(this.scBrowser.Panel1, "scBrowser.Panel1");
            // 
            // scBrowser.Panel2
            // 
            this.scBrowser.Panel2.Controls.Add(this.btnEmail);
            this.scBrowser.Panel2.Controls.Add(this.btnMoreDetails);
            resources.ApplyResources(this.scBrowser.Panel2, "scBrowser.Panel2");
            // 
            // wbLink
            // 
            resources.ApplyResources(this.wbLink, "wbLink");
            this.wbLink.IsWebBrowserContextMenuEnabled = false;
            this.wbLink.Name = "wbLink";
            this.wbLink.ScriptErrorsSuppressed = true;
            this.wbLink.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(this.wbLink_DocumentCompleted);
            // 
            // pnlTitle
            // 
            this.pnlTitle.Controls.Add(this.lnkClear);
            this.pnlTitle.Controls.Add(this.lblLinkTitle);
            resources.ApplyResources(this.pnlTitle, "pnlTitle");
            this.pnlTitle.Name = "pnlTitle";
            // 
            // lnkClear
            // 
            resources.ApplyResources(this.lnkClear, "lnkClear");
            this.lnkClear.Name = "lnkClear";
            this.lnkClear.TabStop = true;
            this.ttpTraining.SetToolTip(this.lnkClear, resources.GetString("lnkClear.ToolTip"));
            this.lnkClear.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.lnkClear_LinkClicked);
            // 
            // lblLinkTitle
            // 
            resources.ApplyResources(this.lblLinkTitle, "lblLinkTitle");
            this.lblLinkTitle.Name = "lblLinkTitle";
            // 
            // btnEmail
            // 
            resources.ApplyResources(this.btnEmail, "btnEmail");
            this.btnEmail.Name = "btnEmail";
            this.btnEmail.UseVisualStyleBackColor = true;
            this.btnEmail.Click += new System.EventHandler(this.btnEmail_Click);
            // 
            // btnMoreDetails
            // 
            resources.ApplyResources(this.btnMoreDetails, "btnMoreDetails");
            this.btnMoreDetails.Name = "btnMoreDetails";
            this.btnMoreDetails.UseVisualStyleBackColor = true;
            this.btnMoreDetails.Click += new System.EventHandler(this.btnMoreDetails_Click);
            // 
            // scMain
            // 
            resources.ApplyResources(this.scMain, "scMain");
            this.scMain.Name = "scMain";
            // 
            // scMain.Panel1
            // 
            this.scMain.Panel1.Controls.Add(this.pnlGroups);
            resources.ApplyResources(this.scMain.Panel1, "scMain.Panel1");
            // 
            // scMain.Panel2
            // 
            this.scMain.Panel2.Controls.Add(this.scBrowser);
            resources.ApplyResources(this.scMain.Panel2, "scMain.Panel2");
            // 
            // pnlGroups
            // 
            resources.ApplyResources(this.pnlGroups, "pnlGroups");
            this.pnlGroups.Name = "pnlGroups";
            // 
            // TrainingControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.scMain);
            this.Name = "TrainingControl";
            this.scBrowser.Panel1.ResumeLayout(false);
            this.scBrowser.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.scBrowser)).EndInit();
            this.scBrowser.ResumeLayout(false);
            this.pnlTitle.ResumeLayout(false);
            this.pnlTitle.PerformLayout();
            this.scMain.Panel1.ResumeLayout(false);
            this.scMain.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.scMain)).EndInit();
            this.scMain.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel pnlGroups;
        private System.Windows.Forms.SplitContainer scBrowser;
        private System.Windows.Forms.SplitContainer scMain;
        private System.Windows.Forms.WebBrowser wbLink;
        private System.Windows.Forms.Panel pnlTitle;
        private System.Windows.Forms.Label lblLinkTitle;
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private System.Windows.Forms.LinkLabel lnkClear;
        private System.Windows.Forms.ToolTip ttpTraining;
        private System.Windows.Forms.Button btnMoreDetails;
        private System.Windows.Forms.Button btnEmail;
    }
}
