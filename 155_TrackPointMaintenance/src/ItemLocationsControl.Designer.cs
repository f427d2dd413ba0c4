namespace TrackPointMaintenance
{
    partial class ItemLocationsControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        ///  Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (m_dsTrackPoint != null)
            {
                m_dsTrackPoint.Tables[SharedConstants.ITEMLOCATIONS_TABLE].TableNewRow -= new System.Data.DataTableNewRowEventHandler(ItemLocationsControl_TableNewRow);
            }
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
            this.dgvItemLocations = new System.Windows.Forms.DataGridView();
            this.chLocation = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chILAvailableQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chOnHandQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILWIPQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILCommitedQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILOrderedQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILScrapQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILGLAccountNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILUsagePerWeek = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILReorderPoint = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILReorderPointUnitID = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chILDefaultLocation = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chILDefaultVendorID = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chInventoryRequestMethod = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chSourceLocation = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chRequestTrigger = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chReplenishAmount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chKanBanMinQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chKanBanMaxQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILRecentCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILMaximumOnHandQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILReceivedQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILFixedReorderQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILMinimumReorderQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chBinLocation = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chILAllocatedQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chItemLocationItemMasterID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dgvItemLocations)).BeginInit();
            this.SuspendLayout();
            // 
            // dgvItemLocations
            // 
            this.dgvItemLocations.AllowUserToResizeRows = false;
            this.dgvItemLocations.BackgroundColor = System.Drawing.Color.White;
            this.dgvItemLocations.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
            this.dgvItemLocations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvItemLocations.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chLocation,
            this.chILAvailableQuantity,
            this.chOnHandQuantity,
            this.chILWIPQuantity,
            this.chILCommitedQuantity,
            this.chILOrderedQuantity,
            this.chILScrapQty,
            this.chILGLAccountNumber,
            this.chILUsagePerWeek,
            this.chILReorderPoint,
            this.chILReorderPointUnitID,
            this.chILDefaultLocation,
            this.chILDefaultVendorID,
            this.chInventoryRequestMethod,
            this.chSourceLocation,
            this.chRequestTrigger,
            this.chReplenishAmount,
            this.chKanBanMinQty,
            this.chKanBanMaxQty,
            this.chILRecentCost,
            this.chILMaximumOnHandQuantity,
            this.chILReceivedQuantity,
            this.chILFixedReorderQuantity,
            this.chILMinimumReorderQuantity,
            this.chBinLocation,
            this.chILAllocatedQuantity,
            this.chItemLocationItemMasterID});
            this.dgvItemLocations.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvItemLocations.Location = new System.Drawing.Point(0, 0);
            this.dgvItemLocations.Name = "dgvItemLocations";
            this.dgvItemLocations.Size = new System.Drawing.Size(870, 160);
            this.dgvItemLocations.TabIndex = 2;
            this.dgvItemLocations.CellValueChanged += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvItemLocations_CellValueChanged);
            this.dgvItemLocations.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvItemLocations_CellBeginEdit);
            this.dgvItemLocations.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvItemLocations_CellFormatting);
            this.dgvItemLocations.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvItemLocations_CellValidating);
            this.dgvItemLocations.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvItemLocations_CellEndEdit);
            this.dgvItemLocations.CurrentCellDirtyStateChanged += new System.EventHandler(this.dgvItemLocations_CurrentCellDirtyStateChanged);
            this.dgvItemLocations.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.dgvItemLocations_DataError);
            // 
            // chLocation
            // 
            this.chLocation.DataPropertyName = "BranchID";
            this.chLocation.Frozen = true;
            this.chLocation.HeaderText = "Location";
            this.chLocation.MaxDropDownItems = 100;
            this.chLocation.Name = "chLocation";
            this.chLocation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chLocation.Width = 150;
            // 
            // chILAvailableQuantity
            // 
            this.chILAvailableQuantity.DataPropertyName = "AvailableQuantity";
            this.chILAvailableQuantity.HeaderText = "Available Qty";
            this.chILAvailableQuantity.Name = "chILAvailableQuantity";
            this.chILAvailableQuantity.Width = 80;
            // 
            // chOnHandQuantity
            // 
            this.chOnHandQuantity.DataPropertyName = "OnHandQuantity";
            this.chOnHandQuantity.HeaderText = "On Hand Qty";
            this.chOnHandQuantity.Name = "chOnHandQuantity";
            this.chOnHandQuantity.Width = 80;
            // 
            // chILWIPQuantity
            // 
            this.chILWIPQuantity.DataPropertyName = "WIPQuantity";
            this.chILWIPQuantity.HeaderText = "WIP Qty";
            this.chILWIPQuantity.Name = "chILWIPQuantity";
            this.chILWIPQuantity.Width = 70;
            // 
            // chILCommitedQuantity
            // 
            this.chILCommitedQuantity.DataPropertyName = "CommitedQuantity";
            this.chILCommitedQuantity.HeaderText = "Committed Qty";
            this.chILCommitedQuantity.Name = "chILCommitedQuantity";
            this.chILCommitedQuantity.Width = 85;
            // 
            // chILOrderedQuantity
            // 
            this.chILOrderedQuantity.DataPropertyName = "OrderedQuantity";
            this.chILOrderedQuantity.HeaderText = "Ordered Qty";
            this.chILOrderedQuantity.Name = "chILOrderedQuantity";
            this.chILOrderedQuantity.Width = 70;
            // 
            // chILScrapQty
            // 
            this.chILScrapQty.DataPropertyName = "ScrapQty";
            this.chILScrapQty.HeaderText = "Scrap Qty";
            this.chILScrapQty.Name = "chILScrapQty";
            this.chILScrapQty.Width = 70;
            // 
            // chILGLAccountNumber
            // 
            this.chILGLAccountNumber.DataPropertyName = "GLAccountNumber";
            this.chILGLAccountNumber.HeaderText = "GL Account #";
            this.chILGLAccountNumber.Name = "chILGLAccountNumber";
            // 
            // chILUsagePerWeek
            // 
            this.chILUsagePerWeek.DataPropertyName = "UsagePerWeek";
            this.chILUsagePerWeek.HeaderText = "Usage Per Week";
            this.chILUsagePerWeek.Name = "chILUsagePerWeek";
            // 
            // chILReorderPoint
            // 
            this.chILReorderPoint.DataPropertyName = "ReorderPoint";
            this.chILReorderPoint.HeaderText = "Reorder Point";
            this.chILReorderPoint.Name = "chILReorderPoint";
            this.chILReorderPoint.Width = 90;
            // 
            // chILReorderPointUnitID
            // 
            this.chILReorderPointUnitID.DataPropertyName = "ReorderPointUnitID";
            this.chILReorderPointUnitID.HeaderText = "UoM";
            this.chILReorderPointUnitID.Name = "chILReorderPointUnitID";
            this.chILReorderPointUnitID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chILReorderPointUnitID.Width = 60;
            // 
            // chILDefaultLocation
            // 
            this.chILDefaultLocation.DataPropertyName = "DefaultLocation";
            this.chILDefaultLocation.HeaderText = "Default Location";
            this.chILDefaultLocation.Name = "chILDefaultLocation";
            this.chILDefaultLocation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // chILDefaultVendorID
            // 
            this.chILDefaultVendorID.DataPropertyName = "DefaultVendorID";
            this.chILDefaultVendorID.HeaderText = "Default Vendor";
            this.chILDefaultVendorID.Name = "chILDefaultVendorID";
            this.chILDefaultVendorID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chILDefaultVendorID.Width = 175;
            // 
            // chInventoryRequestMethod
            // 
            this.chInventoryRequestMethod.DataPropertyName = "InventoryRequestMethod";
            this.chInventoryRequestMethod.HeaderText = "Request Method";
            this.chInventoryRequestMethod.Name = "chInventoryRequestMethod";
            // 
            // chSourceLocation
            // 
            this.chSourceLocation.DataPropertyName = "RequestSourceBranchID";
            this.chSourceLocation.HeaderText = "Source Location";
            this.chSourceLocation.Name = "chSourceLocation";
            // 
            // chRequestTrigger
            // 
            this.chRequestTrigger.DataPropertyName = "RequestTrigger";
            this.chRequestTrigger.HeaderText = "Request Trigger";
            this.chRequestTrigger.Name = "chRequestTrigger";
            // 
            // chReplenishAmount
            // 
            this.chReplenishAmount.DataPropertyName = "ReplenishAmount";
            this.chReplenishAmount.HeaderText = "Replenish Amount";
            this.chReplenishAmount.Name = "chReplenishAmount";
            // 
            // chKanBanMinQty
            // 
            this.chKanBanMinQty.DataPropertyName = "KanBanMinQuantity";
            this.chKanBanMinQty.HeaderText = "KanBan Min Qty";
            this.chKanBanMinQty.Name = "chKanBanMinQty";
            // 
            // chKanBanMaxQty
            // 
            this.chKanBanMaxQty.DataPropertyName = "KanBanMaxQuantity";
            this.chKanBanMaxQty.HeaderText = "KanBan Max Qty";
            this.chKanBanMaxQty.Name = "chKanBanMaxQty";
            // 
            // chILRecentCost
            // 
            this.chILRecentCost.DataPropertyName = "RecentCost";
            this.chILRecentCost.HeaderText = "Recent Cost";
            this.chILRecentCost.Name = "chILRecentCost";
            this.chILRecentCost.Visible = false;
            // 
            // chILMaximumOnHandQuantity
            // 
            this.chILMaximumOnHandQuantity.DataPropertyName = "MaximumOnhandQuantity";
            this.chILMaximumOnHandQuantity.HeaderText = "Max On Hand Quantity";
            this.chILMaximumOnHandQuantity.Name = "chILMaximumOnHandQuantity";
            this.chILMaximumOnHandQuantity.Visible = false;
            // 
            // chILReceivedQuantity
            // 
            this.chILReceivedQuantity.DataPropertyName = "ReceivedQuantity";
            this.chILReceivedQuantity.HeaderText = "Received Quantity";
            this.chILReceivedQuantity.Name = "chILReceivedQuantity";
            this.chILReceivedQuantity.Visible = false;
            // 
            // chILFixedReorderQuantity
            // 
            this.chILFixedReorderQuantity.DataPropertyName = "FixedReorderQuantity";
            this.chILFixedReorderQuantity.HeaderText = "Fixed Reorder Quantity";
            this.chILFixedReorderQuantity.Name = "chILFixedReorderQuantity";
            this.chILFixedReorderQuantity.Visible = false;
            // 
            // chILMinimumReorderQuantity
            // 
            this.chILMinimumReorderQuantity.DataPropertyName = "MinimumReorderQuantity";
            this.chILMinimumReorderQuantity.HeaderText = "Min Reorder Quantity";
            this.chILMinimumReorderQuantity.Name = "chILMinimumReorderQuantity";
            this.chILMinimumReorderQuantity.Visible = false;
            // 
            // chBinLocation
            // 
            this.chBinLocation.DataPropertyName = "BinLocation";
            this.chBinLocation.HeaderText = "Bin Location";
            this.chBinLocation.Name = "chBinLocation";
            this.chBinLocation.Visible = false;
            // 
            // chILAllocatedQuantity
            // 
            this.chILAllocatedQuantity.DataPropertyName = "AllocatedQuantity";
            this.chILAllocatedQuantity.HeaderText = "Allocated Quantity";
            this.chILAllocatedQuantity.Name = "chILAllocatedQuantity";
            this.chILAllocatedQuantity.Visible = false;
            // 
            // chItemLocationItemMasterID
            // 
            this.chItemLocationItemMasterID.DataPropertyName = "ItemMasterID";
            this.chItemLocationItemMasterID.HeaderText = "ItemMasterID";
            this.chItemLocationItemMasterID.Name = "chItemLocationItemMasterID";
            this.chItemLocationItemMasterID.ReadOnly = true;
            this.chItemLocationItemMasterID.Visible = false;
            // 
            // ItemLocationsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dgvItemLocations);
            this.Name = "ItemLocationsControl";
            this.Size = new System.Drawing.Size(870, 160);
            ((System.ComponentModel.ISupportInitialize)(this.dgvItemLocations)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.DataGridView dgvItemLocations;
        private System.Windows.Forms.DataGridViewComboBoxColumn chLocation;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILAvailableQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chOnHandQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILWIPQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILCommitedQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILOrderedQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILScrapQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILGLAccountNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILUsagePerWeek;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILReorderPoint;
        private System.Windows.Forms.DataGridViewComboBoxColumn chILReorderPointUnitID;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chILDefaultLocation;
        private System.Windows.Forms.DataGridViewComboBoxColumn chILDefaultVendorID;
        private System.Windows.Forms.DataGridViewComboBoxColumn chInventoryRequestMethod;
        private System.Windows.Forms.DataGridViewComboBoxColumn chSourceLocation;
        private System.Windows.Forms.DataGridViewComboBoxColumn chRequestTrigger;
        private System.Windows.Forms.DataGridViewTextBoxColumn chReplenishAmount;
        private System.Windows.Forms.DataGridViewTextBoxColumn chKanBanMinQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn chKanBanMaxQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILRecentCost;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILMaximumOnHandQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILReceivedQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILFixedReorderQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILMinimumReorderQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chBinLocation;
        private System.Windows.Forms.DataGridViewTextBoxColumn chILAllocatedQuantity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chItemLocationItemMasterID;
    }
}
