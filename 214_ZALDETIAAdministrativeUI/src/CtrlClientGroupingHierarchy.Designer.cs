namespace ZALDETIA.AdministrativeUI
{
    partial class CtrlClientGroupingHierarchy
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CtrlClientGroupingHierarchy));
            this.gbxMembers = new System.Windows.Forms.GroupBox();
            this.iGridMembership = new TenTec.Windows.iGridLib.iGrid();
            this.tlsGroupings = new System.Windows.Forms.ToolStrip();
            this.tsbExpandAll = new System.Windows.Forms.ToolStripButton();
            this.tsbContractAll = new System.Windows.Forms.ToolStripButton();
            this.tssSelectSeperator = new System.Windows.Forms.ToolStripSeparator();
            this.tslSelect = new System.Windows.Forms.ToolStripLabel();
            this.tsbSelectAll = new System.Windows.Forms.ToolStripButton();
            this.tsbSelectNone = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparatorEditClient = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripButtonEditClient = new System.Windows.Forms.ToolStripButton();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.cboHierarchy = new System.Windows.Forms.ToolStripComboBox();
            this.pnlOptions = new System.Windows.Forms.Panel();
            this.chkHideChk = new System.Windows.Forms.CheckBox();
            this.chkSelectAll = new System.Windows.Forms.CheckBox();
            this.chbAllClients = new System.Windows.Forms.CheckBox();
            this.gbxMembers.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridMembership)).BeginInit();
            this.tlsGroupings.SuspendLayout();
            this.pnlOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbxMembers
            // 
            this.gbxMembers.Controls.Add(this.iGridMembership);
            this.gbxMembers.Controls.Add(this.tlsGroupings);
            this.gbxMembers.Controls.Add(this.pnlOptions);
            resources.ApplyResources(this.gbxMembers, "gbxMembers");
            this.gbxMembers.Name = "gbxMembers";
            this.gbxMembers.TabStop = false;
            // 
            // iGridMembership
            // 
            resources.ApplyResources(this.iGridMembership, "iGridMembership");
            this.iGridMembership.ForeColor = System.Drawing.SystemColors.WindowText;
            this.iGridMembership.Header.Height = ((int)(resources.GetObject("iGridMembership.Header.Height")));
            this.iGridMembership.Name = "iGridMembership";
            this.iGridMembership.SortByLevels = true;
            this.iGridMembership.TabStop = false;
            this.iGridMembership.TreeCol = null;
            this.iGridMembership.TreeLines.Color = System.Drawing.SystemColors.WindowText;
            this.iGridMembership.Enter += new System.EventHandler(this.iGridMembership_Enter);
            this.iGridMembership.CellClick += new TenTec.Windows.iGridLib.iGCellClickEventHandler(this.iGridMembership_CellClick);
            this.iGridMembership.SelectionChanged += new System.EventHandler(this.iGridMembership_SelectionChanged);
            this.iGridMembership.KeyUp += new System.Windows.Forms.KeyEventHandler(this.iGridMembership_KeyUp);
            // 
            // tlsGroupings
            // 
            this.tlsGroupings.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbExpandAll,
            this.tsbContractAll,
            this.tssSelectSeperator,
            this.tslSelect,
            this.tsbSelectAll,
            this.tsbSelectNone,
            this.toolStripSeparatorEditClient,
            this.toolStripButtonEditClient,
            this.toolStripLabel1,
            this.cboHierarchy});
            resources.ApplyResources(this.tlsGroupings, "tlsGroupings");
            this.tlsGroupings.Name = "tlsGroupings";
            // 
            // tsbExpandAll
            // 
            this.tsbExpandAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.tsbExpandAll, "tsbExpandAll");
            this.tsbExpandAll.Name = "tsbExpandAll";
            this.tsbExpandAll.Click += new System.EventHandler(this.tsbExpandAll_Click);
            // 
            // tsbContractAll
            // 
            this.tsbContractAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.tsbContractAll, "tsbContractAll");
            this.tsbContractAll.Name = "tsbContractAll";
            this.tsbContractAll.Click += new System.EventHandler(this.tsbContractAll_Click);
            // 
            // tssSelectSeperator
            // 
            this.tssSelectSeperator.Name = "tssSelectSeperator";
            resources.ApplyResources(this.tssSelectSeperator, "tssSelectSeperator");
            // 
            // tslSelect
            // 
            this.tslSelect.Image = global::ZALDETIA.AdministrativeUI.Properties.Resources.XPSelect;
            this.tslSelect.Name = "tslSelect";
            resources.ApplyResources(this.tslSelect, "tslSelect");
            // 
            // tsbSelectAll
            // 
            this.tsbSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.tsbSelectAll, "tsbSelectAll");
            this.tsbSelectAll.Name = "tsbSelectAll";
            this.tsbSelectAll.Click += new System.EventHandler(this.tsbSelectAll_Click);
            // 
            // tsbSelectNone
            // 
            this.tsbSelectNone.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.tsbSelectNone, "tsbSelectNone");
            this.tsbSelectNone.Name = "tsbSelectNone";
            this.tsbSelectNone.Click += new System.EventHandler(this.tsbSelectNone_Click);
            // 
            // toolStripSeparatorEditClient
            // 
            this.toolStripSeparatorEditClient.Name = "toolStripSeparatorEditClient";
            resources.ApplyResources(this.toolStripSeparatorEditClient, "toolStripSeparatorEditClient");
            // 
            // toolStripButtonEditClient
            // 
            this.toolStripButtonEditClient.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.toolStripButtonEditClient, "toolStripButtonEditClient");
            this.toolStripButtonEditClient.Name = "toolStripButtonEditClient";
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
            // 
            // cboHierarchy
            // 
            this.cboHierarchy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboHierarchy.Name = "cboHierarchy";
            resources.ApplyResources(this.cboHierarchy, "cboHierarchy");
            this.cboHierarchy.SelectedIndexChanged += new System.EventHandler(this.cboHierarchy_SelectedIndexChanged);
            // 
            // pnlOptions
            // 
            this.pnlOptions.Controls.Add(this.chkHideChk);
            this.pnlOptions.Controls.Add(this.chkSelectAll);
            this.pnlOptions.Controls.Add(this.chbAllClients);
            resources.ApplyResources(this.pnlOptions, "pnlOptions");
            this.pnlOptions.Name = "pnlOptions";
            // 
            // chkHideChk
            // 
            resources.ApplyResources(this.chkHideChk, "chkHideChk");
            this.chkHideChk.Name = "chkHideChk";
            this.chkHideChk.UseVisualStyleBackColor = true;
            this.chkHideChk.CheckedChanged += new System.EventHandler(this.chkHideChk_CheckedChanged);
            // 
            // chkSelectAll
            // 
            resources.ApplyResources(this.chkSelectAll, "chkSelectAll");
            this.chkSelectAll.Name = "chkSelectAll";
            this.chkSelectAll.UseVisualStyleBackColor = true;
            this.chkSelectAll.CheckedChanged += new System.EventHandler(this.chkSelectAll_CheckedChanged);
            // 
            // chbAllClients
            // 
            resources.ApplyResources(this.chbAllClients, "chbAllClients");
            this.chbAllClients.Name = "chbAllClients";
            this.chbAllClients.UseVisualStyleBackColor = true;
            this.chbAllClients.CheckedChanged += new System.EventHandler(this.chbAllClients_CheckedChanged);
            // 
            // CtrlClientGroupingHierarchy
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbxMembers);
            this.Name = "CtrlClientGroupingHierarchy";
            this.gbxMembers.ResumeLayout(false);
            this.gbxMembers.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridMembership)).EndInit();
            this.tlsGroupings.ResumeLayout(false);
            this.tlsGroupings.PerformLayout();
            this.pnlOptions.ResumeLayout(false);
            this.pnlOptions.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.ToolStrip tlsGroupings;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparatorEditClient;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.ToolStripComboBox cboHierarchy;
        private System.Windows.Forms.Panel pnlOptions;
        public System.Windows.Forms.CheckBox chkSelectAll;
        private System.Windows.Forms.CheckBox chbAllClients;
        private System.Windows.Forms.ToolStripButton tsbExpandAll;
        private System.Windows.Forms.ToolStripButton tsbContractAll;
        private System.Windows.Forms.GroupBox gbxMembers;
        public TenTec.Windows.iGridLib.iGrid iGridMembership;
        public System.Windows.Forms.ToolStripButton toolStripButtonEditClient;
        public System.Windows.Forms.CheckBox chkHideChk;
        private System.Windows.Forms.ToolStripButton tsbSelectAll;
        private System.Windows.Forms.ToolStripButton tsbSelectNone;
        private System.Windows.Forms.ToolStripLabel tslSelect;
        private System.Windows.Forms.ToolStripSeparator tssSelectSeperator;
    }
}
