namespace WeltaRiaEditor.RuleBuilder.UI
{
    partial class RuleListingControl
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RuleListingControl));
            this.tsRules = new System.Windows.Forms.ToolStrip();
            this.lblRuleType = new System.Windows.Forms.ToolStripLabel();
            this.cbxRuleType = new System.Windows.Forms.ToolStripComboBox();
            this.lblPriceBook = new System.Windows.Forms.ToolStripLabel();
            this.cbxPriceBookID = new System.Windows.Forms.ToolStripComboBox();
            this.lblParametric = new System.Windows.Forms.ToolStripLabel();
            this.cbxParametricID = new System.Windows.Forms.ToolStripComboBox();
            this.btnAddRule = new System.Windows.Forms.ToolStripButton();
            this.btnExpandAll = new System.Windows.Forms.ToolStripButton();
            this.btnContractAll = new System.Windows.Forms.ToolStripButton();
            this.btnSearch = new System.Windows.Forms.ToolStripButton();
            this.btnGenerateAllDescriptions = new System.Windows.Forms.ToolStripButton();
            this.btnViewErrorReport = new System.Windows.Forms.ToolStripButton();
            this.pnlAutoGeneratingDescriptionsMessage = new System.Windows.Forms.Panel();
            this.lblAutoGeneratingDescriptionsMessage = new System.Windows.Forms.Label();
            this.pbProgress = new System.Windows.Forms.ProgressBar();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.tmrAutoGeneratingDescriptionsBlink = new System.Windows.Forms.Timer(this.components);
            this.wbRules = new System.Windows.Forms.WebBrowser();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsRules.SuspendLayout();
            this.pnlAutoGeneratingDescriptionsMessage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // tsRules
            // 
            this.tsRules.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsRules.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnExpandAll,
            this.btnContractAll,
            this.toolStripSeparator1,
            this.lblRuleType,
            this.cbxRuleType,
            this.lblPriceBook,
            this.cbxPriceBookID,
            this.lblParametric,
            this.cbxParametricID,
            this.btnAddRule,
            this.btnSearch,
            this.btnGenerateAllDescriptions,
            this.btnViewErrorReport});
            this.tsRules.Location = new System.Drawing.Point(0, 0);
            this.tsRules.Name = "tsRules";
            this.tsRules.Size = new System.Drawing.Size(1112, 25);
            this.tsRules.TabIndex = 0;
            this.tsRules.Text = "toolStrip1";
            // 
            // lblRuleType
            // 
            this.lblRuleType.Name = "lblRuleType";
            this.lblRuleType.Padding = new System.Windows.Forms.Padding(20, 0, 0, 0);
            this.lblRuleType.Size = new System.Drawing.Size(77, 22);
            this.lblRuleType.Text = "Rule type:";
            // 
            // cbxRuleType
            // 
            this.cbxRuleType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxRuleType.DropDownWidth = 225;
            this.cbxRuleType.Name = "cbxRuleType";
            this.cbxRuleType.Size = new System.Drawing.Size(225, 25);
            this.cbxRuleType.SelectedIndexChanged += new System.EventHandler(this.cbxRuleType_SelectedIndexChanged);
            // 
            // lblPriceBook
            // 
            this.lblPriceBook.Name = "lblPriceBook";
            this.lblPriceBook.Padding = new System.Windows.Forms.Padding(20, 0, 0, 0);
            this.lblPriceBook.Size = new System.Drawing.Size(77, 22);
            this.lblPriceBook.Text = "Pricebook:";
            // 
            // cbxPriceBookID
            // 
            this.cbxPriceBookID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxPriceBookID.DropDownWidth = 60;
            this.cbxPriceBookID.Name = "cbxPriceBookID";
            this.cbxPriceBookID.Size = new System.Drawing.Size(150, 25);
            this.cbxPriceBookID.SelectedIndexChanged += new System.EventHandler(this.cbxPriceBookID_SelectedIndexChanged);
            // 
            // lblParametric
            // 
            this.lblParametric.Name = "lblParametric";
            this.lblParametric.Padding = new System.Windows.Forms.Padding(20, 0, 0, 0);
            this.lblParametric.Size = new System.Drawing.Size(82, 22);
            this.lblParametric.Text = "Parametric:";
            // 
            // cbxParametricID
            // 
            this.cbxParametricID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxParametricID.DropDownWidth = 60;
            this.cbxParametricID.Name = "cbxParametricID";
            this.cbxParametricID.Size = new System.Drawing.Size(150, 25);
            this.cbxParametricID.SelectedIndexChanged += new System.EventHandler(this.cbxParametricID_SelectedIndexChanged);
            // 
            // btnAddRule
            // 
            this.btnAddRule.Image = ((System.Drawing.Image)(resources.GetObject("btnAddRule.Image")));
            this.btnAddRule.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.btnAddRule.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnAddRule.Name = "btnAddRule";
            this.btnAddRule.Size = new System.Drawing.Size(94, 22);
            this.btnAddRule.Text = "&Add New Rule";
            this.btnAddRule.Click += new System.EventHandler(this.btnAddRule_Click);
            // 
            // btnExpandAll
            // 
            this.btnExpandAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnExpandAll.Image = ((System.Drawing.Image)(resources.GetObject("btnExpandAll.Image")));
            this.btnExpandAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.btnExpandAll.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnExpandAll.Name = "btnExpandAll";
            this.btnExpandAll.Size = new System.Drawing.Size(23, 22);
            this.btnExpandAll.Text = "&Expand All";
            this.btnExpandAll.Click += new System.EventHandler(this.btnExpandAll_Click);
            // 
            // btnContractAll
            // 
            this.btnContractAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.btnContractAll.Image = ((System.Drawing.Image)(resources.GetObject("btnContractAll.Image")));
            this.btnContractAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.btnContractAll.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnContractAll.Name = "btnContractAll";
            this.btnContractAll.Size = new System.Drawing.Size(23, 22);
            this.btnContractAll.Text = "C&ollapse All";
            this.btnContractAll.Click += new System.EventHandler(this.btnContractAll_Click);
            // 
            // btnSearch
            // 
            this.btnSearch.Image = ((System.Drawing.Image)(resources.GetObject("btnSearch.Image")));
            this.btnSearch.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new System.Drawing.Size(47, 22);
            this.btnSearch.Text = "&Find";
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // btnGenerateAllDescriptions
            // 
            this.btnGenerateAllDescriptions.Image = global::WeltaRiaEditor.RuleBuilder.UI.Properties.Resources.XPEdit;
            this.btnGenerateAllDescriptions.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnGenerateAllDescriptions.Name = "btnGenerateAllDescriptions";
            this.btnGenerateAllDescriptions.Size = new System.Drawing.Size(147, 20);
            this.btnGenerateAllDescriptions.Text = "Generate All Descriptions";
            this.btnGenerateAllDescriptions.Click += new System.EventHandler(this.btnGenerateAllDescriptions_Click);
            // 
            // btnViewErrorReport
            // 
            this.btnViewErrorReport.Image = ((System.Drawing.Image)(resources.GetObject("btnViewErrorReport.Image")));
            this.btnViewErrorReport.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.btnViewErrorReport.Name = "btnViewErrorReport";
            this.btnViewErrorReport.Size = new System.Drawing.Size(81, 20);
            this.btnViewErrorReport.Text = "View Errors";
            this.btnViewErrorReport.Visible = false;
            this.btnViewErrorReport.Click += new System.EventHandler(this.btnViewErrorReport_Click);
            // 
            // pnlAutoGeneratingDescriptionsMessage
            // 
            this.pnlAutoGeneratingDescriptionsMessage.Controls.Add(this.lblAutoGeneratingDescriptionsMessage);
            this.pnlAutoGeneratingDescriptionsMessage.Controls.Add(this.pbProgress);
            this.pnlAutoGeneratingDescriptionsMessage.Controls.Add(this.pictureBox1);
            this.pnlAutoGeneratingDescriptionsMessage.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlAutoGeneratingDescriptionsMessage.Location = new System.Drawing.Point(0, 25);
            this.pnlAutoGeneratingDescriptionsMessage.Name = "pnlAutoGeneratingDescriptionsMessage";
            this.pnlAutoGeneratingDescriptionsMessage.Size = new System.Drawing.Size(1112, 46);
            this.pnlAutoGeneratingDescriptionsMessage.TabIndex = 7;
            // 
            // lblAutoGeneratingDescriptionsMessage
            // 
            this.lblAutoGeneratingDescriptionsMessage.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblAutoGeneratingDescriptionsMessage.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblAutoGeneratingDescriptionsMessage.ForeColor = System.Drawing.Color.Red;
            this.lblAutoGeneratingDescriptionsMessage.Location = new System.Drawing.Point(0, 0);
            this.lblAutoGeneratingDescriptionsMessage.Name = "lblAutoGeneratingDescriptionsMessage";
            this.lblAutoGeneratingDescriptionsMessage.Size = new System.Drawing.Size(1058, 23);
            this.lblAutoGeneratingDescriptionsMessage.TabIndex = 0;
            this.lblAutoGeneratingDescriptionsMessage.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // pbProgress
            // 
            this.pbProgress.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pbProgress.Location = new System.Drawing.Point(0, 23);
            this.pbProgress.Name = "pbProgress";
            this.pbProgress.Size = new System.Drawing.Size(1058, 23);
            this.pbProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            this.pbProgress.TabIndex = 1;
            // 
            // pictureBox1
            // 
            this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pictureBox1.Dock = System.Windows.Forms.DockStyle.Right;
            this.pictureBox1.Image = global::WeltaRiaEditor.RuleBuilder.UI.Properties.Resources.loading_animation;
            this.pictureBox1.Location = new System.Drawing.Point(1058, 0);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(54, 46);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pictureBox1.TabIndex = 2;
            this.pictureBox1.TabStop = false;
            // 
            // tmrAutoGeneratingDescriptionsBlink
            // 
            this.tmrAutoGeneratingDescriptionsBlink.Interval = 1000;
            this.tmrAutoGeneratingDescriptionsBlink.Tick += new System.EventHandler(this.tmrAutoGeneratingDescriptionsBlink_Tick);
            // 
            // wbRules
            // 
            this.wbRules.AllowWebBrowserDrop = false;
            this.wbRules.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wbRules.Location = new System.Drawing.Point(0, 71);
            this.wbRules.MinimumSize = new System.Drawing.Size(20, 20);
            this.wbRules.Name = "wbRules";
            this.wbRules.Size = new System.Drawing.Size(1112, 372);
            this.wbRules.TabIndex = 1;
            this.wbRules.WebBrowserShortcutsEnabled = false;
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // RuleListingControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.wbRules);
            this.Controls.Add(this.pnlAutoGeneratingDescriptionsMessage);
            this.Controls.Add(this.tsRules);
            this.Name = "RuleListingControl";
            this.Size = new System.Drawing.Size(1112, 443);
            this.Load += new System.EventHandler(this.RuleListingControl_Load);
            this.tsRules.ResumeLayout(false);
            this.tsRules.PerformLayout();
            this.pnlAutoGeneratingDescriptionsMessage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.ToolStrip tsRules;
        private System.Windows.Forms.ToolStripLabel lblRuleType;
        private System.Windows.Forms.ToolStripComboBox cbxRuleType;
        private System.Windows.Forms.ToolStripButton btnAddRule;
        private System.Windows.Forms.ToolStripButton btnExpandAll;
        private System.Windows.Forms.ToolStripButton btnContractAll;
        private System.Windows.Forms.ToolStripButton btnSearch;
        private System.Windows.Forms.WebBrowser wbRules;
        private System.Windows.Forms.ToolStripButton btnGenerateAllDescriptions;
        private System.Windows.Forms.Panel pnlAutoGeneratingDescriptionsMessage;
        private System.Windows.Forms.Label lblAutoGeneratingDescriptionsMessage;
        private System.Windows.Forms.Timer tmrAutoGeneratingDescriptionsBlink;
        private System.Windows.Forms.ProgressBar pbProgress;
        private System.Windows.Forms.ToolStripComboBox cbxPriceBookID;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.ToolStripComboBox cbxParametricID;
        private System.Windows.Forms.ToolStripButton btnViewErrorReport;
        private System.Windows.Forms.ToolStripLabel lblPriceBook;
        private System.Windows.Forms.ToolStripLabel lblParametric;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
    }
}
