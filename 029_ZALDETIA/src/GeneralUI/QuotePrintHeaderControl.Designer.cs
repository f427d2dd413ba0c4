namespace ZALDETIA.GeneralUI
{
    partial class QuotePrintHeaderControl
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

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuotePrintHeaderControl));
            this.scQuotePrintHeader = new System.Windows.Forms.SplitContainer();
            this.gpHeaderList = new System.Windows.Forms.GroupBox();
            this.lsbQuotePrintHeaders = new System.Windows.Forms.ListBox();
            this.pnlManage = new System.Windows.Forms.Panel();
            this.btnManage = new System.Windows.Forms.Button();
            this.tsHeaderListMenu = new System.Windows.Forms.ToolStrip();
            this.tsbAdd = new System.Windows.Forms.ToolStripButton();
            this.tsbCopy = new System.Windows.Forms.ToolStripButton();
            this.tsbDelete = new System.Windows.Forms.ToolStripButton();
            this.tsbAssign = new System.Windows.Forms.ToolStripButton();
            this.tslDefaultHeaderTip = new System.Windows.Forms.ToolStripLabel();
            this.gpHeader = new System.Windows.Forms.GroupBox();
            this.pbLogo = new System.Windows.Forms.PictureBox();
            this.cbDefaultHeader = new System.Windows.Forms.CheckBox();
            this.lbLogoTip = new System.Windows.Forms.Label();
            this.tbAddress = new System.Windows.Forms.TextBox();
            this.lbAddress = new System.Windows.Forms.Label();
            this.tbHeaderName = new System.Windows.Forms.TextBox();
            this.lbHeaderName = new System.Windows.Forms.Label();
            this.tsEditHeaderMenu = new System.Windows.Forms.ToolStrip();
            this.tsbImportImage = new System.Windows.Forms.ToolStripButton();
            this.tsbClear = new System.Windows.Forms.ToolStripButton();
            this.tssQuoteHeader = new System.Windows.Forms.ToolStripSeparator();
            this.tsbSave = new System.Windows.Forms.ToolStripButton();
            this.tsbCancel = new System.Windows.Forms.ToolStripButton();
            this.tslAssignedBy = new System.Windows.Forms.ToolStripLabel();
            this.ofdImportImage = new System.Windows.Forms.OpenFileDialog();
            ((System.ComponentModel.ISupportInitialize)(this.scQuotePrintHeader)).BeginInit();
            this.scQuotePrintHeader.Panel1.SuspendLayout();
            this.scQuotePrintHeader.Panel2.SuspendLayout();
            this.scQuotePrintHeader.SuspendLayout();
            this.gpHeaderList.SuspendLayout();
            this.pnlManage.SuspendLayout();
            this.tsHeaderListMenu.SuspendLayout();
            this.gpHeader.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbLogo)).BeginInit();
            this.tsEditHeaderMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // scQuotePrintHeader
            // 
            resources.ApplyResources(this.scQuotePrintHeader, "scQuotePrintHeader");
            this.scQuotePrintHeader.Name = "scQuotePrintHeader";
            // 
            // scQuotePrintHeader.Panel1
            // 
            this.scQuotePrintHeader.Panel1.Controls.Add(this.gpHeaderList);
            // 
            // scQuotePrintHeader.Panel2
            // 
            this.scQuotePrintHeader.Panel2.Controls.Add(this.gpHeader);
            this.scQuotePrintHeader.Panel2Collapsed = true;
            // 
            // gpHeaderList
            // 
            this.gpHeaderList.Controls.Add(this.lsbQuotePrintHeaders);
            this.gpHeaderList.Controls.Add(this.pnlManage);
            this.gpHeaderList.Controls.Add(this.tsHeaderListMenu);
            resources.ApplyResources(this.gpHeaderList, "gpHeaderList");
            this.gpHeaderList.Name = "gpHeaderList";
            this.gpHeaderList.TabStop = false;
            // 
            // lsbQuotePrintHeaders
            // 
            resources.ApplyResources(this.lsbQuotePrintHeaders, "lsbQuotePrintHeaders");
            this.lsbQuotePrintHeaders.FormattingEnabled = true;
            this.lsbQuotePrintHeaders.Name = "lsbQuotePrintHeaders";
            this.lsbQuotePrintHeaders.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            this.lsbQuotePrintHeaders.SelectedIndexChanged += new System.EventHandler(this.lbQuotePrintHeaders_SelectedIndexChanged);
            // 
            // pnlManage
            // 
            this.pnlManage.Controls.Add(this.btnManage);
            resources.ApplyResources(this.pnlManage, "pnlManage");
            this.pnlManage.Name = "pnlManage";
            // 
            // btnManage
            // 
            resources.ApplyResources(this.btnManage, "btnManage");
            this.btnManage.Name = "btnManage";
            this.btnManage.UseVisualStyleBackColor = true;
            this.btnManage.Click += new System.EventHandler(this.btnManage_Click);
            // 
            // tsHeaderListMenu
            // 
            this.tsHeaderListMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbAdd,
            this.tsbCopy,
            this.tsbDelete,
            this.tsbAssign,
            this.tslDefaultHeaderTip});
            resources.ApplyResources(this.tsHeaderListMenu, "tsHeaderListMenu");
            this.tsHeaderListMenu.Name = "tsHeaderListMenu";
            // 
            // tsbAdd
            // 
            this.tsbAdd.Image = global::ZALDETIA.GeneralUI.Properties.Resources.XPNew;
            resources.ApplyResources(this.tsbAdd, "tsbAdd");
            this.tsbAdd.Name = "tsbAdd";
            this.tsbAdd.Click += new System.EventHandler(this.tsbAdd_Click);
            // 
            // tsbCopy
            // 
            this.tsbCopy.Image = global::ZALDETIA.GeneralUI.Properties.Resources.XPCopy;
            resources.ApplyResources(this.tsbCopy, "tsbCopy");
            this.tsbCopy.Name = "tsbCopy";
            this.tsbCopy.Click += new System.EventHandler(this.tsbCopy_Click);
            // 
            // tsbDelete
            // 
            this.tsbDelete.Image = global::ZALDETIA.GeneralUI.Properties.Resources.XPDelete;
            resources.ApplyResources(this.tsbDelete, "tsbDelete");
            this.tsbDelete.Name = "tsbDelete";
            this.tsbDelete.Click += new System.EventHandler(this.tsbDelete_Click);
            // 
            // tsbAssign
            // 
            this.tsbAssign.Image = global::ZALDETIA.GeneralUI.Properties.Resources.XPUser;
            resources.ApplyResources(this.tsbAssign, "tsbAssign");
            this.tsbAssign.Name = "tsbAssign";
            this.tsbAssign.Click += new System.EventHandler(this.tsbAssign_Click);
            // 
            // tslDefaultHeaderTip
            // 
            this.tslDefaultHeaderTip.Name = "tslDefaultHeaderTip";
            resources.ApplyResources(this.tslDefaultHeaderTip, "tslDefaultHeaderTip");
            // 
            // gpHeader
            // 
            this.gpHeader.Controls.Add(this.pbLogo);
            this.gpHeader.Controls.Add(this.cbDefaultHeader);
            this.gpHeader.Controls.Add(this.lbLogoTip);
            this.gpHeader.Controls.Add(this.tbAddress);
            this.gpHeader.Controls.Add(this.lbAddress);
            this.gpHeader.Controls.Add(this.tbHeaderName);
            this.gpHeader.Controls.Add(this.lbHeaderName);
            this.gpHeader.Controls.Add(this.tsEditHeaderMenu);
            resources.ApplyResources(this.gpHeader, "gpHeader");
            this.gpHeader.Name = "gpHeader";
            this.gpHeader.TabStop = false;
            // 
            // pbLogo
            // 
            resources.ApplyResources(this.pbLogo, "pbLogo");
            this.pbLogo.Name = "pbLogo";
            this.pbLogo.TabStop = false;
            // 
            // cbDefaultHeader
            // 
            resources.ApplyResources(this.cbDefaultHeader, "cbDefaultHeader");
            this.cbDefaultHeader.Name = "cbDefaultHeader";
            this.cbDefaultHeader.UseVisualStyleBackColor = true;
            this.cbDefaultHeader.CheckedChanged += new System.EventHandler(this.cbDefaultHeader_CheckedChanged);
            // 
            // lbLogoTip
            // 
            resources.ApplyResources(this.lbLogoTip, "lbLogoTip");
            this.lbLogoTip.Name = "lbLogoTip";
            // 
            // tbAddress
            // 
            resources.ApplyResources(this.tbAddress, "tbAddress");
            this.tbAddress.Name = "tbAddress";
            this.tbAddress.TextChanged += new System.EventHandler(this.tbAddress_TextChanged);
            // 
            // lbAddress
            // 
            resources.ApplyResources(this.lbAddress, "lbAddress");
            this.lbAddress.Name = "lbAddress";
            // 
            // tbHeaderName
            // 
            resources.ApplyResources(this.tbHeaderName, "tbHeaderName");
            this.tbHeaderName.Name = "tbHeaderName";
            this.tbHeaderName.TextChanged += new System.EventHandler(this.tbHeaderName_TextChanged);
            // 
            // lbHeaderName
            // 
            resources.ApplyResources(this.lbHeaderName, "lbHeaderName");
            this.lbHeaderName.Name = "lbHeaderName";
            // 
            // tsEditHeaderMenu
            // 
            this.tsEditHeaderMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbImportImage,
            this.tsbClear,
            this.tssQuoteHeader,
            this.tsbSave,
            this.tsbCancel,
            this.tslAssignedBy});
            resources.ApplyResources(this.tsEditHeaderMenu, "tsEditHeaderMenu");
            this.tsEditHeaderMenu.Name = "tsEditHeaderMenu";
            // 
            // tsbImportImage
            // 
            resources.ApplyResources(this.tsbImportImage, "tsbImportImage");
            this.tsbImportImage.Name = "tsbImportImage";
            this.tsbImportImage.Click += new System.EventHandler(this.tsbImportImage_Click);
            // 
            // tsbClear
            // 
            this.tsbClear.Image = global::ZALDETIA.GeneralUI.Properties.Resources.XPClear;
            resources.ApplyResources(this.tsbClear, "tsbClear");
            this.tsbClear.Name = "tsbClear";
            this.tsbClear.Click += new System.EventHandler(this.tsbClear_Click);
            // 
            // tssQuoteHeader
            // 
            this.tssQuoteHeader.Name = "tssQuoteHeader";
            resources.ApplyResources(this.tssQuoteHeader, "tssQuoteHeader");
            // 
            // tsbSave
            // 
            this.tsbSave.Image = global::ZALDETIA.GeneralUI.Properties.Resources.XPSave;
            resources.ApplyResources(this.tsbSave, "tsbSave");
            this.tsbSave.Name = "tsbSave";
            this.tsbSave.Click += new System.EventHandler(this.tsbSave_Click);
            // 
            // tsbCancel
            // 
            this.tsbCancel.Image = global::ZALDETIA.GeneralUI.Properties.Resources.cancel;
            resources.ApplyResources(this.tsbCancel, "tsbCancel");
            this.tsbCancel.Name = "tsbCancel";
            this.tsbCancel.Click += new System.EventHandler(this.tsbCancel_Click);
            // 
            // tslAssignedBy
            // 
            this.tslAssignedBy.Name = "tslAssignedBy";
            resources.ApplyResources(this.tslAssignedBy, "tslAssignedBy");
            // 
            // ofdImportImage
            // 
            this.ofdImportImage.FileName = "*.JPEG;*.PNG;*.BMP";
            // 
            // QuotePrintHeaderControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.scQuotePrintHeader);
            this.Name = "QuotePrintHeaderControl";
            this.scQuotePrintHeader.Panel1.ResumeLayout(false);
            this.scQuotePrintHeader.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.scQuotePrintHeader)).EndInit();
            this.scQuotePrintHeader.ResumeLayout(false);
            this.gpHeaderList.ResumeLayout(false);
            this.gpHeaderList.PerformLayout();
            this.pnlManage.ResumeLayout(false);
            this.tsHeaderListMenu.ResumeLayout(false);
            this.tsHeaderListMenu.PerformLayout();
            this.gpHeader.ResumeLayout(false);
            this.gpHeader.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbLogo)).EndInit();
            this.tsEditHeaderMenu.ResumeLayout(false);
            this.tsEditHeaderMenu.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.SplitContainer scQuotePrintHeader;
        private System.Windows.Forms.GroupBox gpHeaderList;
        private System.Windows.Forms.ListBox lsbQuotePrintHeaders;
        private System.Windows.Forms.ToolStrip tsHeaderListMenu;
        private System.Windows.Forms.ToolStripButton tsbAdd;
        private System.Windows.Forms.ToolStripButton tsbCopy;
        private System.Windows.Forms.ToolStripButton tsbDelete;
        private System.Windows.Forms.ToolStripButton tsbAssign;
        private System.Windows.Forms.GroupBox gpHeader;
        private System.Windows.Forms.ToolStrip tsEditHeaderMenu;
        private System.Windows.Forms.ToolStripButton tsbImportImage;
        private System.Windows.Forms.ToolStripButton tsbClear;
        private System.Windows.Forms.ToolStripSeparator tssQuoteHeader;
        private System.Windows.Forms.ToolStripButton tsbSave;
        private System.Windows.Forms.ToolStripButton tsbCancel;
        private System.Windows.Forms.TextBox tbAddress;
        private System.Windows.Forms.Label lbAddress;
        private System.Windows.Forms.TextBox tbHeaderName;
        private System.Windows.Forms.Label lbHeaderName;
        private System.Windows.Forms.Label lbLogoTip;
        private System.Windows.Forms.CheckBox cbDefaultHeader;
        private System.Windows.Forms.PictureBox pbLogo;
        private System.Windows.Forms.OpenFileDialog ofdImportImage;
        private System.Windows.Forms.ToolStripLabel tslAssignedBy;
        private System.Windows.Forms.ToolStripLabel tslDefaultHeaderTip;
        private System.Windows.Forms.Panel pnlManage;
        private System.Windows.Forms.Button btnManage;
    }
}
