namespace ZALDETIA.AdministrativeUI
{
    partial class FormCentralizedFilteringRulesStoreView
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCentralizedFilteringRulesStoreView));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.ctrlCGHierarchy = new ZALDETIA.AdministrativeUI.CtrlClientGroupingHierarchy();
            this.pnlSearchOptions = new System.Windows.Forms.Panel();
            this.rdbClientTree = new System.Windows.Forms.RadioButton();
            this.rdbClientDropdown = new System.Windows.Forms.RadioButton();
            this.cboClients = new System.Windows.Forms.ComboBox();
            this.pnlSubmitButton = new System.Windows.Forms.Panel();
            this.btnSubmit = new System.Windows.Forms.Button();
            this.iGridItems = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridPromotionsCol3ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridPromotionsCol2ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridPromotionsCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridPromotionsCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridPromotionsCol3CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridPromotionsCol2CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridPromotionsCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridPromotionsCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.pnlSearchOptions.SuspendLayout();
            this.pnlSubmitButton.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridItems)).BeginInit();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.ctrlCGHierarchy);
            this.splitContainer1.Panel1.Controls.Add(this.pnlSearchOptions);
            this.splitContainer1.Panel1.Controls.Add(this.pnlSubmitButton);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.iGridItems);
            // 
            // ctrlCGHierarchy
            // 
            this.ctrlCGHierarchy.ClientFilter = ZALDETIA.CommonLibrary.ClientFilter.ShowAll;
            resources.ApplyResources(this.ctrlCGHierarchy, "ctrlCGHierarchy");
            this.ctrlCGHierarchy.Name = "ctrlCGHierarchy";
            // 
            // pnlSearchOptions
            // 
            this.pnlSearchOptions.Controls.Add(this.rdbClientTree);
            this.pnlSearchOptions.Controls.Add(this.rdbClientDropdown);
            this.pnlSearchOptions.Controls.Add(this.cboClients);
            resources.ApplyResources(this.pnlSearchOptions, "pnlSearchOptions");
            this.pnlSearchOptions.Name = "pnlSearchOptions";
            // 
            // rdbClientTree
            // 
            resources.ApplyResources(this.rdbClientTree, "rdbClientTree");
            this.rdbClientTree.Name = "rdbClientTree";
            this.rdbClientTree.UseVisualStyleBackColor = true;
            this.rdbClientTree.CheckedChanged += new System.EventHandler(this.rdbSlctClientTree_CheckedChanged);
            // 
            // rdbClientDropdown
            // 
            resources.ApplyResources(this.rdbClientDropdown, "rdbClientDropdown");
            this.rdbClientDropdown.Checked = true;
            this.rdbClientDropdown.Name = "rdbClientDropdown";
            this.rdbClientDropdown.TabStop = true;
            this.rdbClientDropdown.UseVisualStyleBackColor = true;
            this.rdbClientDropdown.CheckedChanged += new System.EventHandler(this.rdbSlctStoreDdl_CheckedChanged);
            // 
            // cboClients
            // 
            this.cboClients.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cboClients.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cboClients.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboClients.FormattingEnabled = true;
            resources.ApplyResources(this.cboClients, "cboClients");
            this.cboClients.Name = "cboClients";
            // 
            // pnlSubmitButton
            // 
            this.pnlSubmitButton.Controls.Add(this.btnSubmit);
            resources.ApplyResources(this.pnlSubmitButton, "pnlSubmitButton");
            this.pnlSubmitButton.Name = "pnlSubmitButton";
            // 
            // btnSubmit
            // 
            resources.ApplyResources(this.btnSubmit, "btnSubmit");
            this.btnSubmit.AutoEllipsis = true;
            this.btnSubmit.Name = "btnSubmit";
            this.btnSubmit.UseVisualStyleBackColor = true;
            this.btnSubmit.Click += new System.EventHandler(this.btnSubmit_Click);
            // 
            // iGridItems
            // 
            this.iGridItems.AutoResizeCols = true;
            this.iGridItems.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.iGridItems.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            resources.ApplyResources(this.iGridItems, "iGridItems");
            this.iGridItems.Name = "iGridItems";
            this.iGridItems.ReadOnly = true;
            this.iGridItems.RowMode = true;
            this.iGridItems.RowSelectionInCellMode = TenTec.Windows.iGridLib.iGRowSelectionInCellModeTypes.SingleRow;
            // 
            // FormCentralizedFilteringRulesStoreView
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange;
            this.Controls.Add(this.splitContainer1);
            this.Name = "FormCentralizedFilteringRulesStoreView";
            this.ShowInTaskbar = false;
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.pnlSearchOptions.ResumeLayout(false);
            this.pnlSearchOptions.PerformLayout();
            this.pnlSubmitButton.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridItems)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridPromotionsCol3ColHdrStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridPromotionsCol2ColHdrStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridPromotionsCol1ColHdrStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridPromotionsCol0ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridPromotionsCol3CellStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridPromotionsCol2CellStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridPromotionsCol1CellStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridPromotionsCol0CellStyle;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private CtrlClientGroupingHierarchy ctrlCGHierarchy;
        private System.Windows.Forms.Panel pnlSearchOptions;
        private System.Windows.Forms.RadioButton rdbClientTree;
        private System.Windows.Forms.RadioButton rdbClientDropdown;
        private System.Windows.Forms.ComboBox cboClients;
        private System.Windows.Forms.Panel pnlSubmitButton;
        private System.Windows.Forms.Button btnSubmit;
        private TenTec.Windows.iGridLib.iGrid iGridItems;
    }
}
