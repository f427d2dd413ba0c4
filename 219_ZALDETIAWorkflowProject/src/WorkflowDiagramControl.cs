/*
 * Shows a Workflow model as a lane-grid diagram and lets the user edit it. Each step becomes a
 * column header split into one 50-wide sub-column per day, and each task becomes a TaskNode placed
 * at (StartDay × 50, Row × 50) whose WorkflowTask sits in its Tag. Links are drawn from TaskLinks
 * with the WorkflowLink in their Tag. DisplayWorkflow rebuilds the whole picture from the model:
 * ReDrawDays rebuilds the columns and renumbers the steps, then nodes, links and deadlines are
 * recreated. User edits such as dragging nodes, stretching step headers, dropping TaskLists,
 * drawing links and the toolbar commands first change the model and node positions through
 * MoveStep, SnapNodeToStep and the Shift helpers, then call DisplayWorkflow and raise
 * WorkflowSetDirty. The m_bLoading and m_bClearingLanes flags stop event handlers from reacting to
 * the clears done during a rebuild.
 */
using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using MindFusion.Diagramming;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using Drawing = MindFusion.Drawing;
using MindFusion.Diagramming.Lanes;
using MindFusion.Diagramming.WinForms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using System.Linq;

namespace ZALDETIA.WorkflowProject
{
    public partial class WorkflowDiagramControl : UserControl
    {
        /// <summary>
        /// Node the task toolbar buttons and the task right-click menu act on. NodeClicked and
        /// NodeSelected set it; deselecting, removing or editing a task clears it.
        /// </summary>
        DiagramNode m_oSelectedNode;
        /// <summary>
        /// True while DisplayWorkflow rebuilds the diagram. Nodes.Clear and Links.Clear raise the
        /// deleted events, and the delete handlers return early while this is set so the model is
        /// not stripped.
        /// </summary>
        bool m_bLoading;
        /// <summary>
        /// Name of the highlighted step column, used as the key for both m_oWorkflow.Steps and
        /// LaneGrid.FindColumn; null or "" means no step is selected.
        /// </summary>
        string m_sSelectedStep;
        /// <summary>
        /// Highlighted label in the groups panel; its Tag holds the WorkflowGroup that edit group
        /// and remove group work on.
        /// </summary>
        Label m_oSelectedGroupLabel;
        /// <summary>
        /// Step header whose right edge is being dragged. HeaderStartResizing sets it, and MouseUp
        /// turns it into a MoveStep call and then clears it.
        /// </summary>
        Header m_oMovingHeader;
        /// <summary>
        /// Set while ReDrawDays empties the lane grid so that LaneGrid_CellBoundsChanged does not
        /// touch columns that are being removed.
        /// </summary>
        bool m_bClearingLanes;
        /// <summary>
        /// The plain day column has dashed borders on both sides. The step style swaps in a solid
        /// right border to mark a step's last day. The selected style has solid borders on both
        /// sides and a blue fill.
        /// </summary>
        Style m_oDefaultColumnStyle;
        Style m_oDefaultStepStyle;
        Style m_oSelectedStepStyle;

        //pens are shared by workflow tasks
        Drawing.Pen m_oLanePen;
        Drawing.Pen m_oStepPen;

        /// <summary>
        /// Height of each header row. The step header row and the day sub-header row together take
        /// 2 × 25 = 50 units at the top of the diagram.
        /// </summary>
        const float HEADER_SIZE = (float)25.0;
        /// <summary>
        /// Width of one day column and of every task node, so day index d maps to x = d × 50 (day 3
        /// → x 150).
        /// </summary>
        const float TASK_WIDTH = (float)50.0;
        /// <summary>
        /// A node is TASK_HEIGHT × Length tall, and its Row is its top y divided by this value.
        /// </summary>
        const float TASK_HEIGHT = (float)50.0; //per day
        const float GRID_SIZE = (float)50.0;
        /// <summary>
        /// Model being edited; node and link changes are written back into it before each redraw.
        /// </summary>
        private Workflow m_oWorkflow;
        private clsApplicationObject m_oAppObject;
        private bool m_bManufacturer;
        /// <summary>
        /// Every workflow group from the data layer, looked up by group ID in ColorNodeByGroup and
        /// DisplayGroup. It is reloaded after groups are added.
        /// </summary>
        private WorkflowGroupList m_alGroups;
        private bool m_bReadOnly;
        /// <summary>
        /// Passed to each new TaskNode; the checkbox toggles it and forces a full redraw.
        /// </summary>
        private bool m_bShowDeadlines;

        /// <summary>
        /// Raised after each change to the model so the host can mark the workflow as modified.
        /// </summary>
        public event EventHandler WorkflowSetDirty;
        /// <summary>
        /// Raised with the task ID when the user deletes a task node.
        /// </summary>
        public event EventHandler<TaskEventArgs> TaskDeleted;

        /// <summary>
        /// Custom-process mode: the table has one row, the step buttons are removed, step header
        /// clicks are ignored, a task may have only one child, and the day count cannot be set to
        /// 0.
        /// </summary>
        private bool m_bCustomProcess;
        private bool m_bEnableCustomProcessWF;
        /// <summary>
        /// First workflow returned by GetAllWorkflows when the app config enables it; its
        /// NumberOfDays sets the length of dropped CustomProccess tasks. When it stays null,
        /// dropped tasks get length 1.
        /// </summary>
        private Workflow m_oCustomProcessWF;
        /// <summary>
        /// Normal (non-custom-process) editor.
        /// </summary>
        public WorkflowDiagramControl(Workflow workflow, clsApplicationObject appObj, bool readOnly)
            : this(workflow, appObj, readOnly, false) { }

        public WorkflowDiagramControl(Workflow workflow, clsApplicationObject appObj, bool readOnly, bool customProcess)
        {
            // The designer controls must exist before the settings below touch them, and all
            // fields must be set before DisplayWorkflow reads them further down.
            InitializeComponent();
            m_oAppObject = appObj;
            m_oWorkflow = workflow;
            m_bManufacturer = m_oAppObject.User.Manufacturer;
            m_bReadOnly = readOnly;
            // Loaded before DisplayWorkflow because DisplayGroup and ColorNodeByGroup index into
            // this list.
            m_alGroups = m_oAppObject.DataAccess.GetAllWorkflowGroups();
            m_bCustomProcess = customProcess;
            m_bEnableCustomProcessWF = appObj.AppConfig.EnableCustomProcessWF;

            //diagram events
            dgrmWorkflow.LaneGrid.CellBoundsChanged += new MindFusion.Diagramming.Lanes.CellBoundsEventHandler(LaneGrid_CellBoundsChanged);
            // Header drags are handled in two phases: HeaderStartResizing records which step is
            // stretched, and MouseUp applies the change.
            dgrmWorkflow.LaneGrid.HeaderStartResizing += new EventHandler<MindFusion.Diagramming.Lanes.HeaderResizeEventArgs>(LaneGrid_HeaderStartResizing);
            dgrmWorkflow.LaneGrid.HeaderResized += new EventHandler<MindFusion.Diagramming.Lanes.HeaderResizeEventArgs>(LaneGrid_HeaderResized);

            //initialize the grid
            dgrmWorkflow.LaneGrid.AllowResizeHeaders = true;
            // Headers cannot be dragged narrower than one day column.
            dgrmWorkflow.LaneGrid.MinHeaderSize = 50;

            //set selection to single node
            dgrmWorkflow.Selection.AllowMultipleSelection = false;

            if (m_bCustomProcess)
            {
                // Custom-process diagrams use a single table row.
                dgrmWorkflow.TableRowCount = 1;
            }

            //init the drawing pens
            m_oLanePen = new Drawing.Pen(Color.LightGray, 1);
            m_oLanePen.DashStyle = DashStyle.Dash;
            // 5 units of dash followed by 5 units of gap.
            m_oLanePen.DashPattern = new float[] { 5, 5 };
            m_oStepPen = new Drawing.Pen(Color.Black, 2);
            m_oStepPen.DashStyle = DashStyle.Solid;

            //default column style
            m_oDefaultColumnStyle = new Style();
            m_oDefaultColumnStyle.LeftBorderPen = m_oLanePen;
            m_oDefaultColumnStyle.RightBorderPen = m_oLanePen;
            m_oDefaultColumnStyle.BackgroundBrush = new Drawing.SolidBrush(Color.White);

            //default step style
            m_oDefaultStepStyle = new Style();
            m_oDefaultStepStyle.LeftBorderPen = m_oLanePen;
            m_oDefaultStepStyle.RightBorderPen = m_oStepPen;
            m_oDefaultStepStyle.BackgroundBrush = new Drawing.SolidBrush(Color.White);

            //style for selected step
            m_oSelectedStepStyle = new Style();
            m_oSelectedStepStyle.LeftBorderPen = m_oStepPen;
            m_oSelectedStepStyle.RightBorderPen = m_oStepPen;
            m_oSelectedStepStyle.BackgroundBrush = new Drawing.SolidBrush(Color.DeepSkyBlue);

            //set filters
            cmboFilters.Items.Add("Groups");
            // The filter combo gets one entry and is hidden a few lines below.
            cmboFilters.SelectedIndex = 0;

            //if no node is selected, you cannot edit/delete it
            btnEditStep.Enabled = false;
            // Edit and remove stay off until a step, group or node is selected; the selection
            // handlers turn them back on.
            btnRemoveStep.Enabled = false;
            btnEditGroup.Enabled = false;
            btnRemoveGroup.Enabled = false;
            btnAddToGroup.Enabled = false;
            btnEditTask.Enabled = false;
            btnRemoveTask.Enabled = false;
            btnTaskHistory.Enabled = false;
            // Only the first workflow of the list is kept; the loop breaks after one item, and an
            // empty list leaves m_oCustomProcessWF null.
            if (m_bEnableCustomProcessWF)
            {
                WorkflowList wfList = new WorkflowList();
                // Manufacturer users read through RemoteDataAccessSQL, and the others read through
                // RemoteDataAccess.
                if (m_bManufacturer)
                {
                    wfList = appObj.RemoteDataAccessSQL.GetAllWorkflows(true);
                }
                else
                {
                    appObj.RemoteDataAccess.GetAllWorkflows(ref wfList, true);
                }
                foreach (Workflow wf in wfList)
                {
                    m_oCustomProcessWF = wf;
                    break;
                }
            }
            if (m_bCustomProcess)
            {
                // In custom-process mode steps cannot be added, edited or removed from the
                // toolbar.
                toolStrip.Items.Remove(btnAddStep);
                toolStrip.Items.Remove(btnEditStep);
                toolStrip.Items.Remove(btnRemoveStep);
            }

            //disable components in readonly mode
            if (m_bReadOnly)
            {
                // Disabling the view blocks all dragging, linking and clicking on the diagram.
                // Group labels check m_bReadOnly separately.
                toolStrip.Enabled = false;
                nudNumDays.Enabled = false;
                dgrmvWorfklowView.Enabled = false;
            }
            btnTaskHistory.Visible = false;
            lblFilters.Visible = false;
            cmboFilters.Visible = false;

            // These values replace the designer's routing settings (grid 1, length cost 4,
            // vicinity size 1, reroute WhenModified), so links reroute while and when they are
            // created.
            dgrmWorkflow.RoutingOptions.SetMinSegmentsMode();
            dgrmWorkflow.RoutingOptions.GridSize = 2;
            dgrmWorkflow.RoutingOptions.LengthCost = 15;
            dgrmWorkflow.RoutingOptions.NodeVicinityCost = 2;
            dgrmWorkflow.RoutingOptions.NodeVicinitySize = 5;
            dgrmWorkflow.RoutingOptions.DontOptimizeLongRoutes = true; //avoids the visual error
            dgrmWorkflow.RoutingOptions.TriggerRerouting = RerouteLinks.WhenCreated | RerouteLinks.WhileCreating;

            //Redrawing nodes
            DisplayWorkflow();

            // if adding a group, maximize the group panel from the start
            if (m_oWorkflow.GroupIDs.Count > 0)
            {
                // The groups panel starts open when the workflow already has groups and collapsed
                // when it has none.
                btnShowGroups.Text = WorkflowProjectResource.Strings.btnHideGroup;
                splitPnlMain.Panel2Collapsed = false;
            }
            else
            {
                btnShowGroups.Text = WorkflowProjectResource.Strings.btnShowGroup;
                splitPnlMain.Panel2Collapsed = true;
            }
        }

