namespace ZALDETIA.CenterpointUI
{
    partial class FormPricingSettings
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.CenterpointUI.FormPricingSettings));
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.tcMain = new System.Windows.Forms.TabControl();
            this.tpMarginSettings = new System.Windows.Forms.TabPage();
            this.txtMaxMarkupAmt = new System.Windows.Forms.TextBox();
            this.lblMaxMarkupAmt = new System.Windows.Forms.Label();
            this.txtMinMarkupAmt = new System.Windows.Forms.TextBox();
            this.lblMinMarkupAmt = new System.Windows.Forms.Label();
            this.txtMaxMarkupPct = new System.Windows.Forms.TextBox();
            this.lblMaxMarkupPct = new System.Windows.Forms.Label();
            this.txtMinMarkupPct = new System.Windows.Forms.TextBox();
            this.lblMinMarkupPct = new System.Windows.Forms.Label();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).BeginInit();
            this.splitPnlMain.Panel1.SuspendLayout();
            this.splitPnlMain.Panel2.SuspendLayout();
            this.splitPnlMain.SuspendLayout();
            this.tcMain.SuspendLayout();
            this.tpMarginSettings.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitPnlMain
            // 
            resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
            this.splitPnlMain.Name = "splitPnlMain";
            // 
            // splitPnlMain.Panel1
            // 
            this.splitPnlMain.Panel1.Controls.Add(this.tcMain);
            // 
            // splitPnlMain.Panel2
            // 
            this.splitPnlMain.Panel2.Controls.Add(this.btnAccept);
            this.splitPnlMain.Panel2.Controls.Add(this.btnCancel);
            // 
            // tcMain
            // 
            this.tcMain.Controls.Add(this.tpMarginSettings);
            resources.ApplyResources(this.tcMain, "tcMain");
            this.tcMain.Name = "tcMain";
            this.tcMain.SelectedIndex = 0;
            // 
            // tpMarginSettings
            // 
            this.tpMarginSettings.Controls.Add(this.txtMaxMarkupAmt);
            this.tpMarginSettings.Controls.Add(this.lblMaxMarkupAmt);
            this.tpMarginSettings.Controls.Add(this.txtMinMarkupAmt);
            this.tpMarginSettings.Controls.Add(this.lblMinMarkupAmt);
            this.tpMarginSettings.Controls.Add(this.txtMaxMarkupPct);
            this.tpMarginSettings.Controls.Add(this.lblMaxMarkupPct);
            this.tpMarginSettings.Controls.Add(this.txtMinMarkupPct);
            this.tpMarginSettings.Controls.Add(this.lblMinMarkupPct);
            resources.ApplyResources(this.tpMarginSettings, "tpMarginSettings");
            this.tpMarginSettings.Name = "tpMarginSettings";
            this.tpMarginSettings.UseVisualStyleBackColor = true;
            // 
            // txtMaxMarkupAmt
            // 
            resources.ApplyResources(this.txtMaxMarkupAmt, "txtMaxMarkupAmt");
            this.txtMaxMarkupAmt.Name = "txtMaxMarkupAmt";
            // 
            // lblMaxMarkupAmt
            // 
            resources.ApplyResources(this.lblMaxMarkupAmt, "lblMaxMarkupAmt");
            this.lblMaxMarkupAmt.Name = "lblMaxMarkupAmt";
            // 
            // txtMinMarkupAmt
            // 
            resources.ApplyResources(this.txtMinMarkupAmt, "txtMinMarkupAmt");
            this.txtMinMarkupAmt.Name = "txtMinMarkupAmt";
            // 
            // lblMinMarkupAmt
            // 
            resources.ApplyResources(this.lblMinMarkupAmt, "lblMinMarkupAmt");
            this.lblMinMarkupAmt.Name = "lblMinMarkupAmt";
            // 
            // txtMaxMarkupPct
            // 
            resources.ApplyResources(this.txtMaxMarkupPct, "txtMaxMarkupPct");
            this.txtMaxMarkupPct.Name = "txtMaxMarkupPct";
            // 
            // lblMaxMarkupPct
            // 
            resources.ApplyResources(this.lblMaxMarkupPct, "lblMaxMarkupPct");
            this.lblMaxMarkupPct.Name = "lblMaxMarkupPct";
            // 
            // txtMinMarkupPct
            // 
            resources.ApplyResources(this.txtMinMarkupPct, "txtMinMarkupPct");
            this.txtMinMarkupPct.Name = "txtMinMarkupPct";
            // 
            // lblMinMarkupPct
            // 
            resources.ApplyResources(this.lblMinMarkupPct, "lblMinMarkupPct");
            this.lblMinMarkupPct.Name = "lblMinMarkupPct";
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
            // FormPricingSettings
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitPnlMain);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormPricingSettings";
            this.Load += new System.EventHandler(this.FormPricingSettings_Load);
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).EndInit();
            this.splitPnlMain.ResumeLayout(false);
            this.tcMain.ResumeLayout(false);
            this.tpMarginSettings.ResumeLayout(false);
            this.tpMarginSettings.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer splitPnlMain;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.TabControl tcMain;
        private System.Windows.Forms.TabPage tpMarginSettings;
        private System.Windows.Forms.TextBox txtMaxMarkupAmt;
        private System.Windows.Forms.Label lblMaxMarkupAmt;
        private System.Windows.Forms.TextBox txtMinMarkupAmt;
        private System.Windows.Forms.Label lblMinMarkupAmt;
        private System.Windows.Forms.TextBox txtMaxMarkupPct;
        private System.Windows.Forms.Label lblMaxMarkupPct;
        private System.Windows.Forms.TextBox txtMinMarkupPct;
        private System.Windows.Forms.Label lblMinMarkupPct;
    }
}
