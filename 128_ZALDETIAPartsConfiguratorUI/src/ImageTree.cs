using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace ZALDETIA.PartsConfigurator.UI
{
    /// <summary>
    /// Tree view that draws nodes the standard way, adds dotted connector lines for nodes whose
    /// image index lies past the image list, and paints double-buffered to reduce flicker.
    /// </summary>
    public class ImageTree : TreeView
    {
        public const int NOIMAGE = -1;

        //Constants for TreeView API calls
        const int TV_FIRST = 0x1100;
        const int TVM_SETBKCOLOR = (TV_FIRST + 29);
        const int TVM_SETEXTENDEDSTYLE = (TV_FIRST + 44);

        // TreeView Styles
        const int TVS_EX_DOUBLEBUFFER = 0x0004;

        // Windows Messages
        const int WM_ERASEBKGND = 20;

        public ImageTree()
            : base()
        {
            this.LineColor = SystemColors.GrayText;

            this.DrawMode = TreeViewDrawMode.OwnerDrawAll;
            this.SetStyle(ControlStyles.AllPaintingInWmPaint |
                ControlStyles.OptimizedDoubleBuffer, true);
            if (!NativeInterop.IsWinVista)
            {
                // Does not work on Windows Vista
                this.SetStyle(ControlStyles.UserPaint, true);
            }
            this.DoubleBuffered = true;
        }
        protected override void OnAfterCollapse(TreeViewEventArgs e)
        {
            base.OnAfterCollapse(e);

            //when the node collapses, invalidate the area where the '+'/'-' image was.
            //This is not used when the ShowCheckBoxes = true.
            if (this.CheckBoxes == false && this.ImageList != null && e.Node.ImageIndex == NOIMAGE)
            {
                this.Invalidate(e.Node.Bounds);
            }
        }
        protected override void OnDrawNode(DrawTreeNodeEventArgs e)
        {
            //draw the node background and text as usual
            e.DrawDefault = true;
            base.OnDrawNode(e);

            //only draw ourselves if lines are shown, an image list is present, and the node's image index lies beyond the image list.
            if (!this.ShowLines || this.ImageList == null || e.Node.ImageIndex <= this.ImageList.Images.Count)
                return;

            // compute image position
            int imageWidth = this.ImageList.ImageSize.Width;
            int imageHeight = this.ImageList.ImageSize.Height;
            // Worked example: 16x16 images and a node Left of 40 give right = 29 and a rectangle
            // spanning x 21 to 37 around the vertical centre.
            int right = e.Node.Bounds.Left - 3 - imageWidth / 2;
            int verticalCenter = (e.Node.Bounds.Top + e.Node.Bounds.Bottom) / 2;
            Rectangle r = new Rectangle(right, verticalCenter, 0, 0);
            r.Inflate(imageWidth / 2, imageHeight / 2);

            // alternate pen position to prevent dots running together
            using (Pen p = new Pen(this.LineColor, 1.0f))
            {
                p.DashStyle = DashStyle.Dot;
                p.DashOffset = this.Indent % 2;

                // alternate y-coordinate to prevent dots running together
                int y = verticalCenter + (this.ItemHeight - r.Height) / 2 % 2;

                // Draw the line to the item
                e.Graphics.DrawLine(p, this.ShowRootLines || e.Node.Level > 0 ? r.Left : right - (int)p.DashOffset, y, r.Right, y);

                // Draw the line down to the nodes
                if (!this.CheckBoxes && e.Node.IsExpanded)
                {
                    int lineTop = y + (int)p.DashOffset;
                    e.Graphics.DrawLine(p, right, lineTop, right, e.Node.Bounds.Bottom);
                }
            }
        }
        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            // These native messages need a handle, and a recreated handle loses them, so they are
            // sent on every handle creation.
            UpdateExtendedStyles();
            if (!NativeInterop.IsWinXP)
            {
                NativeInterop.SendMessage(this.Handle, TVM_SETBKCOLOR,
                    IntPtr.Zero, (IntPtr)System.Drawing.ColorTranslator.ToWin32(this.BackColor));
            }
        }
        protected override void OnPaint(PaintEventArgs e)
        {
            if (this.GetStyle(ControlStyles.UserPaint))
            {
                // With UserPaint set, the native control paints nothing itself, so it is asked to
                // render its client area into this Graphics through WM_PRINTCLIENT.
                Message m = new Message();
                m.HWnd = Handle;
                m.Msg = 0x318; // WM_PRINTCLIENT
                m.WParam = e.Graphics.GetHdc();
                m.LParam = (IntPtr)4; // PRF_CLIENT
                DefWndProc(ref m);
                // The HDC must be released before base.OnPaint, because a Graphics cannot be drawn
                // on while its HDC is held.
                e.Graphics.ReleaseHdc(m.WParam);
            }
                base.OnPaint(e);
        }
        protected override void WndProc(ref Message msg)
        {
            // Swallowing the background erase keeps the control from being cleared before each
            // paint, which would flicker; the paint fills the background itself.
            if (msg.Msg == WM_ERASEBKGND)
            {
                return;
            }
            base.WndProc(ref msg);
        }
        private void UpdateExtendedStyles()
        {
            int exStyle = 0;
            if (this.DoubleBuffered)
            {
                exStyle |= TVS_EX_DOUBLEBUFFER;
            }
            if (exStyle != 0)
            {
                // wParam is the mask of extended styles to change, so only the double-buffer bit
                // is touched.
                NativeInterop.SendMessage(this.Handle, TVM_SETEXTENDEDSTYLE, (IntPtr)4, (IntPtr)exStyle);
            }
        }
    }
}