        #region public properties
        /// <summary>
        /// Total number of days in the workflow, stored on the model.
        /// </summary>
        public int NumberOfDays
        {
            get
            {
                return m_oWorkflow.NumberOfDays;
            }
            set
            {
                // Setting the spinner raises ValueChanged, which calls ChangeNumberOfDays. Because
                // the model already holds the new value, the difference there is 0 and it returns
                // without touching the steps. The value must lie within the spinner's range, since
                // NumericUpDown rejects values outside Minimum..Maximum.
                m_oWorkflow.NumberOfDays = value;
                nudNumDays.Value = NumberOfDays;
                m_oWorkflow.Tasks.CalculateDeadlines(value);
            }
        }
        #endregion

        #region general private methods
        /// <summary>
        /// A GroupID above 0 means the task belongs to a group and takes that group's colour from
        /// m_alGroups. A GroupID of 0, which the "none" menu entry sets, gives light gray.
        /// </summary>
        private void ColorNodeByGroup(DiagramNode oNode)
        {
            WorkflowTask task = (WorkflowTask)oNode.Tag;
            if (task.GroupID > 0)
            {
                oNode.Brush = new Drawing.SolidBrush(m_alGroups[task.GroupID].Color);
            }
            else
            {
                oNode.Brush = new Drawing.SolidBrush(Color.LightGray);
            }
        }

        /// <summary>
        /// Moves a step's end by iDayDiff days, where iDayDiff is the new end day minus the old
        /// one: a step ending at day 4 dragged to day 6 gives +2.
        /// </summary>
        private void MoveStep(WorkflowStep oStep, int iDayDiff)
        {
            //do not allow more than max days
            if (NumberOfDays + iDayDiff > nudNumDays.Maximum)
            {
                // The total may not exceed the spinner maximum; with 498 days, +3 is refused.
                ZALDETIABox.Show(WorkflowProjectResource.Strings.CannotExtendStepBeyondMaximumNumberOfDays + nudNumDays.Maximum + WorkflowProjectResource.Strings.Days, WorkflowProjectResource.Strings.Warning);
                return;
            }

            //don't allow movement past other tasks
            int iEndDay = oStep.EndDay + iDayDiff;
            // A task in this step or an earlier one that ends after the new end day blocks the
            // move. For example, shrinking a step to end at day 3 is refused while one of its
            // tasks ends at day 4.
            bool bMoveOK = true;
            bool bMoved = false;
            foreach (DiagramNode oNode in dgrmWorkflow.Nodes)
            {
                WorkflowTask oTask = (WorkflowTask)oNode.Tag;
                if (oTask != null && oTask.EndDay > iEndDay && oTask.Step <= oStep.Order)
                {
                    bMoveOK = false;
                    break;
                }
            }
            if (!bMoveOK) return;

            //shift all the later steps
            if (iDayDiff > 0)
            {
                // Growing: ColumnHeaders is 0-based and Order starts at 1, so index oStep.Order is
                // the header after this step. The loop therefore shifts the StartDay of every
                // later step.
                oStep.NumDays += iDayDiff;
                for (int i = oStep.Order; i < dgrmWorkflow.LaneGrid.ColumnHeaders.Count; i++)
                {
                    Header h = dgrmWorkflow.LaneGrid.ColumnHeaders[i];
                    m_oWorkflow.Steps[h.Title].StartDay += iDayDiff;
                }
                foreach (DiagramNode oNode in dgrmWorkflow.Nodes)
                {
                    WorkflowTask oTask = (WorkflowTask)oNode.Tag;
                    // Tasks in later steps that begin on or before this step's end day are pushed
                    // right by the same amount, and their linked children are pushed after them.
                    if (oTask.Step > oStep.Order && oTask.StartDay <= oStep.EndDay)
                    {
                        oNode.Move(TASK_WIDTH * (oTask.StartDay + iDayDiff), oTask.Row * TASK_HEIGHT);
                        ShiftChildNodesRight(oNode);
                    }
                }

                bMoved = true;
            }
            else if (iDayDiff < 0)
            {
                // A step keeps at least one day. With NumDays 3 and a diff of -5, the diff becomes
                // -2 and NumDays ends at 1.
                if (-1 * iDayDiff >= oStep.NumDays)
                {
                    //cannot shorten down to zero... resize
                    iDayDiff = -1 * oStep.NumDays + 1;
                }
                oStep.NumDays += iDayDiff;
                if (oStep.Order < dgrmWorkflow.LaneGrid.ColumnHeaders.Count) //dont do for the last step
                {
                    // Steps are indexed by Order here, so Order + 1 is the next step. ReDrawDays
                    // later recomputes every StartDay from the running day count anyway.
                    m_oWorkflow.Steps[oStep.Order + 1].StartDay += iDayDiff;

                    foreach (DiagramNode oNode in dgrmWorkflow.Nodes)
                    {
                        WorkflowTask oTask = (WorkflowTask)oNode.Tag;
                        if (oTask.Step > oStep.Order)
                        {
                            oNode.Move(TASK_WIDTH * (oTask.StartDay + iDayDiff), TASK_HEIGHT * oTask.Row);
                        }
                    }
                }

                bMoved = true;
            }

            btnEditStep.Enabled = false;
            btnRemoveStep.Enabled = false;

            // Any step selection is dropped because the columns are rebuilt.
            m_sSelectedStep = "";

            if (bMoved)
            {
                DisplayWorkflow();
                if (WorkflowSetDirty != null)
                {
                    WorkflowSetDirty(this, new System.EventArgs());
                }
            }
        }

