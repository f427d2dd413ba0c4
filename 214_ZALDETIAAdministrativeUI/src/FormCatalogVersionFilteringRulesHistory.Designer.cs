namespace ZALDETIA.AdministrativeUI
{
    partial class FormCatalogVersionFilteringRulesHistory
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCatalogVersionFilteringRulesHistory));
            TenTec.Windows.iGridLib.iGColPattern iGColPattern1 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern2 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern3 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern4 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern5 = new TenTec.Windows.iGridLib.iGColPattern();
            this.grdRulesCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.grdRulesCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.grdRulesCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.grdRulesCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.grdRulesCol2CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.grdRulesCol2ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.grdRulesCol3CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.grdRulesCol3ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.grdRulesCol4CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.grdRulesCol4ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.tlsMenu = new System.Windows.Forms.ToolStrip();
            this.lblVersionType = new System.Windows.Forms.ToolStripLabel();
            this.cboVersionType = new System.Windows.Forms.ToolStripComboBox();
            this.tslPKBrand = new System.Windows.Forms.ToolStripLabel();
            this.cboBrand = new System.Windows.Forms.ToolStripComboBox();
            this.chkShowInactiveRules = new System.Windows.Forms.CheckBox();
            this.grdHistorys = new TenTec.Windows.iGridLib.iGrid();
            this.pnlDetails = new System.Windows.Forms.Panel();
            this.tbDetails = new System.Windows.Forms.TextBox();
            this.lbDetails = new System.Windows.Forms.Label();
            this.tlsMenu.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdHistorys)).BeginInit();
            this.pnlDetails.SuspendLayout();
            this.SuspendLayout();
            // 
            // tlsMenu
            // 
            this.tlsMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.lblVersionType,
            this.cboVersionType,
            this.tslPKBrand,
            this.cboBrand});
            resources.ApplyResources(this.tlsMenu, "tlsMenu");
            this.tlsMenu.Name = "tlsMenu";
            // 
            // lblVersionType
            // 
            this.lblVersionType.Name = "lblVersionType";
            resources.ApplyResources(this.lblVersionType, "lblVersionType");
            // 
            // cboVersionType
            // 
            this.cboVersionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboVersionType.Items.AddRange(new object[] {
            resources.GetString("cboVersionType.Items")});
            this.cboVersionType.Margin = new System.Windows.Forms.Padding(1, 0, 3, 0);
            this.cboVersionType.Name = "cboVersionType";
            resources.ApplyResources(this.cboVersionType, "cboVersionType");
            this.cboVersionType.SelectedIndexChanged += new System.EventHandler(this.cboVersionType_SelectedIndexChanged);
            // 
            // tslPKBrand
            // 
            this.tslPKBrand.Name = "tslPKBrand";
            resources.ApplyResources(this.tslPKBrand, "tslPKBrand");
            // 
            // cboBrand
            // 
            this.cboBrand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboBrand.Items.AddRange(new object[] {
            resources.GetString("cboBrand.Items")});
            this.cboBrand.Name = "cboBrand";
            resources.ApplyResources(this.cboBrand, "cboBrand");
            this.cboBrand.SelectedIndexChanged += new System.EventHandler(this.cboBrand_SelectedIndexChanged);
            // 
            // chkShowInactiveRules
            // 
            resources.ApplyResources(this.chkShowInactiveRules, "chkShowInactiveRules");
            this.chkShowInactiveRules.Name = "chkShowInactiveRules";
            this.chkShowInactiveRules.UseVisualStyleBackColor = true;
            this.chkShowInactiveRules.CheckedChanged += new System.EventHandler(this.chkShowInactiveRules_CheckedChanged);
            // 
            // grdHistorys
            // 
            iGColPattern1.CellStyle = this.grdRulesCol0CellStyle;
            iGColPattern1.ColHdrStyle = this.grdRulesCol0ColHdrStyle;
            resources.ApplyResources(iGColPattern1, "iGColPattern1");
            iGColPattern2.CellStyle = this.grdRulesCol1CellStyle;
            iGColPattern2.ColHdrStyle = this.grdRulesCol1ColHdrStyle;
            resources.ApplyResources(iGColPattern2, "iGColPattern2");
            iGColPattern3.CellStyle = this.grdRulesCol2CellStyle;
            iGColPattern3.ColHdrStyle = this.grdRulesCol2ColHdrStyle;
            resources.ApplyResources(iGColPattern3, "iGColPattern3");
            iGColPattern4.CellStyle = this.grdRulesCol3CellStyle;
            iGColPattern4.ColHdrStyle = this.grdRulesCol3ColHdrStyle;
            resources.ApplyResources(iGColPattern4, "iGColPattern4");
            iGColPattern5.CellStyle = this.grdRulesCol4CellStyle;
            iGColPattern5.ColHdrStyle = this.grdRulesCol4ColHdrStyle;
            resources.ApplyResources(iGColPattern5, "iGColPattern5");
            this.grdHistorys.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGColPattern1,
            iGColPattern2,
            iGColPattern3,
            iGColPattern4,
            iGColPattern5});
            resources.ApplyResources(this.grdHistorys, "grdHistorys");
            this.grdHistorys.ForeColor = System.Drawing.SystemColors.WindowText;
            this.grdHistorys.Header.AllowPress = false;
            this.grdHistorys.Header.Height = ((int)(resources.GetObject("grdHistorys.Header.Height")));
            this.grdHistorys.Header.HotTrackFlags = TenTec.Windows.iGridLib.iGHdrHotTrackFlags.None;
            this.grdHistorys.Name = "grdHistorys";
            this.grdHistorys.ReadOnly = true;
            this.grdHistorys.RowHeader.Visible = true;
            this.grdHistorys.RowHeader.Width = ((int)(resources.GetObject("grdHistorys.RowHeader.Width")));
            this.grdHistorys.RowMode = true;
            this.grdHistorys.TreeCol = null;
            this.grdHistorys.TreeLines.Color = System.Drawing.SystemColors.WindowText;
            this.grdHistorys.SelectionChanged += new System.EventHandler(this.grdHistorys_SelectionChanged);
            // 
            // pnlDetails
            // 
            this.pnlDetails.Controls.Add(this.tbDetails);
            this.pnlDetails.Controls.Add(this.lbDetails);
            resources.ApplyResources(this.pnlDetails, "pnlDetails");
            this.pnlDetails.Name = "pnlDetails";
            // 
            // tbDetails
            // 
            resources.ApplyResources(this.tbDetails, "tbDetails");
            this.tbDetails.Name = "tbDetails";
            // 
            // lbDetails
            // 
            resources.ApplyResources(this.lbDetails, "lbDetails");
            this.lbDetails.Name = "lbDetails";
            // 
            // FormCatalogVersionFilteringRulesHistory
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlDetails);
            this.Controls.Add(this.grdHistorys);
            this.Controls.Add(this.chkShowInactiveRules);
            this.Controls.Add(this.tlsMenu);
            this.Name = "FormCatalogVersionFilteringRulesHistory";
            this.tlsMenu.ResumeLayout(false);
            this.tlsMenu.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdHistorys)).EndInit();
            this.pnlDetails.ResumeLayout(false);
            this.pnlDetails.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ToolStrip tlsMenu;
        private System.Windows.Forms.ToolStripLabel tslPKBrand;
        private System.Windows.Forms.ToolStripComboBox cboBrand;
        private System.Windows.Forms.CheckBox chkShowInactiveRules;
        private TenTec.Windows.iGridLib.iGrid grdHistorys;
        private System.Windows.Forms.Panel pnlDetails;
        private System.Windows.Forms.Label lbDetails;
        private System.Windows.Forms.TextBox tbDetails;
        private TenTec.Windows.iGridLib.iGCellStyle grdRulesCol0CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle grdRulesCol0ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle grdRulesCol1CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle grdRulesCol1ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle grdRulesCol2CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle grdRulesCol2ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle grdRulesCol3CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle grdRulesCol3ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle grdRulesCol4CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle grdRulesCol4ColHdrStyle;
        private System.Windows.Forms.ToolStripLabel lblVersionType;
        private System.Windows.Forms.ToolStripComboBox cboVersionType;
    }
}
