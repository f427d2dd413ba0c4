namespace TrackPointMaintenance
{
    partial class FormMaintenanceMain
    {
        private System.ComponentModel.IContainer components = null;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormMaintenanceMain));
            this.ilTabImages = new System.Windows.Forms.ImageList(this.components);
            this.tsContainerMain = new System.Windows.Forms.ToolStripContainer();
            this.tabMain = new System.Windows.Forms.TabControl();
            this.tpItemMasters = new System.Windows.Forms.TabPage();
            this.itemMastersControl1 = new ItemMastersControl();
            this.tpParentBranches = new System.Windows.Forms.TabPage();
            this.parentBranchesControl1 = new ParentBranchesControl();
            this.tpBranches = new System.Windows.Forms.TabPage();
            this.branchesControl1 = new BranchesControl();
            this.tpVendors = new System.Windows.Forms.TabPage();
            this.vendorControl1 = new VendorControl();
            this.tpItemGroups = new System.Windows.Forms.TabPage();
            this.itemGroupsControl1 = new ItemGroupsControl();
            this.msMain = new System.Windows.Forms.MenuStrip();
            this.tsmnuFile = new System.Windows.Forms.ToolStripMenuItem();
            this.tsmnuExport = new System.Windows.Forms.ToolStripMenuItem();
            this.tsMain = new System.Windows.Forms.ToolStrip();
            this.tsmnuSaveToFile = new System.Windows.Forms.ToolStripMenuItem();
            this.tsbtnSave = new System.Windows.Forms.ToolStripButton();
            this.tsbtnExport = new System.Windows.Forms.ToolStripButton();
            this.tsContainerMain.ContentPanel.SuspendLayout();
            this.tsContainerMain.TopToolStripPanel.SuspendLayout();
            this.tsContainerMain.SuspendLayout();
            this.tabMain.SuspendLayout();
            this.tpItemMasters.SuspendLayout();
            this.tpParentBranches.SuspendLayout();
            this.tpBranches.SuspendLayout();
            this.tpVendors.SuspendLayout();
            this.tpItemGroups.SuspendLayout();
            this.msMain.SuspendLayout();
            this.tsMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // ilTabImages
            // 
            this.ilTabImages.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("ilTabImages.ImageStream")));
            this.ilTabImages.TransparentColor = System.Drawing.Color.Transparent;
            this.ilTabImages.Images.SetKeyName(0, "XPInventory.ico");
            this.ilTabImages.Images.SetKeyName(1, "XPFacility.ico");
            this.ilTabImages.Images.SetKeyName(2, "XPPurchasing.ico");
            // 
            // tsContainerMain
            // 
            this.tsContainerMain.ContentPanel.Controls.Add(this.tabMain);
            this.tsContainerMain.ContentPanel.Size = new System.Drawing.Size(877, 618);
            this.tsContainerMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tsContainerMain.Location = new System.Drawing.Point(0, 0);
            this.tsContainerMain.Name = "tsContainerMain";
            this.tsContainerMain.Size = new System.Drawing.Size(877, 667);
            this.tsContainerMain.TabIndex = 0;
            this.tsContainerMain.Text = "toolStripContainer1";
            this.tsContainerMain.TopToolStripPanel.Controls.Add(this.msMain);
            this.tsContainerMain.TopToolStripPanel.Controls.Add(this.tsMain);
            // 
            // tabMain
            // 
            this.tabMain.Controls.Add(this.tpItemMasters);
            this.tabMain.Controls.Add(this.tpParentBranches);
            this.tabMain.Controls.Add(this.tpBranches);
            this.tabMain.Controls.Add(this.tpVendors);
            this.tabMain.Controls.Add(this.tpItemGroups);
            this.tabMain.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabMain.ImageList = this.ilTabImages;
            this.tabMain.Location = new System.Drawing.Point(0, 0);
            this.tabMain.Name = "tabMain";
            this.tabMain.SelectedIndex = 0;
            this.tabMain.Size = new System.Drawing.Size(877, 618);
            this.tabMain.TabIndex = 0;
            // 
            // tpItemMasters
            // 
            this.tpItemMasters.Controls.Add(this.itemMastersControl1);
            this.tpItemMasters.ImageKey = "XPInventory.ico";
            this.tpItemMasters.Location = new System.Drawing.Point(4, 23);
            this.tpItemMasters.Name = "tpItemMasters";
            this.tpItemMasters.Padding = new System.Windows.Forms.Padding(3);
            this.tpItemMasters.Size = new System.Drawing.Size(869, 591);
            this.tpItemMasters.TabIndex = 0;
            this.tpItemMasters.Text = "Item Masters";
            this.tpItemMasters.UseVisualStyleBackColor = true;
            // 
            // itemMastersControl1
            // 
            this.itemMastersControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.itemMastersControl1.Location = new System.Drawing.Point(3, 3);
            this.itemMastersControl1.Name = "itemMastersControl1";
            this.itemMastersControl1.Size = new System.Drawing.Size(863, 585);
            this.itemMastersControl1.TabIndex = 0;
            this.itemMastersControl1.ValidationCancel = false;
            // 
            // tpParentBranches
            // 
            this.tpParentBranches.Controls.Add(this.parentBranchesControl1);
            this.tpParentBranches.ImageKey = "XPFacility.ico";
            this.tpParentBranches.Location = new System.Drawing.Point(4, 23);
            this.tpParentBranches.Name = "tpParentBranches";
            this.tpParentBranches.Padding = new System.Windows.Forms.Padding(3);
            this.tpParentBranches.Size = new System.Drawing.Size(869, 591);
            this.tpParentBranches.TabIndex = 3;
            this.tpParentBranches.Text = "Branches";
            this.tpParentBranches.UseVisualStyleBackColor = true;
            // 
            // parentBranchesControl1
            // 
            this.parentBranchesControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.parentBranchesControl1.Location = new System.Drawing.Point(3, 3);
            this.parentBranchesControl1.Name = "parentBranchesControl1";
            this.parentBranchesControl1.Size = new System.Drawing.Size(863, 585);
            this.parentBranchesControl1.TabIndex = 0;
            // 
            // tpBranches
            // 
            this.tpBranches.Controls.Add(this.branchesControl1);
            this.tpBranches.ImageKey = "XPFacility.ico";
            this.tpBranches.Location = new System.Drawing.Point(4, 23);
            this.tpBranches.Name = "tpBranches";
            this.tpBranches.Padding = new System.Windows.Forms.Padding(3);
            this.tpBranches.Size = new System.Drawing.Size(869, 591);
            this.tpBranches.TabIndex = 1;
            this.tpBranches.Text = "Locations";
            this.tpBranches.UseVisualStyleBackColor = true;
            // 
            // branchesControl1
            // 
            this.branchesControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.branchesControl1.Location = new System.Drawing.Point(3, 3);
            this.branchesControl1.Name = "branchesControl1";
            this.branchesControl1.Size = new System.Drawing.Size(863, 585);
            this.branchesControl1.TabIndex = 0;
            // 
            // tpVendors
            // 
            this.tpVendors.Controls.Add(this.vendorControl1);
            this.tpVendors.ImageKey = "XPPurchasing.ico";
            this.tpVendors.Location = new System.Drawing.Point(4, 23);
            this.tpVendors.Name = "tpVendors";
            this.tpVendors.Padding = new System.Windows.Forms.Padding(3);
            this.tpVendors.Size = new System.Drawing.Size(869, 591);
            this.tpVendors.TabIndex = 2;
            this.tpVendors.Text = "Vendors";
            this.tpVendors.UseVisualStyleBackColor = true;
            // 
            // vendorControl1
            // 
            this.vendorControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.vendorControl1.Location = new System.Drawing.Point(3, 3);
            this.vendorControl1.Name = "vendorControl1";
            this.vendorControl1.Size = new System.Drawing.Size(863, 585);
            this.vendorControl1.TabIndex = 0;
            this.vendorControl1.ValidationCancel = false;
            // 
            // tpItemGroups
            // 
            this.tpItemGroups.Controls.Add(this.itemGroupsControl1);
            this.tpItemGroups.ImageKey = "XPInventory.ico";
            this.tpItemGroups.Location = new System.Drawing.Point(4, 23);
            this.tpItemGroups.Name = "tpItemGroups";
            this.tpItemGroups.Padding = new System.Windows.Forms.Padding(3);
            this.tpItemGroups.Size = new System.Drawing.Size(869, 591);
            this.tpItemGroups.TabIndex = 4;
            this.tpItemGroups.Text = "Item Groups";
            this.tpItemGroups.UseVisualStyleBackColor = true;
            // 
            // itemGroupsControl1
            // 
            this.itemGroupsControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.itemGroupsControl1.Location = new System.Drawing.Point(3, 3);
            this.itemGroupsControl1.Name = "itemGroupsControl1";
            this.itemGroupsControl1.Size = new System.Drawing.Size(863, 585);
            this.itemGroupsControl1.TabIndex = 0;
            // 
            // msMain
            // 
            this.msMain.Dock = System.Windows.Forms.DockStyle.None;
            this.msMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmnuFile});
            this.msMain.Location = new System.Drawing.Point(0, 0);
            this.msMain.Name = "msMain";
            this.msMain.Size = new System.Drawing.Size(877, 24);
            this.msMain.TabIndex = 1;
            this.msMain.Text = "menuStrip1";
            // 
            // tsmnuFile
            // 
            this.tsmnuFile.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsmnuSaveToFile,
            this.tsmnuExport});
            this.tsmnuFile.Name = "tsmnuFile";
            this.tsmnuFile.Size = new System.Drawing.Size(37, 20);
            this.tsmnuFile.Text = "&File";
            // 
            // tsmnuExport
            // 
            this.tsmnuExport.Image = global::TrackPointMaintenance.Properties.Resources.XPExportData;
            this.tsmnuExport.Name = "tsmnuExport";
            this.tsmnuExport.Size = new System.Drawing.Size(173, 22);
            this.tsmnuExport.Text = "Export to Database";
            this.tsmnuExport.Click += new System.EventHandler(this.tsmnuExport_Click);
            // 
            // tsMain
            // 
            this.tsMain.Dock = System.Windows.Forms.DockStyle.None;
            this.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnSave,
            this.tsbtnExport});
            this.tsMain.Location = new System.Drawing.Point(0, 24);
            this.tsMain.Name = "tsMain";
            this.tsMain.Size = new System.Drawing.Size(877, 25);
            this.tsMain.Stretch = true;
            this.tsMain.TabIndex = 2;
            // 
            // tsmnuSaveToFile
            // 
            this.tsmnuSaveToFile.Image = global::TrackPointMaintenance.Properties.Resources.XPSave;
            this.tsmnuSaveToFile.Name = "tsmnuSaveToFile";
            this.tsmnuSaveToFile.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S)));
            this.tsmnuSaveToFile.Size = new System.Drawing.Size(173, 22);
            this.tsmnuSaveToFile.Text = "Save to File";
            this.tsmnuSaveToFile.ToolTipText = "Save the current data to the temporary file";
            this.tsmnuSaveToFile.Click += new System.EventHandler(this.tsmnuSaveToFile_Click);
            // 
            // tsbtnSave
            // 
            this.tsbtnSave.Image = global::TrackPointMaintenance.Properties.Resources.XPSave;
            this.tsbtnSave.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnSave.Name = "tsbtnSave";
            this.tsbtnSave.Size = new System.Drawing.Size(86, 22);
            this.tsbtnSave.Text = "Save to File";
            this.tsbtnSave.Click += new System.EventHandler(this.tsbtnSave_Click);
            // 
            // tsbtnExport
            // 
            this.tsbtnExport.Image = global::TrackPointMaintenance.Properties.Resources.XPExportData;
            this.tsbtnExport.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbtnExport.Name = "tsbtnExport";
            this.tsbtnExport.Size = new System.Drawing.Size(125, 22);
            this.tsbtnExport.Text = "Export to Database";
            this.tsbtnExport.Click += new System.EventHandler(this.tsbtnExport_Click);
            // 
            // FormMaintenanceMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(877, 667);
            this.Controls.Add(this.tsContainerMain);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MainMenuStrip = this.msMain;
            this.MinimumSize = new System.Drawing.Size(893, 703);
            this.Name = "FormMaintenanceMain";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "TrackPoint Maintenance";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormMaintenanceMain_FormClosing);
            this.tsContainerMain.ContentPanel.ResumeLayout(false);
            this.tsContainerMain.TopToolStripPanel.ResumeLayout(false);
            this.tsContainerMain.TopToolStripPanel.PerformLayout();
            this.tsContainerMain.ResumeLayout(false);
            this.tsContainerMain.PerformLayout();
            this.tabMain.ResumeLayout(false);
            this.tpItemMasters.ResumeLayout(false);
            this.tpParentBranches.ResumeLayout(false);
            this.tpBranches.ResumeLayout(false);
            this.tpVendors.ResumeLayout(false);
            this.tpItemGroups.ResumeLayout(false);
            this.msMain.ResumeLayout(false);
            this.msMain.PerformLayout();
            this.tsMain.ResumeLayout(false);
            this.tsMain.PerformLayout();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.ToolStripContainer tsContainerMain;
        private System.Windows.Forms.MenuStrip msMain;
        private System.Windows.Forms.ToolStripMenuItem tsmnuFile;
        private System.Windows.Forms.ToolStripMenuItem tsmnuExport;
        private System.Windows.Forms.ToolStripMenuItem tsmnuSaveToFile;
        private System.Windows.Forms.TabControl tabMain;
        private System.Windows.Forms.TabPage tpItemMasters;
        private System.Windows.Forms.TabPage tpBranches;
        private System.Windows.Forms.ImageList ilTabImages;
        private System.Windows.Forms.TabPage tpVendors;
        private ItemMastersControl itemMastersControl1;
        private System.Windows.Forms.TabPage tpParentBranches;
        private System.Windows.Forms.TabPage tpItemGroups;
        private ParentBranchesControl parentBranchesControl1;
        private BranchesControl branchesControl1;
        private VendorControl vendorControl1;
        private ItemGroupsControl itemGroupsControl1;
        private System.Windows.Forms.ToolStrip tsMain;
        private System.Windows.Forms.ToolStripButton tsbtnSave;
        private System.Windows.Forms.ToolStripButton tsbtnExport;
    }
}
