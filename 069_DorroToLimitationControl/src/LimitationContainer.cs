/*
 * Draws a vertically stacked, scrollable list of limitation entries in a user control, with
 * custom, double-buffered painting. Entries are appended one after another through AddLimitation,
 * and each is laid out from the previous entry's end position. On every paint, Draw lays out all
 * entries again from the current scroll offset, fills and outlines them and draws their icons and
 * text. It then stores the resulting end position, which UpdateScrollBars uses to size the scroll
 * bar. Mouse clicks hit-test the entries, which updates their highlight, and a double-click raises
 * LimitationDoubleClick with the entry under the pointer.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Windows.Forms;
using System.Drawing.Drawing2D;
using DorroTo.LimitationControl;
using System.ComponentModel.Design;
using WeltaRia;
using Point = System.Drawing.Point;
using System.ComponentModel;

namespace DorroTo.LimitationControl
{
    /// <summary>
    /// Summary description for LimitationContainer.
    /// </summary>
    public class LimitationContainer : System.Windows.Forms.UserControl
    {
        private VScrollBar vScrollBar1;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Toggled by PaintOnMe: set while the view is scrolled, so the first paint after returning
        /// to the top still uses the scrolled layout, and then cleared.
        /// </summary>
        private bool m_bMinScreen;
        /// <summary>
        /// Bottom of the laid-out content in content coordinates; it drives scroll bar sizing and
        /// where the next added entry starts.
        /// </summary>
        private Point m_ptEndLocation;
        private Point m_ptStartLocation;
        private LimitationControlList m_alLimitations;
        private ImageList imageList1;


        /// <summary>
        /// Raised only on a left double-click that lands on an entry; the argument is that
        /// LimitationControl.
        /// </summary>
        public event LimitationEventHandler LimitationDoubleClick = null;

        public LimitationContainer()
        {
            m_bMinScreen = false;
            // Created before InitializeComponent and before the handlers are attached, so paint
            // and resize never see a null list.
            m_alLimitations = new LimitationControlList();

            InitializeComponent();

            this.Paint += new PaintEventHandler(OnPaint_this);
            this.Resize += new EventHandler(OnResize_this);
            this.MouseDown += new MouseEventHandler(OnMouseDown_this);
            this.MouseWheel += new MouseEventHandler(OnMouseWheel_this);
            this.vScrollBar1.ValueChanged += new EventHandler(OnValueChanged_vScrollBar);

            // Runs with an empty list: the end location is still (0,0), so total height is OFFSET
            // and the bar is hidden unless the control is shorter than that.
            this.UpdateScrollBars();

            this.SetStyle(ControlStyles.UserPaint, true);
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.DoubleBuffer, true);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.Paint -= new PaintEventHandler(OnPaint_this);
                this.Resize -= new EventHandler(OnResize_this);
                this.MouseDown -= new MouseEventHandler(OnMouseDown_this);
                this.MouseWheel -= new MouseEventHandler(OnMouseWheel_this);
                this.vScrollBar1.ValueChanged -= new EventHandler(OnValueChanged_vScrollBar);

                // Clearing only drops the references; the entries' GraphicsPath objects are not
                // disposed here.
                if (this.m_alLimitations != null)
                {
                    this.m_alLimitations.Clear();
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        public void Initialize(ArrayList alLimitations, bool usingUxConfigurator)
        {
            // Existing entries are dropped first, so calling again replaces the list rather than
            // appending to it.
            this.m_alLimitations.Clear();

            if (alLimitations == null || alLimitations.Count == 0)
            {
                this.Invalidate();
                return;
            }

            for (int i = 0; i < alLimitations.Count; i++)
            {
                // Every element must be a Limitations; anything else throws InvalidCastException,
                // while null elements are skipped by AddLimitation.
                Limitations oLimitation = (Limitations)alLimitations[i];
                AddLimitation(oLimitation, usingUxConfigurator);
            }
        }



        public void AddLimitation(WeltaRia.Limitations oLimitation, bool usingUxConfigurator)
        {
            if (oLimitation == null)
                return;

            // The first entry starts at (OFFSET, OFFSET); each later one starts 75 pixels above
            // the stored end location.
            if (m_alLimitations.Count == 0)
            {
                this.m_ptStartLocation.X = MyConstants.OFFSET;
                this.m_ptStartLocation.Y = MyConstants.OFFSET;
            }
            else
            {
                this.m_ptEndLocation.Y -= 75;
                this.m_ptStartLocation = this.m_ptEndLocation;
            }

            LimitationControl lorc = new LimitationControl(oLimitation, this.m_ptStartLocation, usingUxConfigurator);
            // Entry width is the control width minus 15, leaving room for the scroll bar.
            lorc.Initialize(this.Width - 15, this.CreateGraphics());
            m_alLimitations.Add(lorc);

            this.m_ptEndLocation.X = this.m_ptStartLocation.X;
            // The 75 pixels added here are taken back by the next AddLimitation call before it
            // places the following entry.
            this.m_ptEndLocation.Y = lorc.EndLocation.Y + 75;

            this.Invalidate();
            this.UpdateScrollBars();
        }

        private void UpdateScrollBars()
        {
            // Resetting to 0 on every call means any resize or addition jumps the view back to the
            // top.
            this.vScrollBar1.Value = 0;

            int height = this.Height;
            int width = this.Width;

            // Example: with the end at 497, totalHeight is 500; on a 200-pixel control the bar
            // shows with Maximum 500 and LargeChange 200.
            int totalHeight = this.m_ptEndLocation.Y + MyConstants.OFFSET;

            if (totalHeight > height)
            {
                this.vScrollBar1.Visible = true;
                this.vScrollBar1.LargeChange = height;
                this.vScrollBar1.SmallChange = 15;
                this.vScrollBar1.Maximum = totalHeight;
                this.vScrollBar1.Minimum = 0;
            }
            else
                this.vScrollBar1.Visible = false;
        }

        private void PaintOnMe(Graphics g)
        {
            // Entries are drawn shifted up by the scroll value, so a scrolled entry's rectangles
            // are in client coordinates, matching mouse hit tests.
            int m_nStartY = -this.vScrollBar1.Value;
            int nWidth = 0;

            // The trim is 6 without the bar and 12 with it, so text does not run under the scroll
            // bar.
            if (this.vScrollBar1.Visible == false)
            {
                nWidth = this.Width - 6;
            }
            else
            {
                nWidth = this.Width - 12;
            }

            Point ptStart = Point.Empty;

            g.SmoothingMode = SmoothingMode.AntiAlias;

            Pen blackPen = new Pen(Color.Black, 1);
            StringFormat format = new StringFormat();
            SolidBrush blackBrush = new SolidBrush(Color.Black);
            Font fontContent = new Font(MyConstants.FONT_FAMILY, MyConstants.FONT_SIZE, FontStyle.Regular);


            // Example: width 300, bar visible, value 30 gives nWidth 288, then 282, start Y -27,
            // and entries are laid out 279 wide.
            if (this.vScrollBar1.Value != 0)
            {
                nWidth -= 6;
                m_nStartY += 3;
                ptStart = new Point(0, m_nStartY);
                Draw(g, format, blackPen, blackBrush, fontContent, ptStart, nWidth - MyConstants.OFFSET);
                m_bMinScreen = true;
            }
            else if (m_bMinScreen == true)
            {
                nWidth -= 6;
                m_nStartY += 3;
                ptStart = new Point(0, m_nStartY);
                Draw(g, format, blackPen, blackBrush, fontContent, ptStart, nWidth - MyConstants.OFFSET);
                m_bMinScreen = false;
            }
            else
            {
                ptStart = Point.Empty;
                Draw(g, format, blackPen, blackBrush, fontContent, ptStart, nWidth);
            }

            format.Dispose();
            blackPen.Dispose();
            blackBrush.Dispose();
            fontContent.Dispose();
            format = null;
            blackPen = null;
            blackBrush = null;
            fontContent = null;
        }



        private void Draw(Graphics g, StringFormat format, Pen blackPen, SolidBrush blackBrush, Font fontContent, Point ptStart, int width)
        {
            for (int i = 0; i < m_alLimitations.Count; i++)
            {
                LimitationControl tmp = m_alLimitations[i];
                Limitations oTmpl = tmp.LimitationObject;
                // Re-lays the entry at the running position, so each entry starts exactly where
                // the previous one ended.
                tmp.ScrollLimitationControl(ptStart, width, g);
                ptStart.Y = tmp.EndLocation.Y;

                // The highlight comes from Activated, which Contains sets during mouse clicks.
                Color fillcolor = tmp.Activated ? Color.CornflowerBlue : Color.White;
                SolidBrush brush = new SolidBrush(fillcolor);

                if (LimitationControl.DisplayLimitationIcon(tmp.Warning))
                    g.FillRectangle(brush, tmp.RC_Warning);

                g.FillRectangle(brush, tmp.RC_Message);

                g.DrawPath(blackPen, tmp.AllGraphics);

                this.DrawImages(g, tmp);

                format.Alignment = StringAlignment.Near;
                format.LineAlignment = StringAlignment.Near;

                g.DrawString(tmp.MessageText, fontContent, blackBrush, tmp.RC_Message, format);
            }

            // Adding back the scroll value turns the client-space bottom into a content-space
            // bottom for UpdateScrollBars and AddLimitation.
            this.m_ptEndLocation.Y = ptStart.Y + this.vScrollBar1.Value;
        }

        private void DrawImages(Graphics g, LimitationControl ctlLimitation)
        {
            if (LimitationControl.DisplayLimitationIcon(ctlLimitation.Warning))
            {
                // The icon is inset by 2 pixels from the top-left of the image rectangle and
                // shrunk by 2, so it stays inside the outline.
                Rectangle rc = ctlLimitation.RC_Image;
                rc.Width -= 2;
                rc.Height -= 2;
                rc.Location = new Point(rc.Left + 2, rc.Top + 2);
                int index;

                if (ctlLimitation.Warning == WarningType.SoftWarning)
                {
                    index = 0;
                }
                else if (ctlLimitation.Warning == WarningType.UnitIsComplete)
                {
                    index = 2;
                }
                else if (ctlLimitation.Warning == WarningType.MullAssessment)
                {
                    index = 3;
                }
                else
                {
                    // Reached only by HardWarning, since DisplayLimitationIcon excludes None.
                    index = 1;
                }

                Bitmap oBitmap = (Bitmap)this.imageList1.Images[index];
                g.DrawImage(oBitmap, rc);
            }
        }

        #region Event Handlers

        private void OnPaint_this(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            this.PaintOnMe(g);
        }

        private void OnResize_this(object sender, System.EventArgs e)
        {
            this.Invalidate();
            this.UpdateScrollBars();
        }

        private void OnMouseDown_this(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            Point clicked = Point.Empty;
            LimitationControl ctlLimitation = null;
            LimitationControl ctlActiveLimitation = null;

            if (e.Button == MouseButtons.Left)
            {
                if (e.Clicks == 1)
                {
                    clicked = new Point(e.X, e.Y);

                    // Contains also sets each entry's Activated flag, so the loop visits every
                    // entry, clearing the highlight on misses; if rectangles overlapped, the last
                    // hit would win.
                    for (int i = 0; i < m_alLimitations.Count; i++)
                    {
                        ctlLimitation = m_alLimitations[i];

                        if (ctlLimitation.Contains(clicked))
                        {
                            ctlActiveLimitation = ctlLimitation;
                        }
                    }
                }
                else
                {
                    // Any click count other than 1 is handled as a double-click.
                    clicked = new Point(e.X, e.Y);

                    for (int i = 0; i < m_alLimitations.Count; i++)
                    {
                        ctlLimitation = m_alLimitations[i];

                        if (ctlLimitation.Contains(clicked))
                        {
                            ctlActiveLimitation = ctlLimitation;
                        }
                    }

                    if (this.LimitationDoubleClick != null && ctlActiveLimitation != null)
                    {
                        this.LimitationDoubleClick(ctlActiveLimitation);
                    }
                }
            }

            // Repaints so the new Activated states show, including a click on empty space that
            // clears all highlights.
            this.Invalidate();
        }

        private void OnMouseWheel_this(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            if (this.vScrollBar1.Visible)
            {
                if (e.Delta < 0)
                {
                    // WinForms scroll bars only reach Maximum - LargeChange + 1 by user
                    // interaction. Example: Maximum 500 and LargeChange 200 give 301, so value 290
                    // plus 15 would exceed it and is clamped to 301.
                    int nMax = this.vScrollBar1.Maximum - this.vScrollBar1.LargeChange + 1;

                    if (this.vScrollBar1.Value > nMax)
                        return;
                    else if (this.vScrollBar1.Value + this.vScrollBar1.SmallChange >= nMax)
                    {
                        this.vScrollBar1.Value = nMax;
                        return;
                    }

                    this.vScrollBar1.Value += this.vScrollBar1.SmallChange;
                }
                else
                {
                    // Scrolling up is clamped at Minimum the same way, stopping at 0 rather than
                    // going below it.
                    int nMin = this.vScrollBar1.Minimum;

                    if (this.vScrollBar1.Value < nMin)
                        return;
                    else if (this.vScrollBar1.Value - this.vScrollBar1.SmallChange <= nMin)
                    {
                        this.vScrollBar1.Value = nMin;
                        return;
                    }

                    this.vScrollBar1.Value -= this.vScrollBar1.SmallChange;
                }
            }
        }

        private void OnValueChanged_vScrollBar(object sender, System.EventArgs e)
        {
            // Only a repaint is needed; PaintOnMe reads the scroll value and re-lays out every
            // entry.
            this.Invalidate();
        }

        #endregion Event Handlers

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LimitationContainer));
            this.vScrollBar1 = new System.Windows.Forms.VScrollBar();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.SuspendLayout();
            // 
            // vScrollBar1
            // 
            resources.ApplyResources(this.vScrollBar1, "vScrollBar1");
            this.vScrollBar1.Name = "vScrollBar1";
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "XPLimitationIcon1.png");
            this.imageList1.Images.SetKeyName(1, "XPLimitationIcon2.png");
            this.imageList1.Images.SetKeyName(2, "XPDownloadComplete.ico");
            this.imageList1.Images.SetKeyName(3, "TouchQuoteLargeMullUnitIcon.ico");
            // 
            // LimitationContainer
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.vScrollBar1);
            this.Name = "LimitationContainer";
            this.ResumeLayout(false);

        }
        #endregion
    }
}