        /// <summary>
        /// Rebuilds the diagram from m_oWorkflow. The steps run in this order: clear the items,
        /// rebuild the columns (which may renumber steps and change NumberOfDays), sync the
        /// spinner, rebuild the group labels, create nodes, create links, then recompute and show
        /// deadlines.
        /// </summary>
        public void DisplayWorkflow()
        {
            m_bLoading = true;
            btnEditGroup.Enabled = false;
            btnRemoveGroup.Enabled = false;
            // The group labels are recreated below, so the old selection would point at a label
            // that has been removed.
            m_oSelectedGroupLabel = null;

            dgrmvWorfklowView.SuspendLayout();

            dgrmWorkflow.Nodes.Clear();
            dgrmWorkflow.Links.Clear();
            ReDrawDays();

            //redraw the number of days
            nudNumDays.Value = NumberOfDays;

            //redraw filters
            gbxGroups.Controls.Clear(); //for resize
            foreach (int iGroupID in m_oWorkflow.GroupIDs)
            {
                DisplayGroup(iGroupID);
            }

            //Redraw the tasks
            foreach (WorkflowTask oWFTask in m_oWorkflow.Tasks)
            {
                // Example: StartDay 2, Row 3, Length 2 gives a node at (100, 150) that is 50 wide
                // and 100 tall.
                TaskNode oNewTask = new TaskNode(TASK_WIDTH, TASK_HEIGHT * oWFTask.Length, new PointF(oWFTask.StartDay * TASK_WIDTH, oWFTask.Row * TASK_HEIGHT), m_bShowDeadlines);
                oNewTask.Tag = oWFTask;
                oNewTask.Text = oWFTask.Name;
                oNewTask.HandlesStyle = dgrmvWorfklowView.ControlHandlesStyle;
                oNewTask.Required = oWFTask.Required;

                ColorNodeByGroup(oNewTask);
                // Each node is checked only against the nodes added before it. Overlaps push it
                // downward, and its Row is updated in the model.
                AvoidCollisions(oNewTask, true);

                dgrmWorkflow.Items.Add(oNewTask);
            }

            //Redraw the links
            foreach (WorkflowLink oWFTaskLink in m_oWorkflow.TaskLinks)
            {
                // Both ends are found by TaskID; if either task has no node, the link is not
                // drawn.
                DiagramNode oParentNode = null;
                DiagramNode oChildNode = null;
                foreach (DiagramNode n in dgrmWorkflow.Nodes)
                {
                    if (((WorkflowTask)n.Tag).TaskID == oWFTaskLink.ParentID)
                    {
                        oParentNode = n;
                    }
                    else if (((WorkflowTask)n.Tag).TaskID == oWFTaskLink.ChildID)
                    {
                        oChildNode = n;
                    }
                }

                if (oParentNode != null && oChildNode != null)
                {
                    DiagramLink dgrmLink = dgrmWorkflow.Factory.CreateDiagramLink(oParentNode, oChildNode);
                    dgrmLink.Tag = oWFTaskLink;

                    // The link's colour shows its type: green for Approval, red for PDFOutput,
                    // gold for AnyTime, and the diagram's default pen for any other type.
                    switch (oWFTaskLink.Type)
                    {
                        case WorkflowLinkTypes.Approval:
                            dgrmLink.Pen = new Drawing.Pen(Color.Green, 2);
                            dgrmLink.HeadPen = new Drawing.Pen(Color.Green, 2);
                            break;
                        case WorkflowLinkTypes.PDFOutput:
                            dgrmLink.Pen = new Drawing.Pen(Color.Red, 2);
                            dgrmLink.HeadPen = new Drawing.Pen(Color.Red, 2);
                            break;
                        case WorkflowLinkTypes.AnyTime:
                            dgrmLink.Pen = new Drawing.Pen(Color.Gold, 2);
                            dgrmLink.HeadPen = new Drawing.Pen(Color.Gold, 2);
                            break;
                        default:
                            dgrmLink.Pen = dgrmWorkflow.LinkPen;
                            dgrmLink.HeadPen = dgrmWorkflow.LinkPen;
                            break;
                    }
                }
            }


            //Calculate Deadlines
            m_oWorkflow.Tasks.CalculateDeadlines(NumberOfDays);

            //show deadlines on nodes
            foreach (TaskNode node in dgrmWorkflow.Nodes)
            {
                // Every node in the diagram was created above as a TaskNode, so the cast in the
                // loop holds.
                node.UpdateTask();
            }



            dgrmvWorfklowView.ResumeLayout();

            m_bLoading = false;
        }

        /// <summary>
        /// Looks up the group by its ID in m_alGroups.
        /// </summary>
        public void DisplayGroup(int groupID)
        {
            WorkflowGroup group = m_alGroups[groupID];
            DisplayGroup(group);
        }

        /// <summary>
        /// Adds a coloured, top-docked label for the group to the groups panel; the group is kept
        /// in its Tag for the edit and remove commands.
        /// </summary>
        public void DisplayGroup(WorkflowGroup oGroup)
        {
            Label pnlGroup = new Label();
            pnlGroup.AutoSize = false;
            pnlGroup.Text = oGroup.Name;
            pnlGroup.Tag = oGroup;
            pnlGroup.BackColor = oGroup.Color;
            pnlGroup.TextAlign = ContentAlignment.MiddleCenter;
            pnlGroup.Dock = DockStyle.Top;
            gbxGroups.Controls.Add(pnlGroup);

            // Clicking the label selects the group or opens its menu.
            pnlGroup.MouseClick += new MouseEventHandler(GroupLabel_MouseClick);

        }

        /// <summary>
        /// Rebuilds the lane grid columns from the steps and also normalises the model: it extends
        /// steps that tasks overrun, drops empty steps, renumbers steps from 1 and updates
        /// NumberOfDays.
        /// </summary>
        private void ReDrawDays()
        {
            if (m_oWorkflow == null) return;

            m_bClearingLanes = true;
            // Clearing the columns raises cell-bound changes, which m_bClearingLanes tells the
            // handler to ignore.
            dgrmWorkflow.LaneGrid.ColumnCount = 0;
            dgrmWorkflow.LaneGrid.RowCount = 1;

            dgrmWorkflow.LaneGrid.RowHeaders[0].Width = 0;
            // The single row is as tall as the view or the lowest task's bottom, whichever is
            // larger. A task in Row 9 reaches 50 + 9 × 50 = 500.
            float height = dgrmvWorfklowView.Height;
            foreach (WorkflowTask task in m_oWorkflow.Tasks)
            {
                float bottom = TASK_HEIGHT + task.Row * TASK_HEIGHT;
                if (bottom > height)

                    height = bottom;
            }
            dgrmWorkflow.LaneGrid.RowHeaders[0].Height = height;


            m_bClearingLanes = false;

            int iDay = 0;

            //Draw the Grid
            WorkflowStepList ignoredWFSteps = new WorkflowStepList();
            // A task that ends past its step stretches that step and shifts the later steps. For
            // example, a task ending at day 7 in a step ending at day 5 adds 2 days. Steps are
            // 1-based, so the loop runs up to Steps.Count.
            foreach (WorkflowTask oWFTask in m_oWorkflow.Tasks)
            {
                WorkflowStep wStep = m_oWorkflow.Steps[(int)oWFTask.Step];
                if (oWFTask.EndDay > wStep.EndDay)
                {
                    int dayDiff = oWFTask.EndDay - wStep.EndDay;
                    wStep.NumDays += dayDiff;
                    for (int i = oWFTask.Step + 1; i <= m_oWorkflow.Steps.Count; i++)
                    {
                        m_oWorkflow.Steps[i].StartDay += dayDiff;
                    }
                }
            }

            // StartDay is reassigned from the running day count. For steps of 3 and 2 days, the
            // sub-columns are labelled "1","2","3" and "4","5", with StartDay 0 and 3. Steps with
            // no days get no column and are collected for removal.
            foreach (WorkflowStep wStep in m_oWorkflow.Steps)
            {
                if (wStep.NumDays > 0)
                {
                    wStep.StartDay = iDay;

                    Header newCol = new Header(wStep.Name);
                    newCol.Height = HEADER_SIZE;

                    int iNumDays = wStep.NumDays;
                    newCol.SubHeaders.Clear();
                    for (int i = 0; i < iNumDays; i++)
                    {
                        Header subCol = new Header((iDay + 1).ToString());
                        subCol.Width = TASK_WIDTH;
                        subCol.Height = HEADER_SIZE;
                        subCol.ResizeType = ResizeType.None;
                        subCol.Style = m_oDefaultColumnStyle;

                        newCol.SubHeaders.Add(subCol);

                        iDay++;
                    }

                    dgrmWorkflow.LaneGrid.ColumnHeaders.Add(newCol);
                }
                else
                {
                    ignoredWFSteps.Add(wStep);
                }
            }

            //fix default styles
            float fCurX = HEADER_SIZE;
            while (fCurX < dgrmWorkflow.LaneGrid.GetColumnHeaderBounds().Width)
            {
                RectangleF rcBounds = new RectangleF();
                PointF p = new PointF(fCurX, TASK_HEIGHT * 2);
                ICell cell = dgrmWorkflow.LaneGrid.GetCellFromPoint(p, ref rcBounds);
                if (cell != null)
                {
                    cell.Style = m_oDefaultColumnStyle;
                    int iColNum = dgrmWorkflow.LaneGrid.GetCellColumn(cell);
                    Header subHeader = dgrmWorkflow.LaneGrid.GetColumn(iColNum);
                    subHeader.Style = m_oDefaultColumnStyle;
                    WorkflowStep oWFStep = GetStepAtPoint(p);
                    if (oWFStep != null && oWFStep.EndDay == iColNum)
                    {
                        cell.Style = m_oDefaultStepStyle;
                        subHeader.Style = m_oDefaultStepStyle;
                    }
                }
                fCurX += TASK_WIDTH;
            }

            //all tasks should be in the correct steps - make sure
            foreach (WorkflowTask task in m_oWorkflow.Tasks)
            {
                // A task that starts before its step's first day is moved up to that day.
                WorkflowStep step = m_oWorkflow.Steps[task.Step];
                if (task.StartDay < step.StartDay)
                {
                    task.StartDay = step.StartDay;
                }
            }

            //no tasks could be put in ignored steps - adjust workflow step collection
            foreach (WorkflowStep step in ignoredWFSteps)
            {
                m_oWorkflow.Steps.Remove(step);
            }

            //re-order the steps
            Dictionary<int, List<WorkflowTask>> stepTaskLists = new Dictionary<int, List<WorkflowTask>>();
            foreach (WorkflowTask task in m_oWorkflow.Tasks)
            {
                List<WorkflowTask> stepTaskList;
                if (!stepTaskLists.TryGetValue(task.Step, out stepTaskList))
                {
                    stepTaskList = new List<WorkflowTask>();
                    stepTaskLists.Add(task.Step, stepTaskList);
                }
                stepTaskList.Add(task);
            }

            // Steps are renumbered 1..n and their tasks follow. For example, after step 2 is
            // dropped, step 3 becomes 2 and its tasks get Step 2.
            int n = 1;
            foreach (WorkflowStep step in m_oWorkflow.Steps)
            {
                if (step.Order != n)
                {
                    if (stepTaskLists.ContainsKey(step.Order))
                    {
                        foreach (WorkflowTask task in stepTaskLists[step.Order])
                        {
                            task.Step = n;
                        }
                    }
                }
                step.Order = n;
                n++;
            }

            // The total day count is taken from the columns actually built. With no steps it
            // becomes 0.
            dgrmWorkflow.Bounds = new RectangleF(0, 0, dgrmWorkflow.LaneGrid.GetColumnHeaderBounds().Width, height);
            if (iDay != this.NumberOfDays)
            {
                this.NumberOfDays = iDay;
            }

            btnEditStep.Enabled = false;
            btnRemoveStep.Enabled = false;
        }

