namespace ZALDETIA.AdministrativeUI
{
    partial class CtrlSearchByClient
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CtrlSearchByClient));
            this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.gbClient = new System.Windows.Forms.GroupBox();
            this.cbClients = new System.Windows.Forms.ComboBox();
            this.btnSearch = new System.Windows.Forms.Button();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.igCatalogs = new TenTec.Windows.iGridLib.iGrid();
            this.gbMachines = new System.Windows.Forms.GroupBox();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.tsbExpandAll = new System.Windows.Forms.ToolStripButton();
            this.tsbCollapseAll = new System.Windows.Forms.ToolStripButton();
            this.cbInconsitentFilter = new System.Windows.Forms.CheckBox();
            this.igMachines = new TenTec.Windows.iGridLib.iGrid();
            this.gbClient.SuspendLayout();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.igCatalogs)).BeginInit();
            this.gbMachines.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.igMachines)).BeginInit();
            this.SuspendLayout();
            // 
            // iGrid1DefaultCellStyle
            // 
            this.iGrid1DefaultCellStyle.Name = "iGrid1DefaultCellStyle";
            // 
            // iGrid1DefaultColHdrStyle
            // 
            this.iGrid1DefaultColHdrStyle.Name = "iGrid1DefaultColHdrStyle";
            // 
            // iGrid1RowTextColCellStyle
            // 
            this.iGrid1RowTextColCellStyle.Name = "iGrid1RowTextColCellStyle";
            // 
            // gbClient
            // 
            this.gbClient.Controls.Add(this.cbClients);
            this.gbClient.Controls.Add(this.btnSearch);
            resources.ApplyResources(this.gbClient, "gbClient");
            this.gbClient.Name = "gbClient";
            this.gbClient.TabStop = false;
            // 
            // cbClients
            // 
            this.cbClients.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.cbClients.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems;
            this.cbClients.DisplayMember = "ClientName";
            resources.ApplyResources(this.cbClients, "cbClients");
            this.cbClients.FormattingEnabled = true;
            this.cbClients.Name = "cbClients";
            this.cbClients.SelectedIndexChanged += new System.EventHandler(this.cbClients_SelectedIndexChanged);
            this.cbClients.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cbClients_KeyDown);
            // 
            // btnSearch
            // 
            resources.ApplyResources(this.btnSearch, "btnSearch");
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.UseVisualStyleBackColor = true;
            this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
            // 
            // groupBox2
            // 
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Controls.Add(this.igCatalogs);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // igCatalogs
            // 
            this.igCatalogs.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.igCatalogs.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            resources.ApplyResources(this.igCatalogs, "igCatalogs");
            this.igCatalogs.Name = "igCatalogs";
            this.igCatalogs.ReadOnly = true;
            // 
            // gbMachines
            // 
            resources.ApplyResources(this.gbMachines, "gbMachines");
            this.gbMachines.Controls.Add(this.toolStrip1);
            this.gbMachines.Controls.Add(this.cbInconsitentFilter);
            this.gbMachines.Controls.Add(this.igMachines);
            this.gbMachines.Name = "gbMachines";
            this.gbMachines.TabStop = false;
            // 
            // toolStrip1
            // 
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbExpandAll,
            this.tsbCollapseAll});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // tsbExpandAll
            // 
            this.tsbExpandAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.tsbExpandAll, "tsbExpandAll");
            this.tsbExpandAll.Name = "tsbExpandAll";
            this.tsbExpandAll.Click += new System.EventHandler(this.tsbExpandAll_Click);
            // 
            // tsbCollapseAll
            // 
            this.tsbCollapseAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.tsbCollapseAll, "tsbCollapseAll");
            this.tsbCollapseAll.Name = "tsbCollapseAll";
            this.tsbCollapseAll.Click += new System.EventHandler(this.tsbCollapseAll_Click);
            // 
            // cbInconsitentFilter
            // 
            resources.ApplyResources(this.cbInconsitentFilter, "cbInconsitentFilter");
            this.cbInconsitentFilter.Name = "cbInconsitentFilter";
            this.cbInconsitentFilter.UseVisualStyleBackColor = true;
            this.cbInconsitentFilter.CheckedChanged += new System.EventHandler(this.cbInconsitentFilter_CheckedChanged);
            // 
            // igMachines
            // 
            this.igMachines.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.igMachines.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            resources.ApplyResources(this.igMachines, "igMachines");
            this.igMachines.Name = "igMachines";
            this.igMachines.ReadOnly = true;
            // 
            // CtrlSearchByClient
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbClient);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.gbMachines);
            this.Name = "CtrlSearchByClient";
            this.gbClient.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.igCatalogs)).EndInit();
            this.gbMachines.ResumeLayout(false);
            this.gbMachines.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.igMachines)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
        private System.Windows.Forms.GroupBox gbClient;
        private System.Windows.Forms.ComboBox cbClients;
        private System.Windows.Forms.Button btnSearch;
        private System.Windows.Forms.GroupBox groupBox2;
        private TenTec.Windows.iGridLib.iGrid igCatalogs;
        private System.Windows.Forms.GroupBox gbMachines;
        private System.Windows.Forms.CheckBox cbInconsitentFilter;
        private TenTec.Windows.iGridLib.iGrid igMachines;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton tsbExpandAll;
        private System.Windows.Forms.ToolStripButton tsbCollapseAll;
    }
}
