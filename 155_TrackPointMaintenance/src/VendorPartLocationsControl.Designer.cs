namespace TrackPointMaintenance
{
    partial class VendorPartLocationsControl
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
            this.dgvVendorPartLocations = new System.Windows.Forms.DataGridView();
            this.chLocation = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chVendor = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chVendorPartNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPartDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLeadTime = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chBaseCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chBaseCostUnitID = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chMaxOrderQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chMaxOrderQuantityUnitID = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chMinReorderQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chMinReorderQuantityUnitID = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chFixedReorderQuantity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chFixedReorderQuantityUnitID = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.chApplyToAllLocationsForItemMaster = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.chMaxPurchaseOrderCost = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chWarehouseID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chItemMasterID = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tsContainerVendorPart = new System.Windows.Forms.ToolStripContainer();
            this.tsFilters = new System.Windows.Forms.ToolStrip();
            this.tslblFilters = new System.Windows.Forms.ToolStripLabel();
            this.tslblLocation = new System.Windows.Forms.ToolStripLabel();
            this.tscboLocation = new System.Windows.Forms.ToolStripComboBox();
            this.tslblVendor = new System.Windows.Forms.ToolStripLabel();
            this.tscboVendor = new System.Windows.Forms.ToolStripComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.dgvVendorPartLocations)).BeginInit();
            this.tsContainerVendorPart.ContentPanel.SuspendLayout();
            this.tsContainerVendorPart.TopToolStripPanel.SuspendLayout();
            this.tsContainerVendorPart.SuspendLayout();
            this.tsFilters.SuspendLayout();
            this.SuspendLayout();
            // 
            // dgvVendorPartLocations
            // 
            this.dgvVendorPartLocations.AllowUserToResizeRows = false;
            this.dgvVendorPartLocations.BackgroundColor = System.Drawing.Color.White;
            this.dgvVendorPartLocations.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText;
            this.dgvVendorPartLocations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvVendorPartLocations.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chLocation,
            this.chVendor,
            this.chVendorPartNumber,
            this.chPartDescription,
            this.chLeadTime,
            this.chBaseCost,
            this.chBaseCostUnitID,
            this.chMaxOrderQuantity,
            this.chMaxOrderQuantityUnitID,
            this.chMinReorderQuantity,
            this.chMinReorderQuantityUnitID,
            this.chFixedReorderQuantity,
            this.chFixedReorderQuantityUnitID,
            this.chApplyToAllLocationsForItemMaster,
            this.chMaxPurchaseOrderCost,
            this.chWarehouseID,
            this.chItemMasterID});
            this.dgvVendorPartLocations.Dock = System.Windows.Forms.DockStyle.Fill;
            this.dgvVendorPartLocations.Location = new System.Drawing.Point(0, 0);
            this.dgvVendorPartLocations.Name = "dgvVendorPartLocations";
            this.dgvVendorPartLocations.Size = new System.Drawing.Size(623, 125);
            this.dgvVendorPartLocations.TabIndex = 5;
            this.dgvVendorPartLocations.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dgvVendorPartLocations_CellBeginEdit);
            this.dgvVendorPartLocations.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvVendorPartLocations_CellFormatting);
            this.dgvVendorPartLocations.CellValidating += new System.Windows.Forms.DataGridViewCellValidatingEventHandler(this.dgvVendorPartLocations_CellValidating);
            this.dgvVendorPartLocations.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvVendorPartLocations_CellEndEdit);
            this.dgvVendorPartLocations.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.dgvVendorPartLocations_DataError);
            // 
            // chLocation
            // 
            this.chLocation.DataPropertyName = "BranchID";
            this.chLocation.HeaderText = "Location";
            this.chLocation.MaxDropDownItems = 100;
            this.chLocation.Name = "chLocation";
            this.chLocation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chLocation.Width = 120;
            // 
            // chVendor
            // 
            this.chVendor.DataPropertyName = "VendorID";
            this.chVendor.HeaderText = "Vendor";
            this.chVendor.MaxDropDownItems = 100;
            this.chVendor.Name = "chVendor";
            this.chVendor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chVendor.Width = 120;
            // 
            // chVendorPartNumber
            // 
            this.chVendorPartNumber.DataPropertyName = "VendorPartNumber";
            this.chVendorPartNumber.HeaderText = "Vendor Part #";
            this.chVendorPartNumber.MaxInputLength = 100;
            this.chVendorPartNumber.Name = "chVendorPartNumber";
            // 
            // chPartDescription
            // 
            this.chPartDescription.DataPropertyName = "PartDescription";
            this.chPartDescription.HeaderText = "Description";
            this.chPartDescription.Name = "chPartDescription";
            this.chPartDescription.Width = 250;
            // 
            // chLeadTime
            // 
            this.chLeadTime.DataPropertyName = "LeadTime";
            this.chLeadTime.HeaderText = "Lead Time";
            this.chLeadTime.Name = "chLeadTime";
            this.chLeadTime.Width = 70;
            // 
            // chBaseCost
            // 
            this.chBaseCost.DataPropertyName = "BaseCost";
            this.chBaseCost.HeaderText = "Base Cost";
            this.chBaseCost.Name = "chBaseCost";
            this.chBaseCost.Width = 70;
            // 
            // chBaseCostUnitID
            // 
            this.chBaseCostUnitID.DataPropertyName = "BaseCostUnitID";
            this.chBaseCostUnitID.HeaderText = "UoM";
            this.chBaseCostUnitID.Name = "chBaseCostUnitID";
            // 
            // chMaxOrderQuantity
            // 
            this.chMaxOrderQuantity.DataPropertyName = "MaxOrderQuantity";
            this.chMaxOrderQuantity.HeaderText = "Max Order Qty";
            this.chMaxOrderQuantity.Name = "chMaxOrderQuantity";
            this.chMaxOrderQuantity.Width = 90;
            // 
            // chMaxOrderQuantityUnitID
            // 
            this.chMaxOrderQuantityUnitID.DataPropertyName = "MaxOrderQuantityUnitID";
            this.chMaxOrderQuantityUnitID.HeaderText = "UoM";
            this.chMaxOrderQuantityUnitID.Name = "chMaxOrderQuantityUnitID";
            this.chMaxOrderQuantityUnitID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chMaxOrderQuantityUnitID.Width = 60;
            // 
            // chMinReorderQuantity
            // 
            this.chMinReorderQuantity.DataPropertyName = "MinReorderQuantity";
            this.chMinReorderQuantity.HeaderText = "Min Reorder Qty";
            this.chMinReorderQuantity.Name = "chMinReorderQuantity";
            // 
            // chMinReorderQuantityUnitID
            // 
            this.chMinReorderQuantityUnitID.DataPropertyName = "MinReorderQuantityUnitID";
            this.chMinReorderQuantityUnitID.HeaderText = "UoM";
            this.chMinReorderQuantityUnitID.Name = "chMinReorderQuantityUnitID";
            this.chMinReorderQuantityUnitID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chMinReorderQuantityUnitID.Width = 60;
            // 
            // chFixedReorderQuantity
            // 
            this.chFixedReorderQuantity.DataPropertyName = "FixedReorderQuantity";
            this.chFixedReorderQuantity.HeaderText = "Fixed Reorder Qty";
            this.chFixedReorderQuantity.Name = "chFixedReorderQuantity";
            // 
            // chFixedReorderQuantityUnitID
            // 
            this.chFixedReorderQuantityUnitID.DataPropertyName = "FixedReorderQuantityUnitID";
            this.chFixedReorderQuantityUnitID.HeaderText = "UoM";
            this.chFixedReorderQuantityUnitID.Name = "chFixedReorderQuantityUnitID";
            this.chFixedReorderQuantityUnitID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chFixedReorderQuantityUnitID.Width = 60;
            // 
            // chApplyToAllLocationsForItemMaster
            // 
            this.chApplyToAllLocationsForItemMaster.DataPropertyName = "ApplyToAllLocationsForItemMaster";
            this.chApplyToAllLocationsForItemMaster.HeaderText = "Apply To All Locations";
            this.chApplyToAllLocationsForItemMaster.Name = "chApplyToAllLocationsForItemMaster";
            this.chApplyToAllLocationsForItemMaster.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.chApplyToAllLocationsForItemMaster.Width = 120;
            // 
            // chMaxPurchaseOrderCost
            // 
            this.chMaxPurchaseOrderCost.DataPropertyName = "MaxPurchaseOrderCost";
            this.chMaxPurchaseOrderCost.HeaderText = "Max Purchase Order Cost";
            this.chMaxPurchaseOrderCost.Name = "chMaxPurchaseOrderCost";
            this.chMaxPurchaseOrderCost.Width = 140;
            // 
            // chWarehouseID
            // 
            this.chWarehouseID.DataPropertyName = "WarehouseID";
            this.chWarehouseID.HeaderText = "WarehouseID";
            this.chWarehouseID.Name = "chWarehouseID";
            this.chWarehouseID.Visible = false;
            // 
            // chItemMasterID
            // 
            this.chItemMasterID.DataPropertyName = "IteMmasterID";
            this.chItemMasterID.HeaderText = "ItemMasterID";
            this.chItemMasterID.Name = "chItemMasterID";
            this.chItemMasterID.ReadOnly = true;
            this.chItemMasterID.Visible = false;
            // 
            // tsContainerVendorPart
            // 
            // 
            // tsContainerVendorPart.ContentPanel
            // 
            this.tsContainerVendorPart.ContentPanel.Controls.Add(this.dgvVendorPartLocations);
            this.tsContainerVendorPart.ContentPanel.Size = new System.Drawing.Size(623, 125);
            this.tsContainerVendorPart.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tsContainerVendorPart.Location = new System.Drawing.Point(0, 0);
            this.tsContainerVendorPart.Name = "tsContainerVendorPart";
            this.tsContainerVendorPart.Size = new System.Drawing.Size(623, 150);
            this.tsContainerVendorPart.TabIndex = 6;
            this.tsContainerVendorPart.Text = "toolStripContainer1";
            // 
            // tsContainerVendorPart.TopToolStripPanel
            // 
            this.tsContainerVendorPart.TopToolStripPanel.Controls.Add(this.tsFilters);
            // 
            // tsFilters
            // 
            this.tsFilters.Dock = System.Windows.Forms.DockStyle.None;
            this.tsFilters.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsFilters.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tslblFilters,
            this.tslblLocation,
            this.tscboLocation,
            this.tslblVendor,
            this.tscboVendor});
            this.tsFilters.Location = new System.Drawing.Point(3, 0);
            this.tsFilters.Name = "tsFilters";
            this.tsFilters.Size = new System.Drawing.Size(394, 25);
            this.tsFilters.TabIndex = 0;
            // 
            // tslblFilters
            // 
            this.tslblFilters.Name = "tslblFilters";
            this.tslblFilters.Size = new System.Drawing.Size(41, 22);
            this.tslblFilters.Text = "Filters:";
            // 
            // tslblLocation
            // 
            this.tslblLocation.Name = "tslblLocation";
            this.tslblLocation.Size = new System.Drawing.Size(56, 22);
            this.tslblLocation.Text = "Location:";
            // 
            // tscboLocation
            // 
            this.tscboLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.tscboLocation.MaxDropDownItems = 100;
            this.tscboLocation.Name = "tscboLocation";
            this.tscboLocation.Size = new System.Drawing.Size(121, 25);
            this.tscboLocation.SelectedIndexChanged += new System.EventHandler(this.tscboLocation_SelectedIndexChanged);
            // 
            // tslblVendor
            // 
            this.tslblVendor.Name = "tslblVendor";
            this.tslblVendor.Size = new System.Drawing.Size(48, 22);
            this.tslblVendor.Text = "Vendor:";
            // 
            // tscboVendor
            // 
            this.tscboVendor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.tscboVendor.MaxDropDownItems = 100;
            this.tscboVendor.Name = "tscboVendor";
            this.tscboVendor.Size = new System.Drawing.Size(121, 25);
            this.tscboVendor.SelectedIndexChanged += new System.EventHandler(this.tscboVendor_SelectedIndexChanged);
            // 
            // VendorPartLocationsControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tsContainerVendorPart);
            this.Name = "VendorPartLocationsControl";
            this.Size = new System.Drawing.Size(623, 150);
            ((System.ComponentModel.ISupportInitialize)(this.dgvVendorPartLocations)).EndInit();
            this.tsContainerVendorPart.ContentPanel.ResumeLayout(false);
            this.tsContainerVendorPart.TopToolStripPanel.ResumeLayout(false);
            this.tsContainerVendorPart.TopToolStripPanel.PerformLayout();
            this.tsContainerVendorPart.ResumeLayout(false);
            this.tsContainerVendorPart.PerformLayout();
            this.tsFilters.ResumeLayout(false);
            this.tsFilters.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.DataGridView dgvVendorPartLocations;
        private System.Windows.Forms.ToolStripContainer tsContainerVendorPart;
        private System.Windows.Forms.ToolStrip tsFilters;
        private System.Windows.Forms.ToolStripLabel tslblFilters;
        private System.Windows.Forms.ToolStripLabel tslblLocation;
        private System.Windows.Forms.ToolStripComboBox tscboLocation;
        private System.Windows.Forms.ToolStripLabel tslblVendor;
        private System.Windows.Forms.ToolStripComboBox tscboVendor;
        private System.Windows.Forms.DataGridViewComboBoxColumn chLocation;
        private System.Windows.Forms.DataGridViewComboBoxColumn chVendor;
        private System.Windows.Forms.DataGridViewTextBoxColumn chVendorPartNumber;
        private System.Windows.Forms.DataGridViewTextBoxColumn chPartDescription;
        private System.Windows.Forms.DataGridViewTextBoxColumn chLeadTime;
        private System.Windows.Forms.DataGridViewTextBoxColumn chBaseCost;
        private System.Windows.Forms.DataGridViewComboBoxColumn chBaseCostUnitID;
        private System.Windows.Forms.DataGridViewTextBoxColumn chMaxOrderQuantity;
        private System.Windows.Forms.DataGridViewComboBoxColumn chMaxOrderQuantityUnitID;
        private System.Windows.Forms.DataGridViewTextBoxColumn chMinReorderQuantity;
        private System.Windows.Forms.DataGridViewComboBoxColumn chMinReorderQuantityUnitID;
        private System.Windows.Forms.DataGridViewTextBoxColumn chFixedReorderQuantity;
        private System.Windows.Forms.DataGridViewComboBoxColumn chFixedReorderQuantityUnitID;
        private System.Windows.Forms.DataGridViewCheckBoxColumn chApplyToAllLocationsForItemMaster;
        private System.Windows.Forms.DataGridViewTextBoxColumn chMaxPurchaseOrderCost;
        private System.Windows.Forms.DataGridViewTextBoxColumn chWarehouseID;
        private System.Windows.Forms.DataGridViewTextBoxColumn chItemMasterID;
    }
}
