namespace ZALDETIA.AdministrativeUI
{
    partial class CtrlCatalogVersionFilteringRules
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.ToolStripButton btnAdd;
        private System.Windows.Forms.ToolStripButton btnStoreView;
        private System.Windows.Forms.ToolStripButton btnEdit;
        private System.Windows.Forms.ToolStripComboBox cboBrand;
        private System.Windows.Forms.ToolStripButton tsbHistory;
        private System.Windows.Forms.ToolStripButton btnDelete;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.ToolStripComboBox cboVersionType;
        private System.Windows.Forms.ToolStrip tlsMenu;
        private System.Windows.Forms.ToolStripLabel toolStripLabel2;
        private System.Windows.Forms.ToolStripButton tsbViewPKStatus;
        private TenTec.Windows.iGridLib.iGrid grdRules;
        private System.Windows.Forms.ContextMenuStrip mnuRightClick;
        private System.Windows.Forms.ToolStripMenuItem mnuAdd;
        private System.Windows.Forms.ToolStripMenuItem mnuEdit;
        private System.Windows.Forms.ToolStripMenuItem mnuDelete;
        private System.Windows.Forms.Button btnCancel;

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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CtrlCatalogVersionFilteringRules));
            this.btnAdd = new System.Windows.Forms.ToolStripButton();
            this.grdRules = new TenTec.Windows.iGridLib.iGrid();
            this.mnuRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.btnEdit = new System.Windows.Forms.ToolStripButton();
            this.cboBrand = new System.Windows.Forms.ToolStripComboBox();
            this.tsbHistory = new System.Windows.Forms.ToolStripButton();
            this.btnDelete = new System.Windows.Forms.ToolStripButton();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.btnStoreView = new System.Windows.Forms.ToolStripButton();
            this.cboVersionType = new System.Windows.Forms.ToolStripComboBox();
            this.tlsMenu = new System.Windows.Forms.ToolStrip();
            this.toolStripLabel2 = new System.Windows.Forms.ToolStripLabel();
            this.tsbViewPKStatus = new System.Windows.Forms.ToolStripButton();
            this.btnCancel = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.grdRules)).BeginInit();
            this.mnuRightClick.SuspendLayout();
            this.tlsMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // grdRules
            // 
            this.grdRules.ContextMenuStrip = this.mnuRightClick;
            this.grdRules.DefaultAutoGroupRow.Height = 19;
            this.grdRules.DefaultRow.Height = ((int)(resources.GetObject("resource.Height")));
            this.grdRules.DefaultRow.NormalCellHeight = ((int)(resources.GetObject("resource.NormalCellHeight")));
            resources.ApplyResources(this.grdRules, "grdRules");
            this.grdRules.Header.Height = ((int)(resources.GetObject("grdRules.Header.Height")));
            this.grdRules.Header.HotTrackFlags = TenTec.Windows.iGridLib.iGHdrHotTrackFlags.None;
            this.grdRules.Name = "grdRules";
            this.grdRules.ReadOnly = true;
            this.grdRules.RowHeader.Visible = true;
            this.grdRules.RowHeader.Width = ((int)(resources.GetObject("grdRules.RowHeader.Width")));
            this.grdRules.RowMode = true;
            this.grdRules.CellDoubleClick += new TenTec.Windows.iGridLib.iGCellDoubleClickEventHandler(this.grdRules_CellDoubleClick);
            this.grdRules.CustomSort += new TenTec.Windows.iGridLib.iGCustomSortEventHandler(this.fGrid_CustomSort);
            // 
            // mnuRightClick
            // 
            this.mnuRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuAdd,
            this.mnuEdit,
            this.mnuDelete});
            this.mnuRightClick.Name = "mnuRightClick";
            resources.ApplyResources(this.mnuRightClick, "mnuRightClick");
            // 
            // mnuAdd
            // 
            this.mnuAdd.Name = "mnuAdd";
            resources.ApplyResources(this.mnuAdd, "mnuAdd");
            this.mnuAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // mnuEdit
            // 
            this.mnuEdit.Name = "mnuEdit";
            resources.ApplyResources(this.mnuEdit, "mnuEdit");
            this.mnuEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // mnuDelete
            // 
            this.mnuDelete.Name = "mnuDelete";
            resources.ApplyResources(this.mnuDelete, "mnuDelete");
            this.mnuDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // btnEdit
            // 
            resources.ApplyResources(this.btnEdit, "btnEdit");
            this.btnEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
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
            // tsbHistory
            // 
            resources.ApplyResources(this.tsbHistory, "tsbHistory");
            this.tsbHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.tsbHistory.Name = "tsbHistory";
            this.tsbHistory.Click += new System.EventHandler(this.tsbHistory_Click);
            // 
            // btnDelete
            // 
            resources.ApplyResources(this.btnDelete, "btnDelete");
            this.btnDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
            // 
            // btnStoreView
            // 
            resources.ApplyResources(this.btnStoreView, "btnStoreView");
            this.btnStoreView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.btnStoreView.Name = "btnStoreView";
            this.btnStoreView.Click += new System.EventHandler(this.btnStoreView_Click);
            // 
            // cboVersionType
            // 
            this.cboVersionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboVersionType.Items.AddRange(new object[] {
            resources.GetString("cboVersionType.Items")});
            this.cboVersionType.Margin = new System.Windows.Forms.Padding( 1, 0, 8, 0);
            this.cboVersionType.Name = "cboVersionType";
            resources.ApplyResources(this.cboVersionType, "cboVersionType");
            this.cboVersionType.SelectedIndexChanged += new System.EventHandler(this.cboVersionType_SelectedIndexChanged);
            // 
            // tlsMenu
            // 
            this.tlsMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabel2,
            this.cboVersionType,
            this.toolStripLabel1,
            this.cboBrand,
            this.btnAdd,
            this.btnEdit,
            this.btnDelete,
            this.btnStoreView,
            this.tsbHistory,
            this.tsbViewPKStatus});
            resources.ApplyResources(this.tlsMenu, "tlsMenu");
            this.tlsMenu.Name = "tlsMenu";
            this.tlsMenu.TabStop = true;
            // 
            // toolStripLabel2
            // 
            this.toolStripLabel2.Name = "toolStripLabel2";
            resources.ApplyResources(this.toolStripLabel2, "toolStripLabel2");
            // 
            // tsbViewPKStatus
            // 
            resources.ApplyResources(this.tsbViewPKStatus, "tsbViewPKStatus");
            this.tsbViewPKStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            this.tsbViewPKStatus.Name = "tsbViewPKStatus";
            this.tsbViewPKStatus.Click += new System.EventHandler(this.tsbViewPKStatus_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // CtrlCatalogVersionFilteringRules
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grdRules);
            this.Controls.Add(this.tlsMenu);
            this.Controls.Add(this.btnCancel);
            this.Name = "CtrlCatalogVersionFilteringRules";
            ((System.ComponentModel.ISupportInitialize)(this.grdRules)).EndInit();
            this.mnuRightClick.ResumeLayout(false);
            this.tlsMenu.ResumeLayout(false);
            this.tlsMenu.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