        /// <summary>
        /// Applies a new day count from the spinner by adding or removing days at the end of the
        /// workflow.
        /// </summary>
        private void ChangeNumberOfDays(int value)
        {
            // Reaching the maximum only shows a warning; the change still goes ahead.
            if (value >= nudNumDays.Maximum && m_oWorkflow.Steps.Count > 0)
            {
                ZALDETIABox.Show(WorkflowProjectResource.Strings.MaximumNumberOfDaysReached + nudNumDays.Maximum + WorkflowProjectResource.Strings.Days, WorkflowProjectResource.Strings.Warning);
            }

            int dayDiff = value - m_oWorkflow.NumberOfDays;
            if (dayDiff == 0)
            {
                //nothing to do
                return;
            }
            else if (dayDiff < 0)
            {
                //delete from the back...
                //do this first to make sure no tasks are left up in the air
                bool bFlag = true;
                // The cut is refused if any node would stick out. With a value of 10, a node whose
                // right edge is at 550 gives 11 > 10.
                foreach (DiagramNode node in dgrmWorkflow.Nodes)
                {
                    if (node.GetBounds().Right / TASK_WIDTH > value)
                    {
                        bFlag = false;
                        break;
                    }
                }
                if (m_bCustomProcess && value == 0)
                {
                    bFlag = false;
                }

                // If the cut is at least the whole length of the last step, the user must confirm
                // that the step will go away.
                if (bFlag && -1 * dayDiff >= m_oWorkflow.Steps[m_oWorkflow.Steps.Count].NumDays)
                {
                    if (ZALDETIABox.Show(WorkflowProjectResource.Strings.SettingTheNumberOfDaysTo + value + WorkflowProjectResource.Strings.WillResultInTheRemovalOfYourFinalStep + WorkflowProjectResource.Strings.AreYouSureYouWantToDoThis, WorkflowProjectResource.Strings.ChangeNumberOfDays, MessageBoxButtons.YesNo) == DialogResult.No)
                    {
                        //user doesn't want to do this, exit
                        bFlag = false;
                    }
                }
                if (!bFlag)
                {
                    return;
                }

                // Days are taken from the last column backwards, carrying any deficit. For
                // example, cutting 5 from a last step of 2 days leaves -3 there and takes 3 from
                // the step before it. Steps left with 0 or fewer days are dropped by ReDrawDays.
                for (int i = (dgrmWorkflow.LaneGrid.ColumnHeaders.Count - 1); i >= 0; i--)
                {
                    Header h = dgrmWorkflow.LaneGrid.ColumnHeaders[i];
                    WorkflowStep oStep = m_oWorkflow.Steps[h.Title];

                    oStep.NumDays += dayDiff;
                    if (oStep.NumDays >= 0)
                    {
                        break;
                    }

                    dayDiff = oStep.NumDays;
                }
            }
            else
            {
                //add to last step
                if (dgrmWorkflow.LaneGrid.ColumnHeaders.Count > 0)
                {
                    // When the count grows, all new days go to the last step. With no columns, no
                    // step gets them, and ReDrawDays sets the total back to 0.
                    Header h = dgrmWorkflow.LaneGrid.ColumnHeaders[dgrmWorkflow.LaneGrid.ColumnHeaders.Count - 1];
                    m_oWorkflow.Steps[h.Title].NumDays += dayDiff;
                }
            }

            this.NumberOfDays = value;

            //redraw. This will update any tasks that are set in deadlines
            DisplayWorkflow();

            // The spinner handler then resets the spinner to NumberOfDays, so a refused change
            // snaps the spinner back.
            if (WorkflowSetDirty != null)
            {
                WorkflowSetDirty(this, new System.EventArgs());
            }
        }


        /// <summary>
        /// Returns the step whose column holds the point, or null when the point is outside every
        /// day column.
        /// </summary>
        private WorkflowStep GetStepAtPoint(PointF point)
        {
            WorkflowStep oWFStep = null;
            RectangleF rcBounds = new RectangleF();
            ICell cell = dgrmWorkflow.LaneGrid.GetCellFromPoint(point, ref rcBounds);

            if (cell == null)
            {
                // When nothing is found, for example in the header band, the lookup is retried one
                // row lower.
                point.Y += TASK_HEIGHT;
                cell = dgrmWorkflow.LaneGrid.GetCellFromPoint(point, ref rcBounds);
            }

            if (cell != null)
            {
                // The cell gives a day sub-header; the step is the top-level header that contains
                // it, found by its title.
                int n = dgrmWorkflow.LaneGrid.GetCellColumn(cell);
                Header h = dgrmWorkflow.LaneGrid.GetColumn(n);
                foreach (Header p in dgrmWorkflow.LaneGrid.ColumnHeaders)
                {
                    if (p.SubHeaders.Contains(h))
                    {
                        //Now that we have the header we can get the step
                        oWFStep = m_oWorkflow.Steps[p.Title];
                        break;
                    }
                }
            }

            return oWFStep;
        }

        /// <summary>
        /// Moves a node to the first day of its task's step. For steps of 3 and 2 days, a task in
        /// step 3 goes to x = (3 + 2) × 50 = 250.
        /// </summary>
        private void SnapNodeToStep(DiagramNode oNode)
        {
            WorkflowTask oTask = (WorkflowTask)oNode.Tag;

            //do not snap if child nodes
            bool bFlag = true;
            // A node that has a parent in the same step stays where it is, so it keeps following
            // that parent.
            foreach (DiagramLink oLink in oNode.IncomingLinks)
            {
                if (((WorkflowTask)oLink.Origin.Tag).Step == oTask.Step)
                {
                    bFlag = false;
                    break;
                }
            }

            if (bFlag)
            {
                //calculate what X SHOULD be
                float newX = 0;
                foreach (WorkflowStep oStep in m_oWorkflow.Steps)
                {
                    if (oStep.Order == oTask.Step)
                    {
                        break;
                    }
                    newX += oStep.NumDays * TASK_WIDTH;
                }

                if (newX != oNode.Bounds.X)
                {
                    oNode.Move(newX, oNode.Bounds.Y);
                    // Moving to the step start can land on another node, so the node is pushed
                    // down until it is clear.
                    AvoidCollisions(oNode, true);
                }
            }
        }

        /// <summary>
        /// Makes each child start no earlier than its parent's end, then does the same for that
        /// child's own children. Nodes are 50 wide, so a parent at x 100 ends at 150;
        /// SameDayAllowed lets the child start one day earlier, at 100.
        /// </summary>
        private void ShiftChildNodesRight(DiagramNode oParentNode)
        {
            //force children to the right!
            WorkflowTask oParentTask = (WorkflowTask)oParentNode.Tag;
            foreach (DiagramLink oLink in oParentNode.OutgoingLinks)
            {
                DiagramNode oChildNode = oLink.Destination;
                PointF newLoc;
                if (((WorkflowLink)oLink.Tag).SameDayAllowed == true)
                {
                    newLoc = new PointF(oParentNode.Bounds.Right - TASK_WIDTH, oChildNode.Bounds.Y);
                }
                else
                {
                    newLoc = new PointF(oParentNode.Bounds.Right, oChildNode.Bounds.Y);
                }
                if (newLoc.X > oChildNode.Bounds.Left)
                {
                    //move child node
                    oChildNode.Move(newLoc.X, newLoc.Y);
                    WorkflowTask oTask = (WorkflowTask)oChildNode.Tag;
                    WorkflowStep oTest = GetStepAtPoint(newLoc);
                    if (oTest == null) //beyond the current edge
                    {
                        oTest = m_oWorkflow.Steps[m_oWorkflow.Steps.Count];
                    }
                    // The child adopts the parent's step only when it landed in that step and that
                    // step comes after the child's current step.
                    if (oTest.Order > oTask.Step && oTest.Order == oParentTask.Step)
                    {
                        //move to next step
                        oTask.Step = oParentTask.Step;
                    }
                    // The recursion ends because LinkCreating refuses links that would form a
                    // cycle.
                    ShiftChildNodesRight(oChildNode);
                }
            }
        }

        /// <summary>
        /// Mirror of ShiftChildNodesRight: each parent must end at or before its child's start, one
        /// day later when SameDayAllowed. For example, a child at x 200 needs a parent of width 50
        /// at x 150 or less.
        /// </summary>
        private void ShiftParentNodesLeft(DiagramNode oChildNode)
        {
            //parent nodes get shifted a column left
            foreach (DiagramLink oLink in oChildNode.IncomingLinks)
            {
                DiagramNode oParentNode = oLink.Origin;

                PointF newLoc;
                if (((WorkflowLink)oLink.Tag).SameDayAllowed == true)
                {
                    newLoc = new PointF(oChildNode.Bounds.X - oParentNode.Bounds.Width + TASK_WIDTH, oParentNode.Bounds.Y);
                }
                else
                {
                    newLoc = new PointF(oChildNode.Bounds.X - oParentNode.Bounds.Width, oParentNode.Bounds.Y);
                }
                if (newLoc.X < oParentNode.Bounds.X)
                {
                    //need to move that node
                    WorkflowStep oStep = m_oWorkflow.Steps[((WorkflowTask)oParentNode.Tag).Step];

                    // If the needed position lies outside the parent's step, the parent only goes
                    // back to the start of its step. Its children are then pushed right instead,
                    // and this can move the original child.
                    if (GetStepAtPoint(newLoc) != oStep)
                    {
                        //the desired point is NOT within the same step...
                        oParentNode.Move(oStep.StartDay * TASK_WIDTH, oParentNode.Bounds.Y);
                        ShiftParentNodesLeft(oParentNode);
                        ShiftChildNodesRight(oParentNode);
                    }
                    else
                    {
                        //same step: just move
                        oParentNode.Move(newLoc.X, newLoc.Y);
                        ShiftParentNodesLeft(oParentNode);
                    }
                }
            }
        }

