/*
 * Draws a static legend for the workflow chart: a lane grid of 50-unit columns holding sample task
 * nodes and links, each with a tooltip explaining what that look means. Initialize stores the
 * quote flag, sets the diagram width and builds the legend. DisplayLegend rebuilds the whole
 * diagram from scratch, and diagramView_SizeChanged calls it again on every resize.
 * LaneGrid_CellBoundsChanged restyles each cell as the grid lays it out, and in quote mode marks
 * columns 18 and 19. These methods share the quote flag and one column style, and that style must
 * exist before any redraw runs.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using MindFusion.Diagramming;
using MindFusion.Diagramming.Lanes;
using MindFusion.Diagramming.WinForms;
using MindFusion.Drawing;

namespace ZALDETIA.WorkflowProject
{
	public class WorkflowLegendControl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Width of one lane column and the unit for placing sample nodes: column k starts at x =
		/// 50 * k, and the lower sample row starts at y = 50.
		/// </summary>
		private const float GRID_SIZE = 50F;

		/// <summary>
		/// Shared by every column header and reapplied to each cell by LaneGrid_CellBoundsChanged;
		/// it stays null until the constructor has run, and diagramView_SizeChanged tests for that.
		/// </summary>
		private MindFusion.Diagramming.Lanes.Style m_oDefaultColumnStyle;
		private MindFusion.Drawing.Pen m_oLanePen;
		/// <summary>
		/// Quote mode gives a wider diagram, two extra samples that push later groups three columns
		/// right, and highlighted columns 18 and 19.
		/// </summary>
		private bool m_bFromQuote = false;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private MindFusion.Diagramming.WinForms.DiagramView diagramView;
		private MindFusion.Diagramming.Diagram diagram;
		private System.Windows.Forms.GroupBox gbxLegend;

		public WorkflowLegendControl()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			diagramView.Enabled = true;
			// A zero delay shows the legend tooltips at once.
			diagramView.ToolTipControl.InitialDelay = 0;
			// Lets the zero-height column headers and zero-width row header set in DisplayLegend
			// take up no space.
			diagram.LaneGrid.MinHeaderSize = 0f;
			diagram.LaneGrid.CellBoundsChanged +=
				new MindFusion.Diagramming.Lanes.CellBoundsEventHandler(
					this.LaneGrid_CellBoundsChanged);

			m_oLanePen = new MindFusion.Drawing.Pen(Color.LightGray, 1);
			m_oLanePen.DashStyle = DashStyle.Dash;
			// Draws 5 units of dash, then a 5-unit gap.
			m_oLanePen.DashPattern = new float[] { 5, 5 };

			// Built last, so a SizeChanged raised while InitializeComponent applies resources
			// finds this null and returns without drawing.
			m_oDefaultColumnStyle = new MindFusion.Diagramming.Lanes.Style();
			m_oDefaultColumnStyle.LeftBorderPen = this.m_oLanePen;
			m_oDefaultColumnStyle.RightBorderPen = this.m_oLanePen;
			m_oDefaultColumnStyle.BackgroundBrush = new MindFusion.Drawing.SolidBrush(Color.White);
		}

		/// <summary>
		/// Sets the mode before drawing: 1000 wide fits 20 columns (indexes 0 to 19, which include
		/// the quote columns 18 and 19), and 750 wide fits 15.
		/// </summary>
		public void Initialize(bool fromQuote)
		{
			m_bFromQuote = fromQuote;

			if(m_bFromQuote)
			{
				diagram.Bounds = new RectangleF(0,0,1000,100);
			}
			else
			{
				diagram.Bounds = new RectangleF(0,0,750,100);
			}

			this.DisplayLegend();
		}

		/// <summary>
		/// Displays a graphic legend of the chart.
		/// </summary>
		public void DisplayLegend()
		{
			this.diagramView.SuspendLayout();

			// Clearing items and resetting both counts lets repeated calls from resizing rebuild
			// the legend without stacking extra columns or nodes.
			diagram.ClearAll();
			diagram.LaneGrid.ColumnCount = 0;
			diagram.LaneGrid.RowCount = 0;

			float fValue = 0;
			// Adds columns until they cover the view width plus one extra column; for a 700-wide
			// view it adds columns at 0, 50, ..., 700, which is 15 columns.
			while (fValue < this.diagramView.Bounds.Width + GRID_SIZE)
			{
				Header oMindFusionLanesHeader = new Header();
				oMindFusionLanesHeader.ResizeType = ResizeType.None;
				oMindFusionLanesHeader.Style = this.m_oDefaultColumnStyle;
				
				diagram.LaneGrid.ColumnHeaders.Add(oMindFusionLanesHeader);
				// After Add, ColumnCount - 1 is the index of the header just added; a height of 0
				// hides the header strip.
				diagram.LaneGrid.ColumnHeaders[diagram.LaneGrid.ColumnCount - 1].Height = 0;
				diagram.LaneGrid.ColumnHeaders[diagram.LaneGrid.ColumnCount - 1].Width = GRID_SIZE;
				fValue += GRID_SIZE;
			}

			// One row 100 high, with a zero-width row header so the first column starts at x = 0.
			diagram.LaneGrid.RowCount = 1;
			diagram.LaneGrid.RowHeaders[0].Width = 0;
			diagram.LaneGrid.RowHeaders[0].Height = 100;

			// Column index of the current sample group; each group starts at x = GRID_SIZE *
			// iIndex, with one sample at y = 0 and one at y = GRID_SIZE.
			int iIndex = 0;
			TaskNode oRequiredTask = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * iIndex, 0), false);
			oRequiredTask.Text = WorkflowProjectResource.Strings.RequiredTask;
			oRequiredTask.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
			oRequiredTask.ToolTip = WorkflowProjectResource.Strings.TheBlackBorderAroundThisTaskIndicatesARequiredTask;
			diagram.Items.Add(oRequiredTask);
			TaskNode oNotRequiredTask = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * iIndex, GRID_SIZE), false);
			oNotRequiredTask.Text = WorkflowProjectResource.Strings.NotRequiredTask;
			oNotRequiredTask.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
			oNotRequiredTask.Required = false;
			// In this method, RefreshShape follows each change to Required, Notification, IsAdHoc
			// or Buffer.
			oNotRequiredTask.RefreshShape();
			oNotRequiredTask.ToolTip = WorkflowProjectResource.Strings.TheGrayBorderAroundThisTaskIndicateANonRequiredTask;
			diagram.Items.Add(oNotRequiredTask);
			// The next group starts three columns on, at column 3.
			iIndex += 3;

			// Without quote mode the deadline group takes column 3. With it, these two samples
			// take column 3 and later groups move right: deadline to 6, the always link to 6→9,
			// the complete and dismissed links to 12→15.
			if(m_bFromQuote)
			{
				TaskNode oHasNotificationTask = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * iIndex, GRID_SIZE), false);
				oHasNotificationTask.Text = WorkflowProjectResource.Strings.TaskHasNotifications;
				oHasNotificationTask.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
				oHasNotificationTask.Notification = true;
				oHasNotificationTask.RefreshShape();
				oHasNotificationTask.ToolTip = WorkflowProjectResource.Strings.ATaskWithThisIconIndicatesThatChangesHaveBeenMadeToTheTaskWhichAffectOtherTasksInThWorkflow;
				diagram.Items.Add(oHasNotificationTask);
				TaskNode oAdHocTask = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * iIndex, 0), false);
				oAdHocTask.Text = WorkflowProjectResource.Strings.AdHocTask;
				oAdHocTask.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
				oAdHocTask.IsAdHoc = true;
				oAdHocTask.RefreshShape();
				oAdHocTask.ToolTip = WorkflowProjectResource.Strings.ADashedBorderAroundThisTasksIndicatesAnAdHocTask;
				diagram.Items.Add(oAdHocTask);
				iIndex += 3;
			}

			// Sits above the always-link parent, which uses the same column at y = GRID_SIZE.
			TaskNode oDeadlineBarTask = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * iIndex, 0), true);
			oDeadlineBarTask.Buffer = 3;
			oDeadlineBarTask.Text = WorkflowProjectResource.Strings.DeadlineBar;
			oDeadlineBarTask.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
			oDeadlineBarTask.RefreshShape();
			oDeadlineBarTask.ToolTip = WorkflowProjectResource.Strings.TheBarToTheRightIndicatesHowLongThisTaskHasToBeCompleted;
			diagram.Items.Add(oDeadlineBarTask);

			TaskNode oAlwaysParent = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * iIndex, GRID_SIZE), false);
			oAlwaysParent.Text = WorkflowProjectResource.Strings.AlwaysLink;
			oAlwaysParent.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
			oAlwaysParent.ToolTip = WorkflowProjectResource.Strings.TheChildTaskWillAlwaysFollowTheParentTaskOnceItIsCompletedOrDismissed;
			diagram.Items.Add(oAlwaysParent);
			TaskNode oAlwaysChild = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * (iIndex + 3), GRID_SIZE), false);
			oAlwaysChild.Text = WorkflowProjectResource.Strings.AlwaysLink;
			oAlwaysChild.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
			oAlwaysChild.ToolTip = WorkflowProjectResource.Strings.TheChildTaskWillAlwaysFollowTheParentTaskOnceItIsCompletedOrDismissed;
			diagram.Items.Add(oAlwaysChild);
			DiagramLink oAlwaysLink = (DiagramLink) diagram.Factory.CreateDiagramLink(oAlwaysParent, oAlwaysChild);
			// Link colour tells the kinds apart: black for always, green for on complete, gold for
			// on dismissed.
			oAlwaysLink.Pen = new MindFusion.Drawing.Pen(Color.Black, 2);
			oAlwaysLink.ToolTip = oAlwaysParent.ToolTip = 
				WorkflowProjectResource.Strings.TheChildTaskWillAlwaysFollowTheParentTaskOnceItIsCompletedOrDismissed;
			// A link group spans its parent column and a child column three further on, so the
			// next group starts six columns later.
			iIndex += 6;
			
			TaskNode oCompleteParent = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * iIndex, 0), false);
			oCompleteParent.Text = WorkflowProjectResource.Strings.OnCompleteLink;
			oCompleteParent.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
			oCompleteParent.ToolTip = WorkflowProjectResource.Strings.TheChildTaskWillOnlyFollowTheParentTaskWhenItIsCompleted;
			diagram.Items.Add(oCompleteParent);
			TaskNode oCompleteChild = new TaskNode(GRID_SIZE, 100.0f, new PointF((GRID_SIZE) * (iIndex + 3), 0), false);
			oCompleteChild.Text = WorkflowProjectResource.Strings.OnCompleteLink;
			oCompleteChild.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
			oCompleteChild.ToolTip = WorkflowProjectResource.Strings.TheChildTaskWillOnlyFollowTheParentTaskWhenItIsCompleted;
			diagram.Items.Add(oCompleteChild);
			DiagramLink oCompleteLink = (DiagramLink) diagram.Factory.CreateDiagramLink(oCompleteParent, oCompleteChild);
			oCompleteLink.Pen = new MindFusion.Drawing.Pen(Color.Green, 2);
			oCompleteLink.ToolTip = 
				WorkflowProjectResource.Strings.TheChildTaskWillOnlyFollowTheParentTaskWhenItIsCompleted;

			TaskNode oDismissedParent = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * iIndex, GRID_SIZE), false);
			oDismissedParent.Text = WorkflowProjectResource.Strings.OnDismissedLink;
			oDismissedParent.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
			oDismissedParent.ToolTip = WorkflowProjectResource.Strings.TheChildTaskWillOnlyFollowTheParentTaskWhenItIsDismissed;
			diagram.Items.Add(oDismissedParent);
			TaskNode oDismissedChild = new TaskNode(GRID_SIZE, 100.0f, new PointF(GRID_SIZE * (iIndex + 3), GRID_SIZE), false);
			oDismissedChild.Text = WorkflowProjectResource.Strings.OnDismissedLink;
			oDismissedChild.Brush = new MindFusion.Drawing.SolidBrush(Color.LightGray);
			oDismissedChild.ToolTip = WorkflowProjectResource.Strings.TheChildTaskWillOnlyFollowTheParentTaskWhenItIsDismissed;
			diagram.Items.Add(oDismissedChild);
			DiagramLink oDismissedLink = (DiagramLink) diagram.Factory.CreateDiagramLink(oDismissedParent, oDismissedChild);
			oDismissedLink.Pen = new MindFusion.Drawing.Pen(Color.Gold, 2);
			oDismissedLink.ToolTip = 
				WorkflowProjectResource.Strings.TheChildTaskWillOnlyFollowTheParentTaskWhenItIsDismissed;

			// Keeps the view 6 pixels narrower than its group box.
			this.diagramView.Width = this.gbxLegend.Width - 6;

			this.diagramView.ResumeLayout();
		}

		/// <summary>
		/// Restyles a cell whenever the grid lays it out, and resets it to the default first so an
		/// earlier highlight does not carry over. Column 18 exists only when the view is wider than
		/// 850 (900 &lt; width + 50), and column 19 only when it is wider than 900.
		/// </summary>
		private void LaneGrid_CellBoundsChanged(
			object sender, MindFusion.Diagramming.Lanes.CellBoundsEventArgs e)
		{
			e.Cell.Style = this.m_oDefaultColumnStyle;

			if (m_bFromQuote)
			{
				try
				{
					// Any exception while styling is swallowed and the cell keeps the default
					// style.
					int x = diagram.LaneGrid.GetCellColumn(e.Cell);
					if(x == 18)
					{
						e.Cell.Style = new MindFusion.Diagramming.Lanes.Style();
						e.Cell.Style.BackgroundBrush = new MindFusion.Drawing.SolidBrush(Color.LightBlue);
						e.Cell.Text = WorkflowProjectResource.Strings.Today;
					}
					else if(x == 19)
					{
						e.Cell.Style = new MindFusion.Diagramming.Lanes.Style();
						e.Cell.Style.BackgroundBrush = new MindFusion.Drawing.HatchBrush(HatchStyle.LightDownwardDiagonal, System.Drawing.Color.DarkGray, System.Drawing.Color.White);
						e.Cell.Text = WorkflowProjectResource.Strings.Unavailable;
					}
					else
					{
						// Here the cell's style is still the shared default, so this replaces that
						// shared style's brush with the same white.
						e.Cell.Style.BackgroundBrush = new MindFusion.Drawing.SolidBrush(Color.White);
					}
				}
				catch(Exception)
				{
				}
			}
		}

		private void diagramView_SizeChanged(object sender, System.EventArgs e)
		{
			// Resizes that come before the constructor has built the style are ignored.
			if(this.m_oDefaultColumnStyle == null)
			{
				return;
			}

			DisplayLegend();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Container components are disposed only on an explicit Dispose, not during
			// finalization.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WorkflowLegendControl));
			this.diagram = new MindFusion.Diagramming.Diagram();
			this.gbxLegend = new System.Windows.Forms.GroupBox();
			this.diagramView = new MindFusion.Diagramming.WinForms.DiagramView();
			this.gbxLegend.SuspendLayout();
			this.SuspendLayout();
			// 
			// diagram
			// 
			this.diagram.AllowLinksRepeat = false;
			this.diagram.AllowSelfLoops = false;
			this.diagram.AllowUnanchoredLinks = false;
			this.diagram.AutoResize = MindFusion.Diagramming.AutoResize.None;
			this.diagram.Bounds = ((System.Drawing.RectangleF)(resources.GetObject("diagram.Bounds")));
			this.diagram.EnableLanes = true;
			this.diagram.GridColor = System.Drawing.Color.Black;
			this.diagram.GridOffsetX = 0F;
			this.diagram.GridOffsetY = 0F;
			this.diagram.GridSizeX = 50F;
			this.diagram.GridSizeY = 50F;
			this.diagram.LinkPen = new MindFusion.Drawing.Pen("0/#FF000000/2/0/0//0/0/10/");
			this.diagram.LinkStyle = MindFusion.Diagramming.LinkStyle.Bezier;
			this.diagram.MeasureUnit = System.Drawing.GraphicsUnit.Pixel;
			this.diagram.RestrictItemsToBounds = MindFusion.Diagramming.RestrictToBounds.DrawingArea;
			this.diagram.RoutingOptions.GridSize = 16F;
			this.diagram.RoutingOptions.NodeVicinitySize = 48F;
			this.diagram.ShadowsStyle = MindFusion.Diagramming.ShadowsStyle.None;
			this.diagram.ShapeBrush = new MindFusion.Drawing.SolidBrush("#FF696969");
			this.diagram.ShowGrid = true;
			// 
			// gbxLegend
			// 
			this.gbxLegend.Controls.Add(this.diagramView);
			resources.ApplyResources(this.gbxLegend, "gbxLegend");
			this.gbxLegend.Name = "gbxLegend";
			this.gbxLegend.TabStop = false;
			// 
			// diagramView
			// 
			resources.ApplyResources(this.diagramView, "diagramView");
			this.diagramView.Behavior = MindFusion.Diagramming.Behavior.Edit;
			this.diagramView.ControlHandlesStyle = MindFusion.Diagramming.HandlesStyle.Soft;
			this.diagramView.ControlMouseAction = MindFusion.Diagramming.ControlMouseAction.PanAndZoom;
			this.diagramView.DelKeyAction = MindFusion.Diagramming.DelKeyAction.Prompt;
			this.diagramView.Diagram = this.diagram;
			this.diagramView.MiddleButtonActions = MindFusion.Diagramming.MouseButtonActions.Panning;
			this.diagramView.ModificationStart = MindFusion.Diagramming.ModificationStart.SingleClick;
			this.diagramView.Name = "diagramView";
			this.diagramView.RightButtonActions = MindFusion.Diagramming.MouseButtonActions.Selecting;
			this.diagramView.SizeChanged += new System.EventHandler(this.diagramView_SizeChanged);
			// 
			// WorkflowLegendControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.gbxLegend);
			this.Name = "WorkflowLegendControl";
			this.gbxLegend.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
	}
}
