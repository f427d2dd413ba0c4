namespace ZALDETIA.WorkflowProject
{
    partial class WorkflowDiagramControl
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WorkflowDiagramControl));
            this.dgrmWorkflow = new MindFusion.Diagramming.Diagram();
            this.menuTaskRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.viewInfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.addToGroupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.dgrmvWorfklowView = new MindFusion.Diagramming.WinForms.DiagramView();
            this.pnlNumDays = new System.Windows.Forms.Panel();
            this.gbxGroups = new System.Windows.Forms.GroupBox();
            this.cmboFilters = new System.Windows.Forms.ComboBox();
            this.lblFilters = new System.Windows.Forms.Label();
            this.lblNumberOfDays = new System.Windows.Forms.Label();
            this.menuColumnRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.editStepToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteStepToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.menuGroupRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.editGroupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteGroupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStrip = new System.Windows.Forms.ToolStrip();
            this.btnAddStep = new System.Windows.Forms.ToolStripButton();
            this.btnEditStep = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveStep = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.btnAddGroup = new System.Windows.Forms.ToolStripButton();
            this.btnEditGroup = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveGroup = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.btnAddToGroup = new System.Windows.Forms.ToolStripDropDownButton();
            this.btnEditTask = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveTask = new System.Windows.Forms.ToolStripButton();
            this.btnTaskHistory = new System.Windows.Forms.ToolStripButton();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.chbxShowDeadlines = new System.Windows.Forms.CheckBox();
            this.btnShowGroups = new System.Windows.Forms.Button();
            this.nudNumDays = new System.Windows.Forms.NumericUpDown();
            this.menuTaskRightClick.SuspendLayout();
            this.splitPnlMain.Panel1.SuspendLayout();
            this.splitPnlMain.Panel2.SuspendLayout();
            this.splitPnlMain.SuspendLayout();
            this.menuColumnRightClick.SuspendLayout();
            this.menuGroupRightClick.SuspendLayout();
            this.toolStrip.SuspendLayout();
            this.pnlMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudNumDays)).BeginInit();
            this.SuspendLayout();
            // 
            // dgrmWorkflow
            // 
            this.dgrmWorkflow.ActiveItemHandlesColor = System.Drawing.Color.Black;
            this.dgrmWorkflow.AdjustmentHandlesSize = 5F;
            this.dgrmWorkflow.AllowLinksRepeat = false;
            this.dgrmWorkflow.AllowSelfLoops = false;
            this.dgrmWorkflow.DefaultShape = MindFusion.Diagramming.Shape.FromId("Tape");
            this.dgrmWorkflow.DynamicLinks = true;
            this.dgrmWorkflow.EnableLanes = true;
            this.dgrmWorkflow.GridColor = System.Drawing.Color.Black;
            this.dgrmWorkflow.GridOffsetX = 0F;
            this.dgrmWorkflow.GridOffsetY = 50F;
            this.dgrmWorkflow.GridSizeX = 50F;
            this.dgrmWorkflow.GridSizeY = 50F;
            this.dgrmWorkflow.LinkCrossings = MindFusion.Diagramming.LinkCrossings.Arcs;
            this.dgrmWorkflow.LinkEndsMovable = false;
            this.dgrmWorkflow.LinkHeadShapeSize = 10F;
            this.dgrmWorkflow.LinkPen = new MindFusion.Drawing.Pen("0/#FF000000/2/0/0//0/0/10/");
            this.dgrmWorkflow.LinkStyle = MindFusion.Diagramming.LinkStyle.Polyline;
            this.dgrmWorkflow.MeasureUnit = System.Drawing.GraphicsUnit.Pixel;
            this.dgrmWorkflow.RestrictItemsToBounds = MindFusion.Diagramming.RestrictToBounds.InsideControl;
            this.dgrmWorkflow.RoundedLinks = true;
            this.dgrmWorkflow.RouteLinks = true;
            this.dgrmWorkflow.RoutingOptions.CrossingCost = ((byte)(2));
            this.dgrmWorkflow.RoutingOptions.DontOptimizeLongRoutes = true;
            this.dgrmWorkflow.RoutingOptions.GridSize = 1F;
            this.dgrmWorkflow.RoutingOptions.LengthCost = ((byte)(4));
            this.dgrmWorkflow.RoutingOptions.NodeVicinitySize = 1F;
            this.dgrmWorkflow.RoutingOptions.TriggerRerouting = MindFusion.Diagramming.RerouteLinks.WhenModified;
            this.dgrmWorkflow.RoutingOptions.TurnCost = ((byte)(5));
            this.dgrmWorkflow.SelectAfterCreate = false;
            this.dgrmWorkflow.SelectedItemHandlesColor = System.Drawing.Color.Blue;
            this.dgrmWorkflow.ShadowsStyle = MindFusion.Diagramming.ShadowsStyle.OneLevel;
            this.dgrmWorkflow.ShapeBrush = new MindFusion.Drawing.SolidBrush("#FF696969");
            this.dgrmWorkflow.ShapeHandlesStyle = MindFusion.Diagramming.HandlesStyle.EasyMove;
            this.dgrmWorkflow.ShowAnchors = MindFusion.Diagramming.ShowAnchors.Auto;
            this.dgrmWorkflow.ShowDisabledHandles = false;
            this.dgrmWorkflow.ShowGrid = true;
            this.dgrmWorkflow.SnapToAnchor = MindFusion.Diagramming.SnapToAnchor.OnCreateOrModify;
            this.dgrmWorkflow.SortGroupsByZ = true;
            this.dgrmWorkflow.LinkStartModifying += new MindFusion.Diagramming.LinkValidationEventHandler(this.dgrmWorkflow_LinkStartModifying);
            this.dgrmWorkflow.NodeModifying += new MindFusion.Diagramming.NodeValidationEventHandler(this.dgrmWorkflow_NodeModifying);
            this.dgrmWorkflow.LinkDeleted += new MindFusion.Diagramming.LinkEventHandler(this.dgrmWorkflow_LinkDeleted);
            this.dgrmWorkflow.LinkCreated += new MindFusion.Diagramming.LinkEventHandler(this.dgrmWorkflow_LinkCreated);
            this.dgrmWorkflow.NodeSelected += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeSelected);
            this.dgrmWorkflow.NodeDeleted += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeDeleted);
            this.dgrmWorkflow.NodeModified += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeModified);
            this.dgrmWorkflow.LinkDoubleClicked += new MindFusion.Diagramming.LinkEventHandler(this.dgrmWorkflow_LinkDoubleClicked);
            this.dgrmWorkflow.NodeDoubleClicked += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeDoubleClicked);
            this.dgrmWorkflow.NodeClicked += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeClicked);
            this.dgrmWorkflow.LinkCreating += new MindFusion.Diagramming.LinkValidationEventHandler(this.dgrmWorkflow_LinkCreating);
            this.dgrmWorkflow.NodeDeselected += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeDeselected);
            // 
            // menuTaskRightClick
            // 
            this.menuTaskRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.viewInfoToolStripMenuItem,
            this.addToGroupToolStripMenuItem,
            this.deleteToolStripMenuItem});
            this.menuTaskRightClick.Name = "menuRightClick";
            resources.ApplyResources(this.menuTaskRightClick, "menuTaskRightClick");
            this.menuTaskRightClick.Opening += new System.ComponentModel.CancelEventHandler(this.menuTaskRightClick_Opening);
            // 
            // viewInfoToolStripMenuItem
            // 
            this.viewInfoToolStripMenuItem.Name = "viewInfoToolStripMenuItem";
            resources.ApplyResources(this.viewInfoToolStripMenuItem, "viewInfoToolStripMenuItem");
            this.viewInfoToolStripMenuItem.Click += new System.EventHandler(this.btnEditTask_Click);
            // 
            // addToGroupToolStripMenuItem
            // 
            this.addToGroupToolStripMenuItem.Name = "addToGroupToolStripMenuItem";
            resources.ApplyResources(this.addToGroupToolStripMenuItem, "addToGroupToolStripMenuItem");
            this.addToGroupToolStripMenuItem.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.btnAddToGroup_DropDownItemClicked);
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            resources.ApplyResources(this.deleteToolStripMenuItem, "deleteToolStripMenuItem");
            this.deleteToolStripMenuItem.Click += new System.EventHandler(this.btnRemoveTask_Click);
            // 
            // splitPnlMain
            // 
            resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
            this.splitPnlMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPnlMain.Name = "splitPnlMain";
            // 
            // splitPnlMain.Panel1
            // 
            this.splitPnlMain.Panel1.Controls.Add(this.dgrmvWorfklowView);
            this.splitPnlMain.Panel1.Controls.Add(this.pnlNumDays);
            // 
            // splitPnlMain.Panel2
            // 
            this.splitPnlMain.Panel2.Controls.Add(this.gbxGroups);
            // 
            // dgrmvWorfklowView
            // 
            this.dgrmvWorfklowView.AllowDrop = true;
            this.dgrmvWorfklowView.AllowLinkCursor = System.Windows.Forms.Cursors.PanEast;
            this.dgrmvWorfklowView.Behavior = MindFusion.Diagramming.Behavior.LinkShapes;
            this.dgrmvWorfklowView.ControlHandlesStyle = MindFusion.Diagramming.HandlesStyle.EasyMove;
            this.dgrmvWorfklowView.ControlMouseAction = MindFusion.Diagramming.ControlMouseAction.ForwardToControl;
            this.dgrmvWorfklowView.DelKeyAction = MindFusion.Diagramming.DelKeyAction.DeleteSelectedItems;
            this.dgrmvWorfklowView.Diagram = this.dgrmWorkflow;
            resources.ApplyResources(this.dgrmvWorfklowView, "dgrmvWorfklowView");
            this.dgrmvWorfklowView.DrawLinkCursor = System.Windows.Forms.Cursors.PanEast;
            this.dgrmvWorfklowView.MiddleButtonActions = MindFusion.Diagramming.MouseButtonActions.Pan;
            this.dgrmvWorfklowView.ModificationStart = MindFusion.Diagramming.ModificationStart.SelectedOnly;
            this.dgrmvWorfklowView.Name = "dgrmvWorfklowView";
            this.dgrmvWorfklowView.RightButtonActions = MindFusion.Diagramming.MouseButtonActions.Cancel;
            this.dgrmvWorfklowView.MouseUp += new System.Windows.Forms.MouseEventHandler(this.dgrmvWorfklowView_MouseUp);
            this.dgrmvWorfklowView.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.dgrmvWorfklowView_MouseDoubleClick);
            this.dgrmvWorfklowView.MouseClick += new System.Windows.Forms.MouseEventHandler(this.dgrmvWorfklowView_MouseClick);
            this.dgrmvWorfklowView.DragDrop += new System.Windows.Forms.DragEventHandler(this.WorkflowDiagram_DragDrop);
            this.dgrmvWorfklowView.DragEnter += new System.Windows.Forms.DragEventHandler(this.WorkflowDiagram_DragEnter);
            // 
            // pnlNumDays
            // 
            resources.ApplyResources(this.pnlNumDays, "pnlNumDays");
            this.pnlNumDays.Name = "pnlNumDays";
            // 
            // gbxGroups
            // 
            resources.ApplyResources(this.gbxGroups, "gbxGroups");
            this.gbxGroups.Name = "gbxGroups";
            this.gbxGroups.TabStop = false;
            // 
            // cmboFilters
            // 
            this.cmboFilters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboFilters.FormattingEnabled = true;
            resources.ApplyResources(this.cmboFilters, "cmboFilters");
            this.cmboFilters.Name = "cmboFilters";
            // 
            // lblFilters
            // 
            resources.ApplyResources(this.lblFilters, "lblFilters");
            this.lblFilters.Name = "lblFilters";
            // 
            // lblNumberOfDays
            // 
            resources.ApplyResources(this.lblNumberOfDays, "lblNumberOfDays");
            this.lblNumberOfDays.Name = "lblNumberOfDays";
            // 
            // menuColumnRightClick
            // 
            this.menuColumnRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.editStepToolStripMenuItem,
            this.deleteStepToolStripMenuItem});
            this.menuColumnRightClick.Name = "menuColumnRightClick";
            resources.ApplyResources(this.menuColumnRightClick, "menuColumnRightClick");
            // 
            // editStepToolStripMenuItem
            // 
            this.editStepToolStripMenuItem.Name = "editStepToolStripMenuItem";
            resources.ApplyResources(this.editStepToolStripMenuItem, "editStepToolStripMenuItem");
            this.editStepToolStripMenuItem.Click += new System.EventHandler(this.btnEditStep_Click);
            // 
            // deleteStepToolStripMenuItem
            // 
            this.deleteStepToolStripMenuItem.Name = "deleteStepToolStripMenuItem";
            resources.ApplyResources(this.deleteStepToolStripMenuItem, "deleteStepToolStripMenuItem");
            this.deleteStepToolStripMenuItem.Click += new System.EventHandler(this.btnRemoveStep_Click);
            // 
            // menuGroupRightClick
            // 
            this.menuGroupRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.editGroupToolStripMenuItem,
            this.deleteGroupToolStripMenuItem});
            this.menuGroupRightClick.Name = "menuColumnRightClick";
            resources.ApplyResources(this.menuGroupRightClick, "menuGroupRightClick");
            // 
            // editGroupToolStripMenuItem
            // 
            this.editGroupToolStripMenuItem.Name = "editGroupToolStripMenuItem";
            resources.ApplyResources(this.editGroupToolStripMenuItem, "editGroupToolStripMenuItem");
            this.editGroupToolStripMenuItem.Click += new System.EventHandler(this.btnEditGroup_Click);
            // 
            // deleteGroupToolStripMenuItem
            // 
            this.deleteGroupToolStripMenuItem.Name = "deleteGroupToolStripMenuItem";
            resources.ApplyResources(this.deleteGroupToolStripMenuItem, "deleteGroupToolStripMenuItem");
            this.deleteGroupToolStripMenuItem.Click += new System.EventHandler(this.btnRemoveGroup_Click);
            // 
            // toolStrip
            // 
            this.toolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnAddStep,
            this.btnEditStep,
            this.btnRemoveStep,
            this.toolStripSeparator3,
            this.btnAddGroup,
            this.btnEditGroup,
            this.btnRemoveGroup,
            this.toolStripSeparator1,
            this.btnAddToGroup,
            this.btnEditTask,
            this.btnRemoveTask,
            this.btnTaskHistory});
            resources.ApplyResources(this.toolStrip, "toolStrip");
            this.toolStrip.Name = "toolStrip";
            this.toolStrip.TabStop = true;
            // 
            // btnAddStep
            // 
            resources.ApplyResources(this.btnAddStep, "btnAddStep");
            this.btnAddStep.Name = "btnAddStep";
            this.btnAddStep.Click += new System.EventHandler(this.btnAddStep_Click);
            // 
            // btnEditStep
            // 
            resources.ApplyResources(this.btnEditStep, "btnEditStep");
            this.btnEditStep.Name = "btnEditStep";
            this.btnEditStep.Click += new System.EventHandler(this.btnEditStep_Click);
            // 
            // btnRemoveStep
            // 
            resources.ApplyResources(this.btnRemoveStep, "btnRemoveStep");
            this.btnRemoveStep.Name = "btnRemoveStep";
            this.btnRemoveStep.Click += new System.EventHandler(this.btnRemoveStep_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // btnAddGroup
            // 
            resources.ApplyResources(this.btnAddGroup, "btnAddGroup");
            this.btnAddGroup.Name = "btnAddGroup";
            this.btnAddGroup.Click += new System.EventHandler(this.btnAddGroup_Click);
            // 
            // btnEditGroup
            // 
            resources.ApplyResources(this.btnEditGroup, "btnEditGroup");
            this.btnEditGroup.Name = "btnEditGroup";
            this.btnEditGroup.Click += new System.EventHandler(this.btnEditGroup_Click);
            // 
            // btnRemoveGroup
            // 
            resources.ApplyResources(this.btnRemoveGroup, "btnRemoveGroup");
            this.btnRemoveGroup.Name = "btnRemoveGroup";
            this.btnRemoveGroup.Click += new System.EventHandler(this.btnRemoveGroup_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // btnAddToGroup
            // 
            resources.ApplyResources(this.btnAddToGroup, "btnAddToGroup");
            this.btnAddToGroup.Name = "btnAddToGroup";
            this.btnAddToGroup.DropDownItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.btnAddToGroup_DropDownItemClicked);
            this.btnAddToGroup.DropDownOpening += new System.EventHandler(this.btnAddToGroup_DropDownOpening);
            // 
            // btnEditTask
            // 
            resources.ApplyResources(this.btnEditTask, "btnEditTask");
            this.btnEditTask.Name = "btnEditTask";
            this.btnEditTask.Click += new System.EventHandler(this.btnEditTask_Click);
            // 
            // btnRemoveTask
            // 
            resources.ApplyResources(this.btnRemoveTask, "btnRemoveTask");
            this.btnRemoveTask.Name = "btnRemoveTask";
            this.btnRemoveTask.Click += new System.EventHandler(this.btnRemoveTask_Click);
            // 
            // btnTaskHistory
            // 
            resources.ApplyResources(this.btnTaskHistory, "btnTaskHistory");
            this.btnTaskHistory.Name = "btnTaskHistory";
            this.btnTaskHistory.Click += new System.EventHandler(this.btnTaskHistory_Click);
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.chbxShowDeadlines);
            this.pnlMain.Controls.Add(this.btnShowGroups);
            this.pnlMain.Controls.Add(this.nudNumDays);
            this.pnlMain.Controls.Add(this.cmboFilters);
            this.pnlMain.Controls.Add(this.lblNumberOfDays);
            this.pnlMain.Controls.Add(this.lblFilters);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // chbxShowDeadlines
            // 
            resources.ApplyResources(this.chbxShowDeadlines, "chbxShowDeadlines");
            this.chbxShowDeadlines.Name = "chbxShowDeadlines";
            this.chbxShowDeadlines.UseVisualStyleBackColor = true;
            this.chbxShowDeadlines.CheckedChanged += new System.EventHandler(this.chbxShowDeadlines_CheckedChanged);
            // 
            // btnShowGroups
            // 
            resources.ApplyResources(this.btnShowGroups, "btnShowGroups");
            this.btnShowGroups.Name = "btnShowGroups";
            this.btnShowGroups.UseVisualStyleBackColor = true;
            this.btnShowGroups.Click += new System.EventHandler(this.btnShowGroups_Click);
            // 
            // nudNumDays
            // 
            resources.ApplyResources(this.nudNumDays, "nudNumDays");
            this.nudNumDays.Maximum = new decimal(new int[] {
            500,
            0,
            0,
            0});
            this.nudNumDays.Name = "nudNumDays";
            this.nudNumDays.ValueChanged += new System.EventHandler(this.numericUpDown1_ValueChanged);
            // 
            // WorkflowDiagramControl
            // 
            this.AllowDrop = true;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitPnlMain);
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.toolStrip);
            this.Name = "WorkflowDiagramControl";
            this.SizeChanged += new System.EventHandler(this.WorkflowDiagramControl_SizeChanged);
            this.menuTaskRightClick.ResumeLayout(false);
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel2.ResumeLayout(false);
            this.splitPnlMain.ResumeLayout(false);
            this.menuColumnRightClick.ResumeLayout(false);
            this.menuGroupRightClick.ResumeLayout(false);
            this.toolStrip.ResumeLayout(false);
            this.toolStrip.PerformLayout();
            this.pnlMain.ResumeLayout(false);
            this.pnlMain.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.nudNumDays)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private MindFusion.Diagramming.WinForms.DiagramView dgrmvWorfklowView;
        private MindFusion.Diagramming.Diagram dgrmWorkflow;
        private System.Windows.Forms.ContextMenuStrip menuTaskRightClick;
        private System.Windows.Forms.SplitContainer splitPnlMain;
        private System.Windows.Forms.ComboBox cmboFilters;
        private System.Windows.Forms.Label lblFilters;
        private System.Windows.Forms.ToolStripMenuItem addToGroupToolStripMenuItem;
        private System.Windows.Forms.ContextMenuStrip menuColumnRightClick;
        private System.Windows.Forms.ToolStripMenuItem editStepToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem deleteStepToolStripMenuItem;
        private System.Windows.Forms.ContextMenuStrip menuGroupRightClick;
        private System.Windows.Forms.ToolStripMenuItem deleteGroupToolStripMenuItem;
        private System.Windows.Forms.ToolStrip toolStrip;
        private System.Windows.Forms.ToolStripButton btnAddStep;
        private System.Windows.Forms.ToolStripButton btnEditStep;
        private System.Windows.Forms.ToolStripButton btnRemoveStep;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripButton btnAddGroup;
        private System.Windows.Forms.ToolStripButton btnRemoveGroup;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.Panel pnlMain;
        private System.Windows.Forms.ToolStripMenuItem viewInfoToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem deleteToolStripMenuItem;
        private System.Windows.Forms.ToolStripButton btnRemoveTask;
        private System.Windows.Forms.ToolStripButton btnEditTask;
        private System.Windows.Forms.ToolStripButton btnTaskHistory;
        private System.Windows.Forms.ToolStripButton btnEditGroup;
        private System.Windows.Forms.ToolStripMenuItem editGroupToolStripMenuItem;
        private System.Windows.Forms.Panel pnlNumDays;
        private System.Windows.Forms.Label lblNumberOfDays;
        private System.Windows.Forms.ToolStripDropDownButton btnAddToGroup;
        private System.Windows.Forms.GroupBox gbxGroups;
        private System.Windows.Forms.Button btnShowGroups;
        private System.Windows.Forms.NumericUpDown nudNumDays;
        private System.Windows.Forms.CheckBox chbxShowDeadlines;
    }
}