        /// <summary>
        /// Pushes overlapping nodes downward until none overlap. With bMoveThisNode true, oNode
        /// moves below each node it hits; otherwise the other node moves below oNode.
        /// </summary>
        private void AvoidCollisions(DiagramNode oNode, bool bMoveThisNode)
        {
            foreach (DiagramNode oTestNode in dgrmWorkflow.Nodes)
            {
                if ((object)oTestNode != (object)oNode)
                {
                    if (oNode.Bounds.IntersectsWith(oTestNode.Bounds))
                    {
                        if (bMoveThisNode)
                        {
                            // For example, a node at y 100 hitting one that spans 100–200 moves to
                            // y 200, and the check runs again from there.
                            oNode.Move(oNode.Bounds.X, oTestNode.Bounds.Bottom);
                            AvoidCollisions(oNode, bMoveThisNode);
                        }
                        else
                        {
                            oTestNode.Move(oTestNode.Bounds.X, oNode.Bounds.Bottom);
                            AvoidCollisions(oTestNode, bMoveThisNode);
                        }
                    }
                }
            }

            WorkflowTask oTask = (WorkflowTask)oNode.Tag;
            // Row is written back to the model: y 200 gives Row 4.
            oTask.Row = (int)(oNode.Bounds.Y / TASK_HEIGHT);
        }

        /// <summary>
        /// Rounds to the nearest multiple of 50, with halves rounded to even: 74 → 50, 76 → 100, 75
        /// → 100, 125 → 100.
        /// </summary>
        private float SnapFloatToGrid(float fNum)
        {
            return (float)Math.Round(fNum / TASK_HEIGHT) * TASK_HEIGHT;
        }

        /// <summary>
        /// Returns true when oTargetNode can be reached from oParentNode along outgoing links,
        /// counting oParentNode itself.
        /// </summary>
        private bool CheckForCycle(DiagramNode oTargetNode, DiagramNode oParentNode)
        {
            if (oTargetNode == oParentNode)
            {
                return true;
            }

            foreach (DiagramLink oLink in oParentNode.OutgoingLinks)
            {
                DiagramNode oChildNode = oLink.Destination;
                if (CheckForCycle(oTargetNode, oChildNode))
                {
                    return true;
                }
            }

            return false;
        }
        #endregion

        #region resizing events
        /// <summary>
        /// Ends a header drag. Row height changes (vertical) rebuild the columns; step moves are
        /// applied in MouseUp.
        /// </summary>
        public void LaneGrid_HeaderResized(object sender, HeaderResizeEventArgs e)
        {
            if (m_oMovingHeader == null)
            {
                Cursor = Cursors.Default;
            }

            if (e.IsVertical)
            {
                ReDrawDays();
            }
        }

        /// <summary>
        /// Decides whether the drag can change a step's length. A top-level step header qualifies,
        /// and so does the step's last day sub-header. Sub-headers are labelled with 1-based day
        /// numbers, so the last one carries the title EndDay + 1.
        /// </summary>
        public void LaneGrid_HeaderStartResizing(object sender, HeaderResizeEventArgs e)
        {
            if (e.IsHorizontal && e.Header.SubHeaders.Count > 0)
            {
                //moving the end day of a step
                m_oMovingHeader = e.Header;
            }
            else if (e.IsHorizontal)
            {
                //it could be a procceeding day... let's test
                Header parent = dgrmWorkflow.LaneGrid.GetHeaderParent(e.Header);
                if ((m_oWorkflow.Steps[parent.Title].EndDay + 1).ToString() == e.Header.Title)
                {
                    //adding a day to the end of this step
                    m_oMovingHeader = parent;
                }
                else
                {
                    // Any other column drag gets the No cursor and causes no change.
                    Cursor = Cursors.No;
                    m_oMovingHeader = null;
                }

            }
            else
            {
                m_oMovingHeader = null;
                Cursor = Cursors.No;
            }
        }

        /// <summary>
        /// Day columns must stay exactly 50 wide because x positions map to days. Any width change
        /// made by the user is reset here.
        /// </summary>
        private void LaneGrid_CellBoundsChanged(object sender, CellBoundsEventArgs e)
        {
            if (!m_bClearingLanes)
            {
                //if the subheader day boxes get out of whack, set their widths back to 50
                int iColumnIndex = dgrmWorkflow.LaneGrid.GetCellColumn(e.Cell);
                Header subHeader = dgrmWorkflow.LaneGrid.GetColumn(iColumnIndex);
                subHeader.Width = TASK_WIDTH;
            }
        }

        #endregion

        #region workflow diagram events
        /// <summary>
        /// Drops dragged tasks into the workflow. Each task is added at the drop point, optionally
        /// linked to the node it was dropped on, and then everything is redrawn.
        /// </summary>
        private void WorkflowDiagram_DragDrop(object sender, DragEventArgs e)
        {
            e.Effect = DragDropEffects.None;
            if (e.Data.GetDataPresent(typeof(TaskList)))
            {
                foreach (Task oTask in (TaskList)e.Data.GetData(typeof(TaskList)))
                {
                    // A task already in the workflow stops the whole drop with an error.
                    if (m_oWorkflow.Tasks[oTask.TaskID] != null)
                    {
                        ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisTaskIsAlreadyAppliedToTheCurrentWorkflow, WorkflowProjectResource.Strings.Error);
                        e.Effect = DragDropEffects.None;
                        return;
                    }

                    //find the top-left corner of node placement
                    PointF loc = (PointF)PointToClient(new Point((int)(e.X + dgrmvWorfklowView.ScrollX), (int)(e.Y - 2 * HEADER_SIZE + dgrmvWorfklowView.ScrollY)));

                    //get parent node (if target node is under it)
                    DiagramNode parent = dgrmWorkflow.GetNodeAt(loc);

                    // The parent node is looked up before one more header height is taken off and
                    // the point is snapped.
                    loc.Y -= HEADER_SIZE;

                    //snap Y to a cell
                    loc.Y = SnapFloatToGrid(loc.Y);
                    loc.X = SnapFloatToGrid(loc.X);

                    //cannot drop ON a step header
                    if (loc.Y == 0) continue;

                    //Get step
                    WorkflowStep oWFStep = GetStepAtPoint(loc);
                    if (oWFStep == null)
                    {
                        //must be an empty column, therefore at the end
                        oWFStep = m_oWorkflow.Steps[m_oWorkflow.Steps.Count];
                    }


                    //create a DiagramNode to match the workflow task
                    WorkflowTask oWFTask = new WorkflowTask(oTask, m_oWorkflow.WorkflowID, 0, oWFStep.Order);
                    // The column gives the start day: x 150 → day 3.
                    oWFTask.StartDay = (int)(loc.X / TASK_WIDTH);

                    //sizing down for custom workflow task
                    if (m_oCustomProcessWF != null && oTask.Type == TaskTypes.CustomProccess)
                    {
                        oWFTask.Length = (int)m_oCustomProcessWF.NumberOfDays;
                    }
                    else
                    {
                        oWFTask.Length = 1;
                    }

                    // The new task's deadline starts as the last day index, NumberOfDays - 1.
                    oWFTask.DeadlineDay = m_oWorkflow.NumberOfDays - 1;
                    oWFTask.Row = (int)(loc.Y / TASK_HEIGHT);
                    m_oWorkflow.AddTask(oWFTask);

                    //add the node for this task
                    TaskNode newNode = new TaskNode(TASK_WIDTH, TASK_HEIGHT * oWFTask.Length, loc, m_bShowDeadlines);
                    newNode.Tag = oWFTask;
                    // The node stays hidden because DisplayWorkflow rebuilds all nodes from the
                    // model at the end.
                    newNode.Visible = false;
                    newNode.Required = oWFTask.Required;
                    dgrmWorkflow.Items.Add(newNode);

                    bool bLinkMade = false;
                    if (parent != null)
                    {
                        WorkflowTask oParentTask = (WorkflowTask)parent.Tag;
                        if (m_bCustomProcess && oParentTask.ChildTasks.Count > 0)
                        {
                            System.Windows.Forms.MessageBox.Show(WorkflowProjectResource.Strings.CustomProccessTasksCanOnlyHaveOneChildTask, WorkflowProjectResource.Strings.Warning);
                        }
                        else
                        {
                            // The user chooses the link type and the same-day rule; Cancel leaves
                            // the task unlinked.
                            FormEditWorkflowLink linkForm = new FormEditWorkflowLink(oParentTask, oWFTask);
                            linkForm.Icon = Icon;
                            if (linkForm.ShowDialog() == DialogResult.OK)
                            {
                                //link those tasks
                                bLinkMade = true;

                                WorkflowLink newLink = new WorkflowLink();
                                newLink.ParentID = oParentTask.TaskID;
                                newLink.ChildID = oWFTask.TaskID;
                                newLink.Type = linkForm.SelectedType;
                                newLink.SameDayAllowed = linkForm.SameDayAllowed;
                                m_oWorkflow.TaskLinks.Add(newLink);
                                oWFTask.ParentTasks.Add(oParentTask.TaskID);
                                oParentTask.ChildTasks.Add(oWFTask.TaskID);

                                DiagramItem linkItem = (DiagramItem)dgrmWorkflow.Factory.CreateDiagramLink(parent, newNode);
                                linkItem.Visible = false;
                                linkItem.Tag = newLink;
                                ShiftChildNodesRight(parent);
                            }
                        }
                    }
                    // An unlinked task is moved to the start of its step; a linked one is placed
                    // after its parent instead.
                    if (!bLinkMade)
                    {
                        SnapNodeToStep(newNode);
                    }
                }

                //redraw
                DisplayWorkflow();

                //set effect
                e.Effect = DragDropEffects.Move;

                if (WorkflowSetDirty != null)
                {
                    WorkflowSetDirty(this, new System.EventArgs());
                }
            }
            m_bLoading = false;
        }

