namespace ZALDETIA.AdministrativeUI
{
    partial class FormCatalogVersionFilteringRulesStoreView
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose( bool disposing )
        {
            if ( disposing && ( components != null ) )
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCatalogVersionFilteringRulesStoreView));
            this.pnlLeft = new System.Windows.Forms.Panel();
            this.ctrlCGHierarchy = new ZALDETIA.AdministrativeUI.CtrlClientGroupingHierarchy();
            this.pnlSubmitButton = new System.Windows.Forms.Panel();
            this.btnSubmit = new System.Windows.Forms.Button();
            this.pnlSearchOptions = new System.Windows.Forms.Panel();
            this.chkIncludeInactiveRules = new System.Windows.Forms.CheckBox();
            this.rdbClientTree = new System.Windows.Forms.RadioButton();
            this.rdbClientDropdown = new System.Windows.Forms.RadioButton();
            this.cboClients = new System.Windows.Forms.ComboBox();
            this.pnlRight = new System.Windows.Forms.Panel();
            this.scGuidItems = new System.Windows.Forms.SplitContainer();
            this.gbCatalogVersion = new System.Windows.Forms.GroupBox();
            this.iCatalogVersionGridItems = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.gbProductFilterVersion = new System.Windows.Forms.GroupBox();
            this.iProductFilterVersionGridItems = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle1 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle1 = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle1 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridPromotionsCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridPromotionsCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridPromotionsCol2ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridPromotionsCol3ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridPromotionsCol3CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridPromotionsCol2CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridPromotionsCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridPromotionsCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.pnlLeft.SuspendLayout();
            this.pnlSubmitButton.SuspendLayout();
            this.pnlSearchOptions.SuspendLayout();
            this.pnlRight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scGuidItems)).BeginInit();
            this.scGuidItems.Panel1.SuspendLayout();
            this.scGuidItems.Panel2.SuspendLayout();
            this.scGuidItems.SuspendLayout();
            this.gbCatalogVersion.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iCatalogVersionGridItems)).BeginInit();
            this.gbProductFilterVersion.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iProductFilterVersionGridItems)).BeginInit();
            this.SuspendLayout();
            // 
            // pnlLeft
            // 
            this.pnlLeft.Controls.Add(this.ctrlCGHierarchy);
            this.pnlLeft.Controls.Add(this.pnlSubmitButton);
            this.pnlLeft.Controls.Add(this.pnlSearchOptions);
            resources.ApplyResources(this.pnlLeft, "pnlLeft");
            this.pnlLeft.Name = "pnlLeft";
            // 
            // ctrlCGHierarchy
            // 
            this.ctrlCGHierarchy.ClientFilter = ZALDETIA.CommonLibrary.ClientFilter.ShowAll;
            resources.ApplyResources(this.ctrlCGHierarchy, "ctrlCGHierarchy");
            this.ctrlCGHierarchy.Name = "ctrlCGHierarchy";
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
            // pnlSearchOptions
            // 
            this.pnlSearchOptions.Controls.Add(this.chkIncludeInactiveRules);
            this.pnlSearchOptions.Controls.Add(this.rdbClientTree);
            this.pnlSearchOptions.Controls.Add(this.rdbClientDropdown);
            this.pnlSearchOptions.Controls.Add(this.cboClients);
            resources.ApplyResources(this.pnlSearchOptions, "pnlSearchOptions");
            this.pnlSearchOptions.Name = "pnlSearchOptions";
            // 
            // chkIncludeInactiveRules
            // 
            resources.ApplyResources(this.chkIncludeInactiveRules, "chkIncludeInactiveRules");
            this.chkIncludeInactiveRules.Name = "chkIncludeInactiveRules";
            this.chkIncludeInactiveRules.UseVisualStyleBackColor = true;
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
            // pnlRight
            // 
            resources.ApplyResources(this.pnlRight, "pnlRight");
            this.pnlRight.Controls.Add(this.scGuidItems);
            this.pnlRight.Name = "pnlRight";
            // 
            // scGuidItems
            // 
            resources.ApplyResources(this.scGuidItems, "scGuidItems");
            this.scGuidItems.Name = "scGuidItems";
            // 
            // scGuidItems.Panel1
            // 
            this.scGuidItems.Panel1.Controls.Add(this.gbCatalogVersion);
            // 
            // scGuidItems.Panel2
            // 
            this.scGuidItems.Panel2.Controls.Add(this.gbProductFilterVersion);
            // 
            // gbCatalogVersion
            // 
            resources.ApplyResources(this.gbCatalogVersion, "gbCatalogVersion");
            this.gbCatalogVersion.Controls.Add(this.iCatalogVersionGridItems);
            this.gbCatalogVersion.ForeColor = System.Drawing.SystemColors.ControlText;
            this.gbCatalogVersion.Name = "gbCatalogVersion";
            this.gbCatalogVersion.TabStop = false;
            // 
            // iCatalogVersionGridItems
            // 
            this.iCatalogVersionGridItems.AutoResizeCols = true;
            this.iCatalogVersionGridItems.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.iCatalogVersionGridItems.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            resources.ApplyResources(this.iCatalogVersionGridItems, "iCatalogVersionGridItems");
            this.iCatalogVersionGridItems.Name = "iCatalogVersionGridItems";
            this.iCatalogVersionGridItems.ReadOnly = true;
            this.iCatalogVersionGridItems.RowMode = true;
            this.iCatalogVersionGridItems.RowSelectionInCellMode = TenTec.Windows.iGridLib.iGRowSelectionInCellModeTypes.SingleRow;
            // 
            // gbProductFilterVersion
            // 
            resources.ApplyResources(this.gbProductFilterVersion, "gbProductFilterVersion");
            this.gbProductFilterVersion.Controls.Add(this.iProductFilterVersionGridItems);
            this.gbProductFilterVersion.Name = "gbProductFilterVersion";
            this.gbProductFilterVersion.TabStop = false;
            // 
            // iProductFilterVersionGridItems
            // 
            this.iProductFilterVersionGridItems.AutoResizeCols = true;
            this.iProductFilterVersionGridItems.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle1;
            this.iProductFilterVersionGridItems.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle1;
            resources.ApplyResources(this.iProductFilterVersionGridItems, "iProductFilterVersionGridItems");
            this.iProductFilterVersionGridItems.Name = "iProductFilterVersionGridItems";
            this.iProductFilterVersionGridItems.ReadOnly = true;
            this.iProductFilterVersionGridItems.RowMode = true;
            this.iProductFilterVersionGridItems.RowSelectionInCellMode = TenTec.Windows.iGridLib.iGRowSelectionInCellModeTypes.SingleRow;
            // 
            // FormCatalogVersionFilteringRulesStoreView
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange;
            this.Controls.Add(this.pnlRight);
            this.Controls.Add(this.pnlLeft);
            this.Name = "FormCatalogVersionFilteringRulesStoreView";
            this.ShowInTaskbar = false;
            this.pnlLeft.ResumeLayout(false);
            this.pnlSubmitButton.ResumeLayout(false);
            this.pnlSearchOptions.ResumeLayout(false);
            this.pnlSearchOptions.PerformLayout();
            this.pnlRight.ResumeLayout(false);
            this.scGuidItems.Panel1.ResumeLayout(false);
            this.scGuidItems.Panel1.PerformLayout();
            this.scGuidItems.Panel2.ResumeLayout(false);
            this.scGuidItems.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scGuidItems)).EndInit();
            this.scGuidItems.ResumeLayout(false);
            this.gbCatalogVersion.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iCatalogVersionGridItems)).EndInit();
            this.gbProductFilterVersion.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iProductFilterVersionGridItems)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Panel pnlLeft;
        private System.Windows.Forms.Panel pnlSearchOptions;
        private System.Windows.Forms.RadioButton rdbClientTree;
        private System.Windows.Forms.RadioButton rdbClientDropdown;
        private System.Windows.Forms.ComboBox cboClients;
        private CtrlClientGroupingHierarchy ctrlCGHierarchy;
        private System.Windows.Forms.Panel pnlSubmitButton;
        private System.Windows.Forms.Button btnSubmit;
        private System.Windows.Forms.Panel pnlRight;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGrid iProductFilterVersionGridItems;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle1;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle1;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle1;
        private System.Windows.Forms.SplitContainer scGuidItems;
        private System.Windows.Forms.GroupBox gbProductFilterVersion;
        private System.Windows.Forms.CheckBox chkIncludeInactiveRules;
        private TenTec.Windows.iGridLib.iGrid iCatalogVersionGridItems;
        private System.Windows.Forms.GroupBox gbCatalogVersion;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridPromotionsCol0ColHdrStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridPromotionsCol1ColHdrStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridPromotionsCol2ColHdrStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridPromotionsCol3ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridPromotionsCol3CellStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridPromotionsCol2CellStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridPromotionsCol1CellStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridPromotionsCol0CellStyle;
        
    }
}
