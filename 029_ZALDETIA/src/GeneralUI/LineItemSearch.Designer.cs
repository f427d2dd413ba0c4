namespace ZALDETIA.GeneralUI
{
    partial class LineItemSearch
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
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LineItemSearch));
            System.Windows.Forms.DataGridViewCellStyle alternatingCellStyle = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle limCellStyle = new System.Windows.Forms.DataGridViewCellStyle();
            this.btnOpen = new System.Windows.Forms.Button();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnFind = new System.Windows.Forms.Button();
            this.btnNewSearch = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.gbxResults = new System.Windows.Forms.GroupBox();
            this.grdvResults = new System.Windows.Forms.DataGridView();
            this.colQuoteID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colLIMID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colLineItemID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.mnuResults = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.menuItemCopySelected = new System.Windows.Forms.ToolStripMenuItem();
            this.gbxSearch = new System.Windows.Forms.GroupBox();
            this.propctlSearch = new DorroTo.PropControl.PropControl();
            this.pnlControl = new System.Windows.Forms.Panel();
            this.pnlButtons.SuspendLayout();
            this.gbxResults.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grdvResults)).BeginInit();
            this.mnuResults.SuspendLayout();
            this.gbxSearch.SuspendLayout();
            this.pnlControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOpen
            // 
            resources.ApplyResources(this.btnOpen, "btnOpen");
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);
            // 
            // pnlButtons
            // 
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Controls.Add(this.btnFind);
            this.pnlButtons.Controls.Add(this.btnNewSearch);
            this.pnlButtons.Controls.Add(this.btnCancel);
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnFind
            // 
            resources.ApplyResources(this.btnFind, "btnFind");
            this.btnFind.Name = "btnFind";
            this.btnFind.Click += new System.EventHandler(this.btnFind_Click);
            // 
            // btnNewSearch
            // 
            resources.ApplyResources(this.btnNewSearch, "btnNewSearch");
            this.btnNewSearch.Name = "btnNewSearch";
            this.btnNewSearch.Click += new System.EventHandler(this.btnNewSearch_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // gbxResults
            // 
            resources.ApplyResources(this.gbxResults, "gbxResults");
            this.gbxResults.Controls.Add(this.grdvResults);
            this.gbxResults.Name = "gbxResults";
            this.gbxResults.TabStop = false;
            // 
            // grdvResults
            // 
            this.grdvResults.AllowUserToAddRows = false;
            this.grdvResults.AllowUserToDeleteRows = false;
            this.grdvResults.AllowUserToOrderColumns = true;
            alternatingCellStyle.BackColor = System.Drawing.Color.LightGreen;
            this.grdvResults.AlternatingRowsDefaultCellStyle = alternatingCellStyle;
            this.grdvResults.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader;
            this.grdvResults.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.grdvResults.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colQuoteID,
            this.colLIMID,
            this.colLineItemID});
            this.grdvResults.ContextMenuStrip = this.mnuResults;
            resources.ApplyResources(this.grdvResults, "grdvResults");
            this.grdvResults.Name = "grdvResults";
            this.grdvResults.RowHeadersVisible = false;
            this.grdvResults.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.grdvResults.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.grdvResults_CellDoubleClick);
            this.grdvResults.SelectionChanged += new System.EventHandler(this.grdvResults_SelectionChanged);
            // 
            // colQuoteID
            // 
            this.colQuoteID.DataPropertyName = "QuoteID";
            resources.ApplyResources(this.colQuoteID, "colQuoteID");
            this.colQuoteID.Name = "colQuoteID";
            this.colQuoteID.ReadOnly = true;
            this.colQuoteID.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colQuoteID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // colLIMID
            // 
            this.colLIMID.DataPropertyName = "LineItemMasterID";
            limCellStyle.NullValue = null;
            this.colLIMID.DefaultCellStyle = limCellStyle;
            resources.ApplyResources(this.colLIMID, "colLIMID");
            this.colLIMID.Name = "colLIMID";
            this.colLIMID.ReadOnly = true;
            this.colLIMID.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colLIMID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // colLineItemID
            // 
            this.colLineItemID.DataPropertyName = "LineItemID";
            resources.ApplyResources(this.colLineItemID, "colLineItemID");
            this.colLineItemID.Name = "colLineItemID";
            this.colLineItemID.ReadOnly = true;
            this.colLineItemID.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.colLineItemID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // mnuResults
            // 
            this.mnuResults.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.menuItemCopySelected});
            this.mnuResults.Name = "mnuResults";
            resources.ApplyResources(this.mnuResults, "mnuResults");
            // 
            // menuItemCopySelected
            // 
            this.menuItemCopySelected.Name = "menuItemCopySelected";
            resources.ApplyResources(this.menuItemCopySelected, "menuItemCopySelected");
            this.menuItemCopySelected.Click += new System.EventHandler(this.menuItemCopySelected_Click);
            // 
            // gbxSearch
            // 
            resources.ApplyResources(this.gbxSearch, "gbxSearch");
            this.gbxSearch.Controls.Add(this.propctlSearch);
            this.gbxSearch.Name = "gbxSearch";
            this.gbxSearch.TabStop = false;
            // 
            // propctlSearch
            // 
            this.propctlSearch.AutoAdvanceToAnyProperty = false;
            this.propctlSearch.BackColor = System.Drawing.SystemColors.ControlLightLight;
            resources.ApplyResources(this.propctlSearch, "propctlSearch");
            this.propctlSearch.EnableAutoAdvance = false;
            this.propctlSearch.HelpDisabled = false;
            this.propctlSearch.HideSelection = true;
            this.propctlSearch.Name = "propctlSearch";
            this.propctlSearch.SelectedID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.propctlSearch.PropertyChanged += new DorroTo.PropControl.PropControl.OnPropertyChangeHandler(this.OnPropChangedMe);
            // 
            // pnlControl
            // 
            this.pnlControl.Controls.Add(this.btnOpen);
            this.pnlControl.Controls.Add(this.pnlButtons);
            this.pnlControl.Controls.Add(this.gbxResults);
            this.pnlControl.Controls.Add(this.gbxSearch);
            resources.ApplyResources(this.pnlControl, "pnlControl");
            this.pnlControl.Name = "pnlControl";
            // 
            // LineItemSearch
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlControl);
            this.Name = "LineItemSearch";
            this.pnlButtons.ResumeLayout(false);
            this.gbxResults.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grdvResults)).EndInit();
            this.mnuResults.ResumeLayout(false);
            this.gbxSearch.ResumeLayout(false);
            this.pnlControl.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion

        private System.Windows.Forms.Button btnOpen;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnFind;
        private System.Windows.Forms.Button btnNewSearch;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.GroupBox gbxResults;
        private System.Windows.Forms.DataGridView grdvResults;
        private System.Windows.Forms.GroupBox gbxSearch;
        private DorroTo.PropControl.PropControl propctlSearch;
        private System.Windows.Forms.Panel pnlControl;
        private System.Windows.Forms.DataGridViewTextBoxColumn colQuoteID;
        private System.Windows.Forms.DataGridViewTextBoxColumn colLIMID;
        private System.Windows.Forms.DataGridViewTextBoxColumn colLineItemID;
        private System.Windows.Forms.ContextMenuStrip mnuResults;
        private System.Windows.Forms.ToolStripMenuItem menuItemCopySelected;
    }
}