        /// <summary>
        /// Every drag is accepted here; the data type is checked only on drop.
        /// </summary>
        private void WorkflowDiagram_DragEnter(object sender, System.Windows.Forms.DragEventArgs e)
        {
            e.Effect = DragDropEffects.Move;
        }

        /// <summary>
        /// After the user drags a node, its task moves to the step under the node's top-left corner
        /// (the last step if the node is past the columns). The node is aligned, its links are
        /// enforced, and the diagram is redrawn.
        /// </summary>
        private void dgrmWorkflow_NodeModified(object sender, NodeEventArgs e)
        {
            WorkflowTask oTask = (WorkflowTask)e.Node.Tag;
            RectangleF bounds = e.Node.GetBounds();

            WorkflowStep step = GetStepAtPoint(bounds.Location);
            if (step == null)
            {
                step = m_oWorkflow.Steps[m_oWorkflow.Steps.Count];
            }

            int iOldStep = oTask.Step;
            oTask.Step = step.Order;
            SnapNodeToStep(e.Node);

            // When the task moved to an earlier step, its children are also re-aligned to their
            // own steps.
            if (oTask.Step < iOldStep)
            {
                foreach (DiagramLink link in e.Node.OutgoingLinks)
                {
                    SnapNodeToStep(link.Destination);
                }
            }

            ShiftChildNodesRight(e.Node);
            ShiftParentNodesLeft(e.Node);
            DisplayWorkflow();

            if (WorkflowSetDirty != null)
            {
                WorkflowSetDirty(this, new System.EventArgs());
            }
        }

        private void dgrmWorkflow_NodeDoubleClicked(object sender, NodeEventArgs e)
        {
            if (e.Node != null)
            {
                // The edit form is offered only the groups that belong to this workflow.
                WorkflowGroupList oGroups = new WorkflowGroupList();
                foreach (int i in m_oWorkflow.GroupIDs)
                {
                    oGroups.Add(m_alGroups[i]);
                }
                FormEditWorkflowTask editForm = new FormEditWorkflowTask((WorkflowTask)e.Node.Tag, m_oWorkflow, oGroups, m_oAppObject);
                editForm.Icon = Icon;
                if (editForm.ShowDialog() == DialogResult.OK)
                {
                    DisplayWorkflow();
                    if (WorkflowSetDirty != null)
                    {
                        WorkflowSetDirty(this, new System.EventArgs());
                    }
                }
            }
        }

        private void dgrmWorkflow_NodeClicked(object sender, NodeEventArgs e)
        {
            DiagramNode selectedNode = e.Node;
            if (selectedNode != null)
            {
                m_oSelectedNode = selectedNode;

                // show the task menu on right-click
                if (e.MouseButton == MouseButtons.Right)
                {
                    // The menu is placed at the click position after subtracting the view's scroll
                    // offsets.
                    menuTaskRightClick.Show(dgrmvWorfklowView, (int)(e.MousePosition.X - dgrmvWorfklowView.ScrollX),
                                            (int)(e.MousePosition.Y - dgrmvWorfklowView.ScrollY));

                }
            }
        }

        /// <summary>
        /// Completes a link drawn by the user. After the dialog is accepted, the link is recorded
        /// in the model on both tasks and the child is pushed after the parent; otherwise the link
        /// is removed. The final redraw rebuilds the links from TaskLinks.
        /// </summary>
        private void dgrmWorkflow_LinkCreated(object sender, LinkEventArgs e)
        {
            WorkflowTask child = (WorkflowTask)e.Link.Destination.Tag;
            WorkflowTask parent = (WorkflowTask)e.Link.Origin.Tag;
            if (m_bCustomProcess && parent.ChildTasks.Count > 0)
            {
                System.Windows.Forms.MessageBox.Show(WorkflowProjectResource.Strings.CustomProccessTasksCanOnlyHaveOneChildTask, WorkflowProjectResource.Strings.Warning);
                dgrmWorkflow.Links.Remove(e.Link);
                return;
            }
            FormEditWorkflowLink linkForm = new FormEditWorkflowLink(parent, child);
            linkForm.Icon = Icon;
            if (linkForm.ShowDialog() == DialogResult.OK)
            {
                WorkflowLink newLink = new WorkflowLink();
                newLink.ParentID = parent.TaskID;
                newLink.ChildID = child.TaskID;
                newLink.Type = linkForm.SelectedType;
                newLink.SameDayAllowed = linkForm.SameDayAllowed;
                m_oWorkflow.TaskLinks.Add(newLink);
                child.ParentTasks.Add(parent.TaskID);
                parent.ChildTasks.Add(child.TaskID);

                e.Link.Tag = newLink;
                //safeguard against backlogging
                ShiftChildNodesRight(e.Link.Origin);
                if (WorkflowSetDirty != null)
                {
                    WorkflowSetDirty(this, new System.EventArgs());
                }
            }
            else
            {
                dgrmWorkflow.Links.Remove(e.Link);
            }

            DisplayWorkflow();
        }

        //prevent creating cyclical links
        private void dgrmWorkflow_LinkCreating(object sender, LinkValidationEventArgs e)
        {
            // Origin and Destination are passed in that order, so this checks whether the origin
            // can be reached from the destination. That includes a link from a node to itself.
            if (CheckForCycle(e.Origin, e.Destination))
            {
                e.Cancel = true;
            }
        }

        private void dgrmWorkflow_NodeModifying(object sender, NodeValidationEventArgs e)
        {
            // Keeps nodes out of the 50-unit header band: a node dragged to y 30 is refused.
            if (e.Node.Bounds.Location.Y < 50)
            {
                e.Cancel = true;
            }
        }



        private void dgrmvWorfklowView_MouseUp(object sender, MouseEventArgs e)
        {
            if (m_oMovingHeader != null)
            {
                PointF loc = new Point(e.X, e.Y);
                loc.X += dgrmvWorfklowView.ScrollX;
                // The release x, plus scroll, snapped and divided by 50, minus 1, gives the last
                // day column left of the edge: 330 → 350 → 7 → 6.
                int iMoveToCol = (int)(SnapFloatToGrid(loc.X) / TASK_WIDTH) - 1;
                WorkflowStep oStep = m_oWorkflow.Steps[m_oMovingHeader.Title];
                // The step's end moves by the difference from its current EndDay.
                MoveStep(oStep, iMoveToCol - oStep.EndDay);
                m_oMovingHeader = null;
            }
        }

        /// <summary>
        /// Removes the deleted node's task from the model, unlinks it from its parents and children
        /// in both directions and in TaskLinks, then redraws.
        /// </summary>
        private void dgrmWorkflow_NodeDeleted(object sender, NodeEventArgs e)
        {
            if (m_bLoading) return; //dgrmWorkflow.Clear() raises this event, so do nothing
            WorkflowTask oTask = (WorkflowTask)e.Node.Tag;
            m_oWorkflow.Tasks.Remove(oTask);
            if (TaskDeleted != null)
            {
                TaskDeleted(this, new TaskEventArgs(oTask.TaskID));
            }

            foreach (int iParentID in oTask.ParentTasks)
            {
                WorkflowTask oParent = m_oWorkflow.Tasks[iParentID];
                oParent.ChildTasks.Remove(oTask.TaskID);
                m_oWorkflow.TaskLinks.Remove(oParent.TaskID, oTask.TaskID);
            }


            foreach (int iChildID in oTask.ChildTasks)
            {
                WorkflowTask oChild = m_oWorkflow.Tasks[iChildID];
                oChild.ParentTasks.Remove(oTask.TaskID);
                m_oWorkflow.TaskLinks.Remove(oTask.TaskID, oChild.TaskID);
            }

            if (WorkflowSetDirty != null)
            {
                WorkflowSetDirty(this, new System.EventArgs());
            }

            DisplayWorkflow();
        }

        /// <summary>
        /// Clears the link from both tasks and from TaskLinks. The child is re-aligned to its step
        /// because it no longer has to follow the parent.
        /// </summary>
        private void dgrmWorkflow_LinkDeleted(object sender, LinkEventArgs e)
        {
            if (m_bLoading) return; //dgrmWorkflow.Clear() raises this event, so do nothing
            WorkflowLink oLink = (WorkflowLink)e.Link.Tag;

            if (oLink != null)
            {
                WorkflowTask oParentTask = m_oWorkflow.Tasks[oLink.ParentID];
                WorkflowTask oChildTask = m_oWorkflow.Tasks[oLink.ChildID];

                if (oParentTask != null)
                {
                    oParentTask.ChildTasks.Remove(oLink.ChildID);
                }

                if (oChildTask != null)
                {
                    oChildTask.ParentTasks.Remove(oLink.ParentID);
                    //set node ot proper column
                    SnapNodeToStep(e.Link.Destination);
                }

                m_oWorkflow.TaskLinks.Remove(oLink.ParentID, oLink.ChildID);
            }
        }

        private void dgrmWorkflow_LinkStartModifying(object sender, LinkValidationEventArgs e)
        {
            // Existing links cannot be re-pointed; they can only be deleted and drawn again.
            e.Cancel = true;
        }

        private void WorkflowDiagram_Resize(object sender, EventArgs e)
        {
            DisplayWorkflow();
        }

        #endregion

        #region dock and toolbar events

