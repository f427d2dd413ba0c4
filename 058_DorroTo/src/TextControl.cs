// TextControl, used by 009 Form1 (the main window's plain title bar): a banner that draws DisplayText in its
// ForeColor, centred vertically, on its BackColor.
using System.Drawing;
using System.Windows.Forms;

namespace DorroTo
{
    public class TextControl : Control
    {
        private string m_sDisplayText = string.Empty;

        public TextControl()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
        }

        public string DisplayText
        {
            get { return m_sDisplayText; }
            set
            {
                m_sDisplayText = value ?? string.Empty;
                Invalidate();
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            TextRenderer.DrawText(e.Graphics, m_sDisplayText, Font, ClientRectangle, ForeColor,
                TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.SingleLine);
        }
    }
}
