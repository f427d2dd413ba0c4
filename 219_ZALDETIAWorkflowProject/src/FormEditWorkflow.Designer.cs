namespace ZALDETIA.WorkflowProject
{
    partial class FormEditWorkflow
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditWorkflow));
            TenTec.Windows.iGridLib.iGColPattern iGColPattern1 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern2 = new TenTec.Windows.iGridLib.iGColPattern();
            this.iGridTasksCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.btnAssociations = new System.Windows.Forms.Button();
            this.btnLegend = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCreateCopy = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlTop = new System.Windows.Forms.Panel();
            this.btnViewHistory = new System.Windows.Forms.Button();
            this.lblParentWorkflow = new System.Windows.Forms.Label();
            this.btnCopyFrom = new System.Windows.Forms.Button();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblName = new System.Windows.Forms.Label();
            this.toolStripTasks = new System.Windows.Forms.ToolStrip();
            this.btnAddTask = new System.Windows.Forms.ToolStripButton();
            this.btnEditTask = new System.Windows.Forms.ToolStripButton();
            this.btnDeleteTask = new System.Windows.Forms.ToolStripButton();
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.splitPnlMiddle = new System.Windows.Forms.SplitContainer();
            this.splPnlDiagrams = new System.Windows.Forms.SplitContainer();
            this.gbxWorkflow = new System.Windows.Forms.GroupBox();
            this.pnlWorkflow = new System.Windows.Forms.Panel();
            this.workflowLegendControl1 = new WorkflowLegendControl();
            this.gbxTasks = new System.Windows.Forms.GroupBox();
            this.pnlTasks = new System.Windows.Forms.Panel();
            this.iGridTasks = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.gbxAssociations = new System.Windows.Forms.GroupBox();
            this.tblPanelAssociations = new System.Windows.Forms.TableLayoutPanel();
            this.splitPnlClients = new System.Windows.Forms.SplitContainer();
            this.btnClientsSelectNone = new System.Windows.Forms.Button();
            this.chbxClients = new System.Windows.Forms.CheckBox();
            this.gbxClients = new System.Windows.Forms.GroupBox();
            this.chlbxClients = new System.Windows.Forms.CheckedListBox();
            this.splitPnlBusSeg = new System.Windows.Forms.SplitContainer();
            this.btnBusSegSelectNone = new System.Windows.Forms.Button();
            this.chbxBusSeg = new System.Windows.Forms.CheckBox();
            this.gbxBusSeg = new System.Windows.Forms.GroupBox();
            this.chlbxBusSeg = new System.Windows.Forms.CheckedListBox();
            this.splitPnlOrderType = new System.Windows.Forms.SplitContainer();
            this.btnOrdTypeSelectNone = new System.Windows.Forms.Button();
            this.chbxOrderTypes = new System.Windows.Forms.CheckBox();
            this.gbxOrderTypes = new System.Windows.Forms.GroupBox();
            this.chlbxOrderTypes = new System.Windows.Forms.CheckedListBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pnlButtons.SuspendLayout();
            this.pnlTop.SuspendLayout();
            this.toolStripTasks.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).BeginInit();
            this.splitPnlMain.Panel1.SuspendLayout();
            this.splitPnlMain.Panel2.SuspendLayout();
            this.splitPnlMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMiddle)).BeginInit();
            this.splitPnlMiddle.Panel1.SuspendLayout();
            this.splitPnlMiddle.Panel2.SuspendLayout();
            this.splitPnlMiddle.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splPnlDiagrams)).BeginInit();
            this.splPnlDiagrams.Panel1.SuspendLayout();
            this.splPnlDiagrams.Panel2.SuspendLayout();
            this.splPnlDiagrams.SuspendLayout();
            this.gbxWorkflow.SuspendLayout();
            this.gbxTasks.SuspendLayout();
            this.pnlTasks.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridTasks)).BeginInit();
            this.gbxAssociations.SuspendLayout();
            this.tblPanelAssociations.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlClients)).BeginInit();
            this.splitPnlClients.Panel1.SuspendLayout();
            this.splitPnlClients.Panel2.SuspendLayout();
            this.splitPnlClients.SuspendLayout();
            this.gbxClients.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlBusSeg)).BeginInit();
            this.splitPnlBusSeg.Panel1.SuspendLayout();
            this.splitPnlBusSeg.Panel2.SuspendLayout();
            this.splitPnlBusSeg.SuspendLayout();
            this.gbxBusSeg.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlOrderType)).BeginInit();
            this.splitPnlOrderType.Panel1.SuspendLayout();
            this.splitPnlOrderType.Panel2.SuspendLayout();
            this.splitPnlOrderType.SuspendLayout();
            this.gbxOrderTypes.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnAssociations);
            this.pnlButtons.Controls.Add(this.btnLegend);
            this.pnlButtons.Controls.Add(this.btnSave);
            this.pnlButtons.Controls.Add(this.btnCreateCopy);
            this.pnlButtons.Controls.Add(this.btnAccept);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // btnAssociations
            // 
            resources.ApplyResources(this.btnAssociations, "btnAssociations");
            this.btnAssociations.Name = "btnAssociations";
            this.btnAssociations.UseVisualStyleBackColor = true;
            this.btnAssociations.Click += new System.EventHandler(this.btnAssociations_Click);
            // 
            // btnLegend
            // 
            resources.ApplyResources(this.btnLegend, "btnLegend");
            this.btnLegend.Name = "btnLegend";
            this.btnLegend.UseVisualStyleBackColor = true;
            this.btnLegend.Click += new System.EventHandler(this.btnLegend_Click);
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCreateCopy
            // 
            resources.ApplyResources(this.btnCreateCopy, "btnCreateCopy");
            this.btnCreateCopy.Name = "btnCreateCopy";
            this.btnCreateCopy.UseVisualStyleBackColor = true;
            this.btnCreateCopy.Click += new System.EventHandler(this.btnCreateCopy_Click);
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // pnlTop
            // 
            this.pnlTop.Controls.Add(this.btnViewHistory);
            this.pnlTop.Controls.Add(this.lblParentWorkflow);
            this.pnlTop.Controls.Add(this.btnCopyFrom);
            this.pnlTop.Controls.Add(this.txtName);
            this.pnlTop.Controls.Add(this.lblName);
            resources.ApplyResources(this.pnlTop, "pnlTop");
            this.pnlTop.Name = "pnlTop";
            // 
            // btnViewHistory
            // 
            resources.ApplyResources(this.btnViewHistory, "btnViewHistory");
            this.btnViewHistory.Name = "btnViewHistory";
            this.btnViewHistory.UseVisualStyleBackColor = true;
            this.btnViewHistory.Click += new System.EventHandler(this.btnViewHistory_Click);
            // 
            // lblParentWorkflow
            // 
            resources.ApplyResources(this.lblParentWorkflow, "lblParentWorkflow");
            this.lblParentWorkflow.Name = "lblParentWorkflow";
            // 
            // btnCopyFrom
            // 
            resources.ApplyResources(this.btnCopyFrom, "btnCopyFrom");
            this.btnCopyFrom.Name = "btnCopyFrom";
            this.btnCopyFrom.UseVisualStyleBackColor = true;
            this.btnCopyFrom.Click += new System.EventHandler(this.btnCopyFrom_Click);
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            this.txtName.TextChanged += new System.EventHandler(this.DoWorkflowSetDirty);
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // toolStripTasks
            // 
            this.toolStripTasks.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripTasks.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddTask,
            this.btnEditTask,
            this.btnDeleteTask});
            resources.ApplyResources(this.toolStripTasks, "toolStripTasks");
            this.toolStripTasks.Name = "toolStripTasks";
            this.toolStripTasks.TabStop = true;
            // 
            // btnAddTask
            // 
            resources.ApplyResources(this.btnAddTask, "btnAddTask");
            this.btnAddTask.Name = "btnAddTask";
            this.btnAddTask.Click += new System.EventHandler(this.btnAddTask_Click);
            // 
            // btnEditTask
            // 
            resources.ApplyResources(this.btnEditTask, "btnEditTask");
            this.btnEditTask.Name = "btnEditTask";
            this.btnEditTask.Click += new System.EventHandler(this.iGridTasks_DoubleClick);
            // 
            // btnDeleteTask
            // 
            resources.ApplyResources(this.btnDeleteTask, "btnDeleteTask");
            this.btnDeleteTask.Name = "btnDeleteTask";
            this.btnDeleteTask.Click += new System.EventHandler(this.btnDeleteTask_Click);
            // 
            // splitPnlMain
            // 
            resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
            this.splitPnlMain.Name = "splitPnlMain";
            // 
            // splitPnlMain.Panel1
            // 
            this.splitPnlMain.Panel1.Controls.Add(this.splitPnlMiddle);
            // 
            // splitPnlMain.Panel2
            // 
            this.splitPnlMain.Panel2.Controls.Add(this.gbxAssociations);
            // 
            // splitPnlMiddle
            // 
            resources.ApplyResources(this.splitPnlMiddle, "splitPnlMiddle");
            this.splitPnlMiddle.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPnlMiddle.Name = "splitPnlMiddle";
            // 
            // splitPnlMiddle.Panel1
            // 
            this.splitPnlMiddle.Panel1.Controls.Add(this.splPnlDiagrams);
            // 
            // splitPnlMiddle.Panel2
            // 
            this.splitPnlMiddle.Panel2.Controls.Add(this.gbxTasks);
            // 
            // splPnlDiagrams
            // 
            resources.ApplyResources(this.splPnlDiagrams, "splPnlDiagrams");
            this.splPnlDiagrams.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splPnlDiagrams.Name = "splPnlDiagrams";
            // 
            // splPnlDiagrams.Panel1
            // 
            this.splPnlDiagrams.Panel1.Controls.Add(this.gbxWorkflow);
            // 
            // splPnlDiagrams.Panel2
            // 
            this.splPnlDiagrams.Panel2.Controls.Add(this.workflowLegendControl1);
            // 
            // gbxWorkflow
            // 
            this.gbxWorkflow.Controls.Add(this.pnlWorkflow);
            this.gbxWorkflow.Controls.Add(this.pnlTop);
            resources.ApplyResources(this.gbxWorkflow, "gbxWorkflow");
            this.gbxWorkflow.Name = "gbxWorkflow";
            this.gbxWorkflow.TabStop = false;
            // 
            // pnlWorkflow
            // 
            resources.ApplyResources(this.pnlWorkflow, "pnlWorkflow");
            this.pnlWorkflow.Name = "pnlWorkflow";
            // 
            // workflowLegendControl1
            // 
            resources.ApplyResources(this.workflowLegendControl1, "workflowLegendControl1");
            this.workflowLegendControl1.Name = "workflowLegendControl1";
            // 
            // gbxTasks
            // 
            this.gbxTasks.Controls.Add(this.pnlTasks);
            this.gbxTasks.Controls.Add(this.toolStripTasks);
            resources.ApplyResources(this.gbxTasks, "gbxTasks");
            this.gbxTasks.Name = "gbxTasks";
            this.gbxTasks.TabStop = false;
            // 
            // pnlTasks
            // 
            this.pnlTasks.Controls.Add(this.iGridTasks);
            resources.ApplyResources(this.pnlTasks, "pnlTasks");
            this.pnlTasks.Name = "pnlTasks";
            // 
            // iGridTasks
            // 
            this.iGridTasks.AutoResizeCols = true;
            iGColPattern1.CellStyle = this.iGridTasksCol0CellStyle;
            iGColPattern1.ColHdrStyle = this.iGridTasksCol0ColHdrStyle;
            iGColPattern1.Key = "Name";
            resources.ApplyResources(iGColPattern1, "iGColPattern1");
            iGColPattern2.CellStyle = this.iGridTasksCol1CellStyle;
            iGColPattern2.ColHdrStyle = this.iGridTasksCol1ColHdrStyle;
            iGColPattern2.Key = "Type";
            resources.ApplyResources(iGColPattern2, "iGColPattern2");
            this.iGridTasks.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGColPattern1,
            iGColPattern2});
            this.iGridTasks.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle;
            this.iGridTasks.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            resources.ApplyResources(this.iGridTasks, "iGridTasks");
            this.iGridTasks.GridLines.Mode = TenTec.Windows.iGridLib.iGGridLinesMode.None;
            this.iGridTasks.Header.Visible = false;
            this.iGridTasks.Name = "iGridTasks";
            this.iGridTasks.ReadOnly = true;
            this.iGridTasks.RowMode = true;
            this.iGridTasks.SelectionMode = TenTec.Windows.iGridLib.iGSelectionMode.MultiExtended;
            this.iGridTasks.SelectionChanged += new System.EventHandler(this.iGridTasks_SelectionChanged);
            this.iGridTasks.AfterRowStateChanged += new TenTec.Windows.iGridLib.iGAfterRowStateChangedEventHandler(this.iGridTasks_AfterRowStateChanged);
            this.iGridTasks.AfterAutoGroupRowCreated += new TenTec.Windows.iGridLib.iGAfterAutoGroupRowCreatedEventHandler(this.iGridTasks_AfterAutoGroupRowCreated);
            this.iGridTasks.StartDragCell += new TenTec.Windows.iGridLib.iGStartDragCellEventHandler(this.iGridTasks_StartDragCell);
            this.iGridTasks.DoubleClick += new System.EventHandler(this.iGridTasks_DoubleClick);
            // 
            // gbxAssociations
            // 
            this.gbxAssociations.Controls.Add(this.tblPanelAssociations);
            resources.ApplyResources(this.gbxAssociations, "gbxAssociations");
            this.gbxAssociations.Name = "gbxAssociations";
            this.gbxAssociations.TabStop = false;
            // 
            // tblPanelAssociations
            // 
            resources.ApplyResources(this.tblPanelAssociations, "tblPanelAssociations");
            this.tblPanelAssociations.Controls.Add(this.splitPnlClients, 0, 0);
            this.tblPanelAssociations.Controls.Add(this.splitPnlBusSeg, 0, 0);
            this.tblPanelAssociations.Controls.Add(this.splitPnlOrderType, 0, 0);
            this.tblPanelAssociations.Name = "tblPanelAssociations";
            // 
            // splitPnlClients
            // 
            resources.ApplyResources(this.splitPnlClients, "splitPnlClients");
            this.splitPnlClients.Name = "splitPnlClients";
            // 
            // splitPnlClients.Panel1
            // 
            this.splitPnlClients.Panel1.Controls.Add(this.btnClientsSelectNone);
            this.splitPnlClients.Panel1.Controls.Add(this.chbxClients);
            // 
            // splitPnlClients.Panel2
            // 
            this.splitPnlClients.Panel2.Controls.Add(this.gbxClients);
            // 
            // btnClientsSelectNone
            // 
            resources.ApplyResources(this.btnClientsSelectNone, "btnClientsSelectNone");
            this.btnClientsSelectNone.Name = "btnClientsSelectNone";
            this.btnClientsSelectNone.UseVisualStyleBackColor = true;
            this.btnClientsSelectNone.Click += new System.EventHandler(this.btnSelectNone_Click);
            // 
            // chbxClients
            // 
            resources.ApplyResources(this.chbxClients, "chbxClients");
            this.chbxClients.Name = "chbxClients";
            this.chbxClients.UseVisualStyleBackColor = true;
            this.chbxClients.CheckedChanged += new System.EventHandler(this.chbxClients_CheckedChanged);
            // 
            // gbxClients
            // 
            resources.ApplyResources(this.gbxClients, "gbxClients");
            this.gbxClients.Controls.Add(this.chlbxClients);
            this.gbxClients.Name = "gbxClients";
            this.gbxClients.TabStop = false;
            // 
            // chlbxClients
            // 
            this.chlbxClients.CheckOnClick = true;
            resources.ApplyResources(this.chlbxClients, "chlbxClients");
            this.chlbxClients.FormattingEnabled = true;
            this.chlbxClients.Name = "chlbxClients";
            this.chlbxClients.Sorted = true;
            this.chlbxClients.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.AssociationChecked);
            // 
            // splitPnlBusSeg
            // 
            resources.ApplyResources(this.splitPnlBusSeg, "splitPnlBusSeg");
            this.splitPnlBusSeg.Name = "splitPnlBusSeg";
            // 
            // splitPnlBusSeg.Panel1
            // 
            this.splitPnlBusSeg.Panel1.Controls.Add(this.btnBusSegSelectNone);
            this.splitPnlBusSeg.Panel1.Controls.Add(this.chbxBusSeg);
            // 
            // splitPnlBusSeg.Panel2
            // 
            this.splitPnlBusSeg.Panel2.Controls.Add(this.gbxBusSeg);
            // 
            // btnBusSegSelectNone
            // 
            resources.ApplyResources(this.btnBusSegSelectNone, "btnBusSegSelectNone");
            this.btnBusSegSelectNone.Name = "btnBusSegSelectNone";
            this.btnBusSegSelectNone.UseVisualStyleBackColor = true;
            this.btnBusSegSelectNone.Click += new System.EventHandler(this.btnBusSegSelectNone_Click);
            // 
            // chbxBusSeg
            // 
            resources.ApplyResources(this.chbxBusSeg, "chbxBusSeg");
            this.chbxBusSeg.Name = "chbxBusSeg";
            this.chbxBusSeg.UseVisualStyleBackColor = true;
            this.chbxBusSeg.CheckedChanged += new System.EventHandler(this.chbxBusSeg_CheckedChanged);
            // 
            // gbxBusSeg
            // 
            resources.ApplyResources(this.gbxBusSeg, "gbxBusSeg");
            this.gbxBusSeg.Controls.Add(this.chlbxBusSeg);
            this.gbxBusSeg.Name = "gbxBusSeg";
            this.gbxBusSeg.TabStop = false;
            // 
            // chlbxBusSeg
            // 
            this.chlbxBusSeg.CheckOnClick = true;
            resources.ApplyResources(this.chlbxBusSeg, "chlbxBusSeg");
            this.chlbxBusSeg.FormattingEnabled = true;
            this.chlbxBusSeg.Name = "chlbxBusSeg";
            this.chlbxBusSeg.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.AssociationChecked);
            // 
            // splitPnlOrderType
            // 
            resources.ApplyResources(this.splitPnlOrderType, "splitPnlOrderType");
            this.splitPnlOrderType.Name = "splitPnlOrderType";
            // 
            // splitPnlOrderType.Panel1
            // 
            this.splitPnlOrderType.Panel1.Controls.Add(this.btnOrdTypeSelectNone);
            this.splitPnlOrderType.Panel1.Controls.Add(this.chbxOrderTypes);
            // 
            // splitPnlOrderType.Panel2
            // 
            this.splitPnlOrderType.Panel2.Controls.Add(this.gbxOrderTypes);
            // 
            // btnOrdTypeSelectNone
            // 
            resources.ApplyResources(this.btnOrdTypeSelectNone, "btnOrdTypeSelectNone");
            this.btnOrdTypeSelectNone.Name = "btnOrdTypeSelectNone";
            this.btnOrdTypeSelectNone.UseVisualStyleBackColor = true;
            this.btnOrdTypeSelectNone.Click += new System.EventHandler(this.btnOrdTypeSelectNone_Click);
            // 
            // chbxOrderTypes
            // 
            resources.ApplyResources(this.chbxOrderTypes, "chbxOrderTypes");
            this.chbxOrderTypes.Name = "chbxOrderTypes";
            this.chbxOrderTypes.UseVisualStyleBackColor = true;
            this.chbxOrderTypes.CheckedChanged += new System.EventHandler(this.chbxQuoteTypes_CheckedChanged);
            // 
            // gbxOrderTypes
            // 
            resources.ApplyResources(this.gbxOrderTypes, "gbxOrderTypes");
            this.gbxOrderTypes.Controls.Add(this.chlbxOrderTypes);
            this.gbxOrderTypes.Name = "gbxOrderTypes";
            this.gbxOrderTypes.TabStop = false;
            // 
            // chlbxOrderTypes
            // 
            this.chlbxOrderTypes.CheckOnClick = true;
            resources.ApplyResources(this.chlbxOrderTypes, "chlbxOrderTypes");
            this.chlbxOrderTypes.FormattingEnabled = true;
            this.chlbxOrderTypes.Name = "chlbxOrderTypes";
            this.chlbxOrderTypes.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.AssociationChecked);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.panel1);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // FormEditWorkflow
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitPnlMain);
            this.Controls.Add(this.pnlButtons);
            this.Cursor = System.Windows.Forms.Cursors.Arrow;
            this.Name = "FormEditWorkflow";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormEditWorkflow_FormClosing);
            this.pnlButtons.ResumeLayout(false);
            this.pnlButtons.PerformLayout();
            this.pnlTop.ResumeLayout(false);
            this.pnlTop.PerformLayout();
            this.toolStripTasks.ResumeLayout(false);
            this.toolStripTasks.PerformLayout();
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).EndInit();
            this.splitPnlMain.ResumeLayout(false);
            this.splitPnlMiddle.Panel1.ResumeLayout(false);
            this.splitPnlMiddle.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMiddle)).EndInit();
            this.splitPnlMiddle.ResumeLayout(false);
            this.splPnlDiagrams.Panel1.ResumeLayout(false);
            this.splPnlDiagrams.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splPnlDiagrams)).EndInit();
            this.splPnlDiagrams.ResumeLayout(false);
            this.gbxWorkflow.ResumeLayout(false);
            this.gbxTasks.ResumeLayout(false);
            this.gbxTasks.PerformLayout();
            this.pnlTasks.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridTasks)).EndInit();
            this.gbxAssociations.ResumeLayout(false);
            this.gbxAssociations.PerformLayout();
            this.tblPanelAssociations.ResumeLayout(false);
            this.splitPnlClients.Panel1.ResumeLayout(false);
            this.splitPnlClients.Panel1.PerformLayout();
            this.splitPnlClients.Panel2.ResumeLayout(false);
            this.splitPnlClients.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlClients)).EndInit();
            this.splitPnlClients.ResumeLayout(false);
            this.gbxClients.ResumeLayout(false);
            this.splitPnlBusSeg.Panel1.ResumeLayout(false);
            this.splitPnlBusSeg.Panel1.PerformLayout();
            this.splitPnlBusSeg.Panel2.ResumeLayout(false);
            this.splitPnlBusSeg.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlBusSeg)).EndInit();
            this.splitPnlBusSeg.ResumeLayout(false);
            this.gbxBusSeg.ResumeLayout(false);
            this.splitPnlOrderType.Panel1.ResumeLayout(false);
            this.splitPnlOrderType.Panel1.PerformLayout();
            this.splitPnlOrderType.Panel2.ResumeLayout(false);
            this.splitPnlOrderType.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlOrderType)).EndInit();
            this.splitPnlOrderType.ResumeLayout(false);
            this.gbxOrderTypes.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.Button btnCopyFrom;
        private System.Windows.Forms.SplitContainer splitPnlMain;
        private System.Windows.Forms.TableLayoutPanel tblPanelAssociations;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.SplitContainer splitPnlOrderType;
        private System.Windows.Forms.CheckBox chbxOrderTypes;
        private System.Windows.Forms.GroupBox gbxOrderTypes;
        private System.Windows.Forms.SplitContainer splitPnlBusSeg;
        private System.Windows.Forms.CheckBox chbxBusSeg;
        private System.Windows.Forms.GroupBox gbxBusSeg;
        private System.Windows.Forms.CheckedListBox chlbxBusSeg;
        private System.Windows.Forms.SplitContainer splitPnlClients;
        private System.Windows.Forms.CheckBox chbxClients;
        private System.Windows.Forms.GroupBox gbxClients;
        private System.Windows.Forms.CheckedListBox chlbxClients;
        private System.Windows.Forms.Label lblParentWorkflow;
        private System.Windows.Forms.SplitContainer splitPnlMiddle;
        private System.Windows.Forms.ToolStrip toolStripTasks;
        private System.Windows.Forms.ToolStripButton btnAddTask;
        public System.Windows.Forms.Button btnCreateCopy;
        private System.Windows.Forms.CheckedListBox chlbxOrderTypes;
        private System.Windows.Forms.GroupBox gbxAssociations;
        private System.Windows.Forms.ToolStripButton btnEditTask;
        private System.Windows.Forms.Button btnViewHistory;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Panel pnlTasks;
        private System.Windows.Forms.SplitContainer splPnlDiagrams;
        private System.Windows.Forms.Button btnLegend;
        private WorkflowLegendControl workflowLegendControl1;
        private System.Windows.Forms.ToolStripButton btnDeleteTask;
        private System.Windows.Forms.Button btnAssociations;
        private System.Windows.Forms.GroupBox gbxTasks;
        private System.Windows.Forms.GroupBox gbxWorkflow;
        private System.Windows.Forms.Panel pnlWorkflow;
        private TenTec.Windows.iGridLib.iGrid iGridTasks;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol0CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol0ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol1CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol1ColHdrStyle;
        private System.Windows.Forms.Button btnClientsSelectNone;
        private System.Windows.Forms.Button btnBusSegSelectNone;
        private System.Windows.Forms.Button btnOrdTypeSelectNone;
    }
}