        /// <summary>
        /// Clicks in the header band select step columns. A left click toggles the selection and a
        /// right click selects the column and opens the step menu. Custom-process mode ignores
        /// these clicks.
        /// </summary>
        private void dgrmvWorfklowView_MouseClick(object sender, MouseEventArgs e)
        {
            if (m_bCustomProcess)
            {
                return;
            }
            PointF loc = new Point(e.X, e.Y);
            loc.X += dgrmvWorfklowView.ScrollX;
            loc.Y += dgrmvWorfklowView.ScrollY;
            if (loc.Y <= HEADER_SIZE)
            {

                WorkflowStep oStep = GetStepAtPoint(loc);

                // The previously selected column's style is restored first, so at most one column
                // stays highlighted.
                if (m_sSelectedStep != null && m_sSelectedStep != "")
                {
                    dgrmWorkflow.LaneGrid.FindColumn(m_sSelectedStep).Style = m_oDefaultStepStyle;
                    btnEditStep.Enabled = false;
                    btnRemoveStep.Enabled = false;
                }

                if (e.Button == MouseButtons.Left && oStep != null)
                {
                    if (m_sSelectedStep == oStep.Name)
                    {
                        m_sSelectedStep = "";
                    }
                    else
                    {
                        //select step
                        dgrmWorkflow.LaneGrid.FindColumn(oStep.Name).Style = m_oSelectedStepStyle;
                        btnEditStep.Enabled = true;
                        btnRemoveStep.Enabled = true;
                        m_sSelectedStep = oStep.Name;
                    }
                    dgrmvWorfklowView.Invalidate();
                }

                if (e.Button == MouseButtons.Right && oStep != null)
                {
                    m_sSelectedStep = oStep.Name;

                    dgrmWorkflow.LaneGrid.FindColumn(m_sSelectedStep).Style = m_oSelectedStepStyle;
                    dgrmvWorfklowView.Invalidate();

                    menuColumnRightClick.Show(dgrmvWorfklowView.PointToScreen(e.Location));
                    btnEditStep.Enabled = true;
                    btnRemoveStep.Enabled = true;
                }
            }
        }

