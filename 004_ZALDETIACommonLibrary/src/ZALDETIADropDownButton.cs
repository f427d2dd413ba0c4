/*
 * Turns a Button into a split button: the 16-pixel strip at the right edge opens a menu and the
 * rest raises the normal Click. A press in that strip, or the F2 key, raises DropDownClick and
 * then shows the attached ContextMenuStrip, or else the ContextMenu, just below the button. The
 * mouse, key and click handlers share m_IgnoreNextClick so that a press which already opened the
 * menu does not also produce a Click when the button is released. NoDropDown turns the whole
 * drop-down part off, and NoCommandClick makes the whole face open the menu. OnPaint draws the
 * arrow in ForeColor and, while the button is hovered or focused, a separator line at the strip's
 * left edge.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;

namespace ZALDETIA.CommonLibrary
{
    public class ZALDETIADropDownButton : Button
    {
            /// <summary>
            /// Width in pixels of the right-hand arrow strip, used both to hit-test presses and to
            /// place the separator; on a 100-pixel button a press at X greater than 84 opens the
            /// menu.
            /// </summary>
            private const int ARROW_BOX_WIDTH = 16;

            private bool m_NoDropDown = false;
            private bool m_NoCommandClick = false;
            /// <summary>
            /// Set when a mouse press has already opened the drop-down, so the Click raised on
            /// release is swallowed; it is cleared at the start of each key or mouse press and at
            /// the end of every OnClick, so at most one Click is lost.
            /// </summary>
            private bool m_IgnoreNextClick = false;
            /// <summary>
            /// Maintained by OnMouseEnter and OnMouseLeave and read only by OnPaint to decide
            /// whether to draw the separator.
            /// </summary>
            private bool m_MouseOver = false;
            public event EventHandler DropDownClick;


            public ZALDETIADropDownButton()
            {
            }

            /// <summary>
            /// When true and NoDropDown is false, a press anywhere on the button opens the menu
            /// instead of raising Click, and no separator is drawn.
            /// </summary>
            public bool NoCommandClick
            {
                get { return m_NoCommandClick; }
                set { m_NoCommandClick = value; }
            }

            /// <summary>
            /// When true the control acts as a plain Button, with no arrow, no F2 handling and no
            /// menu.
            /// </summary>
            public bool NoDropDown
            {
                get { return m_NoDropDown; }
                set { m_NoDropDown = value; }
            }

            protected override void OnResize(EventArgs e)
            {
                base.OnResize(e);

                if (this.ContextMenuStrip != null)
                {
                    // Keeps the menu at least as wide as the button, then recomputes its size so
                    // the new minimum width takes effect right away.
                    this.ContextMenuStrip.MinimumSize = new Size(this.Width, this.ContextMenuStrip.MinimumSize.Height);
                    this.ContextMenuStrip.Size = this.ContextMenuStrip.GetPreferredSize(this.ContextMenuStrip.Size);
                }
            }

            protected override void OnKeyDown(KeyEventArgs kevent)
            {
                m_IgnoreNextClick = false;

                // F2 is marked handled so the base Button does not process it as well; every other
                // key goes to the base handler.
                if (!m_NoDropDown && kevent.KeyCode == Keys.F2)
                {
                    OnDropClick(kevent);
                    kevent.Handled = true;
                }
                else
                {
                    base.OnKeyDown(kevent);
                }
            }

            protected override void OnMouseDown(MouseEventArgs mevent)
            {
                m_IgnoreNextClick = false;

                base.OnMouseDown(mevent);

                if (!m_NoDropDown)
                {
                    // The menu opens on press rather than on release; setting the flag afterwards
                    // stops the Click that follows from raising the command or a second drop-down.
                    if (m_NoCommandClick || mevent.X > this.Width - ARROW_BOX_WIDTH)
                    {
                        OnDropClick(mevent);
                        m_IgnoreNextClick = true;
                    }
                }
            }

            protected override void OnClick(EventArgs e)
            {
                // In NoCommandClick mode, a Click that did not come from a mouse press that was
                // already handled (for example Space, Enter or PerformClick) opens the menu; in
                // other modes the base Click is raised unless the press already opened the menu.
                if (m_NoCommandClick && !m_NoDropDown)
                {
                    if (!m_IgnoreNextClick)
                    {
                        OnDropClick(e);
                    }
                }
                else if (!m_IgnoreNextClick)
                {
                    base.OnClick(e);
                }

                m_IgnoreNextClick = false;
            }

            /// <summary>
            /// DropDownClick subscribers run before the menu is shown, so they can fill or change
            /// it; the menu appears at the button's bottom-left corner, and ContextMenuStrip takes
            /// precedence over ContextMenu.
            /// </summary>
            private void OnDropClick(EventArgs e)
            {
                if (DropDownClick != null)
                {
                    DropDownClick((object)this, e);
                }

                if (this.ContextMenuStrip != null)
                {
                    this.ContextMenuStrip.Show(this, 0, this.Height);
                }
                else if(this.ContextMenu != null)
                {
                    this.ContextMenu.Show(this, new Point(0, this.Height));
                }
            }

            protected override void OnPaint(PaintEventArgs pevent)
            {
                base.OnPaint(pevent);

                if (m_NoDropDown)
                {
                    return;
                }

                //---DRAW the arrow---

                int X = (this.Width - 8 - 3);
                // The triangle's top-left corner sits 11 pixels in from the right edge at
                // mid-height; for Width 100 and Height 24 the points are (89,12), (93,12) and
                // (91,14.5).
                int Y = this.Height / 2;
                const int ARROW_LENGTH = 4;

                Brush ArrowColor = new SolidBrush(this.ForeColor);
                Pen ArrowPen = new Pen(ArrowColor);

                PointF[] ArrowPoints = new PointF[3];
                ArrowPoints[0] = new PointF(X, Y);
                ArrowPoints[1] = new PointF(X + ARROW_LENGTH, Y);
                ArrowPoints[2] = new PointF(X + (ARROW_LENGTH / 2.0f), Y + (ARROW_LENGTH / 2.0f) + 0.50f);

                pevent.Graphics.DrawPolygon(ArrowPen, ArrowPoints);
                pevent.Graphics.FillPolygon(ArrowColor, ArrowPoints);

                //---DRAW the bar next to the arrow
                if (!m_NoCommandClick)
                {
                    // The separator runs from y=2 down to Height-3 at the strip's left edge and is
                    // drawn only while the pointer is over the button or it has focus.
                    if (this.m_MouseOver | this.Focused)
                    {
                        int barX = (this.Width - ARROW_BOX_WIDTH);

                        pevent.Graphics.DrawLine(
                            SystemPens.ButtonShadow,
                            barX, 2,
                            barX, this.Height - 3);
                    }
                }
            }

            protected override void OnMouseEnter(EventArgs e)
            {
                this.m_MouseOver = true;
                base.OnMouseEnter(e);
            }

            protected override void OnMouseLeave(EventArgs e)
            {
                this.m_MouseOver = false;
                base.OnMouseLeave(e);
            }
      }
}
