namespace ZALDETIA.AdministrativeUI
{
    partial class CtrlClientGroupingManagement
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CtrlClientGroupingManagement));
            this.lvwGroupings = new System.Windows.Forms.ListView();
            this.columnHeaderPKGroupingID = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderGroupingName = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderGroupingType = new System.Windows.Forms.ColumnHeader();
            this.toolStripGroupings = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonAddGrouping = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonCopyGrouping = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonEditGrouping = new System.Windows.Forms.ToolStripButton();
            this.toolStripButtonDeleteGrouping = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparatorImportExport = new System.Windows.Forms.ToolStripSeparator();
            this.cboImportExport = new System.Windows.Forms.ToolStripDropDownButton();
            this.exportSelectGroupsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.importSelectGroupsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.exportToVendorsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.uploadToFTPServerToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.saveToLocalFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.importFromADistributorToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.downloadFromFTPServerToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.loadFromLocalFileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripViewChngHistory = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButtonViewChngHistory = new System.Windows.Forms.ToolStripButton();
            this.toolStripGroupings.SuspendLayout();
            this.SuspendLayout();
            // 
            // lvwGroupings
            // 
            this.lvwGroupings.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderPKGroupingID,
            this.columnHeaderGroupingName,
            this.columnHeaderGroupingType});
            resources.ApplyResources(this.lvwGroupings, "lvwGroupings");
            this.lvwGroupings.FullRowSelect = true;
            this.lvwGroupings.MultiSelect = false;
            this.lvwGroupings.Name = "lvwGroupings";
            this.lvwGroupings.UseCompatibleStateImageBehavior = false;
            this.lvwGroupings.View = System.Windows.Forms.View.Details;
            this.lvwGroupings.SelectedIndexChanged += new System.EventHandler(this.lvwGroupings_SelectedIndexChanged);
            this.lvwGroupings.DoubleClick += new System.EventHandler(this.lvwGroupings_DoubleClick);
            this.lvwGroupings.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvwGroupings_ColumnClick);
            // 
            // columnHeaderPKGroupingID
            // 
            resources.ApplyResources(this.columnHeaderPKGroupingID, "columnHeaderPKGroupingID");
            // 
            // columnHeaderGroupingName
            // 
            resources.ApplyResources(this.columnHeaderGroupingName, "columnHeaderGroupingName");
            // 
            // columnHeaderGroupingType
            // 
            resources.ApplyResources(this.columnHeaderGroupingType, "columnHeaderGroupingType");
            // 
            // toolStripGroupings
            // 
            this.toolStripGroupings.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonAddGrouping,
            this.toolStripButtonCopyGrouping,
            this.toolStripButtonEditGrouping,
            this.toolStripButtonDeleteGrouping,
            this.toolStripSeparatorImportExport,
            this.cboImportExport,
            this.toolStripViewChngHistory,
            this.toolStripButtonViewChngHistory});
            resources.ApplyResources(this.toolStripGroupings, "toolStripGroupings");
            this.toolStripGroupings.Name = "toolStripGroupings";
            this.toolStripGroupings.TabStop = true;
            // 
            // toolStripButtonAddGrouping
            // 
            resources.ApplyResources(this.toolStripButtonAddGrouping, "toolStripButtonAddGrouping");
            this.toolStripButtonAddGrouping.Name = "toolStripButtonAddGrouping";
            this.toolStripButtonAddGrouping.Click += new System.EventHandler(this.toolStripButtonAddGrouping_Click);
            // 
            // toolStripButtonCopyGrouping
            // 
            resources.ApplyResources(this.toolStripButtonCopyGrouping, "toolStripButtonCopyGrouping");
            this.toolStripButtonCopyGrouping.Name = "toolStripButtonCopyGrouping";
            this.toolStripButtonCopyGrouping.Click += new System.EventHandler(this.toolStripButtonCopyGrouping_Click);
            // 
            // toolStripButtonEditGrouping
            // 
            resources.ApplyResources(this.toolStripButtonEditGrouping, "toolStripButtonEditGrouping");
            this.toolStripButtonEditGrouping.Name = "toolStripButtonEditGrouping";
            this.toolStripButtonEditGrouping.Click += new System.EventHandler(this.toolStripButtonEditGrouping_Click);
            // 
            // toolStripButtonDeleteGrouping
            // 
            this.toolStripButtonDeleteGrouping.Image = global::ZALDETIA.AdministrativeUI.Properties.Resources.XPDelete;
            resources.ApplyResources(this.toolStripButtonDeleteGrouping, "toolStripButtonDeleteGrouping");
            this.toolStripButtonDeleteGrouping.Name = "toolStripButtonDeleteGrouping";
            this.toolStripButtonDeleteGrouping.Click += new System.EventHandler(this.toolStripButtonDeleteGrouping_Click);
            // 
            // toolStripSeparatorImportExport
            // 
            this.toolStripSeparatorImportExport.Name = "toolStripSeparatorImportExport";
            resources.ApplyResources(this.toolStripSeparatorImportExport, "toolStripSeparatorImportExport");
            // 
            // cboImportExport
            // 
            this.cboImportExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.cboImportExport.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.exportSelectGroupsToolStripMenuItem,
            this.importSelectGroupsToolStripMenuItem,
            this.exportToVendorsToolStripMenuItem,
            this.importFromADistributorToolStripMenuItem});
            resources.ApplyResources(this.cboImportExport, "cboImportExport");
            this.cboImportExport.Name = "cboImportExport";
            // 
            // exportSelectGroupsToolStripMenuItem
            // 
            this.exportSelectGroupsToolStripMenuItem.Name = "exportSelectGroupsToolStripMenuItem";
            resources.ApplyResources(this.exportSelectGroupsToolStripMenuItem, "exportSelectGroupsToolStripMenuItem");
            this.exportSelectGroupsToolStripMenuItem.Click += new System.EventHandler(this.exportSelectGroupsToolStripMenuItem_Click);
            // 
            // importSelectGroupsToolStripMenuItem
            // 
            this.importSelectGroupsToolStripMenuItem.Name = "importSelectGroupsToolStripMenuItem";
            resources.ApplyResources(this.importSelectGroupsToolStripMenuItem, "importSelectGroupsToolStripMenuItem");
            this.importSelectGroupsToolStripMenuItem.Click += new System.EventHandler(this.importSelectGroupsToolStripMenuItem_Click);
            // 
            // exportToVendorsToolStripMenuItem
            // 
            this.exportToVendorsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.uploadToFTPServerToolStripMenuItem,
            this.saveToLocalFileToolStripMenuItem});
            this.exportToVendorsToolStripMenuItem.Name = "exportToVendorsToolStripMenuItem";
            resources.ApplyResources(this.exportToVendorsToolStripMenuItem, "exportToVendorsToolStripMenuItem");
            // 
            // uploadToFTPServerToolStripMenuItem
            // 
            this.uploadToFTPServerToolStripMenuItem.Name = "uploadToFTPServerToolStripMenuItem";
            resources.ApplyResources(this.uploadToFTPServerToolStripMenuItem, "uploadToFTPServerToolStripMenuItem");
            this.uploadToFTPServerToolStripMenuItem.Click += new System.EventHandler(this.uploadToFTPServerToolStripMenuItem_Click);
            // 
            // saveToLocalFileToolStripMenuItem
            // 
            this.saveToLocalFileToolStripMenuItem.Name = "saveToLocalFileToolStripMenuItem";
            resources.ApplyResources(this.saveToLocalFileToolStripMenuItem, "saveToLocalFileToolStripMenuItem");
            this.saveToLocalFileToolStripMenuItem.Click += new System.EventHandler(this.saveToLocalFileToolStripMenuItem_Click);
            // 
            // importFromADistributorToolStripMenuItem
            // 
            this.importFromADistributorToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.downloadFromFTPServerToolStripMenuItem,
            this.loadFromLocalFileToolStripMenuItem});
            this.importFromADistributorToolStripMenuItem.Name = "importFromADistributorToolStripMenuItem";
            resources.ApplyResources(this.importFromADistributorToolStripMenuItem, "importFromADistributorToolStripMenuItem");
            // 
            // downloadFromFTPServerToolStripMenuItem
            // 
            this.downloadFromFTPServerToolStripMenuItem.Name = "downloadFromFTPServerToolStripMenuItem";
            resources.ApplyResources(this.downloadFromFTPServerToolStripMenuItem, "downloadFromFTPServerToolStripMenuItem");
            this.downloadFromFTPServerToolStripMenuItem.Click += new System.EventHandler(this.downloadFromFTPServerToolStripMenuItem_Click);
            // 
            // loadFromLocalFileToolStripMenuItem
            // 
            this.loadFromLocalFileToolStripMenuItem.Name = "loadFromLocalFileToolStripMenuItem";
            resources.ApplyResources(this.loadFromLocalFileToolStripMenuItem, "loadFromLocalFileToolStripMenuItem");
            this.loadFromLocalFileToolStripMenuItem.Click += new System.EventHandler(this.loadFromLocalFileToolStripMenuItem_Click);
            // 
            // toolStripViewChngHistory
            // 
            this.toolStripViewChngHistory.Name = "toolStripViewChngHistory";
            resources.ApplyResources(this.toolStripViewChngHistory, "toolStripViewChngHistory");
            // 
            // toolStripButtonViewChngHistory
            // 
            resources.ApplyResources(this.toolStripButtonViewChngHistory, "toolStripButtonViewChngHistory");
            this.toolStripButtonViewChngHistory.Name = "toolStripButtonViewChngHistory";
            this.toolStripButtonViewChngHistory.Click += new System.EventHandler(this.toolStripButtonViewChngHistory_Click);
            // 
            // CtrlClientGroupingManagement
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lvwGroupings);
            this.Controls.Add(this.toolStripGroupings);
            this.Name = "FormClientGroupingManagement";
            this.toolStripGroupings.ResumeLayout(false);
            this.toolStripGroupings.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ListView lvwGroupings;
        private System.Windows.Forms.ColumnHeader columnHeaderGroupingName;
        private System.Windows.Forms.ColumnHeader columnHeaderGroupingType;
        private System.Windows.Forms.ToolStrip toolStripGroupings;
        private System.Windows.Forms.ToolStripButton toolStripButtonAddGrouping;
        private System.Windows.Forms.ToolStripButton toolStripButtonCopyGrouping;
        private System.Windows.Forms.ToolStripButton toolStripButtonEditGrouping;
        private System.Windows.Forms.ToolStripButton toolStripButtonDeleteGrouping;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparatorImportExport;
        private System.Windows.Forms.ToolStripDropDownButton cboImportExport;
        private System.Windows.Forms.ToolStripMenuItem importSelectGroupsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem importFromADistributorToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem exportSelectGroupsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem exportToVendorsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem downloadFromFTPServerToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem loadFromLocalFileToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem uploadToFTPServerToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem saveToLocalFileToolStripMenuItem;
        private System.Windows.Forms.ColumnHeader columnHeaderPKGroupingID;
        private System.Windows.Forms.ToolStripButton toolStripButtonViewChngHistory;
        private System.Windows.Forms.ToolStripSeparator toolStripViewChngHistory;
    }
}