        /// <summary>
        /// Double-clicking a step header selects it and opens the step editor, except in
        /// custom-process mode.
        /// </summary>
        private void dgrmvWorfklowView_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            PointF loc = new Point(e.X, e.Y);
            loc.X += dgrmvWorfklowView.ScrollX;
            loc.Y += dgrmvWorfklowView.ScrollY;
            WorkflowStep oStep = GetStepAtPoint(loc);
            if (loc.Y <= HEADER_SIZE)
            {
                if (oStep != null)
                {
                    m_sSelectedStep = oStep.Name;
                    if (!m_bCustomProcess)
                    {
                        btnEditStep_Click(sender, e);
                    }
                }
            }
        }

        private void dgrmWorkflow_NodeSelected(object sender, NodeEventArgs e)
        {
            // Assigning a group makes sense only when the workflow has groups.
            if (m_oWorkflow.GroupIDs.Count > 0)
                btnAddToGroup.Enabled = true;
            btnEditTask.Enabled = true;
            btnRemoveTask.Enabled = true;
            btnTaskHistory.Enabled = true;
            m_oSelectedNode = e.Node;
        }

        private void dgrmWorkflow_NodeDeselected(object sender, NodeEventArgs e)
        {
            btnAddToGroup.Enabled = false;
            btnEditTask.Enabled = false;
            btnRemoveTask.Enabled = false;
            btnTaskHistory.Enabled = false;
            m_oSelectedNode = null;
        }

        /// <summary>
        /// Edits an existing link's type and same-day rule, re-applies the child push, and
        /// recolours the link.
        /// </summary>
        private void dgrmWorkflow_LinkDoubleClicked(object sender, LinkEventArgs e)
        {
            WorkflowLink link = (WorkflowLink)e.Link.Tag;
            FormEditWorkflowLink editForm = new FormEditWorkflowLink((WorkflowTask)m_oWorkflow.Tasks[link.ParentID], (WorkflowTask)m_oWorkflow.Tasks[link.ChildID], link);
            editForm.Icon = Icon;
            if (editForm.ShowDialog() == DialogResult.OK)
            {
                link.Type = editForm.SelectedType;
                link.SameDayAllowed = editForm.SameDayAllowed;
                //safeguard against backlogging
                ShiftChildNodesRight(e.Link.Origin);
                switch (link.Type)
                {
                    case WorkflowLinkTypes.Approval:
                        e.Link.Pen = new Drawing.Pen(Color.Green, 2);
                        break;
                    case WorkflowLinkTypes.PDFOutput:
                        e.Link.Pen = new Drawing.Pen(Color.Red, 2);
                        break;
                    case WorkflowLinkTypes.AnyTime:
                        e.Link.Pen = new Drawing.Pen(Color.Yellow, 2);
                        break;
                    default:
                        e.Link.Pen = dgrmWorkflow.LinkPen;
                        break;
                }

                if (WorkflowSetDirty != null)
                {
                    WorkflowSetDirty(this, new System.EventArgs());
                }
            }
        }

        /// <summary>
        /// A group that any task still uses cannot be removed from the workflow.
        /// </summary>
        private void btnRemoveGroup_Click(object sender, EventArgs e)
        {
            if (m_oSelectedGroupLabel == null) return;

            WorkflowGroup group = (WorkflowGroup)m_oSelectedGroupLabel.Tag;

            foreach (Task task in m_oWorkflow.Tasks)
            {
                if (((WorkflowTask)task).GroupID == group.GroupID)
                {
                    ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisGroupCannotBeRemovedBecauseThereAreTasksAssociatedWithThisGroup, WorkflowProjectResource.Strings.RemoveGroup);
                    return;
                }
            }
            m_oWorkflow.GroupIDs.Remove(group.GroupID);
            DisplayWorkflow();
        }

        /// <summary>
        /// Renames the selected step. The column is found by the old name before m_sSelectedStep
        /// takes the new one, so this order must be kept.
        /// </summary>
        private void btnEditStep_Click(object sender, EventArgs e)
        {
            if (m_sSelectedStep != null && m_sSelectedStep != "")
            {
                WorkflowStep oStep = m_oWorkflow.Steps[m_sSelectedStep];
                FormEditWorkflowStep editForm = new FormEditWorkflowStep(oStep, m_oWorkflow.Steps);
                editForm.Icon = Icon;
                if (editForm.ShowDialog() == DialogResult.OK)
                {
                    oStep.Name = editForm.Step.Name;

                    //redraw
                    dgrmWorkflow.LaneGrid.FindColumn(m_sSelectedStep).Title = oStep.Name;

                    m_sSelectedStep = oStep.Name;
                    dgrmvWorfklowView.Invalidate();

                    if (WorkflowSetDirty != null)
                    {
                        WorkflowSetDirty(this, new System.EventArgs());
                    }
                }
            }
        }

        /// <summary>
        /// Remove the selected step if no task is placed in it
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnRemoveStep_Click(object sender, EventArgs e)
        {
            // Nothing happens without a selected step; a step that still holds tasks is refused.
            if (m_sSelectedStep == null || m_sSelectedStep == "")
            {
                return;
            }

            foreach (WorkflowTask task in m_oWorkflow.Tasks)
            {
                if (task.Step == m_oWorkflow.Steps[m_sSelectedStep].Order)
                {
                    ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisStepCannotBeRemovedBecauseThereAreTasksInThisStep, WorkflowProjectResource.Strings.RemoveStep);
                    return;
                }
            }

            WorkflowStep oStep = m_oWorkflow.Steps[m_sSelectedStep];
            // Later tasks move back by the removed days. Removing a 3-day step moves a task at day
            // 7 to day 4.
            int iDayDiff = oStep.NumDays;
            oStep.NumDays = 0; //steps without days are dropped by ReDrawDays

            //shift all later steps
            foreach (WorkflowTask task in m_oWorkflow.Tasks)
            {
                if (task.Step > oStep.Order)
                {
                    task.StartDay -= iDayDiff;
                }
            }

            m_sSelectedStep = "";
            DisplayWorkflow();

            if (WorkflowSetDirty != null)
            {
                WorkflowSetDirty(this, new System.EventArgs());
            }
        }

        /// <summary>
        /// Add new step to workflow
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnAddStep_Click(object sender, EventArgs e)
        {
            // No step can be added once the day count is at the spinner maximum.
            if (NumberOfDays == (int)nudNumDays.Maximum)
            {
                ZALDETIABox.Show(WorkflowProjectResource.Strings.CannotAddStepNumberOfDaysAtMaximum, WorkflowProjectResource.Strings.Warning);
                return;
            }

            FormEditWorkflowStep editForm = new FormEditWorkflowStep(m_oWorkflow.Steps);
            editForm.Icon = Icon;
            if (editForm.ShowDialog() == DialogResult.OK)
            {
                WorkflowStep oStep = editForm.Step;

                // A duplicate name shows a message and opens the dialog again.
                if (m_oWorkflow.Steps[oStep.Name] != null)
                {
                    ZALDETIABox.Show(WorkflowProjectResource.Strings.AStepNamed + oStep.Name + WorkflowProjectResource.Strings.AlreadyExistsInThisWorkflow, WorkflowProjectResource.Strings.EditWorkflowStep);
                    btnAddStep_Click(sender, e);
                    return;
                }

                m_oWorkflow.AddStep(oStep);

                //add the column
                Header step = new Header(oStep.Name);
                step.Height = HEADER_SIZE;
                // DisplayWorkflow rebuilds all columns from Steps right after, so this bare header
                // is replaced.
                dgrmWorkflow.LaneGrid.ColumnHeaders.Add(step);

                DisplayWorkflow();

                if (WorkflowSetDirty != null)
                {
                    WorkflowSetDirty(this, new System.EventArgs());
                }
            }
        }

        /// <summary>
        /// Add the groups chosen in the group management screen to the workflow
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnAddGroup_Click(object sender, EventArgs e)
        {
            //open group management screen
            FormGroupManagement groupForm = new FormGroupManagement(m_oAppObject, m_oWorkflow.GroupIDs);
            groupForm.Icon = Icon;
            // Only groups the workflow lacks are added. The group list is reloaded so that newly
            // created groups can be found by ID, and the diagram is redrawn even when the dialog
            // is cancelled.
            if (groupForm.ShowDialog() == DialogResult.OK)
            {
                foreach (WorkflowGroup oGroup in groupForm.SelectedGroups)
                {
                    if (!m_oWorkflow.GroupIDs.Contains(oGroup.GroupID))
                    {
                        m_oWorkflow.AddGroup(oGroup);
                    }
                }

                //refresh group list so we can find new ones
                m_alGroups = m_oAppObject.DataAccess.GetAllWorkflowGroups();

                // if adding a group, maximize the group panel
                btnShowGroups.Text = WorkflowProjectResource.Strings.btnHideGroup;
                splitPnlMain.Panel2Collapsed = false;
            }
            DisplayWorkflow();
        }

        /// <summary>
        /// Edits the selected group after the user confirms. The other groups' colours are passed
        /// so they are not reused, and the result is saved through the data layer that matches the
        /// user type.
        /// </summary>
        private void btnEditGroup_Click(object sender, EventArgs e)
        {
            if (m_oSelectedGroupLabel == null) return;

            WorkflowGroup editGroup = (WorkflowGroup)m_oSelectedGroupLabel.Tag;

            if (ZALDETIABox.Show(WorkflowProjectResource.Strings.ChangingTheSecuritySettingOfAWorkflowGroupMayCauseProblemsWithActiveWorkflows +
                WorkflowProjectResource.Strings.AreYouSureYouWouldLikeToContinue, WorkflowProjectResource.Strings.EditWorkflowGroup, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                List<Color> lstColors = new List<Color>();
                foreach (WorkflowGroup oGroup in m_alGroups)
                {
                    lstColors.Add(oGroup.Color); //no duplicates
                }
                //current color is OK
                lstColors.Remove(editGroup.Color);

                SecuritySettingsList settings = new SecuritySettingsList();
                if (m_bManufacturer)
                {
                    settings = m_oAppObject.RemoteDataAccessSQL.GetSecuritySettings();
                }
                else
                {
                    m_oAppObject.RemoteDataAccess.GetSecuritySettings(ref settings);
                }

                FormEditWorkflowGroup groupForm = new FormEditWorkflowGroup(editGroup, lstColors, settings);
                groupForm.Icon = Icon;

                if (groupForm.ShowDialog() == DialogResult.OK)
                {
                    WorkflowGroup newGroup = groupForm.Group;
                    if (m_bManufacturer)
                    {
                        m_oAppObject.RemoteDataAccessSQL.SaveWorkflowGroup(newGroup);
                    }
                    else
                    {
                        int iNewGroupID = 0;
                        // This save path returns the group's ID, which is written back onto the
                        // group.
                        m_oAppObject.RemoteDataAccess.SaveWorkflowGroup(newGroup, ref iNewGroupID);
                        newGroup.GroupID = iNewGroupID;
                    }
                }
                DisplayWorkflow();
            }
        }

        private void btnEditTask_Click(object sender, EventArgs e)
        {
            if (m_oSelectedNode != null)
            {
                // The toolbar and menu reuse the double-click editor for the remembered node.
                dgrmWorkflow_NodeDoubleClicked(sender, new NodeEventArgs(m_oSelectedNode));
                m_oSelectedNode = null;
            }
        }

        private void btnRemoveTask_Click(object sender, EventArgs e)
        {
            if (m_oSelectedNode != null)
            {
                // Removing the node raises NodeDeleted, which updates the model and redraws.
                dgrmWorkflow.Nodes.Remove(m_oSelectedNode);
                m_oSelectedNode = null;
            }
        }

        /// <summary>
        /// Handles clicks on group labels. A right click (not in read-only mode) selects the label
        /// and opens the group menu; a left click toggles the selection. The border marks the
        /// selected label.
        /// </summary>
        private void GroupLabel_MouseClick(object sender, MouseEventArgs e)
        {
            Label pnlChosen = (Label)sender;
            btnRemoveGroup.Enabled = false;
            btnEditGroup.Enabled = false;
            // The edit and remove buttons are switched off first and turned back on only when a
            // label ends up selected.
            if (pnlChosen == null)
            {
                if (m_oSelectedGroupLabel != null)
                {
                    m_oSelectedGroupLabel.BorderStyle = BorderStyle.None;
                    m_oSelectedGroupLabel = null;
                }
                return;
            }

            if (m_oSelectedGroupLabel != null)
            {
                m_oSelectedGroupLabel.BorderStyle = BorderStyle.None;
            }

            if (e.Button == MouseButtons.Right && !m_bReadOnly)
            {
                btnRemoveGroup.Enabled = true;
                btnEditGroup.Enabled = true;
                if (pnlChosen != m_oSelectedGroupLabel)
                {
                    m_oSelectedGroupLabel = (Label)pnlChosen; //force reference
                }
                m_oSelectedGroupLabel.BorderStyle = BorderStyle.FixedSingle;
                menuGroupRightClick.Show(pnlChosen.PointToScreen(e.Location));
            }
            else if (e.Button == MouseButtons.Left)
            {
                // A left click on the already selected label deselects it; its border was cleared
                // above.
                if (pnlChosen == m_oSelectedGroupLabel)
                {
                    m_oSelectedGroupLabel = null;
                    return;
                }

                if (m_oSelectedGroupLabel != null)
                {
                    m_oSelectedGroupLabel.BorderStyle = BorderStyle.None;
                }
                btnRemoveGroup.Enabled = true;
                btnEditGroup.Enabled = true;
                m_oSelectedGroupLabel = (Label)pnlChosen;
                m_oSelectedGroupLabel.BorderStyle = BorderStyle.FixedSingle;
            }
        }

        private void btnTaskHistory_Click(object sender, EventArgs e)
        {
        }

        #endregion
        /// <summary>
        /// Rebuilds the "add to group" submenu each time the menu opens. "none" comes first with no
        /// Tag, followed by this workflow's groups in their colours. Without groups the entry is
        /// hidden.
        /// </summary>
        private void menuTaskRightClick_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (m_oWorkflow.GroupIDs.Count > 0)
            {
                addToGroupToolStripMenuItem.Visible = true;
                addToGroupToolStripMenuItem.DropDownItems.Clear();
                addToGroupToolStripMenuItem.DropDownItems.Add("none");
                foreach (WorkflowGroup oGroup in m_alGroups)
                {
                    // add workflow groups in the selected workflow
                    // Ref case ADC-1161
                    if (m_oWorkflow.GroupIDs.Contains(oGroup.GroupID))
                    {
                        ToolStripItem dropDownItemAdd = addToGroupToolStripMenuItem.DropDownItems.Add(oGroup.ToString());
                        dropDownItemAdd.Tag = oGroup;
                        dropDownItemAdd.BackColor = oGroup.Color;
                    }
                }
            }
            else
            {
                addToGroupToolStripMenuItem.Visible = false;
            }
        }

        /// <summary>
        /// Rebuilds the toolbar drop-down the same way as the task menu's group list.
        /// </summary>
        private void btnAddToGroup_DropDownOpening(object sender, EventArgs e)
        {
            btnAddToGroup.DropDownItems.Clear();
            btnAddToGroup.DropDownItems.Add("none");
            foreach (WorkflowGroup oGroup in m_alGroups)
            {
                // add workflow groups in the selected workflow
                // Ref case ADC-1161
                if (m_oWorkflow.GroupIDs.Contains(oGroup.GroupID))
                {
                    ToolStripItem dropDownItemAdd = btnAddToGroup.DropDownItems.Add(oGroup.ToString());
                    dropDownItemAdd.Tag = oGroup;
                    dropDownItemAdd.BackColor = oGroup.Color;
                }
            }
        }

        /// <summary>
        /// Assigns the selected node's task to the clicked group. "none" carries no Tag, which sets
        /// GroupID 0 and turns the node gray.
        /// </summary>
        private void btnAddToGroup_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            WorkflowTask oTask = (WorkflowTask)m_oSelectedNode.Tag;
            WorkflowGroup oNewGroup = (WorkflowGroup)e.ClickedItem.Tag;

            if (oNewGroup == null)
            {
                oTask.GroupID = 0;
            }
            else
            {
                oTask.GroupID = oNewGroup.GroupID;
            }

            ColorNodeByGroup(m_oSelectedNode);

            if (WorkflowSetDirty != null)
            {
                WorkflowSetDirty(this, new System.EventArgs());
            }
        }

        /// <summary>
        /// Toggles the groups panel and swaps the button text.
        /// </summary>
        private void btnShowGroups_Click(object sender, EventArgs e)
        {
            if (splitPnlMain.Panel2Collapsed)
            {
                splitPnlMain.Panel2Collapsed = false;
                btnShowGroups.Text = WorkflowProjectResource.Strings.btnHideGroup;
            }
            else
            {
                splitPnlMain.Panel2Collapsed = true;
                btnShowGroups.Text = WorkflowProjectResource.Strings.btnShowGroup;
            }
        }

        /// <summary>
        /// The row height depends on the view height, so a resize rebuilds the columns.
        /// </summary>
        private void WorkflowDiagramControl_SizeChanged(object sender, EventArgs e)
        {
            ReDrawDays();
        }

        /// <summary>
        /// After the change is applied, the spinner is set back to the actual count, which undoes a
        /// refused change.
        /// </summary>
        private void numericUpDown1_ValueChanged(object sender, EventArgs e)
        {
            int value = (int)nudNumDays.Value;
            ChangeNumberOfDays(value);
            nudNumDays.Value = NumberOfDays;
        }

        private void chbxShowDeadlines_CheckedChanged(object sender, EventArgs e)
        {
            m_bShowDeadlines = chbxShowDeadlines.Checked;
            DisplayWorkflow();
        }

        /// <summary>
        /// Application icon given to every dialog this control opens.
        /// </summary>
        public System.Drawing.Icon Icon
        {
            get
            {
                return m_oAppObject.AppConfig.ApplicationIconActual;
            }
        }
    }
}
