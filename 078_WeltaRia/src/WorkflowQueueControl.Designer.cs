namespace WeltaRia
{
    partial class WorkflowQueueControl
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WorkflowQueueControl));
            TenTec.Windows.iGridLib.iGColPattern iGColPattern1 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern2 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern3 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern4 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern5 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern6 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern7 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern8 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern9 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern10 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern11 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern12 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern13 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern14 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern15 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern16 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern17 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern18 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern19 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern20 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern21 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern22 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern23 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern24 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern25 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern26 = new TenTec.Windows.iGridLib.iGColPattern();
            this.iGridTasksCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol2CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol2ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol3CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol3ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol6CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol6ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol7CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol7ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol9CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol9ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol7CellStyle1 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol7ColHdrStyle1 = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol8CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol8ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol9CellStyle1 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol9ColHdrStyle1 = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol10CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol10ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol11CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol11ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridQuotesCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridQuotesCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridQuotesCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridQuotesCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridQuotesCol2CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridQuotesCol2ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridQuotesCol3CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridQuotesCol3ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridQuotesCol4CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridQuotesCol4ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridQuotesCol5CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridQuotesCol5ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridQuotesCol7CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridQuotesCol7ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridQuotesCol6CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridQuotesCol6ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridNotificationsCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridNotificationsCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridNotificationsCol2CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridNotificationsCol2ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridNotificationsCol3CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridNotificationsCol3ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridNotificationsCol4CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridNotificationsCol4ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridNotificationsCol4CellStyle1 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridNotificationsCol4ColHdrStyle1 = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridNotificationsCol5CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridNotificationsCol5ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlRemoveQuoteButton = new System.Windows.Forms.Panel();
            this.btnDelete = new System.Windows.Forms.Button();
            this.pnlViewDiagramButton = new System.Windows.Forms.Panel();
            this.btnView = new System.Windows.Forms.Button();
            this.pnlOpenQuoteButton = new System.Windows.Forms.Panel();
            this.btnOpenQuote = new System.Windows.Forms.Button();
            this.pnlRefreshButton = new System.Windows.Forms.Panel();
            this.btnRefresh = new System.Windows.Forms.Button();
            this.btnClearAll = new System.Windows.Forms.Button();
            this.btnBuildTest = new System.Windows.Forms.Button();
            this.pnlTabs = new System.Windows.Forms.Panel();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabTasks = new System.Windows.Forms.TabPage();
            this.panel2 = new System.Windows.Forms.Panel();
            this.pnlTasks = new System.Windows.Forms.Panel();
            this.iGridTasks = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle2 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle2 = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle2 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.toolStripTasks = new System.Windows.Forms.ToolStrip();
            this.btnCompleteTask = new System.Windows.Forms.ToolStripButton();
            this.btnDismissTask = new System.Windows.Forms.ToolStripButton();
            this.btnViewTaskInfo = new System.Windows.Forms.ToolStripButton();
            this.btnViewTaskHistory = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.btnClaimTask = new System.Windows.Forms.ToolStripButton();
            this.btnUnclaimTask = new System.Windows.Forms.ToolStripButton();
            this.pnlTaskFilters = new System.Windows.Forms.Panel();
            this.cmboTaskViews = new System.Windows.Forms.ComboBox();
            this.lblTaskGroupBy = new System.Windows.Forms.Label();
            this.lblTaskGroup = new System.Windows.Forms.Label();
            this.cmboGroups = new System.Windows.Forms.ComboBox();
            this.pnlTaskChbxs = new System.Windows.Forms.Panel();
            this.chbxShowAllTasks = new System.Windows.Forms.CheckBox();
            this.nudPageSizeTasks = new System.Windows.Forms.NumericUpDown();
            this.chbxShowFinished = new System.Windows.Forms.CheckBox();
            this.lblPageSizeTasks = new System.Windows.Forms.Label();
            this.chbxShowInactive = new System.Windows.Forms.CheckBox();
            this.btnNextTasks = new System.Windows.Forms.Button();
            this.btnPrevTasks = new System.Windows.Forms.Button();
            this.lblPageTasks = new System.Windows.Forms.Label();
            this.tabQuotes = new System.Windows.Forms.TabPage();
            this.pnlQuotesMain = new System.Windows.Forms.Panel();
            this.pnlQuoteGrid = new System.Windows.Forms.Panel();
            this.iGridQuotes = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.toolstripQuotes = new System.Windows.Forms.ToolStrip();
            this.btnViewQuoteHistory = new System.Windows.Forms.ToolStripButton();
            this.pnlQuoteFilters = new System.Windows.Forms.Panel();
            this.cmboQuoteGroupBy = new System.Windows.Forms.ComboBox();
            this.lblQuoteGroupBy = new System.Windows.Forms.Label();
            this.pnlQuotesButtons = new System.Windows.Forms.Panel();
            this.nudPageSizeQuotes = new System.Windows.Forms.NumericUpDown();
            this.lblPageSizeQuotes = new System.Windows.Forms.Label();
            this.btnNextQuotes = new System.Windows.Forms.Button();
            this.btnPrevQuotes = new System.Windows.Forms.Button();
            this.lblPageQuotes = new System.Windows.Forms.Label();
            this.tabNotifications = new System.Windows.Forms.TabPage();
            this.pnlNotificationsMain = new System.Windows.Forms.Panel();
            this.pnlNotesGrid = new System.Windows.Forms.Panel();
            this.iGridNotifications = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle1 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle1 = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle1 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.pnlNotesBottom = new System.Windows.Forms.Panel();
            this.lblIllegalNote = new System.Windows.Forms.Label();
            this.toolStripNotifications = new System.Windows.Forms.ToolStrip();
            this.btnAccept = new System.Windows.Forms.ToolStripButton();
            this.btnIgnore = new System.Windows.Forms.ToolStripButton();
            this.btnViewNoteInfo = new System.Windows.Forms.ToolStripButton();
            this.tbDiagram = new System.Windows.Forms.TabPage();
            this.tabCustomItems = new System.Windows.Forms.TabPage();
            this.menuNotifications = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.autocompleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ignoreToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewInfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewQuoteDiagramToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.menuTasks = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.completeTaskToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.dismissTaskToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewTaskInfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewTaskHistoryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.claimTaskToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.unclaimTaskToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewQuoteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.menuQuotes = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem3 = new System.Windows.Forms.ToolStripMenuItem();
            this.viewQuoteDiagramToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlButtons.SuspendLayout();
            this.pnlRemoveQuoteButton.SuspendLayout();
            this.pnlViewDiagramButton.SuspendLayout();
            this.pnlOpenQuoteButton.SuspendLayout();
            this.pnlRefreshButton.SuspendLayout();
            this.pnlTabs.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabTasks.SuspendLayout();
            this.panel2.SuspendLayout();
            this.pnlTasks.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridTasks)).BeginInit();
            this.toolStripTasks.SuspendLayout();
            this.pnlTaskFilters.SuspendLayout();
            this.pnlTaskChbxs.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudPageSizeTasks)).BeginInit();
            this.tabQuotes.SuspendLayout();
            this.pnlQuotesMain.SuspendLayout();
            this.pnlQuoteGrid.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridQuotes)).BeginInit();
            this.toolstripQuotes.SuspendLayout();
            this.pnlQuoteFilters.SuspendLayout();
            this.pnlQuotesButtons.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudPageSizeQuotes)).BeginInit();
            this.tabNotifications.SuspendLayout();
            this.pnlNotificationsMain.SuspendLayout();
            this.pnlNotesGrid.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridNotifications)).BeginInit();
            this.pnlNotesBottom.SuspendLayout();
            this.toolStripNotifications.SuspendLayout();
            this.menuNotifications.SuspendLayout();
            this.menuTasks.SuspendLayout();
            this.menuQuotes.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.pnlRemoveQuoteButton);
            this.pnlButtons.Controls.Add(this.pnlViewDiagramButton);
            this.pnlButtons.Controls.Add(this.pnlOpenQuoteButton);
            this.pnlButtons.Controls.Add(this.pnlRefreshButton);
            this.pnlButtons.Controls.Add(this.btnClearAll);
            this.pnlButtons.Controls.Add(this.btnBuildTest);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlRemoveQuoteButton
            // 
            this.pnlRemoveQuoteButton.Controls.Add(this.btnDelete);
            resources.ApplyResources(this.pnlRemoveQuoteButton, "pnlRemoveQuoteButton");
            this.pnlRemoveQuoteButton.Name = "pnlRemoveQuoteButton";
            // 
            // btnDelete
            // 
            resources.ApplyResources(this.btnDelete, "btnDelete");
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.UseVisualStyleBackColor = true;
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            // 
            // pnlViewDiagramButton
            // 
            this.pnlViewDiagramButton.Controls.Add(this.btnView);
            resources.ApplyResources(this.pnlViewDiagramButton, "pnlViewDiagramButton");
            this.pnlViewDiagramButton.Name = "pnlViewDiagramButton";
            // 
            // btnView
            // 
            resources.ApplyResources(this.btnView, "btnView");
            this.btnView.Name = "btnView";
            this.btnView.UseVisualStyleBackColor = true;
            this.btnView.Click += new System.EventHandler(this.btnView_Click);
            // 
            // pnlOpenQuoteButton
            // 
            this.pnlOpenQuoteButton.Controls.Add(this.btnOpenQuote);
            resources.ApplyResources(this.pnlOpenQuoteButton, "pnlOpenQuoteButton");
            this.pnlOpenQuoteButton.Name = "pnlOpenQuoteButton";
            // 
            // btnOpenQuote
            // 
            resources.ApplyResources(this.btnOpenQuote, "btnOpenQuote");
            this.btnOpenQuote.Name = "btnOpenQuote";
            this.btnOpenQuote.UseVisualStyleBackColor = true;
            this.btnOpenQuote.Click += new System.EventHandler(this.btnOpenQuote_Click);
            // 
            // pnlRefreshButton
            // 
            this.pnlRefreshButton.Controls.Add(this.btnRefresh);
            resources.ApplyResources(this.pnlRefreshButton, "pnlRefreshButton");
            this.pnlRefreshButton.Name = "pnlRefreshButton";
            // 
            // btnRefresh
            // 
            resources.ApplyResources(this.btnRefresh, "btnRefresh");
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.UseVisualStyleBackColor = true;
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            // 
            // btnClearAll
            // 
            resources.ApplyResources(this.btnClearAll, "btnClearAll");
            this.btnClearAll.Name = "btnClearAll";
            this.btnClearAll.UseVisualStyleBackColor = true;
            this.btnClearAll.Click += new System.EventHandler(this.btnClearAll_Click);
            // 
            // btnBuildTest
            // 
            resources.ApplyResources(this.btnBuildTest, "btnBuildTest");
            this.btnBuildTest.Name = "btnBuildTest";
            this.btnBuildTest.UseVisualStyleBackColor = true;
            this.btnBuildTest.Click += new System.EventHandler(this.btnBuildTest_Click);
            // 
            // pnlTabs
            // 
            this.pnlTabs.Controls.Add(this.tabControl1);
            resources.ApplyResources(this.pnlTabs, "pnlTabs");
            this.pnlTabs.Name = "pnlTabs";
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabTasks);
            this.tabControl1.Controls.Add(this.tabQuotes);
            this.tabControl1.Controls.Add(this.tabNotifications);
            this.tabControl1.Controls.Add(this.tbDiagram);
            this.tabControl1.Controls.Add(this.tabCustomItems);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            // 
            // tabTasks
            // 
            this.tabTasks.Controls.Add(this.panel2);
            this.tabTasks.Controls.Add(this.pnlTaskFilters);
            this.tabTasks.Controls.Add(this.pnlTaskChbxs);
            resources.ApplyResources(this.tabTasks, "tabTasks");
            this.tabTasks.Name = "tabTasks";
            this.tabTasks.UseVisualStyleBackColor = true;
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.pnlTasks);
            this.panel2.Controls.Add(this.toolStripTasks);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // pnlTasks
            // 
            this.pnlTasks.Controls.Add(this.iGridTasks);
            resources.ApplyResources(this.pnlTasks, "pnlTasks");
            this.pnlTasks.Name = "pnlTasks";
            // 
            // iGridTasks
            // 
            iGColPattern1.AllowGrouping = false;
            iGColPattern1.CellStyle = this.iGridTasksCol0CellStyle;
            iGColPattern1.ColHdrStyle = this.iGridTasksCol0ColHdrStyle;
            iGColPattern1.Key = "Name";
            resources.ApplyResources(iGColPattern1, "iGColPattern1");
            iGColPattern2.AllowGrouping = false;
            iGColPattern2.CellStyle = this.iGridTasksCol1CellStyle;
            iGColPattern2.ColHdrStyle = this.iGridTasksCol1ColHdrStyle;
            iGColPattern2.Key = "Type";
            resources.ApplyResources(iGColPattern2, "iGColPattern2");
            iGColPattern3.CellStyle = this.iGridTasksCol2CellStyle;
            iGColPattern3.ColHdrStyle = this.iGridTasksCol2ColHdrStyle;
            iGColPattern3.Key = "QuoteNumber";
            iGColPattern3.ShowWhenGrouped = true;
            iGColPattern3.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern3, "iGColPattern3");
            iGColPattern4.CellStyle = this.iGridTasksCol3CellStyle;
            iGColPattern4.ColHdrStyle = this.iGridTasksCol3ColHdrStyle;
            iGColPattern4.Key = "Priority";
            iGColPattern4.ShowWhenGrouped = true;
            resources.ApplyResources(iGColPattern4, "iGColPattern4");
            iGColPattern5.AllowGrouping = false;
            iGColPattern5.CellStyle = this.iGridTasksCol6CellStyle;
            iGColPattern5.ColHdrStyle = this.iGridTasksCol6ColHdrStyle;
            iGColPattern5.Key = "DeadlineDate";
            iGColPattern5.ShowWhenGrouped = true;
            iGColPattern5.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern5, "iGColPattern5");
            iGColPattern6.AllowGrouping = false;
            iGColPattern6.CellStyle = this.iGridTasksCol7CellStyle;
            iGColPattern6.ColHdrStyle = this.iGridTasksCol7ColHdrStyle;
            iGColPattern6.Key = "StartDate";
            iGColPattern6.ShowWhenGrouped = true;
            iGColPattern6.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern6, "iGColPattern6");
            iGColPattern7.CellStyle = this.iGridTasksCol9CellStyle;
            iGColPattern7.ColHdrStyle = this.iGridTasksCol9ColHdrStyle;
            iGColPattern7.Key = "Status";
            resources.ApplyResources(iGColPattern7, "iGColPattern7");
            iGColPattern8.CellStyle = this.iGridTasksCol7CellStyle1;
            iGColPattern8.ColHdrStyle = this.iGridTasksCol7ColHdrStyle1;
            iGColPattern8.CustomGrouping = true;
            iGColPattern8.Key = "Deadline";
            resources.ApplyResources(iGColPattern8, "iGColPattern8");
            iGColPattern8.Visible = false;
            iGColPattern9.CellStyle = this.iGridTasksCol8CellStyle;
            iGColPattern9.ColHdrStyle = this.iGridTasksCol8ColHdrStyle;
            iGColPattern9.CustomGrouping = true;
            iGColPattern9.Key = "StartDay";
            resources.ApplyResources(iGColPattern9, "iGColPattern9");
            iGColPattern9.Visible = false;
            iGColPattern10.CellStyle = this.iGridTasksCol9CellStyle1;
            iGColPattern10.ColHdrStyle = this.iGridTasksCol9ColHdrStyle1;
            iGColPattern10.Key = "ClientName";
            resources.ApplyResources(iGColPattern10, "iGColPattern10");
            iGColPattern11.CellStyle = this.iGridTasksCol10CellStyle;
            iGColPattern11.ColHdrStyle = this.iGridTasksCol10ColHdrStyle;
            iGColPattern11.Key = "QuoteName";
            resources.ApplyResources(iGColPattern11, "iGColPattern11");
            iGColPattern12.CellStyle = this.iGridTasksCol11CellStyle;
            iGColPattern12.ColHdrStyle = this.iGridTasksCol11ColHdrStyle;
            iGColPattern12.Key = "ProjectName";
            resources.ApplyResources(iGColPattern12, "iGColPattern12");
            this.iGridTasks.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGColPattern1,
            iGColPattern2,
            iGColPattern3,
            iGColPattern4,
            iGColPattern5,
            iGColPattern6,
            iGColPattern7,
            iGColPattern8,
            iGColPattern9,
            iGColPattern10,
            iGColPattern11,
            iGColPattern12});
            this.iGridTasks.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle2;
            this.iGridTasks.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle2;
            resources.ApplyResources(this.iGridTasks, "iGridTasks");
            this.iGridTasks.Header.Height = ((int)(resources.GetObject("iGridTasks.Header.Height")));
            this.iGridTasks.Name = "iGridTasks";
            this.iGridTasks.ReadOnly = true;
            this.iGridTasks.RowMode = true;
            this.iGridTasks.SelectionChanged += new System.EventHandler(this.iGridTasks_SelectionChanged);
            this.iGridTasks.CustomGroupValue += new TenTec.Windows.iGridLib.iGCustomGroupValueEventHandler(this.iGridTasks_CustomGroupValue);
            this.iGridTasks.AfterAutoGroupRowCreated += new TenTec.Windows.iGridLib.iGAfterAutoGroupRowCreatedEventHandler(this.iGridTasks_AfterAutoGroupRowCreated);
            this.iGridTasks.MouseClick += new System.Windows.Forms.MouseEventHandler(this.iGridTasks_MouseClick);
            this.iGridTasks.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.iGridTasks_MouseDoubleClick);
            // 
            // toolStripTasks
            // 
            this.toolStripTasks.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripTasks.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnCompleteTask,
            this.btnDismissTask,
            this.btnViewTaskInfo,
            this.btnViewTaskHistory,
            this.toolStripSeparator1,
            this.btnClaimTask,
            this.btnUnclaimTask});
            resources.ApplyResources(this.toolStripTasks, "toolStripTasks");
            this.toolStripTasks.Name = "toolStripTasks";
            // 
            // btnCompleteTask
            // 
            resources.ApplyResources(this.btnCompleteTask, "btnCompleteTask");
            this.btnCompleteTask.Name = "btnCompleteTask";
            this.btnCompleteTask.Click += new System.EventHandler(this.btnCompleteTask_Click);
            // 
            // btnDismissTask
            // 
            resources.ApplyResources(this.btnDismissTask, "btnDismissTask");
            this.btnDismissTask.Name = "btnDismissTask";
            this.btnDismissTask.Click += new System.EventHandler(this.btnDismissTask_Click);
            // 
            // btnViewTaskInfo
            // 
            resources.ApplyResources(this.btnViewTaskInfo, "btnViewTaskInfo");
            this.btnViewTaskInfo.Name = "btnViewTaskInfo";
            this.btnViewTaskInfo.Click += new System.EventHandler(this.btnViewTaskInfo_Click);
            // 
            // btnViewTaskHistory
            // 
            resources.ApplyResources(this.btnViewTaskHistory, "btnViewTaskHistory");
            this.btnViewTaskHistory.Name = "btnViewTaskHistory";
            this.btnViewTaskHistory.Click += new System.EventHandler(this.btnViewTaskHistory_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // btnClaimTask
            // 
            resources.ApplyResources(this.btnClaimTask, "btnClaimTask");
            this.btnClaimTask.Name = "btnClaimTask";
            this.btnClaimTask.Click += new System.EventHandler(this.btnClaimTask_Click);
            // 
            // btnUnclaimTask
            // 
            resources.ApplyResources(this.btnUnclaimTask, "btnUnclaimTask");
            this.btnUnclaimTask.Name = "btnUnclaimTask";
            this.btnUnclaimTask.Click += new System.EventHandler(this.btnUnclaimTask_Click);
            // 
            // pnlTaskFilters
            // 
            this.pnlTaskFilters.Controls.Add(this.cmboTaskViews);
            this.pnlTaskFilters.Controls.Add(this.lblTaskGroupBy);
            this.pnlTaskFilters.Controls.Add(this.lblTaskGroup);
            this.pnlTaskFilters.Controls.Add(this.cmboGroups);
            resources.ApplyResources(this.pnlTaskFilters, "pnlTaskFilters");
            this.pnlTaskFilters.Name = "pnlTaskFilters";
            // 
            // cmboTaskViews
            // 
            this.cmboTaskViews.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboTaskViews.FormattingEnabled = true;
            resources.ApplyResources(this.cmboTaskViews, "cmboTaskViews");
            this.cmboTaskViews.Name = "cmboTaskViews";
            this.cmboTaskViews.SelectedIndexChanged += new System.EventHandler(this.TaskFilterChanged);
            // 
            // lblTaskGroupBy
            // 
            resources.ApplyResources(this.lblTaskGroupBy, "lblTaskGroupBy");
            this.lblTaskGroupBy.Name = "lblTaskGroupBy";
            // 
            // lblTaskGroup
            // 
            resources.ApplyResources(this.lblTaskGroup, "lblTaskGroup");
            this.lblTaskGroup.Name = "lblTaskGroup";
            // 
            // cmboGroups
            // 
            this.cmboGroups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboGroups.FormattingEnabled = true;
            resources.ApplyResources(this.cmboGroups, "cmboGroups");
            this.cmboGroups.Name = "cmboGroups";
            this.cmboGroups.SelectedIndexChanged += new System.EventHandler(this.TaskFilterChanged);
            // 
            // pnlTaskChbxs
            // 
            this.pnlTaskChbxs.Controls.Add(this.chbxShowAllTasks);
            this.pnlTaskChbxs.Controls.Add(this.nudPageSizeTasks);
            this.pnlTaskChbxs.Controls.Add(this.chbxShowFinished);
            this.pnlTaskChbxs.Controls.Add(this.lblPageSizeTasks);
            this.pnlTaskChbxs.Controls.Add(this.chbxShowInactive);
            this.pnlTaskChbxs.Controls.Add(this.btnNextTasks);
            this.pnlTaskChbxs.Controls.Add(this.btnPrevTasks);
            this.pnlTaskChbxs.Controls.Add(this.lblPageTasks);
            resources.ApplyResources(this.pnlTaskChbxs, "pnlTaskChbxs");
            this.pnlTaskChbxs.Name = "pnlTaskChbxs";
            // 
            // chbxShowAllTasks
            // 
            resources.ApplyResources(this.chbxShowAllTasks, "chbxShowAllTasks");
            this.chbxShowAllTasks.Name = "chbxShowAllTasks";
            this.chbxShowAllTasks.UseVisualStyleBackColor = true;
            this.chbxShowAllTasks.CheckedChanged += new System.EventHandler(this.chbxShowAllTasks_CheckedChanged);
            // 
            // nudPageSizeTasks
            // 
            this.nudPageSizeTasks.Increment = new decimal(new int[] {
            10,
            0,
            0,
            0});
            resources.ApplyResources(this.nudPageSizeTasks, "nudPageSizeTasks");
            this.nudPageSizeTasks.Minimum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.nudPageSizeTasks.Name = "nudPageSizeTasks";
            this.nudPageSizeTasks.Value = new decimal(new int[] {
            100,
            0,
            0,
            0});
            this.nudPageSizeTasks.ValueChanged += new System.EventHandler(this.nudPageSizeTasks_ValueChanged);
            // 
            // chbxShowFinished
            // 
            resources.ApplyResources(this.chbxShowFinished, "chbxShowFinished");
            this.chbxShowFinished.Name = "chbxShowFinished";
            this.chbxShowFinished.UseVisualStyleBackColor = true;
            this.chbxShowFinished.CheckedChanged += new System.EventHandler(this.TaskFilterChanged);
            // 
            // lblPageSizeTasks
            // 
            resources.ApplyResources(this.lblPageSizeTasks, "lblPageSizeTasks");
            this.lblPageSizeTasks.Name = "lblPageSizeTasks";
            // 
            // chbxShowInactive
            // 
            resources.ApplyResources(this.chbxShowInactive, "chbxShowInactive");
            this.chbxShowInactive.Name = "chbxShowInactive";
            this.chbxShowInactive.UseVisualStyleBackColor = true;
            this.chbxShowInactive.CheckedChanged += new System.EventHandler(this.TaskFilterChanged);
            // 
            // btnNextTasks
            // 
            resources.ApplyResources(this.btnNextTasks, "btnNextTasks");
            this.btnNextTasks.Name = "btnNextTasks";
            this.btnNextTasks.UseVisualStyleBackColor = true;
            this.btnNextTasks.Click += new System.EventHandler(this.btnNextTasks_Click);
            // 
            // btnPrevTasks
            // 
            resources.ApplyResources(this.btnPrevTasks, "btnPrevTasks");
            this.btnPrevTasks.Name = "btnPrevTasks";
            this.btnPrevTasks.UseVisualStyleBackColor = true;
            this.btnPrevTasks.Click += new System.EventHandler(this.btnPrevTasks_Click);
            // 
            // lblPageTasks
            // 
            resources.ApplyResources(this.lblPageTasks, "lblPageTasks");
            this.lblPageTasks.Name = "lblPageTasks";
            // 
            // tabQuotes
            // 
            this.tabQuotes.Controls.Add(this.pnlQuotesMain);
            this.tabQuotes.Controls.Add(this.pnlQuoteFilters);
            this.tabQuotes.Controls.Add(this.pnlQuotesButtons);
            resources.ApplyResources(this.tabQuotes, "tabQuotes");
            this.tabQuotes.Name = "tabQuotes";
            this.tabQuotes.UseVisualStyleBackColor = true;
            // 
            // pnlQuotesMain
            // 
            this.pnlQuotesMain.Controls.Add(this.pnlQuoteGrid);
            this.pnlQuotesMain.Controls.Add(this.toolstripQuotes);
            resources.ApplyResources(this.pnlQuotesMain, "pnlQuotesMain");
            this.pnlQuotesMain.Name = "pnlQuotesMain";
            // 
            // pnlQuoteGrid
            // 
            this.pnlQuoteGrid.Controls.Add(this.iGridQuotes);
            resources.ApplyResources(this.pnlQuoteGrid, "pnlQuoteGrid");
            this.pnlQuoteGrid.Name = "pnlQuoteGrid";
            // 
            // iGridQuotes
            // 
            iGColPattern13.AllowGrouping = false;
            iGColPattern13.CellStyle = this.iGridQuotesCol0CellStyle;
            iGColPattern13.ColHdrStyle = this.iGridQuotesCol0ColHdrStyle;
            iGColPattern13.Key = "QuoteNumber";
            iGColPattern13.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern13, "iGColPattern13");
            iGColPattern14.CellStyle = this.iGridQuotesCol1CellStyle;
            iGColPattern14.ColHdrStyle = this.iGridQuotesCol1ColHdrStyle;
            iGColPattern14.Key = "ClientName";
            iGColPattern14.ShowWhenGrouped = true;
            resources.ApplyResources(iGColPattern14, "iGColPattern14");
            iGColPattern15.AllowGrouping = false;
            iGColPattern15.CellStyle = this.iGridQuotesCol2CellStyle;
            iGColPattern15.ColHdrStyle = this.iGridQuotesCol2ColHdrStyle;
            iGColPattern15.Key = "WorkflowStep";
            resources.ApplyResources(iGColPattern15, "iGColPattern15");
            iGColPattern16.CellStyle = this.iGridQuotesCol3CellStyle;
            iGColPattern16.ColHdrStyle = this.iGridQuotesCol3ColHdrStyle;
            iGColPattern16.CustomGrouping = true;
            iGColPattern16.Key = "LastUpdated";
            iGColPattern16.ShowWhenGrouped = true;
            iGColPattern16.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern16, "iGColPattern16");
            iGColPattern17.CellStyle = this.iGridQuotesCol4CellStyle;
            iGColPattern17.ColHdrStyle = this.iGridQuotesCol4ColHdrStyle;
            iGColPattern17.CustomGrouping = true;
            iGColPattern17.Key = "StartDate";
            iGColPattern17.ShowWhenGrouped = true;
            iGColPattern17.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern17, "iGColPattern17");
            iGColPattern18.CellStyle = this.iGridQuotesCol5CellStyle;
            iGColPattern18.ColHdrStyle = this.iGridQuotesCol5ColHdrStyle;
            iGColPattern18.CustomGrouping = true;
            iGColPattern18.Key = "EndDate";
            iGColPattern18.ShowWhenGrouped = true;
            iGColPattern18.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern18, "iGColPattern18");
            iGColPattern19.CellStyle = this.iGridQuotesCol7CellStyle;
            iGColPattern19.ColHdrStyle = this.iGridQuotesCol7ColHdrStyle;
            iGColPattern19.CustomGrouping = true;
            iGColPattern19.Key = "NextTaskDueDate";
            iGColPattern19.ShowWhenGrouped = true;
            iGColPattern19.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern19, "iGColPattern19");
            iGColPattern20.CellStyle = this.iGridQuotesCol6CellStyle;
            iGColPattern20.ColHdrStyle = this.iGridQuotesCol6ColHdrStyle;
            iGColPattern20.Key = "OverdueTasks";
            resources.ApplyResources(iGColPattern20, "iGColPattern20");
            this.iGridQuotes.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGColPattern13,
            iGColPattern14,
            iGColPattern15,
            iGColPattern16,
            iGColPattern17,
            iGColPattern18,
            iGColPattern19,
            iGColPattern20});
            this.iGridQuotes.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.iGridQuotes.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            resources.ApplyResources(this.iGridQuotes, "iGridQuotes");
            this.iGridQuotes.Header.Height = ((int)(resources.GetObject("iGridQuotes.Header.Height")));
            this.iGridQuotes.Name = "iGridQuotes";
            this.iGridQuotes.ReadOnly = true;
            this.iGridQuotes.RowMode = true;
            this.iGridQuotes.SelectionChanged += new System.EventHandler(this.iGridQuotes_SelectionChanged);
            this.iGridQuotes.CustomGroupValue += new TenTec.Windows.iGridLib.iGCustomGroupValueEventHandler(this.iGridQuotes_CustomGroupValue);
            this.iGridQuotes.AfterAutoGroupRowCreated += new TenTec.Windows.iGridLib.iGAfterAutoGroupRowCreatedEventHandler(this.iGridQuotes_AfterAutoGroupRowCreated);
            this.iGridQuotes.DoubleClick += new System.EventHandler(this.iGridQuotes_DoubleClick);
            this.iGridQuotes.MouseClick += new System.Windows.Forms.MouseEventHandler(this.iGridQuotes_MouseClick);
            // 
            // toolstripQuotes
            // 
            this.toolstripQuotes.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolstripQuotes.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnViewQuoteHistory});
            resources.ApplyResources(this.toolstripQuotes, "toolstripQuotes");
            this.toolstripQuotes.Name = "toolstripQuotes";
            // 
            // btnViewQuoteHistory
            // 
            resources.ApplyResources(this.btnViewQuoteHistory, "btnViewQuoteHistory");
            this.btnViewQuoteHistory.Name = "btnViewQuoteHistory";
            this.btnViewQuoteHistory.Click += new System.EventHandler(this.btnViewQuoteHistory_Click);
            // 
            // pnlQuoteFilters
            // 
            this.pnlQuoteFilters.Controls.Add(this.cmboQuoteGroupBy);
            this.pnlQuoteFilters.Controls.Add(this.lblQuoteGroupBy);
            resources.ApplyResources(this.pnlQuoteFilters, "pnlQuoteFilters");
            this.pnlQuoteFilters.Name = "pnlQuoteFilters";
            // 
            // cmboQuoteGroupBy
            // 
            this.cmboQuoteGroupBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboQuoteGroupBy.FormattingEnabled = true;
            resources.ApplyResources(this.cmboQuoteGroupBy, "cmboQuoteGroupBy");
            this.cmboQuoteGroupBy.Name = "cmboQuoteGroupBy";
            this.cmboQuoteGroupBy.SelectedIndexChanged += new System.EventHandler(this.QuotesFilterChanged);
            // 
            // lblQuoteGroupBy
            // 
            resources.ApplyResources(this.lblQuoteGroupBy, "lblQuoteGroupBy");
            this.lblQuoteGroupBy.Name = "lblQuoteGroupBy";
            // 
            // pnlQuotesButtons
            // 
            this.pnlQuotesButtons.Controls.Add(this.nudPageSizeQuotes);
            this.pnlQuotesButtons.Controls.Add(this.lblPageSizeQuotes);
            this.pnlQuotesButtons.Controls.Add(this.btnNextQuotes);
            this.pnlQuotesButtons.Controls.Add(this.btnPrevQuotes);
            this.pnlQuotesButtons.Controls.Add(this.lblPageQuotes);
            resources.ApplyResources(this.pnlQuotesButtons, "pnlQuotesButtons");
            this.pnlQuotesButtons.Name = "pnlQuotesButtons";
            // 
            // nudPageSizeQuotes
            // 
            this.nudPageSizeQuotes.Increment = new decimal(new int[] {
            10,
            0,
            0,
            0});
            resources.ApplyResources(this.nudPageSizeQuotes, "nudPageSizeQuotes");
            this.nudPageSizeQuotes.Minimum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.nudPageSizeQuotes.Name = "nudPageSizeQuotes";
            this.nudPageSizeQuotes.Value = new decimal(new int[] {
            100,
            0,
            0,
            0});
            this.nudPageSizeQuotes.ValueChanged += new System.EventHandler(this.nudPageSizeQuotes_ValueChanged);
            // 
            // lblPageSizeQuotes
            // 
            resources.ApplyResources(this.lblPageSizeQuotes, "lblPageSizeQuotes");
            this.lblPageSizeQuotes.Name = "lblPageSizeQuotes";
            // 
            // btnNextQuotes
            // 
            resources.ApplyResources(this.btnNextQuotes, "btnNextQuotes");
            this.btnNextQuotes.Name = "btnNextQuotes";
            this.btnNextQuotes.UseVisualStyleBackColor = true;
            this.btnNextQuotes.Click += new System.EventHandler(this.btnNextQuotes_Click);
            // 
            // btnPrevQuotes
            // 
            resources.ApplyResources(this.btnPrevQuotes, "btnPrevQuotes");
            this.btnPrevQuotes.Name = "btnPrevQuotes";
            this.btnPrevQuotes.UseVisualStyleBackColor = true;
            this.btnPrevQuotes.Click += new System.EventHandler(this.btnPrevQuotes_Click);
            // 
            // lblPageQuotes
            // 
            resources.ApplyResources(this.lblPageQuotes, "lblPageQuotes");
            this.lblPageQuotes.Name = "lblPageQuotes";
            // 
            // tabNotifications
            // 
            this.tabNotifications.Controls.Add(this.pnlNotificationsMain);
            this.tabNotifications.Controls.Add(this.toolStripNotifications);
            resources.ApplyResources(this.tabNotifications, "tabNotifications");
            this.tabNotifications.Name = "tabNotifications";
            this.tabNotifications.UseVisualStyleBackColor = true;
            // 
            // pnlNotificationsMain
            // 
            this.pnlNotificationsMain.Controls.Add(this.pnlNotesGrid);
            this.pnlNotificationsMain.Controls.Add(this.pnlNotesBottom);
            resources.ApplyResources(this.pnlNotificationsMain, "pnlNotificationsMain");
            this.pnlNotificationsMain.Name = "pnlNotificationsMain";
            // 
            // pnlNotesGrid
            // 
            this.pnlNotesGrid.Controls.Add(this.iGridNotifications);
            resources.ApplyResources(this.pnlNotesGrid, "pnlNotesGrid");
            this.pnlNotesGrid.Name = "pnlNotesGrid";
            // 
            // iGridNotifications
            // 
            this.iGridNotifications.AutoResizeCols = true;
            iGColPattern21.CellStyle = this.iGridNotificationsCol1CellStyle;
            iGColPattern21.ColHdrStyle = this.iGridNotificationsCol1ColHdrStyle;
            iGColPattern21.Key = "TaskName";
            resources.ApplyResources(iGColPattern21, "iGColPattern21");
            iGColPattern22.CellStyle = this.iGridNotificationsCol2CellStyle;
            iGColPattern22.ColHdrStyle = this.iGridNotificationsCol2ColHdrStyle;
            iGColPattern22.Key = "Action";
            resources.ApplyResources(iGColPattern22, "iGColPattern22");
            iGColPattern23.CellStyle = this.iGridNotificationsCol3CellStyle;
            iGColPattern23.ColHdrStyle = this.iGridNotificationsCol3ColHdrStyle;
            iGColPattern23.Key = "OldDate";
            resources.ApplyResources(iGColPattern23, "iGColPattern23");
            iGColPattern24.CellStyle = this.iGridNotificationsCol4CellStyle;
            iGColPattern24.ColHdrStyle = this.iGridNotificationsCol4ColHdrStyle;
            iGColPattern24.Key = "NewDate";
            resources.ApplyResources(iGColPattern24, "iGColPattern24");
            iGColPattern25.CellStyle = this.iGridNotificationsCol4CellStyle1;
            iGColPattern25.ColHdrStyle = this.iGridNotificationsCol4ColHdrStyle1;
            iGColPattern25.Key = "QuoteNumber";
            resources.ApplyResources(iGColPattern25, "iGColPattern25");
            iGColPattern25.Visible = false;
            iGColPattern26.CellStyle = this.iGridNotificationsCol5CellStyle;
            iGColPattern26.ColHdrStyle = this.iGridNotificationsCol5ColHdrStyle;
            iGColPattern26.Key = "ParentID";
            resources.ApplyResources(iGColPattern26, "iGColPattern26");
            iGColPattern26.Visible = false;
            this.iGridNotifications.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGColPattern21,
            iGColPattern22,
            iGColPattern23,
            iGColPattern24,
            iGColPattern25,
            iGColPattern26});
            this.iGridNotifications.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle1;
            this.iGridNotifications.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle1;
            resources.ApplyResources(this.iGridNotifications, "iGridNotifications");
            this.iGridNotifications.Header.Height = ((int)(resources.GetObject("iGridNotifications.Header.Height")));
            this.iGridNotifications.Name = "iGridNotifications";
            this.iGridNotifications.ReadOnly = true;
            this.iGridNotifications.RowMode = true;
            this.iGridNotifications.RowTextCol.ShowWhenGrouped = true;
            this.iGridNotifications.RowTextVisible = true;
            this.iGridNotifications.SortByLevels = true;
            this.iGridNotifications.SelectionChanged += new System.EventHandler(this.iGridNotifications_SelectionChanged);
            this.iGridNotifications.DoubleClick += new System.EventHandler(this.iGridNotifications_DoubleClick);
            this.iGridNotifications.MouseClick += new System.Windows.Forms.MouseEventHandler(this.iGridNotifications_MouseClick);
            // 
            // pnlNotesBottom
            // 
            this.pnlNotesBottom.Controls.Add(this.lblIllegalNote);
            resources.ApplyResources(this.pnlNotesBottom, "pnlNotesBottom");
            this.pnlNotesBottom.Name = "pnlNotesBottom";
            // 
            // lblIllegalNote
            // 
            resources.ApplyResources(this.lblIllegalNote, "lblIllegalNote");
            this.lblIllegalNote.BackColor = System.Drawing.Color.Red;
            this.lblIllegalNote.Name = "lblIllegalNote";
            // 
            // toolStripNotifications
            // 
            this.toolStripNotifications.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripNotifications.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAccept,
            this.btnIgnore,
            this.btnViewNoteInfo});
            resources.ApplyResources(this.toolStripNotifications, "toolStripNotifications");
            this.toolStripNotifications.Name = "toolStripNotifications";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnIgnore
            // 
            resources.ApplyResources(this.btnIgnore, "btnIgnore");
            this.btnIgnore.Name = "btnIgnore";
            this.btnIgnore.Click += new System.EventHandler(this.btnIgnore_Click);
            // 
            // btnViewNoteInfo
            // 
            resources.ApplyResources(this.btnViewNoteInfo, "btnViewNoteInfo");
            this.btnViewNoteInfo.Name = "btnViewNoteInfo";
            this.btnViewNoteInfo.Click += new System.EventHandler(this.btnViewNoteInfo_Click);
            // 
            // tbDiagram
            // 
            resources.ApplyResources(this.tbDiagram, "tbDiagram");
            this.tbDiagram.Name = "tbDiagram";
            this.tbDiagram.UseVisualStyleBackColor = true;
            // 
            // tabCustomItems
            // 
            resources.ApplyResources(this.tabCustomItems, "tabCustomItems");
            this.tabCustomItems.Name = "tabCustomItems";
            this.tabCustomItems.UseVisualStyleBackColor = true;
            // 
            // menuNotifications
            // 
            this.menuNotifications.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.autocompleteToolStripMenuItem,
            this.ignoreToolStripMenuItem,
            this.viewInfoToolStripMenuItem,
            this.viewQuoteDiagramToolStripMenuItem1});
            this.menuNotifications.Name = "contextMenuStrip1";
            resources.ApplyResources(this.menuNotifications, "menuNotifications");
            // 
            // autocompleteToolStripMenuItem
            // 
            this.autocompleteToolStripMenuItem.Name = "autocompleteToolStripMenuItem";
            resources.ApplyResources(this.autocompleteToolStripMenuItem, "autocompleteToolStripMenuItem");
            this.autocompleteToolStripMenuItem.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // ignoreToolStripMenuItem
            // 
            this.ignoreToolStripMenuItem.Name = "ignoreToolStripMenuItem";
            resources.ApplyResources(this.ignoreToolStripMenuItem, "ignoreToolStripMenuItem");
            this.ignoreToolStripMenuItem.Click += new System.EventHandler(this.btnIgnore_Click);
            // 
            // viewInfoToolStripMenuItem
            // 
            this.viewInfoToolStripMenuItem.Name = "viewInfoToolStripMenuItem";
            resources.ApplyResources(this.viewInfoToolStripMenuItem, "viewInfoToolStripMenuItem");
            this.viewInfoToolStripMenuItem.Click += new System.EventHandler(this.btnViewNoteInfo_Click);
            // 
            // viewQuoteDiagramToolStripMenuItem1
            // 
            this.viewQuoteDiagramToolStripMenuItem1.Name = "viewQuoteDiagramToolStripMenuItem1";
            resources.ApplyResources(this.viewQuoteDiagramToolStripMenuItem1, "viewQuoteDiagramToolStripMenuItem1");
            this.viewQuoteDiagramToolStripMenuItem1.Click += new System.EventHandler(this.btnView_Click);
            // 
            // menuTasks
            // 
            this.menuTasks.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.completeTaskToolStripMenuItem,
            this.dismissTaskToolStripMenuItem,
            this.viewTaskInfoToolStripMenuItem,
            this.viewTaskHistoryToolStripMenuItem,
            this.claimTaskToolStripMenuItem,
            this.unclaimTaskToolStripMenuItem,
            this.viewQuoteToolStripMenuItem});
            this.menuTasks.Name = "contextMenuStrip1";
            resources.ApplyResources(this.menuTasks, "menuTasks");
            // 
            // completeTaskToolStripMenuItem
            // 
            this.completeTaskToolStripMenuItem.Name = "completeTaskToolStripMenuItem";
            resources.ApplyResources(this.completeTaskToolStripMenuItem, "completeTaskToolStripMenuItem");
            this.completeTaskToolStripMenuItem.Click += new System.EventHandler(this.btnCompleteTask_Click);
            // 
            // dismissTaskToolStripMenuItem
            // 
            this.dismissTaskToolStripMenuItem.Name = "dismissTaskToolStripMenuItem";
            resources.ApplyResources(this.dismissTaskToolStripMenuItem, "dismissTaskToolStripMenuItem");
            // 
            // viewTaskInfoToolStripMenuItem
            // 
            this.viewTaskInfoToolStripMenuItem.Name = "viewTaskInfoToolStripMenuItem";
            resources.ApplyResources(this.viewTaskInfoToolStripMenuItem, "viewTaskInfoToolStripMenuItem");
            this.viewTaskInfoToolStripMenuItem.Click += new System.EventHandler(this.btnViewTaskInfo_Click);
            // 
            // viewTaskHistoryToolStripMenuItem
            // 
            this.viewTaskHistoryToolStripMenuItem.Name = "viewTaskHistoryToolStripMenuItem";
            resources.ApplyResources(this.viewTaskHistoryToolStripMenuItem, "viewTaskHistoryToolStripMenuItem");
            this.viewTaskHistoryToolStripMenuItem.Click += new System.EventHandler(this.btnViewTaskHistory_Click);
            // 
            // claimTaskToolStripMenuItem
            // 
            this.claimTaskToolStripMenuItem.Name = "claimTaskToolStripMenuItem";
            resources.ApplyResources(this.claimTaskToolStripMenuItem, "claimTaskToolStripMenuItem");
            // 
            // unclaimTaskToolStripMenuItem
            // 
            this.unclaimTaskToolStripMenuItem.Name = "unclaimTaskToolStripMenuItem";
            resources.ApplyResources(this.unclaimTaskToolStripMenuItem, "unclaimTaskToolStripMenuItem");
            // 
            // viewQuoteToolStripMenuItem
            // 
            this.viewQuoteToolStripMenuItem.Name = "viewQuoteToolStripMenuItem";
            resources.ApplyResources(this.viewQuoteToolStripMenuItem, "viewQuoteToolStripMenuItem");
            this.viewQuoteToolStripMenuItem.Click += new System.EventHandler(this.btnView_Click);
            // 
            // menuQuotes
            // 
            this.menuQuotes.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem3,
            this.viewQuoteDiagramToolStripMenuItem});
            this.menuQuotes.Name = "contextMenuStrip1";
            resources.ApplyResources(this.menuQuotes, "menuQuotes");
            // 
            // toolStripMenuItem3
            // 
            this.toolStripMenuItem3.Name = "toolStripMenuItem3";
            resources.ApplyResources(this.toolStripMenuItem3, "toolStripMenuItem3");
            this.toolStripMenuItem3.Click += new System.EventHandler(this.btnViewQuoteHistory_Click);
            // 
            // viewQuoteDiagramToolStripMenuItem
            // 
            this.viewQuoteDiagramToolStripMenuItem.Name = "viewQuoteDiagramToolStripMenuItem";
            resources.ApplyResources(this.viewQuoteDiagramToolStripMenuItem, "viewQuoteDiagramToolStripMenuItem");
            this.viewQuoteDiagramToolStripMenuItem.Click += new System.EventHandler(this.btnView_Click);
            // 
            // WorkflowQueueControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlTabs);
            this.Controls.Add(this.pnlButtons);
            this.Name = "WorkflowQueueControl";
            this.pnlButtons.ResumeLayout(false);
            this.pnlRemoveQuoteButton.ResumeLayout(false);
            this.pnlViewDiagramButton.ResumeLayout(false);
            this.pnlOpenQuoteButton.ResumeLayout(false);
            this.pnlRefreshButton.ResumeLayout(false);
            this.pnlTabs.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tabTasks.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.pnlTasks.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridTasks)).EndInit();
            this.toolStripTasks.ResumeLayout(false);
            this.toolStripTasks.PerformLayout();
            this.pnlTaskFilters.ResumeLayout(false);
            this.pnlTaskFilters.PerformLayout();
            this.pnlTaskChbxs.ResumeLayout(false);
            this.pnlTaskChbxs.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudPageSizeTasks)).EndInit();
            this.tabQuotes.ResumeLayout(false);
            this.pnlQuotesMain.ResumeLayout(false);
            this.pnlQuotesMain.PerformLayout();
            this.pnlQuoteGrid.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridQuotes)).EndInit();
            this.toolstripQuotes.ResumeLayout(false);
            this.toolstripQuotes.PerformLayout();
            this.pnlQuoteFilters.ResumeLayout(false);
            this.pnlQuoteFilters.PerformLayout();
            this.pnlQuotesButtons.ResumeLayout(false);
            this.pnlQuotesButtons.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudPageSizeQuotes)).EndInit();
            this.tabNotifications.ResumeLayout(false);
            this.tabNotifications.PerformLayout();
            this.pnlNotificationsMain.ResumeLayout(false);
            this.pnlNotesGrid.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridNotifications)).EndInit();
            this.pnlNotesBottom.ResumeLayout(false);
            this.pnlNotesBottom.PerformLayout();
            this.toolStripNotifications.ResumeLayout(false);
            this.toolStripNotifications.PerformLayout();
            this.menuNotifications.ResumeLayout(false);
            this.menuTasks.ResumeLayout(false);
            this.menuQuotes.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnView;
        private System.Windows.Forms.Panel pnlTabs;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabTasks;
        private System.Windows.Forms.TabPage tabQuotes;
        private System.Windows.Forms.Button btnDelete;
        private System.Windows.Forms.TabPage tabNotifications;
        private System.Windows.Forms.ContextMenuStrip menuNotifications;
        private System.Windows.Forms.ToolStripMenuItem autocompleteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem viewInfoToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ignoreToolStripMenuItem;
        private System.Windows.Forms.Panel pnlNotificationsMain;
        private System.Windows.Forms.ToolStrip toolStripNotifications;
        private System.Windows.Forms.ToolStripButton btnAccept;
        private System.Windows.Forms.ToolStripButton btnIgnore;
        private System.Windows.Forms.ToolStripButton btnViewNoteInfo;
        private System.Windows.Forms.ComboBox cmboGroups;
        private System.Windows.Forms.Label lblTaskGroup;
        private System.Windows.Forms.ComboBox cmboTaskViews;
        private System.Windows.Forms.Label lblTaskGroupBy;
        private System.Windows.Forms.Panel pnlTasks;
        private System.Windows.Forms.ToolStrip toolStripTasks;
        private System.Windows.Forms.ToolStripButton btnCompleteTask;
        private System.Windows.Forms.ToolStripButton btnViewTaskInfo;
        private System.Windows.Forms.ContextMenuStrip menuTasks;
        private System.Windows.Forms.ToolStripMenuItem completeTaskToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem viewTaskInfoToolStripMenuItem;
        private System.Windows.Forms.Panel pnlQuoteFilters;
        private System.Windows.Forms.Panel pnlQuotesButtons;
        private System.Windows.Forms.ToolStripButton btnViewTaskHistory;
        private System.Windows.Forms.ToolStripMenuItem viewTaskHistoryToolStripMenuItem;
        private System.Windows.Forms.Panel pnlQuoteGrid;
        private System.Windows.Forms.ToolStrip toolstripQuotes;
        private System.Windows.Forms.ToolStripButton btnViewQuoteHistory;
        private System.Windows.Forms.ContextMenuStrip menuQuotes;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem3;
        private System.Windows.Forms.ToolStripButton btnClaimTask;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton btnUnclaimTask;
        private System.Windows.Forms.ToolStripMenuItem claimTaskToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem unclaimTaskToolStripMenuItem;
        private TenTec.Windows.iGridLib.iGrid iGridQuotes;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
        private TenTec.Windows.iGridLib.iGrid iGridNotifications;
        private TenTec.Windows.iGridLib.iGCellStyle iGridNotificationsCol1CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridNotificationsCol1ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridNotificationsCol2CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridNotificationsCol2ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridNotificationsCol3CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridNotificationsCol3ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridNotificationsCol4CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridNotificationsCol4ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle1;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle1;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle1;
        private System.Windows.Forms.ToolStripMenuItem viewQuoteToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem viewQuoteDiagramToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem viewQuoteDiagramToolStripMenuItem;
        private System.Windows.Forms.Button btnOpenQuote;
        private System.Windows.Forms.CheckBox chbxShowInactive;
        private System.Windows.Forms.CheckBox chbxShowFinished;
        private System.Windows.Forms.Panel pnlQuotesMain;
        private System.Windows.Forms.ComboBox cmboQuoteGroupBy;
        private System.Windows.Forms.Label lblQuoteGroupBy;
        private System.Windows.Forms.Panel pnlTaskChbxs;
        private System.Windows.Forms.Panel pnlTaskFilters;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.TabPage tbDiagram;
        private System.Windows.Forms.Button btnBuildTest;
        private System.Windows.Forms.Button btnClearAll;
        private System.Windows.Forms.Button btnNextTasks;
        private System.Windows.Forms.Button btnPrevTasks;
        private System.Windows.Forms.Label lblPageTasks;
        private System.Windows.Forms.Label lblPageSizeTasks;
        private System.Windows.Forms.Button btnRefresh;
        private System.Windows.Forms.NumericUpDown nudPageSizeTasks;
        private System.Windows.Forms.NumericUpDown nudPageSizeQuotes;
        private System.Windows.Forms.Label lblPageSizeQuotes;
        private System.Windows.Forms.Button btnNextQuotes;
        private System.Windows.Forms.Button btnPrevQuotes;
        private System.Windows.Forms.Label lblPageQuotes;
        private TenTec.Windows.iGridLib.iGCellStyle iGridNotificationsCol4CellStyle1;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridNotificationsCol4ColHdrStyle1;
        private TenTec.Windows.iGridLib.iGCellStyle iGridNotificationsCol5CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridNotificationsCol5ColHdrStyle;
        private TenTec.Windows.iGridLib.iGrid iGridTasks;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol0CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol0ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol1CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol1ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol2CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol2ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol3CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol3ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol6CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol6ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol7CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol7ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle2;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle2;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle2;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol9CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol9ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol7CellStyle1;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol7ColHdrStyle1;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol8CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol8ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridQuotesCol0CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridQuotesCol0ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridQuotesCol1CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridQuotesCol1ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridQuotesCol2CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridQuotesCol2ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridQuotesCol3CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridQuotesCol3ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridQuotesCol4CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridQuotesCol4ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridQuotesCol5CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridQuotesCol5ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridQuotesCol6CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridQuotesCol6ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridQuotesCol7CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridQuotesCol7ColHdrStyle;
        private System.Windows.Forms.CheckBox chbxShowAllTasks;
        private System.Windows.Forms.Panel pnlNotesGrid;
        private System.Windows.Forms.Panel pnlNotesBottom;
        private System.Windows.Forms.Label lblIllegalNote;
        private System.Windows.Forms.TabPage tabCustomItems;
        private System.Windows.Forms.Panel pnlRemoveQuoteButton;
        private System.Windows.Forms.Panel pnlRefreshButton;
        private System.Windows.Forms.Panel pnlViewDiagramButton;
        private System.Windows.Forms.Panel pnlOpenQuoteButton;
        private System.Windows.Forms.ToolStripButton btnDismissTask;
        private System.Windows.Forms.ToolStripMenuItem dismissTaskToolStripMenuItem;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol9CellStyle1;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol9ColHdrStyle1;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol10CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol10ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol11CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol11ColHdrStyle;
    }
}
