/*
 * Draws a workflow task as a bar on a diagram grid where each cell is 50 units, and keeps the
 * WorkflowTask stored in Tag in step with where the bar sits and how wide it is. When the bounds
 * change, OnUpdateBounds writes the grid column, row and length back to the task through
 * UpdateTask, or only redraws. Either way RefreshShape rebuilds the outline and anchors from the
 * current width, buffer days and flags. TaskNodeShape and TaskNodeAnchorPattern turn fixed sizes
 * into percentages of the width so end caps and anchors keep a constant size.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Resources;
using ZALDETIA.CommonLibrary;
using MindFusion.Diagramming;
using MindFusion.Drawing;
using ZALDETIA.WorkflowProject.Properties;


namespace ZALDETIA.WorkflowProject
{
    public class TaskNode : ShapeNode
    {
        private int m_iBuffer;
        private bool m_bNotification;
        private bool m_bRequired;
        private bool m_bIsAdHoc;
        private bool m_bShowDeadline;

        /// <summary>
        /// Setting MinHeight and MaxHeight both to 50 locks the node to one grid row. RefreshShape
        /// runs last so the shape is built from the final width.
        /// </summary>
        public TaskNode(float height, float width, System.Drawing.PointF point, bool showDeadline)
            :base()
        {
            bounds.Height = height;
            bounds.Width = width;
            bounds.Location = point;
            this.TextFormat.Alignment = StringAlignment.Center;
            this.TextFormat.LineAlignment = StringAlignment.Center;
            this.Constraints.KeepInsideParent = true;
            this.Constraints.MaxHeight = 50;
            this.Constraints.MinHeight = 50;
            this.Constraints.MinWidth = 50;
            this.TextFormat.Alignment = StringAlignment.Center;
            this.TextFormat.LineAlignment = StringAlignment.Center;
            this.TextFormat.Trimming = StringTrimming.EllipsisWord;
            // Only moving and dragging the right edge are allowed, so the start day changes only
            // when the whole bar moves.
            this.EnabledHandles = AdjustmentHandles.Move | AdjustmentHandles.ResizeMiddleRight;
            this.HandlesStyle = HandlesStyle.InvisibleMove;
            this.m_iBuffer = 0;
            this.m_bNotification = false;
            this.m_bRequired = true;
            this.m_bIsAdHoc = false;
            m_bShowDeadline = showDeadline;
            RefreshShape();
        }
        public bool IsAdHoc
        {
            get { return m_bIsAdHoc; }
            set { m_bIsAdHoc = value; }
        }
        /// <summary>
        /// Gets or sets the status of the Notification field. True = Notification, False = No notification.
        /// </summary>
        public bool Notification
        {
            get { return m_bNotification; }
            set { m_bNotification = value; }
        }
        /// <summary>
        /// Gets or sets the number of slack days (buffer) this task contains.
        /// </summary>
        public int Buffer
        {
            get { return m_iBuffer; }
            set { m_iBuffer = value; }
        }
        public bool Required
        {
            get { return m_bRequired; }
            set { m_bRequired = value; }
        }
        public void RefreshShape()
        {
            // Tag is null until a task is attached, and the cast throws if Tag holds any other
            // type.
            WorkflowTask pWTask = (WorkflowTask)this.Tag;

            float width = Math.Abs(this.bounds.Width);

            if (pWTask != null)
            {
                // When a task is attached, its BufferDays replaces whatever was set through
                // Buffer.
                this.m_iBuffer = pWTask.BufferDays;
            }

            this.AnchorPattern = new TaskNodeAnchorPattern(width);
            this.Shape = new TaskNodeShape(width, this.m_iBuffer, m_bShowDeadline);


            if (this.m_bNotification == true)
            {

                this.Shape.ImageRectangle = new RectangleF(65, 55, 32, 32);
                this.Shape.Image = Resources.XPMfgStatusUnkown.ToBitmap();

            }
            // A new pen is made on every refresh, so the dash style below always applies to that
            // new pen.
            if (this.m_bRequired == true)
            {
                base.Pen = new MindFusion.Drawing.Pen(Color.Black, 2);
            }
            else
            {
                base.Pen = new MindFusion.Drawing.Pen(Color.Gray, 2);
            }
            if (this.m_bIsAdHoc)
            {
                base.Pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
            }
            else
            {
                base.Pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;
            }
            this.ToolTip = this.Text;

        }
        public void UpdateTask()
        {
            // Update Task
            WorkflowTask pWTask = (WorkflowTask)this.Tag;
            
            // Main tasks keep their length; other tasks take it from the width, truncated, so a
            // width of 175 gives 3 days.
            if (pWTask.Type != TaskTypes.Main)
            {
                pWTask.Length = (int)( this.Bounds.Width / 50 );
            }

            // The offset is taken before StartDay is overwritten: X = 250 gives day 5, so an old
            // start of 3 yields a shift of 2.
            int iOldStart = (int)(this.Bounds.X / 50) - pWTask.StartDay;

            pWTask.StartDay = (int)(this.Bounds.X / 50);
            pWTask.Row = (int)(this.Bounds.Y / 50);
            // This is an exact type match, so subclasses of QuoteTask skip this branch.
            if ( typeof(QuoteTask) == pWTask.GetType() )
            {
                QuoteTask pQuote = (QuoteTask)pWTask;

                // StartDate moves by the same number of days as the bar did.
                pQuote.StartDate = pQuote.StartDate.AddDays(iOldStart);
                this.m_bIsAdHoc = pQuote.IsAdHoc;
            }

            this.m_bRequired = pWTask.Required;
            RefreshShape();
        }
        protected override void OnUpdateBounds()
        {
            base.OnUpdateBounds();
            // For untagged nodes and QuoteTask tags nothing is written back here, only the shape
            // is redrawn.
            if ((this.Tag != null) && (this.Tag.GetType() != typeof(QuoteTask)) )
            {
                UpdateTask();
            }
            else
            {
                RefreshShape();
            }
        }

    }
    public class TaskNodeShape : Shape
    {
        /// <summary>
        /// Coordinates are percentages of the node box, so dividing by width fixes sizes in
        /// absolute units. At width 200 each arc is 2000/200 = 10% wide, which is 20 units, and
        /// sits 5 units in from its edge. The light gray line starts 5 units before the right edge
        /// and runs 50 units past it for each buffer day, so buffer 2 ends at 150%.
        /// </summary>
        public TaskNodeShape(float width, int buffer, bool showDeadline)
            : base(new ElementTemplate[]
            {
                new ArcTemplate(100-2500/width, 10, 2000/width, 80, -90, 180),
                new ArcTemplate(500/width, 10, 2000/width, 80, 90, 180)
            },
            new ElementTemplate[]
            {
                new LineTemplate(100-500/width, 50, 100+ ( (float)buffer * 5000/width ), 50, Color.LightGray, DashStyle.Solid, 10)
            },
            new ElementTemplate[]
            {
                new LineTemplate(10,15,90,15),
                new LineTemplate(90,15,90,90),
                new LineTemplate(90,90,10,90),
                new LineTemplate(10,90,10,15),
            }, FillMode.Winding)
        {
            // Clearing the decorations hides the buffer line.
            if ( ! showDeadline )
                this.Decorations = new MindFusion.Diagramming.ElementTemplate[0];
        }
    }
    public class TaskNodeAnchorPattern : AnchorPattern
    {
        /// <summary>
        /// The left anchor only accepts incoming links and the right one only outgoing links, each
        /// 5 units in from its edge; the top and bottom centre anchors allow both.
        /// </summary>
        public TaskNodeAnchorPattern(float width)
        {

            AnchorPoint pConnect1 = new AnchorPoint(500/width, 50, true, false, MarkStyle.LightningIn);
            AnchorPoint pConnect2 = new AnchorPoint(100-500/width, 50, false, true, MarkStyle.LightningIn);
            AnchorPoint pConnect3 = new AnchorPoint(50, 10, true, true, MarkStyle.ArrowIn);
            AnchorPoint pConnect4 = new AnchorPoint(50, 90, true, true, MarkStyle.ArrowIn);

            this.Points.Add(pConnect1);
            this.Points.Add(pConnect2);
            this.Points.Add(pConnect3);
            this.Points.Add(pConnect4);

        }
    }
    /// <summary>
    /// This event occurs when a task calls the TaskPropertiesView in the
    /// Workflow application
    /// </summary>
    public class TaskEventArgs : EventArgs
    {
        private int m_iTaskID;
        /// <summary>
        /// Constructor for a TaskEventArgs object
        /// </summary>
        /// <param name="task">The TaskID of the task that called the TaskPropertiesView</param>
        public TaskEventArgs( int task )
        {
            // The ID is set once here and is read-only through TaskID.
            this.m_iTaskID = task;
        }
        /// <summary>
        /// Gets the TaskID of the task that called the TaskPropertiesView.
        /// </summary>
        public int TaskID
        {
            get { return this.m_iTaskID; }
        }
    }
}
