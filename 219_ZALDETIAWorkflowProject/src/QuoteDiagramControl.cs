/*
 * Draws one quote's workflow as a MindFusion diagram on a day grid, and lets the user edit it
 * within security, status and read-only limits. Each task becomes a node placed by start day and
 * row, 50 pixels per day and per row. Initialize stores the workflow info, helper, optional
 * quotation and read-only flag, loads groups and unavailable dates, and then calls DisplayQuote.
 * DisplayQuote rebuilds the lane grid through ReDrawDays, recreates the nodes and links, and
 * reapplies the current colouring filter. Diagram and toolbar handlers pass accepted changes to
 * the WorkflowHelper, raise a dirty event and redraw from the model. The m_bLoading and
 * m_bClearingLanes flags keep handlers quiet while the control rebuilds itself.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using ZALDETIA.WorkflowProject.Properties;
using MindFusion.Diagramming;
using MindFusion.Diagramming.Lanes;
using MindFusion.Diagramming.WinForms;
using MindFusion.Drawing;
using Brush = MindFusion.Drawing.Brush;
using Pen = MindFusion.Drawing.Pen;

#endregion

namespace ZALDETIA.WorkflowProject
{
    /// <summary>
    /// Initialize must run before the user touches the diagram, because nearly every event handler
    /// reads m_oWFHelper, m_alGroups or m_alUnavailableDates, and those are only set there.
    /// </summary>
    public class QuoteDiagramControl : UserControl
    {
        #region Constants

        /// <summary>
        /// Pixel size of one day column and one task row. Node sizes and positions are multiples of
        /// it. Several handlers divide by the literal 50 rather than this constant, and the
        /// designer sets GridSizeX and GridSizeY to 50, so all of these must change together.
        /// </summary>
        private const int GRID_SIZE = 50;

        /// <summary>
        /// Height of each of the two header rows (step names above, dates below). ReDrawDays also
        /// uses it as the first x of its column scan, which lands in the middle of the first
        /// 50-pixel column.
        /// </summary>
        private const int HEADER_SIZE = 25;

        #endregion

        #region Fields

        /// <summary>
        /// The status colours serve two purposes: ColorNodesByStatus uses them as node brushes, and
        /// the constructor uses them as the backgrounds of the legend labels, so the legend always
        /// matches the nodes.
        /// </summary>
        private Color COLOR_OVERDUE = Color.Red;
        private Color COLOR_INCOMPLETE = Color.Yellow;
        private Color COLOR_COMPLETE = Color.LimeGreen;
        private Color COLOR_DISMISSED = Color.PeachPuff;
        private Color COLOR_INACTIVE = Color.LightGray;
        private Color COLOR_UNREACHABLE = Color.DarkKhaki;
        /// <summary>
        /// Shared style for every date sub-header, with dashed left and right borders. ReDrawDays
        /// later gives each column's header its own style.
        /// </summary>
        private MindFusion.Diagramming.Lanes.Style m_oDefaultColumnStyle;
        /// <summary>
        /// Column background for today's date. ReDrawDays applies it after the unavailable hatch,
        /// so today wins when a date is both.
        /// </summary>
        private MindFusion.Drawing.Brush m_oTodayBrush;
        /// <summary>
        /// Hatched background for columns whose date appears in m_alUnavailableDates.
        /// </summary>
        private MindFusion.Drawing.Brush m_oUnavailableBrush;
        /// <summary>
        /// Dashed pen for ordinary day borders (5 pixels on, 5 off, set in the constructor).
        /// </summary>
        private Pen m_oLanePen;
        /// <summary>
        /// Solid 2-pixel pen drawn on the right edge of a step's last day column, to mark the
        /// boundary between steps.
        /// </summary>
        private Pen m_oStepPen;
        /// <summary>
        /// True while the control constructs, initializes or redraws. SizeChanged, NodeDeleted and
        /// LinkDeleted return early while it is set, so clearing the diagram in DisplayQuote does
        /// not remove tasks or links from the model.
        /// </summary>
        private bool m_bLoading;
        /// <summary>
        /// Node last clicked, selected or double-clicked. The toolbar and menu handlers cast its
        /// Tag to QuoteTask, so they depend on it being set first.
        /// </summary>
        private DiagramNode m_oSelectedNode;
        /// <summary>
        /// Node bounds captured when a drag or resize starts. NodeModified measures days moved,
        /// days resized and rows shifted against these bounds, and restores them when it rejects
        /// the change.
        /// </summary>
        private RectangleF m_oOriginalBounds;
        /// <summary>
        /// Set only while ReDrawDays resets the column and row counts, so that
        /// LaneGrid_CellBoundsChanged does not try to pin widths on cells being torn down.
        /// </summary>
        private bool m_bClearingLanes;
        /// <summary>
        /// Date and row under the last mouse press. The context-menu Add Ad Hoc Task item places
        /// the new task there.
        /// </summary>
        private DateTime m_dtSelectedDate;
        private int m_iSelectedRow;
        /// <summary>
        /// The workflow model being drawn and edited. Tasks, links, steps, notifications and the
        /// start date all come from it.
        /// </summary>
        private QuoteWFInfo m_oQuoteWFInfo;
        private WorkflowHelper m_oWFHelper;
        /// <summary>
        /// Workflow groups indexed by group ID. Used for group labels, node colours and per-group
        /// security settings.
        /// </summary>
        private WorkflowGroupList m_alGroups;
        /// <summary>
        /// When true, editing gestures are cancelled and task changes are not saved, regardless of
        /// the user's permissions.
        /// </summary>
        private bool m_bReadOnly;
        /// <summary>
        /// Optional quotation. SetDirty raises QuoteSetDirty when it is set and DiagramSetDirty
        /// when it is null.
        /// </summary>
        private clsQuotation m_oQuote;
        /// <summary>
        /// Passed to every TaskNode constructor. It only takes effect on the next DisplayQuote.
        /// </summary>
        private bool m_bShowDeadlines;
        /// <summary>
        /// Dates loaded by Initialize. They drive the hatched columns and the prompt in
        /// NodeModified about moving a task around unavailable dates.
        /// </summary>
        private List<DateTime> m_alUnavailableDates;

        #endregion

        #region Consructor(s)

        public QuoteDiagramControl()
        {
            // Raised before InitializeComponent so that designer-triggered events such as the
            // view's SizeChanged do not call ReDrawDays before any model exists.
            m_bLoading = true;
            InitializeComponent();
            // Gives the field an empty QuoteWFInfo until Initialize replaces it.
            m_oQuoteWFInfo = new QuoteWFInfo();

            // The lane pen is a 1-pixel dark grey dash. The step pen is a 2-pixel solid black
            // line, so step boundaries stand out from day boundaries.
            m_oLanePen = new Pen(Color.DarkGray, 1);
            m_oLanePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
            m_oLanePen.DashPattern = new float[] { 5, 5 };
            m_oStepPen = new Pen(Color.Black, 2);
            m_oStepPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

            // The default column style uses the dashed lane pen on both sides, so adjacent days
            // share a dashed divider.
            m_oDefaultColumnStyle = new MindFusion.Diagramming.Lanes.Style();
            m_oDefaultColumnStyle.LeftBorderPen = m_oLanePen;
            m_oDefaultColumnStyle.RightBorderPen = m_oLanePen;

            m_oTodayBrush = new MindFusion.Drawing.SolidBrush(Color.LightBlue);
            m_oUnavailableBrush = new MindFusion.Drawing.HatchBrush(System.Drawing.Drawing2D.HatchStyle.LightDownwardDiagonal, Color.DarkGray, Color.White);

            // Headers cannot be resized. The CellBoundsChanged hook also forces any column back to
            // GRID_SIZE width if its bounds change.
            dgrmWorkflow.LaneGrid.MinHeaderSize = 50;
            dgrmWorkflow.LaneGrid.CellBoundsChanged += LaneGrid_CellBoundsChanged;
            dgrmWorkflow.LaneGrid.AllowResizeHeaders = false;

            // These run after InitializeComponent, so they override the designer's routing values:
            // GridSize goes from 5 to 2, LengthCost from 5 to 15 and NodeVicinitySize from 2 to 5.
            dgrmWorkflow.RoutingOptions.SetMinSegmentsMode();
            dgrmWorkflow.RoutingOptions.GridSize = 2;
            dgrmWorkflow.RoutingOptions.LengthCost = 15;
            dgrmWorkflow.RoutingOptions.NodeVicinityCost = 2;
            dgrmWorkflow.RoutingOptions.NodeVicinitySize = 5;
            dgrmWorkflow.RoutingOptions.DontOptimizeLongRoutes = true;
            // Links are rerouted both while a node is being dragged and after the drag ends.
            dgrmWorkflow.RoutingOptions.TriggerRerouting = RerouteLinks.WhenModified | RerouteLinks.WhileModifying;

            // Paints each legend label with the same colour ColorNodesByStatus uses for that
            // status.
            lblOverdue.BackColor = COLOR_OVERDUE;
            lblComplete.BackColor = COLOR_COMPLETE;
            lblInactive.BackColor = COLOR_INACTIVE;
            lblIncomplete.BackColor = COLOR_INCOMPLETE;
            lblDismissed.BackColor = COLOR_DISMISSED;
            lblUnreachable.BackColor = COLOR_UNREACHABLE;

            // These two strings must match the literals compared in
            // cmboFilters_SelectedIndexChanged exactly. Setting SelectedIndex raises that handler
            // at once, and it colours the diagram, which is still empty at this point.
            cmboFilters.Items.Add("Task Status");
            cmboFilters.Items.Add("Groups");
            cmboFilters.SelectedIndex = 0;

            // Task buttons start disabled. NodeSelected enables them and NodeDeselected disables
            // them again. The history buttons and menu item are hidden.
            btnCompleteTask.Enabled = false;
            btnDismissTask.Enabled = false;
            btnViewNotes.Enabled = false;
            btnViewTaskInfo.Enabled = false;
            btnRemoveAdHoc.Enabled = false;
            btnViewTaskHistory.Enabled = false;
            btnViewTaskHistory.Visible = false;
            btnViewQuoteHistory.Visible = false;
            viewTaskHistoryToolStripMenuItem.Visible  = false;

            // The legend panel starts collapsed, matching the Show Legend caption that
            // btnLegend_Click toggles.
            btnLegend.Text = WorkflowProjectResource.Strings.ShowLegend;
            splitPnlDiagrams.Panel2Collapsed = true;
            workflowLegendControl1.Initialize(true);
	   
            // set the splitter distance so there isn't unnecesary scrollbar space
            using (Graphics g = this.CreateGraphics())
            {
                // Scales the top panel's height with screen DPI. At 96 DPI the extra term is 0,
                // giving 37. At 120 DPI it is 19*24/96 = 4.75, which rounds to 5, giving 42.
                splitPnlDiagram.SplitterDistance = 37 + Convert.ToInt32(19 * (g.DpiY - 96f) / 96f);
                // Gives the legend panel 123 pixels plus the same DPI-scaled extra, measured from
                // the bottom of the lower splitter.
                splitPnlDiagrams.SplitterDistance = splitPnlDiagrams.Height - 123 - Convert.ToInt32(19 * (g.DpiY - 96f) / 96f);
            }
            
            m_bLoading = false;
        }

        #endregion

        #region Events

        /// <summary>
        /// Raised by SetDirty with fHeavy false when a quotation was supplied to Initialize.
        /// </summary>
        public event OnQuoteSetDirtyHandler QuoteSetDirty;

        /// <summary>
        /// Raised by btnCompleteTask_Click when completing a task starts engineering and a
        /// quotation is present, so the host can save the quote.
        /// </summary>
        public event OnQuoteSaveHandler QuoteSave;

        /// <summary>
        /// Raised by SetDirty when no quotation was supplied.
        /// </summary>
        public event EventHandler DiagramSetDirty;

        #endregion

        #region Delegate Representatives

        /// <summary>
        /// The handler receives a flag and the quotation. This control always passes false for the
        /// flag.
        /// </summary>
        public delegate void OnQuoteSetDirtyHandler(bool fHeavy, clsQuotation oQuote);

        public delegate void OnQuoteSaveHandler(clsQuotation oQuote);

        #endregion

        #region Methods

        #region Public

        /// <summary>
        /// Overload without a quotation. SetDirty then raises DiagramSetDirty, and completing an
        /// engineering-starting task saves the workflow info through the helper.
        /// </summary>
        public void Initialize(QuoteWFInfo qutoeWFInfo, WorkflowHelper helper, bool readOnly)
        {
            Initialize(qutoeWFInfo, helper, null, readOnly);
        }

        /// <summary>
        /// Order matters here: groups and unavailable dates are loaded before DisplayGroups and
        /// DisplayQuote, because ReDrawDays and ColorNodesByGroup read them.
        /// </summary>
        public void Initialize(QuoteWFInfo qutoeWFInfo, WorkflowHelper helper, clsQuotation quote, bool readOnly)
        {
            m_bLoading = true;
            m_oWFHelper = helper;
            m_oQuoteWFInfo = qutoeWFInfo;
            m_oQuote = quote;
            m_bReadOnly = readOnly;
            m_alGroups = m_oWFHelper.GetAllWorkflowGroups();

            m_alUnavailableDates = m_oWFHelper.GetUnavailableDatesForQuote(m_oQuoteWFInfo);

            // Without the ad hoc permission, or in read-only mode, the add button is disabled and
            // its menu item hidden. The view's Behavior also changes from the designer's
            // LinkShapes to DoNothing.
            if (!m_oWFHelper.User.ValidateSecurity("WorkflowAddAdHocTasks") || m_bReadOnly)
            {
                btnAddAdHocTask.Enabled = false;
                addAdHocTaskToolStripMenuItem.Visible = false;
                dgrmvWorkflow.Behavior = Behavior.DoNothing;
            }

            DisplayGroups();

            DisplayQuote();

            // A start date of DateTime.MinValue shows the red start-date warning. Nothing here
            // hides the warning again.
            if (qutoeWFInfo.StartDate == System.DateTime.MinValue)
            {
                this.lblStartDateWarning.Visible = true;
            }

            m_bLoading = false;
        }

        /// <summary>
        /// Adds one auto-sized label per group ID in the quote, coloured with the group colour and
        /// tagged with the WorkflowGroup. Labels run left to right from (0, 11), each placed 2
        /// pixels after the previous one's width.
        /// </summary>
        private void DisplayGroups()
        {
            Point location = new Point(0, 11);
            Label lblGroup;

            foreach (int iGroup in m_oQuoteWFInfo.GroupIDs)
            {
                WorkflowGroup oGroup = m_alGroups[iGroup];
                lblGroup = new Label();
                lblGroup.AutoSize = true;
                lblGroup.Text = oGroup.Name;
                lblGroup.Tag = oGroup;
                lblGroup.BackColor = oGroup.Color;
                lblGroup.TextAlign = ContentAlignment.MiddleCenter;
                lblGroup.Location = location;

                pnlGroups.Controls.Add(lblGroup);

                location.X += lblGroup.Width + 2;
            }
        }

        /// <summary>
        /// Draws the tasks and links of the current quote.
        /// </summary>
        public void DisplayQuote()
        {
            /* turn off drawing to speed things up. */
            m_bLoading = true;
            // Suspends the view's layout while nodes and links are rebuilt. Layout resumes at the
            // end even after the out-of-memory path, because the catch does not rethrow.
            dgrmvWorkflow.SuspendLayout();

            // Nodes and links are cleared while m_bLoading is true, so the NodeDeleted and
            // LinkDeleted handlers leave the model untouched.
            dgrmWorkflow.Nodes.Clear();
            dgrmWorkflow.Links.Clear();
            TaskNode oNode;

            try
            {
                // The lane grid and diagram bounds are rebuilt first, so the bounds already cover
                // every day and row before nodes are added. The designer restricts items to the
                // diagram bounds.
                ReDrawDays();

                foreach (QuoteTask oTask in m_oQuoteWFInfo.Tasks)
                {
                    // Positions come straight from the model. A task starting on day 2 in row 1,
                    // with Length 3 and 1 unavailable day, gets a size argument of 50*(3+1) = 200
                    // and location (100, 50).
                    oNode = new TaskNode(GRID_SIZE, GRID_SIZE * (oTask.Length + oTask.UnavailableDays),
                        new PointF(oTask.StartDay * GRID_SIZE, oTask.Row * GRID_SIZE), m_bShowDeadlines);
                    oNode.Tag = oTask;
                    oNode.Text = oTask.Name;
                    oNode.IsAdHoc = oTask.IsAdHoc;
                    oNode.Required = oTask.Required;

                    // Discount and exception task types show their percent complete on a second
                    // line, for example "Name\n40%".
                    switch (oTask.Type)
                    {
                        case TaskTypes.Regular_Discount:
                        case TaskTypes.Loyalty_Discount:
                        case TaskTypes.Exceptional_Discount:
                        case TaskTypes.Authorized_Exception:
                        case TaskTypes.Generic_Discount:

                            oNode.Text += "\n" + oTask.PercentComplete + "%";

                            break;
                    }

                    // The notification flag is set when the quote holds at least one notification
                    // for this task's Instance. NodeClicked and NodeSelected use it to offer the
                    // notifications view.
                    if (this.m_oQuoteWFInfo.Notifications.GetNotificationsForTask(oTask.Instance).Count > 0)
                    {
                        oNode.Notification = true;
                    }

                    dgrmWorkflow.Items.Add(oNode);

                    // Each node is checked only against nodes already added, so later tasks slide
                    // down below earlier ones. AvoidCollisions also writes the resulting row back
                    // into the task.
                    AvoidCollisions(oNode, true);
                }

                /* Add all conencting links */

                foreach (QuoteWFLink oTaskLink in m_oQuoteWFInfo.TaskLinks)
                {
                    // Finds the nodes whose Tag is the link's parent task and child task, compared
                    // by reference. The scan stops once both are found. A link whose tasks have no
                    // node is skipped.
                    DiagramNode First = null;
                    DiagramNode Second = null;

                    foreach (DiagramNode oDiagramNode in dgrmWorkflow.Nodes)
                    {
                        // Every node's Tag is a QuoteTask assigned above, so the cast holds for
                        // nodes built by this method.
                        if ((QuoteTask)oDiagramNode.Tag == oTaskLink.ParentTask)
                        {
                            First = oDiagramNode;

                            if (Second != null)
                                break;
                        }
                        else if ((QuoteTask)oDiagramNode.Tag == oTaskLink.ChildTask)
                        {
                            Second = oDiagramNode;

                            if (First != null)
                                break;
                        }
                    }

                    if (First != null && Second != null)
                    {
                        // The Factory adds the link to the diagram. Its Tag holds the QuoteWFLink
                        // so that the double-click and delete handlers can recover the model link.
                        DiagramLink oLink = dgrmWorkflow.Factory.CreateDiagramLink(First, Second);
                        oLink.Tag = oTaskLink;
                        // Links are locked unless they are ad hoc, so only ad hoc links can be
                        // moved by the user.
                        oLink.Locked = true;

                        if (oTaskLink.IsAdHoc)
                            oLink.Locked = false;

                        // Link colour follows the link type: green for Always, red for Never, gold
                        // for When_Appropriate. Any other type uses the diagram's default link
                        // pen.
                        switch (oTaskLink.Type)
                        {
                            case WorkflowLinkTypes.Always:
                                oLink.Pen = new Pen(Color.Green, 2);
                                break;

                            case WorkflowLinkTypes.Never:
                                oLink.Pen = new Pen(Color.Red, 2);
                                break;

                            case WorkflowLinkTypes.When_Appropriate:
                                oLink.Pen = new Pen(Color.Gold, 2);
                                break;

                            default:
                                oLink.Pen = this.dgrmWorkflow.LinkPen;
                                break;
                        }
                    }
                }

                foreach (TaskNode oTask in dgrmWorkflow.Nodes)
                {
                    // Each node's shape is refreshed only after every node and link exists.
                    oTask.RefreshShape();
                }

                // New nodes start with the default brush, so the active filter (status or group)
                // is reapplied through the combo handler.
                cmboFilters_SelectedIndexChanged(this, new EventArgs());
           }
            catch (OutOfMemoryException)
            {
                // On out-of-memory, the partially built diagram is discarded and an error box is
                // shown instead of a half-drawn workflow.
                dgrmWorkflow.Nodes.Clear();
                dgrmWorkflow.Links.Clear();
                ZALDETIABox.Show(WorkflowProjectResource.Strings.UnableToLoadWorkflow, WorkflowProjectResource.Strings.Error, MessageBoxButtons.OK, Resources.HardError);
            }

            /* turn drawing back on. */
            dgrmvWorkflow.ResumeLayout();
            // Cleared only after layout resumes, so deletion and resize handlers stay inactive for
            // the whole rebuild.
            m_bLoading = false;
        }

        /// <summary>
        /// Generates days shown on diagram where each day is 1 grid cell wide.
        /// </summary>
        private void ReDrawDays()
        {
            // Resets the grid to no columns and one row with a zero-width row header. The flag
            // keeps CellBoundsChanged from reacting to the teardown.
            m_bClearingLanes = true;
            dgrmWorkflow.LaneGrid.ColumnCount = 0;
            dgrmWorkflow.LaneGrid.RowCount = 1;
            dgrmWorkflow.LaneGrid.RowHeaders[0].Width = 0;
            // The row is at least as tall as the view and grows to reach one row below the lowest
            // task. With a 300-pixel view and a task in row 7, the height becomes 50 + 350 = 400.
            float fHeight = dgrmvWorkflow.Height;

            foreach (QuoteTask oTask in m_oQuoteWFInfo.Tasks)
            {
                float fY = GRID_SIZE + (oTask.Row*GRID_SIZE);

                if (fY > fHeight)
                {
                    fHeight = fY;
                }
            }
            dgrmWorkflow.LaneGrid.RowHeaders[0].Height = fHeight;
           

            // The flag is cleared before columns are added, so new columns go through the width
            // pinning in LaneGrid_CellBoundsChanged.
            m_bClearingLanes = false;

            // Running day index across all steps. After the loop it equals the number of day
            // columns drawn.
            int i = 0;

            // Steps with zero days get no header. Each remaining step gets a header with one
            // 50-pixel sub-header per day. For step A with 2 days and step B with 3, A covers
            // StartDate+0 and +1, B covers +2 to +4, and i ends at 5.
            foreach (WorkflowStep oStep in m_oQuoteWFInfo.Steps)
            {
                if (oStep.NumDays > 0)
                {
                    Header oStepHeader = new Header(oStep.Name);
                    oStepHeader.Height = HEADER_SIZE;
                    int iDays = oStep.NumDays;
                    oStepHeader.SubHeaders.Clear();

                    for (int j = 0; j < iDays; j++)
                    {
                        DateTime dtDate = m_oQuoteWFInfo.StartDate.AddDays(i);
                        // In a custom format, "/" is the culture's date separator, so the label
                        // separator follows the current culture.
                        Header oHeader = new Header(dtDate.ToString("MM/dd"));
                        oHeader.Width = GRID_SIZE;
                        oHeader.Height = HEADER_SIZE;
                        oHeader.ResizeType = ResizeType.NoResize;
                        oHeader.Style = m_oDefaultColumnStyle;

                        oStepHeader.SubHeaders.Add(oHeader);

                        i++;
                    }

                    dgrmWorkflow.LaneGrid.ColumnHeaders.Add(oStepHeader);
                }
            }

            // Walks forward one day per scanned column, in step with fX below.
            DateTime oDate = m_oQuoteWFInfo.StartDate;
    
            /* add appropriate borders around sub steps and weeks */

            for (float fX = HEADER_SIZE; fX < dgrmWorkflow.LaneGrid.GetColumnHeaderBounds().Width; fX += GRID_SIZE)
            {
                // The scan visits x = 25, 75, 125 and so on, the middle of each 50-pixel column,
                // up to the header width. Its y of 100 lies below the two 25-pixel header rows,
                // inside the lane row.
                RectangleF oColumnBounds = new RectangleF();
                PointF point = new PointF(fX, 100);

                // The cell gets a fresh style, so per-column brushes and pens do not leak into
                // other columns through a shared Style object.
                ICell cell = dgrmWorkflow.LaneGrid.GetCellFromPoint(point, ref oColumnBounds);
                cell.Style = new MindFusion.Diagramming.Lanes.Style();
                cell.Style.RightBorderPen = m_oLanePen;
                cell.Style.LeftBorderPen = m_oLanePen;

                // The column index is also the day offset from StartDate, which is how EndDay is
                // compared below.
                int iCell = dgrmWorkflow.LaneGrid.GetCellColumn(cell);
                Header header = dgrmWorkflow.LaneGrid.GetColumn(iCell);
                header.Style = new MindFusion.Diagramming.Lanes.Style();
                header.Style.RightBorderPen = m_oLanePen;
                header.Style.LeftBorderPen = m_oLanePen;

                // Finds the step owning this column, so the step's last column can receive the
                // heavy right border.
                WorkflowStep oStep = GetStepAtPoint(point);

                // Unavailable dates are hatched in both the lane cell and its header. Today's
                // brush is applied afterwards and overrides the hatch.
                if (m_alUnavailableDates.Contains(oDate))
                {
                    cell.Style.BackgroundBrush = m_oUnavailableBrush;
                    header.Style.BackgroundBrush = m_oUnavailableBrush;
                }

                if (oDate == DateTime.Today)
                {
                    cell.Style.BackgroundBrush = m_oTodayBrush;
                    header.Style.BackgroundBrush = m_oTodayBrush;
                }

                // When this column is the step's EndDay, the solid 2-pixel pen replaces the dashed
                // right border in both cell and header.
                if (oStep != null && oStep.EndDay == iCell)
                {
                    cell.Style.RightBorderPen = m_oStepPen;
                    header.Style.RightBorderPen = m_oStepPen;
                }

                // Advances the date in step with fX, so column n maps to StartDate + n.
                oDate = oDate.AddDays(1);
            }

            /* finally set the diagram's bounds */
            
            dgrmWorkflow.Bounds = new RectangleF(0, 
                0, 
                dgrmWorkflow.LaneGrid.GetColumnHeaderBounds().Width, 
                fHeight);

            // Writes the drawn day count back to the model when the two differ.
            if (i != m_oQuoteWFInfo.TotalDays)
                m_oQuoteWFInfo.TotalDays = i;
        }

        /// <summary>
        /// Compares two nodes bounds(), and places one below the other if
        /// they are overlapping.
        /// </summary>
        /// <param name="oNode">First node to compare</param>
        /// <param name="bMoveThisNode">Whether to move the first node</param>
        private void AvoidCollisions(DiagramNode oNode, bool bMoveThisNode)
        {
            // For each other node that overlaps, the chosen node is moved to the other's bottom
            // edge and checked again recursively, so it keeps sliding down until clear.
            // RectangleF.IntersectsWith ignores shared edges, so a node placed exactly at Bottom
            // no longer collides. Afterwards the row is Y/50, so Y = 100 gives row 2.
            foreach (DiagramNode node in dgrmWorkflow.Nodes)
            {
                if (node != oNode)
                {
                    if (oNode.Bounds.IntersectsWith(node.Bounds))
                    {
                        if (bMoveThisNode)
                        {
                            oNode.Move(oNode.Bounds.X, node.Bounds.Bottom);
                            AvoidCollisions(oNode, bMoveThisNode);
                        }
                        else
                        {
                            node.Move(node.Bounds.X, oNode.Bounds.Bottom);
                            AvoidCollisions(node, bMoveThisNode);
                        }
                    }
                }
            }

            ((WorkflowTask)((TaskNode)oNode).Tag).Row = (int)(oNode.Bounds.Y / 50);
        }

        /// <summary>
        /// Sets node color based on status.
        /// </summary>
        private void ColorNodesByStatus()
        {
            // Each node gets a new SolidBrush in its status colour. A status not listed falls back
            // to the diagram's ShapeBrush.
            foreach (TaskNode oTask in dgrmWorkflow.Nodes)
            {
                switch (((QuoteTask)oTask.Tag).Status)
                {
                    case QuoteTaskStatuses.Complete:
                        oTask.Brush = new MindFusion.Drawing.SolidBrush(COLOR_COMPLETE);
                        break;

                    case QuoteTaskStatuses.Overdue:
                        oTask.Brush = new MindFusion.Drawing.SolidBrush(COLOR_OVERDUE);
                        break;

                    case QuoteTaskStatuses.Incomplete:
                        oTask.Brush = new MindFusion.Drawing.SolidBrush(COLOR_INCOMPLETE);
                        break;

                    case QuoteTaskStatuses.Dismissed:
                        oTask.Brush = new MindFusion.Drawing.SolidBrush(COLOR_DISMISSED);
                        break;

                    case QuoteTaskStatuses.Inactive:
                        oTask.Brush = new MindFusion.Drawing.SolidBrush(COLOR_INACTIVE);
                        break;

                    case QuoteTaskStatuses.Unreachable:
                        oTask.Brush = new MindFusion.Drawing.SolidBrush(COLOR_UNREACHABLE);
                        break;

                    default:
                        oTask.Brush = this.dgrmWorkflow.ShapeBrush;
                        break;
                }
            }
        }

        /// <summary>
        /// Sets node color based on group color.
        /// </summary>
        private void ColorNodesByGroup()
        {
            // Tasks with a positive GroupID take their group's colour. Group 0 or lower is painted
            // in the inactive grey.
            foreach (TaskNode oTask in dgrmWorkflow.Nodes)
            {
                QuoteTask oQuoteTask = (QuoteTask)oTask.Tag;

                if (oQuoteTask.GroupID > 0)
                    oTask.Brush = new MindFusion.Drawing.SolidBrush(m_alGroups[oQuoteTask.GroupID].Color);
                else
                    oTask.Brush = new MindFusion.Drawing.SolidBrush(COLOR_INACTIVE);
            }
        }

        /// <summary>
        /// Returns the step occuring at the specified point.
        /// </summary>
        /// <param name="point">Point within a lane</param>
        /// <returns>Step at the point</returns>
        private WorkflowStep GetStepAtPoint(PointF point)
        {
            // Finds the lane cell under the point. A point in the header band has no cell, so the
            // lookup is retried 50 pixels lower, past both 25-pixel header rows.
            string strStep = "";
            
            RectangleF oColumnBounds;
            oColumnBounds = new RectangleF();
            
            ICell cell = dgrmWorkflow.LaneGrid.GetCellFromPoint(point, ref oColumnBounds);

            if (cell == null)
            {
                point.Y += 50;
                cell = dgrmWorkflow.LaneGrid.GetCellFromPoint(point, ref oColumnBounds);
            }

            if (cell != null)
            {
                // Maps the cell to its date sub-header, then to the step header that contains it.
                // That step header's Title is the step name, used as the key below, so step names
                // must be unique.
                int iCell = dgrmWorkflow.LaneGrid.GetCellColumn(cell);
                Header oHeader = dgrmWorkflow.LaneGrid.GetColumn(iCell);

                foreach (Header oColumn in dgrmWorkflow.LaneGrid.ColumnHeaders)
                {
                    if (oColumn.SubHeaders.Contains(oHeader))
                    {
                        strStep = oColumn.Title;
                        break;
                    }
                }
            }

            if (strStep == "")
            {
                strStep = m_oQuoteWFInfo.Steps[m_oQuoteWFInfo.Steps.Count].Name;
            }
            return m_oQuoteWFInfo.Steps[strStep];
        }

        /// <summary>
        /// Returns the date at the specified point
        /// </summary>
        /// <param name="point">Point within a lane</param>
        /// <returns>Date at the point</returns>
        private DateTime GetDateAtPoint(PointF point)
        {
            // Returns DateTime.MaxValue when no cell is found even after the 50-pixel shift.
            // Otherwise it returns StartDate plus the column index, so column 3 gives StartDate +
            // 3 days.
            DateTime dtDate = DateTime.MaxValue;

            RectangleF oColumnBounds;
            oColumnBounds = new RectangleF();
            
            ICell cell = dgrmWorkflow.LaneGrid.GetCellFromPoint(point, ref oColumnBounds);
            
            if (cell == null)
            {
                point.Y += 50;
                cell = dgrmWorkflow.LaneGrid.GetCellFromPoint(point, ref oColumnBounds);
            }
            if (cell != null)
            {
                int iCell = dgrmWorkflow.LaneGrid.GetCellColumn(cell);
                dtDate = m_oQuoteWFInfo.StartDate.AddDays(iCell);
            }
            return dtDate;
        }
        #region Dirty Stuff

        /// <summary>
        /// Notifies the calling application that something on the diagram has changed and the changes need to be commited
        /// </summary>
        private void SetDirty()
        {
            // Reports a change upward: with a quotation it raises QuoteSetDirty(false, quote),
            // without one it raises DiagramSetDirty. Nothing happens if the relevant event has no
            // subscribers.
            if (m_oQuote != null && this.QuoteSetDirty != null)
            {
                this.QuoteSetDirty(false, m_oQuote);
            }
            else if (m_oQuote == null && this.DiagramSetDirty != null)
            {
                this.DiagramSetDirty(this, new EventArgs());
            }
        }

        #endregion

        #region Lane Grid Events

        /// <summary>
        /// Pins any column whose cell bounds change back to GRID_SIZE width, which keeps each day
        /// exactly 50 pixels wide for the position math.
        /// </summary>
        private void LaneGrid_CellBoundsChanged(object sender, CellBoundsEventArgs e)
        {
            if (!m_bClearingLanes)
            {
                int iCell = dgrmWorkflow.LaneGrid.GetCellColumn(e.Cell);
                Header oColumn = dgrmWorkflow.LaneGrid.GetColumn(iCell);

                if (oColumn.Width != GRID_SIZE)
                {
                    oColumn.Width = GRID_SIZE;
                }
            }
        }

        #endregion

        #region Diagram Events

        /// <summary>
        /// Records the clicked node. On right-click it sets up and shows the node menu. Clicking
        /// empty space clears the selection field.
        /// </summary>
        private void dgrmWorkflow_NodeClicked(object sender, NodeEventArgs e)
        {
            DiagramNode oNode = e.Node;

            if (oNode != null)
            {
                m_oSelectedNode = oNode;
                QuoteTask oTask = (QuoteTask)oNode.Tag;

                if (e.MouseButton == (System.Windows.Forms.MouseButtons.Right))
                {
                    if (((TaskNode)oNode).Notification)
                        viewNotificationsToolStripMenuItem.Visible = true;
                    else
                        viewNotificationsToolStripMenuItem.Visible = false;

                    // Looks up the task's group by GroupID. Complete and Dismiss are offered when
                    // the group is null, when the user passes the group's security setting, or
                    // when the user has WorkflowAdmin.
                    WorkflowGroup oGroup = m_alGroups[((QuoteTask)m_oSelectedNode.Tag).GroupID];

                    if (((oGroup == null) || m_oWFHelper.User.ValidateSecurity(oGroup.SecuritySetting)) || m_oWFHelper.User.ValidateSecurity("WorkflowAdmin"))
                    {
                        // Both items also require an editable control, an Incomplete or Overdue
                        // task and a type other than Internal_External_Task. Dismiss further needs
                        // a non-required Regular, External or Placeholder task.
                        if (!m_bReadOnly && (oTask.Status == QuoteTaskStatuses.Incomplete || oTask.Status == QuoteTaskStatuses.Overdue))
                        {
                            if (oTask.Type != TaskTypes.Internal_External_Task)
                            {
                                completeTaskToolStripMenuItem.Visible = true;
                                dismissTaskToolStripMenuItem.Visible = (!oTask.Required && (oTask.Type == TaskTypes.Regular_Task || 
                                    oTask.Type == TaskTypes.External_Task || oTask.Type == TaskTypes.Placeholder));
                            }
                            else
                            {
                                completeTaskToolStripMenuItem.Visible = false;
                                dismissTaskToolStripMenuItem.Visible = false;
                            }
                        }
                        else
                        {
                            completeTaskToolStripMenuItem.Visible = false;
                            dismissTaskToolStripMenuItem.Visible = false;
                        }
                    }
                    else
                    {
                        completeTaskToolStripMenuItem.Visible = false;
                        dismissTaskToolStripMenuItem.Visible = false;
                    }

                    // The mouse position is in diagram coordinates. Subtracting the scroll offsets
                    // converts it to view coordinates for the menu.
                    menuNodeRightClick.Show(dgrmvWorkflow, (int)(e.MousePosition.X - dgrmvWorkflow.ScrollX),
                        (int)(e.MousePosition.Y - dgrmvWorkflow.ScrollY));
                }
            }
            else
            {
                m_oSelectedNode = null;
            }
        }

        private void dgrmWorkflow_NodeStartModifying(object sender, NodeValidationEventArgs e)
        {
            // Bounds are captured before any check, so even a cancelled start leaves the original
            // bounds available to NodeModified.
            m_oOriginalBounds = e.Node.Bounds;
            
            // Cancels when the user lacks WorkflowCanModifyQuote or the control is read-only.
            if (!m_oWFHelper.User.ValidateSecurity("WorkflowCanModifyQuote") || m_bReadOnly)
            {
                e.Cancel = true;
                return;
            }

            // Only Incomplete or Inactive tasks can be dragged or resized. The status comes from
            // m_oSelectedNode, not e.Node, and with no selected node the change is cancelled.
            if (m_oSelectedNode != null)
            {
                QuoteTask oTask = (QuoteTask)m_oSelectedNode.Tag;

                if (oTask.Status == QuoteTaskStatuses.Incomplete || oTask.Status == QuoteTaskStatuses.Inactive)
                    m_oOriginalBounds = e.Node.Bounds;
                else
                    e.Cancel = true;
            }
            else
            {
                e.Cancel = true;
            }
        }

        private void dgrmWorkflow_NodeDeleting(object sender, NodeValidationEventArgs e)
        {
            // Deletion is limited to ad hoc tasks that are neither Complete nor Dismissed, in an
            // editable control, for users with WorkflowAddAdHocTasks. Otherwise a message is shown
            // and the node is deselected.
            QuoteTask oTask = (QuoteTask)e.Node.Tag;

            if (oTask.Status == QuoteTaskStatuses.Complete || oTask.Status == QuoteTaskStatuses.Dismissed || !oTask.IsAdHoc || m_bReadOnly ||
                !m_oWFHelper.User.ValidateSecurity("WorkflowAddAdHocTasks"))
            {
                //Only Adhoc incomple tasks and ad Hoc Inactive tasks can be removed.
                ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisTaskCannotBeDeletedYouMayOnlyDeleteInactiveOrIncompleteAdHocTasks, WorkflowProjectResource.Strings.RemoveTask);
                e.Node.Selected = false;
                e.Cancel = true;
                return;
            }

            // Even an allowed deletion waits for a Yes. Answering No cancels and deselects the
            // node.
            if (ZALDETIABox.Show(WorkflowProjectResource.Strings.AreYouSureYouWantToRemoveThisTask, WorkflowProjectResource.Strings.RemoveAdHocTask, MessageBoxButtons.YesNo) == DialogResult.No)
            {

                e.Node.Selected = false;
                e.Cancel = true;
            }
        }

        private void dgrmWorkflow_NodeDoubleClicked(object sender, NodeEventArgs e)
        {
            // Sets the selection first, because btnViewTaskInfo_Click reads the task from
            // m_oSelectedNode.
            m_oSelectedNode = e.Node;
            btnViewTaskInfo_Click(sender, e);
        }

        private void dgrmWorkflow_NodeModified(object sender, NodeEventArgs e)
        {
            // Deselects the node, which through NodeDeselected disables the task buttons.
            e.Node.Selected = false;
            // invalidates a change if the task was moved to a date in the past.
            if (e.Node.Bounds.X/50 < DateTime.Today.Subtract(m_oQuoteWFInfo.StartDate).Days)
            {
                // Reverts a drop whose start column lies before today's offset from StartDate. If
                // StartDate was 10 days ago and the node lands at x = 400 (day 8), then 8 < 10 and
                // the original bounds return.
                e.Node.Bounds = m_oOriginalBounds;
            }

            // Truncating pixel deltas to grid units: a width change of +100 is 2 extra days, a y
            // change of +50 is 1 row down, and an x change of -150 is 3 days earlier.
            int iDaysAdjusted = (int)((e.Node.Bounds.Width - m_oOriginalBounds.Width) / 50);
            int iRows = (int)((e.Node.Bounds.Y - m_oOriginalBounds.Y) / 50);
            int iDaysMoved = (int)((e.Node.Bounds.X - m_oOriginalBounds.X) / 50);
            QuoteTask oTask = (QuoteTask)e.Node.Tag;
            NotificationList alNotifications = new NotificationList();

            // A move takes precedence: if the node moved, only a start-date notification is built.
            // Otherwise a resize yields an end-date notification. A row-only change produces no
            // notification.
            if (iDaysMoved != 0)
            {
                alNotifications.Add(new Notification(oTask.QuoteID, oTask.QuoteNumber,
                    oTask, oTask.Name, NotificationActions.StartDateChanged,
                    oTask.StartDate, oTask.StartDate.AddDays(iDaysMoved)));
            }
            else if (iDaysAdjusted != 0)
            {
                // The current end is start + Length - 1, so a 3-day task starting on day D ends on
                // D+2. Widening it by 1 day makes the new end D+3.
                DateTime dtEndDate = oTask.StartDate.AddDays(oTask.Length - 1);
                DateTime dtNewEnd = dtEndDate.AddDays(iDaysAdjusted);

                alNotifications.Add(new Notification(oTask.QuoteID, oTask.QuoteNumber,
                    oTask, oTask.Name, NotificationActions.EndDateChanged,
                    dtEndDate, dtNewEnd));
            }

            // Any change, including a row-only move, asks for confirmation.
            if (iDaysAdjusted != 0 || iDaysMoved != 0 || iRows != 0)
            {
                bool bProceed = true;

                if (ZALDETIABox.Show(WorkflowProjectResource.Strings.AreYouSureYouWantToModifyThisTask, WorkflowProjectResource.Strings.TaskChange, MessageBoxButtons.YesNo) == DialogResult.No)
                {
                    bProceed = false;
                }

                if (bProceed && alNotifications.Count > 0) /* passes validation */
                {
                    DialogResult result = DialogResult.No;
                    // The new date range runs from the shifted start to start + Length +
                    // adjustment - 1, inclusive. A 3-day task moved by 2 days covers start+2
                    // through start+4.
                    DateTime dtFrom = oTask.StartDate.AddDays(iDaysMoved);
                    DateTime dtTo = dtFrom.AddDays(oTask.Length + iDaysAdjusted - 1);

                    /* ask about unavailable dates, if any */
                    for (DateTime dt = dtFrom; dtTo.Subtract(dt).Days >= 0; dt = dt.AddDays(1))
                    {
                        // The first unavailable date in the range triggers a Yes/No/Cancel prompt
                        // and stops the scan. Cancel aborts the change. Yes shifts each
                        // notification around the unavailable dates. No keeps the dates as
                        // dropped.
                        if (m_alUnavailableDates.Contains(dt))
                        {
                            result = ZALDETIABox.Show(WorkflowProjectResource.Strings.TheDatesSelectedForThisTaskFallOnUnavialableDates +
                                WorkflowProjectResource.Strings.WouldYouLikeToAdjustThisTaskAroundTheUnavailableDates,
                                WorkflowProjectResource.Strings.EditTask, MessageBoxButtons.YesNoCancel);
                            
                            break;
                        }
                    }

                    if (result == DialogResult.Cancel)
                    {
                        bProceed = false;
                    }
                    else
                    {
                        if (result == DialogResult.Yes)
                        {
                            /* Adjust the notifications */

                            foreach (Notification oLoop in alNotifications)
                            {
                                WorkflowHelperShared.AdjustNotification(m_oQuoteWFInfo, oLoop, m_alUnavailableDates);
                            }
                        }
                    }
                }

                // Applies the change: row offset, step order from the node's final position, the
                // notifications through the helper, then SetDirty. A refused change restores the
                // original bounds.
                if (bProceed && ! m_bReadOnly)
                {
                    /* finally re-save the task location */
                    oTask.Row += iRows;
                    oTask.Step = GetStepAtPoint(e.Node.GetBounds().Location).Order;
                    m_oWFHelper.CompleteTaskChanges(m_oQuoteWFInfo, alNotifications, false);
                    SetDirty();
                }
                else
                {
                    e.Node.Bounds = m_oOriginalBounds;
                }

                // Redraws from the model either way, so final node positions always come from the
                // tasks rather than the drag.
                DisplayQuote();
            }
        }

        private void dgrmWorkflow_LinkCreating(object sender, LinkValidationEventArgs e)
        {
            // A link is refused when it has no destination node, when the control is read-only, or
            // when the user lacks WorkflowAddAdHocTasks.
            if (e.Destination == null || m_bReadOnly)
            {
                e.Cancel = true;
                return;
            }

            if (!m_oWFHelper.User.ValidateSecurity("WorkflowAddAdHocTasks"))
            {
                e.Cancel = true;
                return;
            }

            // Both ends' Tags are QuoteTasks set in DisplayQuote. At least one end must be ad hoc,
            // and neither end may be Complete, Dismissed or Unreachable.
            QuoteTask oParent = (QuoteTask)e.Origin.Tag;
            QuoteTask oChild = (QuoteTask)e.Destination.Tag;

            //Just in case neither are adhoc.. you cannot make them anyway
            if (!(oParent.IsAdHoc || oChild.IsAdHoc))
            {
                e.Cancel = true;
                return;
            }

            if (oParent.Status == QuoteTaskStatuses.Complete ||
                oParent.Status == QuoteTaskStatuses.Dismissed || oParent.Status == QuoteTaskStatuses.Unreachable)
            {
                e.Cancel = true;
                return;
            }

            if (oChild.Status == QuoteTaskStatuses.Complete ||
                oChild.Status == QuoteTaskStatuses.Dismissed || oChild.Status == QuoteTaskStatuses.Unreachable)
            {
                e.Cancel = true;
                return;
            }
        }

        private void dgrmWorkflow_LinkCreated(object sender, LinkEventArgs e)
        {
            QuoteTask oChild = (QuoteTask)e.Link.Destination.Tag;
            QuoteTask oParent = (QuoteTask)e.Link.Origin.Tag;

            // The helper decides whether the link is valid and records it. A refused link is
            // removed from the diagram. Both outcomes redraw from the model.
            if (m_oWFHelper.AddAdHocLink(m_oQuoteWFInfo, oParent, oChild))
            {
                SetDirty();
            }
            else
            {
                //invalid link was attempted
                dgrmWorkflow.Links.Remove(e.Link);
            }

            DisplayQuote();
        }

        private void dgrmWorkflow_NodeSelected(object sender, NodeEventArgs e)
        {
            // Tracks the selection and enables the info and history buttons. Notes is enabled only
            // when the node carries the notification flag.
            m_oSelectedNode = e.Node;
            QuoteTask oTask = (QuoteTask)e.Node.Tag;

            btnViewTaskInfo.Enabled = true;
            btnViewTaskHistory.Enabled = true;

            if (((TaskNode)e.Node).Notification)
                btnViewNotes.Enabled = true;

            // Remove Ad Hoc follows the same conditions NodeDeleting enforces, so the button is
            // only on when deletion would be allowed.
            if (oTask.Status == QuoteTaskStatuses.Complete || oTask.Status == QuoteTaskStatuses.Dismissed ||
                !oTask.IsAdHoc || m_bReadOnly || !m_oWFHelper.User.ValidateSecurity("WorkflowAddAdHocTasks"))
            {
                btnRemoveAdHoc.Enabled = false;
            }
            else
            {
                btnRemoveAdHoc.Enabled = true;
            }
            // Complete and Dismiss use the same group, status, type and read-only rules as the
            // right-click menu. This handler only switches them on; NodeDeselected switches
            // everything off.
            WorkflowGroup oGroup = m_alGroups[oTask.GroupID];

            if ((oGroup == null) || m_oWFHelper.User.ValidateSecurity(oGroup.SecuritySetting) || m_oWFHelper.User.ValidateSecurity("WorkflowAdmin"))
            {
                if (oTask.Status == QuoteTaskStatuses.Incomplete || oTask.Status == QuoteTaskStatuses.Overdue)
                {
                    if (!m_bReadOnly && oTask.Type != TaskTypes.Internal_External_Task)
                    {
                        btnCompleteTask.Enabled = true;
                        btnDismissTask.Enabled = (!oTask.Required && (oTask.Type == TaskTypes.Regular_Task ||
                            oTask.Type == TaskTypes.External_Task || oTask.Type == TaskTypes.Placeholder));
                    }
                }
            }
        }

        private void dgrmWorkflow_NodeDeselected(object sender, NodeEventArgs e)
        {
            // Disables every task button. NodeSelected then turns on only those the newly selected
            // task allows.
            btnCompleteTask.Enabled = false;
            btnDismissTask.Enabled = false;
            btnViewNotes.Enabled = false;
            btnViewTaskInfo.Enabled = false;
            btnViewTaskHistory.Enabled = false;
            btnRemoveAdHoc.Enabled = false;
        }

        private void dgrmWorkflow_LinkDoubleClicked(object sender, LinkEventArgs e)
        {
            // The link Tag is the QuoteWFLink set in DisplayQuote, which gives access to both
            // tasks.
            QuoteWFLink oLink = (QuoteWFLink)e.Link.Tag;
            QuoteTask oParent = oLink.ParentTask;
            QuoteTask oChild = oLink.ChildTask;

            // Works on a local copy so the edit dialog can be forced read-only here without
            // changing m_bReadOnly.
            bool bReadOnly = m_bReadOnly; /* save readonly state to reset at the end */

            // The dialog opens read-only when the parent is Complete or Dismissed, when neither
            // task is ad hoc, or when the user lacks WorkflowAddAdHocTasks.
            if (oParent.Status == QuoteTaskStatuses.Complete || oParent.Status == QuoteTaskStatuses.Dismissed
                || !(oParent.IsAdHoc || oChild.IsAdHoc) || !m_oWFHelper.User.ValidateSecurity("WorkflowAddAdHocTasks"))
            {
                bReadOnly = true;
            }

            FormEditWorkflowLink oForm = new FormEditWorkflowLink(oParent, oChild, oLink, bReadOnly);
            oForm.Icon = m_oWFHelper.Icon;

            // Changes apply only when the user clicks OK and editing is allowed.
            if (oForm.ShowDialog() == DialogResult.OK && !bReadOnly)
            {
                /* relable link */
                oLink.Type = oForm.SelectedType;

                /* handle sameday switching */
                if (oLink.SameDayAllowed && !oForm.SameDayAllowed && oChild.StartDay == oParent.EndDay)
                {
                    /* cannot have the same start day when sameday is no longer allowed */
                    /* would lead to infinite synchronicity loop */

                    oLink.SameDayAllowed = oForm.SameDayAllowed;

                    // Same-day is being turned off while the child starts on the parent's end day.
                    // For example, with parent EndDay 5 and child StartDay 5, the child's start is
                    // pushed one day later through the helper.
                    Notification oNote = new Notification(m_oQuoteWFInfo.QuoteID, m_oQuoteWFInfo.QuoteNumber, 
                        oChild, oChild.Name, NotificationActions.StartDateChanged, 
                        oChild.StartDate, oChild.StartDate.AddDays(1));

                    NotificationList alNotifications = new NotificationList();
                    alNotifications.Add(oNote);

                    m_oWFHelper.CompleteTaskChanges(m_oQuoteWFInfo, alNotifications, false);
                }

                // The flag is stored on every applied edit, then the quote is marked dirty and
                // redrawn.
                oLink.SameDayAllowed = oForm.SameDayAllowed;
                SetDirty();
                DisplayQuote();
            }
        }

        private void dgrmvWorkflow_SizeChanged(object sender, EventArgs e)
        {
            /* resize diagram only */
            if (!m_bLoading)
            {
                // Rebuilds only the lane grid and bounds, so the lane row can grow to the new view
                // height. Nodes are left in place.
                ReDrawDays();
            }
        }

        private void dgrmWorkflow_NodeDeleted(object sender, NodeEventArgs e)
        {
            /* setup delete */

            if (! m_bLoading)
            {
                // Runs only for user deletions, not during a rebuild. The task leaves the model's
                // task list and is queued in TasksToDelete, and then the diagram is redrawn and
                // marked dirty.
                Task oTask = (WorkflowTask)e.Node.Tag;

                m_oQuoteWFInfo.Tasks.Remove(oTask);
                m_oQuoteWFInfo.TasksToDelete.Add(oTask);
                DisplayQuote();
                SetDirty();
            }
        }

        private void dgrmWorkflow_LinkDeleting(object sender, LinkValidationEventArgs e)
        {
            // Applies the same rules as the link edit dialog, plus the read-only flag. A refused
            // deletion is cancelled and the link deselected.
            QuoteTask oParent = (QuoteTask)e.Origin.Tag;
            QuoteTask oChild = (QuoteTask)e.Destination.Tag;

            if (oParent.Status == QuoteTaskStatuses.Complete || oParent.Status == QuoteTaskStatuses.Dismissed
                || !(oParent.IsAdHoc || oChild.IsAdHoc) || !m_oWFHelper.User.ValidateSecurity("WorkflowAddAdHocTasks") || m_bReadOnly)
            {
                e.Cancel = true;
                e.Link.Selected = false;
            }
        }

        private void dgrmWorkflow_LinkDeleted(object sender, LinkEventArgs e)
        {
            if (!m_bLoading)
            {
                // For user deletions, the link is removed from the model and the child task's
                // status is rechecked, since one of its incoming links is gone.
                QuoteWFLink oLink = (QuoteWFLink)e.Link.Tag;

                if (oLink != null)
                {
                    m_oQuoteWFInfo.RemoveLink(oLink);
                    QuoteTaskList alCheckQuote = new QuoteTaskList();
                    alCheckQuote.Add(oLink.ChildTask);
                    WorkflowHelperShared.CheckTaskStatuses(m_oQuoteWFInfo, alCheckQuote);
                }

                DisplayQuote();
                SetDirty();
            }
        }

        private void dgrmWorkflow_NodeModifying(object sender, NodeValidationEventArgs e)
        {
            // Cancels a drag while the node's left edge sits on a date before today, so nodes
            // cannot be dragged into past columns. NodeModified repeats the check after the drop.
            if (GetDateAtPoint(e.Node.Bounds.Location).Subtract(DateTime.Today).Days < 0)
            {
                e.Cancel = true;
            }
        }
        
        #endregion

        #region DiagramView Events

        void dgrmvWorkflow_MouseDown(object sender, MouseEventArgs e)
        {
            /* for adding tasks to diagram */

            m_dtSelectedDate = GetDateAtPoint(new PointF(e.X + dgrmvWorkflow.ScrollX, e.Y + dgrmvWorkflow.ScrollY));
            // View coordinates plus scroll offsets give diagram coordinates. A press at y = 30
            // with ScrollY 120 selects row (30+120)/50 = 3.
            m_iSelectedRow = (int)((e.Y + dgrmvWorkflow.ScrollY) / GRID_SIZE);
        }

        #endregion

        #region ComboBox Events

        private void cmboFilters_SelectedIndexChanged(object sender, EventArgs e)
        {
            /* Change the contorls based on selected index */
            if (cmboFilters.SelectedItem.ToString() == "Task Status")
            {
                // Shows the panel matching the filter and recolours the nodes. Any other selection
                // leaves colours and panels unchanged.
                pnlTaskStatus.Visible = true;
                pnlGroups.Visible = false;
                ColorNodesByStatus();
            }
            else if (cmboFilters.SelectedItem.ToString() == "Groups")
            {
                pnlTaskStatus.Visible = false;
                pnlGroups.Visible = true;
                ColorNodesByGroup();
            }
        }
        #endregion

        #region Button and Tool Strip Menu Events

        private void btnCompleteTask_Click(object sender, EventArgs e)
        {
            // Depends on m_oSelectedNode being set by a click, selection or double-click, and
            // reads the task from its Tag.
            QuoteTask oTask = (QuoteTask)m_oSelectedNode.Tag;

            if (oTask.Status != QuoteTaskStatuses.Incomplete && oTask.Status != QuoteTaskStatuses.Overdue)
            {
                ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisTaskIsNotCurrentlyActiveOrIsAlreadyComplete, WorkflowProjectResource.Strings.Warning);
                return;
            }

            //Need to know if this task starts submit tasks - if so the user needs to know the quote will be saved			
            bool bDoesChildLinkStartEngineering = WorkflowHelperShared.DoesChildLinkStartEngineering(oTask);
			if ( bDoesChildLinkStartEngineering )
			{
                // When completing the task starts engineering, the user must confirm that the
                // quote will be saved. The prompt appears when the quote has engineer quotes or
                // when there is no quote. No stops before anything changes.
                if ((m_oQuote != null && SubmitEngineeringHelper.HaveEngineerQuotes(m_oQuote)) || m_oQuote == null)
                {
                    if (MessageBox.Show(string.Format(WorkflowProjectResource.Strings.CompletingTheCurrentStepWillStartTheCustomProcessWorkflowAndWillRequireTheQuoteToBeSaved, m_oWFHelper.AppObject.AppConfig.SystemNameRetailQuoteSingular),
					 string.Empty, MessageBoxButtons.YesNo ) == DialogResult.No)
				    return;
                }
			}

            // The helper performs the completion and reports success and an optional message.
            StartTaskResult result = m_oWFHelper.CompleteTask(m_oQuoteWFInfo, oTask, false);

            if (result.Success)
            {
                // This task type saves the workflow info straight away instead of raising the
                // dirty event.
                if (oTask.Type == TaskTypes.Discount_Eligibility_RFH_Retail_Size)
                {
                    /* We didn't do any kind of complete task stuff, so don't run the code that has to be run at the end of that case. (Or before.)
                     * Also, that code doesn't like being run with only an infoonly task list. */
                    m_oWFHelper.SaveQuoteWFInfo(m_oQuoteWFInfo);
                }
                else
                {
                    // An engineering-starting completion saves at once: through QuoteSave when a
                    // quote and a subscriber exist, otherwise through the helper.
                    if (bDoesChildLinkStartEngineering)
                    {
                        if (QuoteSave != null && m_oQuote != null)
                            QuoteSave(m_oQuote);
                        else
                            m_oWFHelper.SaveQuoteWFInfo(m_oQuoteWFInfo);
                    }

                    SetDirty();
                }

                DisplayQuote();
            }
            else
            {
                // On failure, the helper's message is shown when it has text. Otherwise a generic
                // cannot-complete warning appears.
                if (!String.IsNullOrWhiteSpace(result.Message))
                    ZALDETIABox.Show(result.Message, WorkflowProjectResource.Strings.Warning);
                else
                    ZALDETIABox.Show(WorkflowProjectResource.Strings.CannotCompleteTask, WorkflowProjectResource.Strings.Warning);
            }
        }

        private void btnDismissTask_Click(object sender, EventArgs e)
        {
            // Only Incomplete or Overdue tasks can be dismissed. The helper marks the task
            // Dismissed, and this task type is saved directly rather than marked dirty.
            QuoteTask oTask = (QuoteTask)m_oSelectedNode.Tag;

            if (oTask.Status != QuoteTaskStatuses.Incomplete && oTask.Status != QuoteTaskStatuses.Overdue)
            {
                ZALDETIABox.Show(WorkflowProjectResource.Strings.ThisTaskIsNotCurrentlyActiveOrIsAlreadyComplete, WorkflowProjectResource.Strings.Warning);
                return;
            }

            m_oWFHelper.FinishCompletingOrDismissingTask(m_oQuoteWFInfo, oTask, false, QuoteTaskStatuses.Dismissed);

            if (oTask.Type == TaskTypes.Discount_Eligibility_RFH_Retail_Size)
            {
                m_oWFHelper.SaveQuoteWFInfo(m_oQuoteWFInfo);
            }
            else
            {
                SetDirty();
            }

            DisplayQuote();
        }
        
        private void btnViewTaskInfo_Click(object sender, EventArgs e)
        {
            QuoteTask oTask = (QuoteTask)m_oSelectedNode.Tag;

            // The helper's dialog returns true when something changed. Only then is the quote
            // marked dirty and redrawn.
            if (m_oWFHelper.ViewTaskInfo(m_oQuoteWFInfo, oTask, m_bReadOnly))
            {
                SetDirty();
                DisplayQuote();
            }
        }

        private void btnViewNotifications_Click(object sender, EventArgs e)
        {
            QuoteTask oTask = (QuoteTask)m_oSelectedNode.Tag;

            // Passes only the notifications belonging to this task's Instance. A true result means
            // they were changed.
            if (m_oWFHelper.ViewNotifications(m_oQuoteWFInfo, m_oQuoteWFInfo.Notifications.GetNotificationsForTask(oTask.Instance), m_bReadOnly, false))
            {
                SetDirty();
                DisplayQuote();
            }
        }

        private void btnAddAdHocTask_Click(object sender, EventArgs e)
        {
            // The toolbar adds an ad hoc task at today's date in row 1. The context-menu version
            // uses the last mouse-down position instead.
            if (m_oWFHelper.AddAdHocTask(m_oQuoteWFInfo, DateTime.Today, 1))
            {
                SetDirty();
                DisplayQuote();
            }
        }

        private void btnViewQuoteHistory_Click(object sender, EventArgs e)
        {
        }

        private void btnViewTaskHistory_Click(object sender, EventArgs e)
        {
        }

        private void btnRemoveAdHoc_Click(object sender, EventArgs e)
        {
            // Removes the selected node from the diagram and clears the selection field. The
            // button is enabled only for nodes NodeDeleting would accept.
            if (m_oSelectedNode != null)
            {
                dgrmWorkflow.Nodes.Remove(m_oSelectedNode);
                m_oSelectedNode = null;
            }
        }

        private void btnLegend_Click(object sender, EventArgs e)
        {
            // Toggles the legend panel and swaps the button caption between Hide Legend and Show
            // Legend.
            if (splitPnlDiagrams.Panel2Collapsed)
            {
                btnLegend.Text = WorkflowProjectResource.Strings.HideLegend;
                splitPnlDiagrams.Panel2Collapsed = false;
            }
            else
            {
                btnLegend.Text = WorkflowProjectResource.Strings.ShowLegend;
                splitPnlDiagrams.Panel2Collapsed = true;
            }
        }

        private void chbxShowDeadlines_CheckedChanged(object sender, EventArgs e)
        {
            // TaskNode takes the deadline flag only in its constructor, so a full redraw is needed
            // for the change to show.
            m_bShowDeadlines = chbxShowDeadlines.Checked;
            DisplayQuote();
        }

        private void addAdHocTaskToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Uses the date and row recorded by dgrmvWorkflow_MouseDown when the diagram was
            // right-clicked.
            if (m_oWFHelper.AddAdHocTask(m_oQuoteWFInfo, m_dtSelectedDate, m_iSelectedRow))
            {
                SetDirty();
                DisplayQuote();
            }
        }
        #endregion

        #endregion

        #endregion

        #region Dispose

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer component container, which owns the two context menus.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteDiagramControl));
            this.menuDiagramRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.addAdHocTaskToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.dgrmWorkflow = new MindFusion.Diagramming.Diagram();
            this.pnlGroups = new System.Windows.Forms.Panel();
            this.lblStartDateWarning = new System.Windows.Forms.Label();
            this.lblDismissed = new System.Windows.Forms.Label();
            this.lblInactive = new System.Windows.Forms.Label();
            this.lblIncomplete = new System.Windows.Forms.Label();
            this.lblComplete = new System.Windows.Forms.Label();
            this.btnLegend = new System.Windows.Forms.Button();
            this.pnlTop = new System.Windows.Forms.Panel();
            this.pnlTaskStatus = new System.Windows.Forms.Panel();
            this.lblOverdue = new System.Windows.Forms.Label();
            this.lblUnreachable = new System.Windows.Forms.Label();
            this.pnlFilters = new System.Windows.Forms.Panel();
            this.chbxShowDeadlines = new System.Windows.Forms.CheckBox();
            this.cmboFilters = new System.Windows.Forms.ComboBox();
            this.lblFilters = new System.Windows.Forms.Label();
            this.menuNodeRightClick = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.viewTaskInfoToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.completeTaskToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.dismissTaskToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewNotificationsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewTaskHistoryToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.splitPnlDiagram = new System.Windows.Forms.SplitContainer();
            this.splitPnlDiagrams = new System.Windows.Forms.SplitContainer();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.btnViewQuoteHistory = new System.Windows.Forms.ToolStripButton();
            this.btnAddAdHocTask = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveAdHoc = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.btnViewTaskInfo = new System.Windows.Forms.ToolStripButton();
            this.btnCompleteTask = new System.Windows.Forms.ToolStripButton();
            this.btnDismissTask = new System.Windows.Forms.ToolStripButton();
            this.btnViewNotes = new System.Windows.Forms.ToolStripButton();
            this.btnViewTaskHistory = new System.Windows.Forms.ToolStripButton();
            this.dgrmvWorkflow = new MindFusion.Diagramming.WinForms.DiagramView();
            this.workflowLegendControl1 = new WorkflowLegendControl();
            this.menuDiagramRightClick.SuspendLayout();
            this.pnlTop.SuspendLayout();
            this.pnlTaskStatus.SuspendLayout();
            this.pnlFilters.SuspendLayout();
            this.menuNodeRightClick.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlDiagram)).BeginInit();
            this.splitPnlDiagram.Panel1.SuspendLayout();
            this.splitPnlDiagram.Panel2.SuspendLayout();
            this.splitPnlDiagram.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlDiagrams)).BeginInit();
            this.splitPnlDiagrams.Panel1.SuspendLayout();
            this.splitPnlDiagrams.Panel2.SuspendLayout();
            this.splitPnlDiagrams.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // menuDiagramRightClick
            // 
            this.menuDiagramRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addAdHocTaskToolStripMenuItem});
            this.menuDiagramRightClick.Name = "contextMenuStrip1";
            resources.ApplyResources(this.menuDiagramRightClick, "menuDiagramRightClick");
            // 
            // addAdHocTaskToolStripMenuItem
            // 
            this.addAdHocTaskToolStripMenuItem.Name = "addAdHocTaskToolStripMenuItem";
            resources.ApplyResources(this.addAdHocTaskToolStripMenuItem, "addAdHocTaskToolStripMenuItem");
            this.addAdHocTaskToolStripMenuItem.Click += new System.EventHandler(this.addAdHocTaskToolStripMenuItem_Click);
            // 
            // dgrmWorkflow
            // 
            this.dgrmWorkflow.AdjustmentHandlesSize = 5F;
            this.dgrmWorkflow.AllowLinksRepeat = false;
            this.dgrmWorkflow.AllowSelfLoops = false;
            this.dgrmWorkflow.DisabledHandlesColor = System.Drawing.Color.White;
            this.dgrmWorkflow.DynamicLinks = true;
            this.dgrmWorkflow.EnableLanes = true;
            this.dgrmWorkflow.GridColor = System.Drawing.Color.Black;
            this.dgrmWorkflow.GridOffsetX = 0F;
            this.dgrmWorkflow.GridOffsetY = 50F;
            this.dgrmWorkflow.GridSizeX = 50F;
            this.dgrmWorkflow.GridSizeY = 50F;
            this.dgrmWorkflow.LinkCrossings = MindFusion.Diagramming.LinkCrossings.Arcs;
            this.dgrmWorkflow.LinkEndsMovable = false;
            this.dgrmWorkflow.LinkHandlesStyle = MindFusion.Diagramming.HandlesStyle.SquareHandles;
            this.dgrmWorkflow.LinkHeadShapeSize = 10F;
            this.dgrmWorkflow.LinkPen = new MindFusion.Drawing.Pen("0/#FF000000/2/0/0//0/0/10/");
            this.dgrmWorkflow.LinkSegments = ((short)(2));
            this.dgrmWorkflow.LinkStyle = MindFusion.Diagramming.LinkStyle.Bezier;
            this.dgrmWorkflow.MeasureUnit = System.Drawing.GraphicsUnit.Pixel;
            this.dgrmWorkflow.RestrictItemsToBounds = MindFusion.Diagramming.RestrictToBounds.InsideDiagram;
            this.dgrmWorkflow.RoundedLinks = true;
            this.dgrmWorkflow.RouteLinks = true;
            this.dgrmWorkflow.RoutingOptions.CrossingCost = ((byte)(2));
            this.dgrmWorkflow.RoutingOptions.GridSize = 5F;
            this.dgrmWorkflow.RoutingOptions.LengthCost = ((byte)(5));
            this.dgrmWorkflow.RoutingOptions.NodeVicinitySize = 2F;
            this.dgrmWorkflow.RoutingOptions.TurnCost = ((byte)(2));
            this.dgrmWorkflow.ShadowsStyle = MindFusion.Diagramming.ShadowsStyle.None;
            this.dgrmWorkflow.ShapeBrush = new MindFusion.Drawing.SolidBrush("#FF696969");
            this.dgrmWorkflow.ShowAnchors = MindFusion.Diagramming.ShowAnchors.Always;
            this.dgrmWorkflow.ShowDisabledHandles = false;
            this.dgrmWorkflow.ShowGrid = true;
            this.dgrmWorkflow.LinkCreating += new MindFusion.Diagramming.LinkValidationEventHandler(this.dgrmWorkflow_LinkCreating);
            this.dgrmWorkflow.LinkCreated += new MindFusion.Diagramming.LinkEventHandler(this.dgrmWorkflow_LinkCreated);
            this.dgrmWorkflow.NodeModifying += new MindFusion.Diagramming.NodeValidationEventHandler(this.dgrmWorkflow_NodeModifying);
            this.dgrmWorkflow.NodeStartModifying += new MindFusion.Diagramming.NodeValidationEventHandler(this.dgrmWorkflow_NodeStartModifying);
            this.dgrmWorkflow.NodeModified += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeModified);
            this.dgrmWorkflow.NodeClicked += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeClicked);
            this.dgrmWorkflow.LinkDoubleClicked += new MindFusion.Diagramming.LinkEventHandler(this.dgrmWorkflow_LinkDoubleClicked);
            this.dgrmWorkflow.NodeDoubleClicked += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeDoubleClicked);
            this.dgrmWorkflow.NodeSelected += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeSelected);
            this.dgrmWorkflow.NodeDeselected += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeDeselected);
            this.dgrmWorkflow.LinkDeleting += new MindFusion.Diagramming.LinkValidationEventHandler(this.dgrmWorkflow_LinkDeleting);
            this.dgrmWorkflow.NodeDeleting += new MindFusion.Diagramming.NodeValidationEventHandler(this.dgrmWorkflow_NodeDeleting);
            this.dgrmWorkflow.LinkDeleted += new MindFusion.Diagramming.LinkEventHandler(this.dgrmWorkflow_LinkDeleted);
            this.dgrmWorkflow.NodeDeleted += new MindFusion.Diagramming.NodeEventHandler(this.dgrmWorkflow_NodeDeleted);
            // 
            // pnlGroups
            // 
            resources.ApplyResources(this.pnlGroups, "pnlGroups");
            this.pnlGroups.Name = "pnlGroups";
            // 
            // lblStartDateWarning
            // 
            resources.ApplyResources(this.lblStartDateWarning, "lblStartDateWarning");
            this.lblStartDateWarning.ForeColor = System.Drawing.Color.Red;
            this.lblStartDateWarning.Name = "lblStartDateWarning";
            // 
            // lblDismissed
            // 
            resources.ApplyResources(this.lblDismissed, "lblDismissed");
            this.lblDismissed.Name = "lblDismissed";
            // 
            // lblInactive
            // 
            resources.ApplyResources(this.lblInactive, "lblInactive");
            this.lblInactive.Name = "lblInactive";
            // 
            // lblIncomplete
            // 
            resources.ApplyResources(this.lblIncomplete, "lblIncomplete");
            this.lblIncomplete.Name = "lblIncomplete";
            // 
            // lblComplete
            // 
            resources.ApplyResources(this.lblComplete, "lblComplete");
            this.lblComplete.Name = "lblComplete";
            // 
            // btnLegend
            // 
            resources.ApplyResources(this.btnLegend, "btnLegend");
            this.btnLegend.Name = "btnLegend";
            this.btnLegend.UseVisualStyleBackColor = true;
            this.btnLegend.Click += new System.EventHandler(this.btnLegend_Click);
            // 
            // pnlTop
            // 
            this.pnlTop.Controls.Add(this.pnlGroups);
            this.pnlTop.Controls.Add(this.pnlTaskStatus);
            this.pnlTop.Controls.Add(this.pnlFilters);
            resources.ApplyResources(this.pnlTop, "pnlTop");
            this.pnlTop.Name = "pnlTop";
            // 
            // pnlTaskStatus
            // 
            this.pnlTaskStatus.Controls.Add(this.lblOverdue);
            this.pnlTaskStatus.Controls.Add(this.lblUnreachable);
            this.pnlTaskStatus.Controls.Add(this.lblDismissed);
            this.pnlTaskStatus.Controls.Add(this.lblInactive);
            this.pnlTaskStatus.Controls.Add(this.lblComplete);
            this.pnlTaskStatus.Controls.Add(this.lblIncomplete);
            resources.ApplyResources(this.pnlTaskStatus, "pnlTaskStatus");
            this.pnlTaskStatus.Name = "pnlTaskStatus";
            // 
            // lblOverdue
            // 
            resources.ApplyResources(this.lblOverdue, "lblOverdue");
            this.lblOverdue.Name = "lblOverdue";
            // 
            // lblUnreachable
            // 
            resources.ApplyResources(this.lblUnreachable, "lblUnreachable");
            this.lblUnreachable.Name = "lblUnreachable";
            // 
            // pnlFilters
            // 
            this.pnlFilters.Controls.Add(this.chbxShowDeadlines);
            this.pnlFilters.Controls.Add(this.btnLegend);
            this.pnlFilters.Controls.Add(this.cmboFilters);
            this.pnlFilters.Controls.Add(this.lblFilters);
            resources.ApplyResources(this.pnlFilters, "pnlFilters");
            this.pnlFilters.Name = "pnlFilters";
            // 
            // chbxShowDeadlines
            // 
            resources.ApplyResources(this.chbxShowDeadlines, "chbxShowDeadlines");
            this.chbxShowDeadlines.Name = "chbxShowDeadlines";
            this.chbxShowDeadlines.UseVisualStyleBackColor = true;
            this.chbxShowDeadlines.CheckedChanged += new System.EventHandler(this.chbxShowDeadlines_CheckedChanged);
            // 
            // cmboFilters
            // 
            this.cmboFilters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboFilters.FormattingEnabled = true;
            resources.ApplyResources(this.cmboFilters, "cmboFilters");
            this.cmboFilters.Name = "cmboFilters";
            this.cmboFilters.SelectedIndexChanged += new System.EventHandler(this.cmboFilters_SelectedIndexChanged);
            // 
            // lblFilters
            // 
            resources.ApplyResources(this.lblFilters, "lblFilters");
            this.lblFilters.Name = "lblFilters";
            // 
            // menuNodeRightClick
            // 
            this.menuNodeRightClick.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.viewTaskInfoToolStripMenuItem,
            this.completeTaskToolStripMenuItem,
            this.dismissTaskToolStripMenuItem,
            this.viewNotificationsToolStripMenuItem,
            this.viewTaskHistoryToolStripMenuItem});
            this.menuNodeRightClick.Name = "menuNodeRightClick";
            resources.ApplyResources(this.menuNodeRightClick, "menuNodeRightClick");
            // 
            // viewTaskInfoToolStripMenuItem
            // 
            this.viewTaskInfoToolStripMenuItem.Name = "viewTaskInfoToolStripMenuItem";
            resources.ApplyResources(this.viewTaskInfoToolStripMenuItem, "viewTaskInfoToolStripMenuItem");
            this.viewTaskInfoToolStripMenuItem.Click += new System.EventHandler(this.btnViewTaskInfo_Click);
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
            this.dismissTaskToolStripMenuItem.Click += new System.EventHandler(this.btnDismissTask_Click);
            // 
            // viewNotificationsToolStripMenuItem
            // 
            this.viewNotificationsToolStripMenuItem.Name = "viewNotificationsToolStripMenuItem";
            resources.ApplyResources(this.viewNotificationsToolStripMenuItem, "viewNotificationsToolStripMenuItem");
            this.viewNotificationsToolStripMenuItem.Click += new System.EventHandler(this.btnViewNotifications_Click);
            // 
            // viewTaskHistoryToolStripMenuItem
            // 
            this.viewTaskHistoryToolStripMenuItem.Name = "viewTaskHistoryToolStripMenuItem";
            resources.ApplyResources(this.viewTaskHistoryToolStripMenuItem, "viewTaskHistoryToolStripMenuItem");
            this.viewTaskHistoryToolStripMenuItem.Click += new System.EventHandler(this.btnViewTaskHistory_Click);
            // 
            // splitPnlDiagram
            // 
            resources.ApplyResources(this.splitPnlDiagram, "splitPnlDiagram");
            this.splitPnlDiagram.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitPnlDiagram.Name = "splitPnlDiagram";
            // 
            // splitPnlDiagram.Panel1
            // 
            this.splitPnlDiagram.Panel1.Controls.Add(this.pnlTop);
            // 
            // splitPnlDiagram.Panel2
            // 
            this.splitPnlDiagram.Panel2.Controls.Add(this.splitPnlDiagrams);
            this.splitPnlDiagram.Panel2.Controls.Add(this.toolStrip1);
            // 
            // splitPnlDiagrams
            // 
            resources.ApplyResources(this.splitPnlDiagrams, "splitPnlDiagrams");
            this.splitPnlDiagrams.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPnlDiagrams.Name = "splitPnlDiagrams";
            // 
            // splitPnlDiagrams.Panel1
            // 
            this.splitPnlDiagrams.Panel1.Controls.Add(this.pnlMain);
            // 
            // splitPnlDiagrams.Panel2
            // 
            this.splitPnlDiagrams.Panel2.Controls.Add(this.workflowLegendControl1);
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.lblStartDateWarning);
            this.pnlMain.Controls.Add(this.dgrmvWorkflow);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnViewQuoteHistory,
            this.btnAddAdHocTask,
            this.btnRemoveAdHoc,
            this.toolStripSeparator1,
            this.btnViewTaskInfo,
            this.btnCompleteTask,
            this.btnDismissTask,
            this.btnViewNotes,
            this.btnViewTaskHistory});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // btnViewQuoteHistory
            // 
            resources.ApplyResources(this.btnViewQuoteHistory, "btnViewQuoteHistory");
            this.btnViewQuoteHistory.Name = "btnViewQuoteHistory";
            this.btnViewQuoteHistory.Click += new System.EventHandler(this.btnViewQuoteHistory_Click);
            // 
            // btnAddAdHocTask
            // 
            resources.ApplyResources(this.btnAddAdHocTask, "btnAddAdHocTask");
            this.btnAddAdHocTask.Name = "btnAddAdHocTask";
            this.btnAddAdHocTask.Click += new System.EventHandler(this.btnAddAdHocTask_Click);
            // 
            // btnRemoveAdHoc
            // 
            resources.ApplyResources(this.btnRemoveAdHoc, "btnRemoveAdHoc");
            this.btnRemoveAdHoc.Name = "btnRemoveAdHoc";
            this.btnRemoveAdHoc.Click += new System.EventHandler(this.btnRemoveAdHoc_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // btnViewTaskInfo
            // 
            resources.ApplyResources(this.btnViewTaskInfo, "btnViewTaskInfo");
            this.btnViewTaskInfo.Name = "btnViewTaskInfo";
            this.btnViewTaskInfo.Click += new System.EventHandler(this.btnViewTaskInfo_Click);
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
            // btnViewNotes
            // 
            resources.ApplyResources(this.btnViewNotes, "btnViewNotes");
            this.btnViewNotes.Name = "btnViewNotes";
            this.btnViewNotes.Click += new System.EventHandler(this.btnViewNotifications_Click);
            // 
            // btnViewTaskHistory
            // 
            resources.ApplyResources(this.btnViewTaskHistory, "btnViewTaskHistory");
            this.btnViewTaskHistory.Name = "btnViewTaskHistory";
            this.btnViewTaskHistory.Click += new System.EventHandler(this.btnViewTaskHistory_Click);
            // 
            // dgrmvWorkflow
            // 
            this.dgrmvWorkflow.AllowLinkCursor = System.Windows.Forms.Cursors.PanEast;
            this.dgrmvWorkflow.Behavior = MindFusion.Diagramming.Behavior.LinkShapes;
            this.dgrmvWorkflow.ContextMenuStrip = this.menuDiagramRightClick;
            this.dgrmvWorkflow.ControlHandlesStyle = MindFusion.Diagramming.HandlesStyle.HatchHandles2;
            this.dgrmvWorkflow.ControlMouseAction = MindFusion.Diagramming.ControlMouseAction.ForwardMouseEvents;
            this.dgrmvWorkflow.DelKeyAction = MindFusion.Diagramming.DelKeyAction.DeleteSelectedItems;
            this.dgrmvWorkflow.Diagram = this.dgrmWorkflow;
            resources.ApplyResources(this.dgrmvWorkflow, "dgrmvWorkflow");
            this.dgrmvWorkflow.DrawLinkCursor = System.Windows.Forms.Cursors.PanEast;
            this.dgrmvWorkflow.MiddleButtonActions = MindFusion.Diagramming.MouseButtonActions.None;
            this.dgrmvWorkflow.ModificationStart = MindFusion.Diagramming.ModificationStart.AutoHandles;
            this.dgrmvWorkflow.Name = "dgrmvWorkflow";
            this.dgrmvWorkflow.RightButtonActions = MindFusion.Diagramming.MouseButtonActions.Pan;
            this.dgrmvWorkflow.SizeChanged += new System.EventHandler(this.dgrmvWorkflow_SizeChanged);
            this.dgrmvWorkflow.MouseDown += new System.Windows.Forms.MouseEventHandler(this.dgrmvWorkflow_MouseDown);
            // 
            // workflowLegendControl1
            // 
            resources.ApplyResources(this.workflowLegendControl1, "workflowLegendControl1");
            this.workflowLegendControl1.Name = "workflowLegendControl1";
            // 
            // QuoteDiagramControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitPnlDiagram);
            this.Name = "QuoteDiagramControl";
            this.menuDiagramRightClick.ResumeLayout(false);
            this.pnlTop.ResumeLayout(false);
            this.pnlTop.PerformLayout();
            this.pnlTaskStatus.ResumeLayout(false);
            this.pnlTaskStatus.PerformLayout();
            this.pnlFilters.ResumeLayout(false);
            this.pnlFilters.PerformLayout();
            this.menuNodeRightClick.ResumeLayout(false);
            this.splitPnlDiagram.Panel1.ResumeLayout(false);
            this.splitPnlDiagram.Panel2.ResumeLayout(false);
            this.splitPnlDiagram.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlDiagram)).EndInit();
            this.splitPnlDiagram.ResumeLayout(false);
            this.splitPnlDiagrams.Panel1.ResumeLayout(false);
            this.splitPnlDiagrams.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlDiagrams)).EndInit();
            this.splitPnlDiagrams.ResumeLayout(false);
            this.pnlMain.ResumeLayout(false);
            this.pnlMain.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        #region Control and Variable Declarations

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel pnlTop;
        /// <summary>
        /// The diagram holding nodes, links and the lane grid. Its designer settings (50-pixel
        /// grid, items kept inside the diagram bounds, no self loops or repeated links) underpin
        /// the layout math above.
        /// </summary>
        private Diagram dgrmWorkflow;
        private System.Windows.Forms.Label lblComplete;
        private System.Windows.Forms.Label lblDismissed;
        private System.Windows.Forms.Label lblIncomplete;
        private System.Windows.Forms.Label lblInactive;
        private System.Windows.Forms.ContextMenuStrip menuDiagramRightClick;
        private System.Windows.Forms.ToolStripMenuItem addAdHocTaskToolStripMenuItem;
        private System.Windows.Forms.ComboBox cmboFilters;
        private System.Windows.Forms.Label lblFilters;
        private System.Windows.Forms.Panel pnlGroups;
        /// <summary>
        /// View that shows dgrmWorkflow. The right button pans, and the Delete key deletes selected
        /// items, which passes through NodeDeleting and LinkDeleting.
        /// </summary>
        private DiagramView dgrmvWorkflow;
        private System.Windows.Forms.ContextMenuStrip menuNodeRightClick;
        private System.Windows.Forms.ToolStripMenuItem viewTaskInfoToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem completeTaskToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem viewNotificationsToolStripMenuItem;
        private System.Windows.Forms.Panel pnlTaskStatus;
        private System.Windows.Forms.Panel pnlFilters;
        private System.Windows.Forms.SplitContainer splitPnlDiagram;
        private System.Windows.Forms.Panel pnlMain;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton btnAddAdHocTask;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton btnViewTaskInfo;
        private System.Windows.Forms.ToolStripButton btnCompleteTask;
        private System.Windows.Forms.ToolStripButton btnViewNotes;
        private System.Windows.Forms.ToolStripButton btnViewQuoteHistory;
        private System.Windows.Forms.ToolStripButton btnViewTaskHistory;
        private System.Windows.Forms.ToolStripMenuItem viewTaskHistoryToolStripMenuItem;
        private System.Windows.Forms.Label lblUnreachable;
        private System.Windows.Forms.Label lblOverdue;
        private System.Windows.Forms.ToolStripButton btnRemoveAdHoc;
        private System.Windows.Forms.Button btnLegend;
        private System.Windows.Forms.SplitContainer splitPnlDiagrams;
        private System.Windows.Forms.CheckBox chbxShowDeadlines;
        private WorkflowLegendControl workflowLegendControl1;
		/// <summary>
		/// Red warning shown by Initialize when the workflow has no start date.
		/// </summary>
		private System.Windows.Forms.Label lblStartDateWarning;
		private System.Windows.Forms.ToolStripButton btnDismissTask;
		private System.Windows.Forms.ToolStripMenuItem dismissTaskToolStripMenuItem;
		
		#endregion
    }
}
