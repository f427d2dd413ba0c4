namespace ZALDETIA.CommonLibrary
{
    partial class MultilevelBomViewerControl
    {
        private System.ComponentModel.Container components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MultilevelBomViewerControl));
            this.MenuTreeview = new System.Windows.Forms.ContextMenu();
            this.miAdd = new System.Windows.Forms.MenuItem();
            this.miEdit = new System.Windows.Forms.MenuItem();
            this.miDelete = new System.Windows.Forms.MenuItem();
            this.miCopyAssembly = new System.Windows.Forms.MenuItem();
            this.miPasteAssembly = new System.Windows.Forms.MenuItem();
            this.miAssemblyViewHistoryLog = new System.Windows.Forms.MenuItem();
            this.miAssemblyInstructionHistory = new System.Windows.Forms.MenuItem();
            this.miAssemblyPartHistory = new System.Windows.Forms.MenuItem();
            this.miAssemblyViewAllHistory = new System.Windows.Forms.MenuItem();
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.panel1 = new System.Windows.Forms.Panel();
            this.MenuInstructions = new System.Windows.Forms.ContextMenu();
            this.miAddInstructions = new System.Windows.Forms.MenuItem();
            this.miEditInstructions = new System.Windows.Forms.MenuItem();
            this.miDeleteInstructions = new System.Windows.Forms.MenuItem();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.MenuParts = new System.Windows.Forms.ContextMenu();
            this.miAddParts = new System.Windows.Forms.MenuItem();
            this.miEditParts = new System.Windows.Forms.MenuItem();
            this.miCopyPart = new System.Windows.Forms.MenuItem();
            this.miPastePart = new System.Windows.Forms.MenuItem();
            this.miDeleteParts = new System.Windows.Forms.MenuItem();
            this.miPartsViewHistory = new System.Windows.Forms.MenuItem();
            this.MenuRoutings = new System.Windows.Forms.ContextMenu();
            this.miAddRoutings = new System.Windows.Forms.MenuItem();
            this.miEditRoutings = new System.Windows.Forms.MenuItem();
            this.miDeleteRoutings = new System.Windows.Forms.MenuItem();
            this.MenuPartInstructions = new System.Windows.Forms.ContextMenu();
            this.miAddPartInstructions = new System.Windows.Forms.MenuItem();
            this.miEditPartInstructions = new System.Windows.Forms.MenuItem();
            this.miDeletePartInstructions = new System.Windows.Forms.MenuItem();
            this.splitContainerMain = new System.Windows.Forms.SplitContainer();
            this.tableLayoutLeft = new System.Windows.Forms.TableLayoutPanel();
            this.tsAssemblies = new System.Windows.Forms.ToolStrip();
            this.tsbtnExpandAllAssemblies = new System.Windows.Forms.ToolStripButton();
            this.tsbtnCollapseAllAssemblies = new System.Windows.Forms.ToolStripButton();
            this.tsbCopy = new System.Windows.Forms.ToolStripButton();
            this.tsbPaste = new System.Windows.Forms.ToolStripButton();
            this.treeViewAssemblies = new System.Windows.Forms.TreeView();
            this.tableLayoutRight = new System.Windows.Forms.TableLayoutPanel();
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.grpAssemblyInstructions = new System.Windows.Forms.GroupBox();
            this.listViewInstructions = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader14 = new System.Windows.Forms.ColumnHeader();
            this.splitContainer3 = new System.Windows.Forms.SplitContainer();
            this.splitContainer4 = new System.Windows.Forms.SplitContainer();
            this.grpParts = new System.Windows.Forms.GroupBox();
            this.listViewParts = new System.Windows.Forms.ListView();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.colPartsIMUOM = new System.Windows.Forms.ColumnHeader();
            this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
            this.colPartsIMDesc = new System.Windows.Forms.ColumnHeader();
            this.colPartsWarehouse = new System.Windows.Forms.ColumnHeader();
            this.grpPartInstructions = new System.Windows.Forms.GroupBox();
            this.listViewPartInstructions = new System.Windows.Forms.ListView();
            this.columnHeader12 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader13 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader15 = new System.Windows.Forms.ColumnHeader();
            this.grpRouting = new System.Windows.Forms.GroupBox();
            this.listViewRouting = new System.Windows.Forms.ListView();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
            this.gbxLegend = new System.Windows.Forms.GroupBox();
            this.lblReplacementText = new System.Windows.Forms.Label();
            this.pnlReplacementColor = new System.Windows.Forms.Panel();
            this.label5 = new System.Windows.Forms.Label();
            this.panel2 = new System.Windows.Forms.Panel();
            this.labelHeading = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerMain)).BeginInit();
            this.splitContainerMain.Panel1.SuspendLayout();
            this.splitContainerMain.Panel2.SuspendLayout();
            this.splitContainerMain.SuspendLayout();
            this.tableLayoutLeft.SuspendLayout();
            this.tsAssemblies.SuspendLayout();
            this.tableLayoutRight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).BeginInit();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.grpAssemblyInstructions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).BeginInit();
            this.splitContainer3.Panel1.SuspendLayout();
            this.splitContainer3.Panel2.SuspendLayout();
            this.splitContainer3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer4)).BeginInit();
            this.splitContainer4.Panel1.SuspendLayout();
            this.splitContainer4.Panel2.SuspendLayout();
            this.splitContainer4.SuspendLayout();
            this.grpParts.SuspendLayout();
            this.grpPartInstructions.SuspendLayout();
            this.grpRouting.SuspendLayout();
            this.gbxLegend.SuspendLayout();
            this.SuspendLayout();
            // 
            // MenuTreeview
            // 
            this.MenuTreeview.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miAdd,
            this.miEdit,
            this.miDelete,
            this.miCopyAssembly,
            this.miPasteAssembly,
            this.miAssemblyViewHistoryLog,
            this.miAssemblyInstructionHistory,
            this.miAssemblyPartHistory,
            this.miAssemblyViewAllHistory});
            this.MenuTreeview.Popup += new System.EventHandler(this.CheckPopUp);
            // 
            // miAdd
            // 
            this.miAdd.Index = 0;
            resources.ApplyResources(this.miAdd, "miAdd");
            this.miAdd.Click += new System.EventHandler(this.miAdd_Click);
            // 
            // miEdit
            // 
            this.miEdit.Index = 1;
            resources.ApplyResources(this.miEdit, "miEdit");
            this.miEdit.Click += new System.EventHandler(this.miEdit_Click);
            // 
            // miDelete
            // 
            this.miDelete.Index = 2;
            resources.ApplyResources(this.miDelete, "miDelete");
            this.miDelete.Click += new System.EventHandler(this.miDelete_Click);
            // 
            // miCopyAssembly
            // 
            this.miCopyAssembly.Index = 3;
            resources.ApplyResources(this.miCopyAssembly, "miCopyAssembly");
            this.miCopyAssembly.Click += new System.EventHandler(this.miCopyAssembly_Click);
            // 
            // miPasteAssembly
            // 
            resources.ApplyResources(this.miPasteAssembly, "miPasteAssembly");
            this.miPasteAssembly.Index = 4;
            this.miPasteAssembly.Click += new System.EventHandler(this.miPasteAssembly_Click);
            // 
            // miAssemblyViewHistoryLog
            // 
            this.miAssemblyViewHistoryLog.Index = 5;
            resources.ApplyResources(this.miAssemblyViewHistoryLog, "miAssemblyViewHistoryLog");
            this.miAssemblyViewHistoryLog.Click += new System.EventHandler(this.miViewHistoryLog_Click);
            // 
            // miAssemblyInstructionHistory
            // 
            this.miAssemblyInstructionHistory.Index = 6;
            resources.ApplyResources(this.miAssemblyInstructionHistory, "miAssemblyInstructionHistory");
            this.miAssemblyInstructionHistory.Click += new System.EventHandler(this.miAssemblyInstructionHistory_Click);
            // 
            // miAssemblyPartHistory
            // 
            this.miAssemblyPartHistory.Index = 7;
            resources.ApplyResources(this.miAssemblyPartHistory, "miAssemblyPartHistory");
            this.miAssemblyPartHistory.Click += new System.EventHandler(this.miAssemblyPartHistory_Click);
            // 
            // miAssemblyViewAllHistory
            // 
            this.miAssemblyViewAllHistory.Index = 8;
            resources.ApplyResources(this.miAssemblyViewAllHistory, "miAssemblyViewAllHistory");
            this.miAssemblyViewAllHistory.Click += new System.EventHandler(this.miViewAllHistory_Click);
            // 
            // splitter1
            // 
            resources.ApplyResources(this.splitter1, "splitter1");
            this.splitter1.Name = "splitter1";
            this.splitter1.TabStop = false;
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.BackColor = System.Drawing.Color.White;
            this.panel1.Name = "panel1";
            // 
            // MenuInstructions
            // 
            this.MenuInstructions.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miAddInstructions,
            this.miEditInstructions,
            this.miDeleteInstructions});
            this.MenuInstructions.Popup += new System.EventHandler(this.CheckInstructionPopup);
            // 
            // miAddInstructions
            // 
            this.miAddInstructions.Index = 0;
            resources.ApplyResources(this.miAddInstructions, "miAddInstructions");
            this.miAddInstructions.Click += new System.EventHandler(this.miAddInstructions_Click);
            // 
            // miEditInstructions
            // 
            this.miEditInstructions.Index = 1;
            resources.ApplyResources(this.miEditInstructions, "miEditInstructions");
            this.miEditInstructions.Click += new System.EventHandler(this.miEditInstructions_Click);
            // 
            // miDeleteInstructions
            // 
            this.miDeleteInstructions.Index = 2;
            resources.ApplyResources(this.miDeleteInstructions, "miDeleteInstructions");
            this.miDeleteInstructions.Click += new System.EventHandler(this.miDeleteInstructions_Click);
            // 
            // menuItem1
            // 
            this.menuItem1.Index = -1;
            resources.ApplyResources(this.menuItem1, "menuItem1");
            // 
            // MenuParts
            // 
            this.MenuParts.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miAddParts,
            this.miEditParts,
            this.miCopyPart,
            this.miPastePart,
            this.miDeleteParts,
            this.miPartsViewHistory});
            this.MenuParts.Popup += new System.EventHandler(this.CheckPartPopup);
            // 
            // miAddParts
            // 
            this.miAddParts.Index = 0;
            resources.ApplyResources(this.miAddParts, "miAddParts");
            this.miAddParts.Click += new System.EventHandler(this.miAddParts_Click);
            // 
            // miEditParts
            // 
            this.miEditParts.Index = 1;
            resources.ApplyResources(this.miEditParts, "miEditParts");
            this.miEditParts.Click += new System.EventHandler(this.miEditParts_Click);
            // 
            // miCopyPart
            // 
            this.miCopyPart.Index = 2;
            resources.ApplyResources(this.miCopyPart, "miCopyPart");
            this.miCopyPart.Click += new System.EventHandler(this.miCopyPart_Click);
            // 
            // miPastePart
            // 
            resources.ApplyResources(this.miPastePart, "miPastePart");
            this.miPastePart.Index = 3;
            this.miPastePart.Click += new System.EventHandler(this.miPastePart_Click);
            // 
            // miDeleteParts
            // 
            this.miDeleteParts.Index = 4;
            resources.ApplyResources(this.miDeleteParts, "miDeleteParts");
            this.miDeleteParts.Click += new System.EventHandler(this.miDeleteParts_Click);
            // 
            // miPartsViewHistory
            // 
            this.miPartsViewHistory.Index = 5;
            resources.ApplyResources(this.miPartsViewHistory, "miPartsViewHistory");
            this.miPartsViewHistory.Click += new System.EventHandler(this.miPartsViewHistory_Click);
            // 
            // MenuRoutings
            // 
            this.MenuRoutings.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miAddRoutings,
            this.miEditRoutings,
            this.miDeleteRoutings});
            this.MenuRoutings.Popup += new System.EventHandler(this.CheckRoutingPopup);
            // 
            // miAddRoutings
            // 
            this.miAddRoutings.Index = 0;
            resources.ApplyResources(this.miAddRoutings, "miAddRoutings");
            this.miAddRoutings.Click += new System.EventHandler(this.miAddRoutings_Click);
            // 
            // miEditRoutings
            // 
            this.miEditRoutings.Index = 1;
            resources.ApplyResources(this.miEditRoutings, "miEditRoutings");
            this.miEditRoutings.Click += new System.EventHandler(this.miEditRoutings_Click);
            // 
            // miDeleteRoutings
            // 
            this.miDeleteRoutings.Index = 2;
            resources.ApplyResources(this.miDeleteRoutings, "miDeleteRoutings");
            this.miDeleteRoutings.Click += new System.EventHandler(this.miDeleteRoutings_Click);
            // 
            // MenuPartInstructions
            // 
            this.MenuPartInstructions.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.miAddPartInstructions,
            this.miEditPartInstructions,
            this.miDeletePartInstructions});
            this.MenuPartInstructions.Popup += new System.EventHandler(this.CheckPartInstructionPopup);
            // 
            // miAddPartInstructions
            // 
            this.miAddPartInstructions.Index = 0;
            resources.ApplyResources(this.miAddPartInstructions, "miAddPartInstructions");
            this.miAddPartInstructions.Click += new System.EventHandler(this.miAddPartInstructions_Click);
            // 
            // miEditPartInstructions
            // 
            this.miEditPartInstructions.Index = 1;
            resources.ApplyResources(this.miEditPartInstructions, "miEditPartInstructions");
            this.miEditPartInstructions.Click += new System.EventHandler(this.miEditPartInstructions_Click);
            // 
            // miDeletePartInstructions
            // 
            this.miDeletePartInstructions.Index = 2;
            resources.ApplyResources(this.miDeletePartInstructions, "miDeletePartInstructions");
            this.miDeletePartInstructions.Click += new System.EventHandler(this.miDeletePartInstructions_Click);
            // 
            // splitContainerMain
            // 
            resources.ApplyResources(this.splitContainerMain, "splitContainerMain");
            this.splitContainerMain.Name = "splitContainerMain";
            // 
            // splitContainerMain.Panel1
            // 
            this.splitContainerMain.Panel1.Controls.Add(this.tableLayoutLeft);
            // 
            // splitContainerMain.Panel2
            // 
            this.splitContainerMain.Panel2.Controls.Add(this.tableLayoutRight);
            // 
            // tableLayoutLeft
            // 
            resources.ApplyResources(this.tableLayoutLeft, "tableLayoutLeft");
            this.tableLayoutLeft.Controls.Add(this.tsAssemblies, 0, 0);
            this.tableLayoutLeft.Controls.Add(this.treeViewAssemblies, 0, 1);
            this.tableLayoutLeft.Name = "tableLayoutLeft";
            // 
            // tsAssemblies
            // 
            this.tsAssemblies.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsAssemblies.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbtnExpandAllAssemblies,
            this.tsbtnCollapseAllAssemblies,
            this.tsbCopy,
            this.tsbPaste});
            this.tsAssemblies.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow;
            resources.ApplyResources(this.tsAssemblies, "tsAssemblies");
            this.tsAssemblies.Name = "tsAssemblies";
            // 
            // tsbtnExpandAllAssemblies
            // 
            this.tsbtnExpandAllAssemblies.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbtnExpandAllAssemblies.Image = global::ZALDETIA.CommonLibrary.Properties.Resources.XPExpandNew;
            resources.ApplyResources(this.tsbtnExpandAllAssemblies, "tsbtnExpandAllAssemblies");
            this.tsbtnExpandAllAssemblies.Name = "tsbtnExpandAllAssemblies";
            this.tsbtnExpandAllAssemblies.Click += new System.EventHandler(this.tsbtnExpandAllAssemblies_Click);
            // 
            // tsbtnCollapseAllAssemblies
            // 
            this.tsbtnCollapseAllAssemblies.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbtnCollapseAllAssemblies.Image = global::ZALDETIA.CommonLibrary.Properties.Resources.XPCollapseNew;
            resources.ApplyResources(this.tsbtnCollapseAllAssemblies, "tsbtnCollapseAllAssemblies");
            this.tsbtnCollapseAllAssemblies.Name = "tsbtnCollapseAllAssemblies";
            this.tsbtnCollapseAllAssemblies.Click += new System.EventHandler(this.tsbtnCollapseAllAssemblies_Click);
            // 
            // tsbCopy
            // 
            resources.ApplyResources(this.tsbCopy, "tsbCopy");
            this.tsbCopy.Name = "tsbCopy";
            this.tsbCopy.Click += new System.EventHandler(this.tsbCopy_Click);
            // 
            // tsbPaste
            // 
            resources.ApplyResources(this.tsbPaste, "tsbPaste");
            this.tsbPaste.Name = "tsbPaste";
            this.tsbPaste.Click += new System.EventHandler(this.tsbPaste_Click);
            // 
            // treeViewAssemblies
            // 
            resources.ApplyResources(this.treeViewAssemblies, "treeViewAssemblies");
            this.treeViewAssemblies.HideSelection = false;
            this.treeViewAssemblies.Name = "treeViewAssemblies";
            this.treeViewAssemblies.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewAssemblies_AfterSelect);
            this.treeViewAssemblies.DoubleClick += new System.EventHandler(this.treeViewAssemblies_DoubleClick);
            this.treeViewAssemblies.MouseDown += new System.Windows.Forms.MouseEventHandler(this.treeViewAssemblies_MouseDown);
            // 
            // tableLayoutRight
            // 
            resources.ApplyResources(this.tableLayoutRight, "tableLayoutRight");
            this.tableLayoutRight.Controls.Add(this.splitContainer2, 0, 1);
            this.tableLayoutRight.Controls.Add(this.gbxLegend, 0, 2);
            this.tableLayoutRight.Controls.Add(this.labelHeading, 0, 0);
            this.tableLayoutRight.Name = "tableLayoutRight";
            // 
            // splitContainer2
            // 
            resources.ApplyResources(this.splitContainer2, "splitContainer2");
            this.splitContainer2.Name = "splitContainer2";
            // 
            // splitContainer2.Panel1
            // 
            this.splitContainer2.Panel1.Controls.Add(this.grpAssemblyInstructions);
            // 
            // splitContainer2.Panel2
            // 
            this.splitContainer2.Panel2.Controls.Add(this.splitContainer3);
            // 
            // grpAssemblyInstructions
            // 
            this.grpAssemblyInstructions.Controls.Add(this.listViewInstructions);
            resources.ApplyResources(this.grpAssemblyInstructions, "grpAssemblyInstructions");
            this.grpAssemblyInstructions.Name = "grpAssemblyInstructions";
            this.grpAssemblyInstructions.TabStop = false;
            // 
            // listViewInstructions
            // 
            this.listViewInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.listViewInstructions.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader14});
            resources.ApplyResources(this.listViewInstructions, "listViewInstructions");
            this.listViewInstructions.FullRowSelect = true;
            this.listViewInstructions.HideSelection = false;
            this.listViewInstructions.MultiSelect = false;
            this.listViewInstructions.Name = "listViewInstructions";
            this.listViewInstructions.UseCompatibleStateImageBehavior = false;
            this.listViewInstructions.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // columnHeader14
            // 
            resources.ApplyResources(this.columnHeader14, "columnHeader14");
            // 
            // splitContainer3
            // 
            resources.ApplyResources(this.splitContainer3, "splitContainer3");
            this.splitContainer3.Name = "splitContainer3";
            // 
            // splitContainer3.Panel1
            // 
            this.splitContainer3.Panel1.Controls.Add(this.splitContainer4);
            // 
            // splitContainer3.Panel2
            // 
            this.splitContainer3.Panel2.Controls.Add(this.grpRouting);
            // 
            // splitContainer4
            // 
            resources.ApplyResources(this.splitContainer4, "splitContainer4");
            this.splitContainer4.Name = "splitContainer4";
            // 
            // splitContainer4.Panel1
            // 
            this.splitContainer4.Panel1.Controls.Add(this.grpParts);
            // 
            // splitContainer4.Panel2
            // 
            this.splitContainer4.Panel2.Controls.Add(this.grpPartInstructions);
            // 
            // grpParts
            // 
            this.grpParts.Controls.Add(this.listViewParts);
            resources.ApplyResources(this.grpParts, "grpParts");
            this.grpParts.Name = "grpParts";
            this.grpParts.TabStop = false;
            // 
            // listViewParts
            // 
            this.listViewParts.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.listViewParts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader3,
            this.columnHeader4,
            this.colPartsIMUOM,
            this.columnHeader11,
            this.colPartsIMDesc,
            this.colPartsWarehouse});
            resources.ApplyResources(this.listViewParts, "listViewParts");
            this.listViewParts.FullRowSelect = true;
            this.listViewParts.HideSelection = false;
            this.listViewParts.MultiSelect = false;
            this.listViewParts.Name = "listViewParts";
            this.listViewParts.UseCompatibleStateImageBehavior = false;
            this.listViewParts.View = System.Windows.Forms.View.Details;
            this.listViewParts.SelectedIndexChanged += new System.EventHandler(this.listViewParts_SelectedIndexChanged);
            // 
            // columnHeader3
            // 
            resources.ApplyResources(this.columnHeader3, "columnHeader3");
            // 
            // columnHeader4
            // 
            resources.ApplyResources(this.columnHeader4, "columnHeader4");
            // 
            // colPartsIMUOM
            // 
            resources.ApplyResources(this.colPartsIMUOM, "colPartsIMUOM");
            // 
            // columnHeader11
            // 
            resources.ApplyResources(this.columnHeader11, "columnHeader11");
            // 
            // colPartsIMDesc
            // 
            resources.ApplyResources(this.colPartsIMDesc, "colPartsIMDesc");
            // 
            // colPartsWarehouse
            // 
            resources.ApplyResources(this.colPartsWarehouse, "colPartsWarehouse");
            // 
            // grpPartInstructions
            // 
            this.grpPartInstructions.Controls.Add(this.listViewPartInstructions);
            resources.ApplyResources(this.grpPartInstructions, "grpPartInstructions");
            this.grpPartInstructions.Name = "grpPartInstructions";
            this.grpPartInstructions.TabStop = false;
            // 
            // listViewPartInstructions
            // 
            this.listViewPartInstructions.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.listViewPartInstructions.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader12,
            this.columnHeader13,
            this.columnHeader15});
            resources.ApplyResources(this.listViewPartInstructions, "listViewPartInstructions");
            this.listViewPartInstructions.FullRowSelect = true;
            this.listViewPartInstructions.HideSelection = false;
            this.listViewPartInstructions.MultiSelect = false;
            this.listViewPartInstructions.Name = "listViewPartInstructions";
            this.listViewPartInstructions.UseCompatibleStateImageBehavior = false;
            this.listViewPartInstructions.View = System.Windows.Forms.View.Details;
            this.listViewPartInstructions.DoubleClick += new System.EventHandler(this.listViewPartInstructions_DoubleClick);
            // 
            // columnHeader12
            // 
            resources.ApplyResources(this.columnHeader12, "columnHeader12");
            // 
            // columnHeader13
            // 
            resources.ApplyResources(this.columnHeader13, "columnHeader13");
            // 
            // columnHeader15
            // 
            resources.ApplyResources(this.columnHeader15, "columnHeader15");
            // 
            // grpRouting
            // 
            this.grpRouting.Controls.Add(this.listViewRouting);
            resources.ApplyResources(this.grpRouting, "grpRouting");
            this.grpRouting.Name = "grpRouting";
            this.grpRouting.TabStop = false;
            // 
            // listViewRouting
            // 
            this.listViewRouting.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.listViewRouting.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader5,
            this.columnHeader6,
            this.columnHeader7,
            this.columnHeader8,
            this.columnHeader9,
            this.columnHeader10});
            resources.ApplyResources(this.listViewRouting, "listViewRouting");
            this.listViewRouting.FullRowSelect = true;
            this.listViewRouting.HideSelection = false;
            this.listViewRouting.MultiSelect = false;
            this.listViewRouting.Name = "listViewRouting";
            this.listViewRouting.UseCompatibleStateImageBehavior = false;
            this.listViewRouting.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader5
            // 
            resources.ApplyResources(this.columnHeader5, "columnHeader5");
            // 
            // columnHeader6
            // 
            resources.ApplyResources(this.columnHeader6, "columnHeader6");
            // 
            // columnHeader7
            // 
            resources.ApplyResources(this.columnHeader7, "columnHeader7");
            // 
            // columnHeader8
            // 
            resources.ApplyResources(this.columnHeader8, "columnHeader8");
            // 
            // columnHeader9
            // 
            resources.ApplyResources(this.columnHeader9, "columnHeader9");
            // 
            // columnHeader10
            // 
            resources.ApplyResources(this.columnHeader10, "columnHeader10");
            // 
            // gbxLegend
            // 
            this.gbxLegend.Controls.Add(this.lblReplacementText);
            this.gbxLegend.Controls.Add(this.pnlReplacementColor);
            this.gbxLegend.Controls.Add(this.label5);
            this.gbxLegend.Controls.Add(this.panel2);
            resources.ApplyResources(this.gbxLegend, "gbxLegend");
            this.gbxLegend.Name = "gbxLegend";
            this.gbxLegend.TabStop = false;
            // 
            // lblReplacementText
            // 
            this.lblReplacementText.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.lblReplacementText, "lblReplacementText");
            this.lblReplacementText.Name = "lblReplacementText";
            // 
            // pnlReplacementColor
            // 
            this.pnlReplacementColor.BackColor = System.Drawing.Color.LightGreen;
            resources.ApplyResources(this.pnlReplacementColor, "pnlReplacementColor");
            this.pnlReplacementColor.Name = "pnlReplacementColor";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.DodgerBlue;
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // labelHeading
            // 
            resources.ApplyResources(this.labelHeading, "labelHeading");
            this.labelHeading.Name = "labelHeading";
            // 
            // MultilevelBomViewerControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainerMain);
            this.Controls.Add(this.splitter1);
            this.Name = "MultilevelBomViewerControl";
            this.splitContainerMain.Panel1.ResumeLayout(false);
            this.splitContainerMain.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerMain)).EndInit();
            this.splitContainerMain.ResumeLayout(false);
            this.tableLayoutLeft.ResumeLayout(false);
            this.tableLayoutLeft.PerformLayout();
            this.tsAssemblies.ResumeLayout(false);
            this.tsAssemblies.PerformLayout();
            this.tableLayoutRight.ResumeLayout(false);
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer2)).EndInit();
            this.splitContainer2.ResumeLayout(false);
            this.grpAssemblyInstructions.ResumeLayout(false);
            this.splitContainer3.Panel1.ResumeLayout(false);
            this.splitContainer3.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer3)).EndInit();
            this.splitContainer3.ResumeLayout(false);
            this.splitContainer4.Panel1.ResumeLayout(false);
            this.splitContainer4.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer4)).EndInit();
            this.splitContainer4.ResumeLayout(false);
            this.grpParts.ResumeLayout(false);
            this.grpPartInstructions.ResumeLayout(false);
            this.grpRouting.ResumeLayout(false);
            this.gbxLegend.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ContextMenu MenuTreeview;
        private System.Windows.Forms.MenuItem miEdit;
        private System.Windows.Forms.MenuItem miDelete;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.ContextMenu MenuInstructions;
        private System.Windows.Forms.ContextMenu MenuParts;
        private System.Windows.Forms.ContextMenu MenuRoutings;
        private System.Windows.Forms.ContextMenu MenuPartInstructions;
        private System.Windows.Forms.MenuItem miAddInstructions;
        private System.Windows.Forms.MenuItem miEditInstructions;
        private System.Windows.Forms.MenuItem miDeleteInstructions;
        private System.Windows.Forms.MenuItem miAddParts;
        private System.Windows.Forms.MenuItem miEditParts;
        private System.Windows.Forms.MenuItem miDeleteParts;
        private System.Windows.Forms.MenuItem miEditRoutings;
        private System.Windows.Forms.MenuItem miDeleteRoutings;
        private System.Windows.Forms.MenuItem miAddPartInstructions;
        private System.Windows.Forms.MenuItem miEditPartInstructions;
        private System.Windows.Forms.MenuItem miDeletePartInstructions;
        private System.Windows.Forms.MenuItem miAdd;
        private System.Windows.Forms.MenuItem miAddRoutings;
        private System.Windows.Forms.MenuItem miAssemblyViewHistoryLog;
        private System.Windows.Forms.MenuItem miAssemblyViewAllHistory;
        private System.Windows.Forms.MenuItem miPartsViewHistory;
        private System.Windows.Forms.MenuItem miAssemblyInstructionHistory;
        private System.Windows.Forms.MenuItem miAssemblyPartHistory;
        private System.Windows.Forms.SplitContainer splitContainerMain;
        private System.Windows.Forms.TableLayoutPanel tableLayoutLeft;
        private System.Windows.Forms.ToolStrip tsAssemblies;
        private System.Windows.Forms.ToolStripButton tsbtnExpandAllAssemblies;
        private System.Windows.Forms.ToolStripButton tsbtnCollapseAllAssemblies;
        private System.Windows.Forms.TreeView treeViewAssemblies;
        private System.Windows.Forms.TableLayoutPanel tableLayoutRight;
        private System.Windows.Forms.SplitContainer splitContainer2;
        private System.Windows.Forms.GroupBox grpAssemblyInstructions;
        private System.Windows.Forms.ListView listViewInstructions;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader14;
        private System.Windows.Forms.SplitContainer splitContainer3;
        private System.Windows.Forms.SplitContainer splitContainer4;
        private System.Windows.Forms.GroupBox grpParts;
        private System.Windows.Forms.ListView listViewParts;
        private System.Windows.Forms.GroupBox grpPartInstructions;
        private System.Windows.Forms.ListView listViewPartInstructions;
        private System.Windows.Forms.ColumnHeader columnHeader12;
        private System.Windows.Forms.ColumnHeader columnHeader13;
        private System.Windows.Forms.ColumnHeader columnHeader15;
        private System.Windows.Forms.GroupBox grpRouting;
        private System.Windows.Forms.ListView listViewRouting;
        private System.Windows.Forms.ColumnHeader columnHeader5;
        private System.Windows.Forms.ColumnHeader columnHeader6;
        private System.Windows.Forms.ColumnHeader columnHeader7;
        private System.Windows.Forms.ColumnHeader columnHeader8;
        private System.Windows.Forms.ColumnHeader columnHeader9;
        private System.Windows.Forms.ColumnHeader columnHeader10;
        private System.Windows.Forms.GroupBox gbxLegend;
        private System.Windows.Forms.Label lblReplacementText;
        private System.Windows.Forms.Panel pnlReplacementColor;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Label labelHeading;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.ColumnHeader colPartsIMUOM;
        private System.Windows.Forms.ColumnHeader columnHeader11;
        private System.Windows.Forms.ColumnHeader colPartsIMDesc;
        private System.Windows.Forms.ColumnHeader colPartsWarehouse;
        private System.Windows.Forms.MenuItem miCopyAssembly;
        private System.Windows.Forms.MenuItem miPasteAssembly;
        private System.Windows.Forms.MenuItem miCopyPart;
        private System.Windows.Forms.MenuItem miPastePart;
        private System.Windows.Forms.ToolStripButton tsbCopy;
        private System.Windows.Forms.ToolStripButton tsbPaste;
    }
}
