// Stand-in for MindFusion.Diagramming.WinForms (see the project file): the view that shows a diagram.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace MindFusion.Diagramming.WinForms
{
    /// <summary>
    /// This stub neither paints the Diagram nor handles input, unlike the library's view, which
    /// draws it and lets the user edit it.
    /// </summary>
    public class DiagramView : Control
    {
        public Diagram Diagram { get; set; }
        public Behavior Behavior { get; set; }
        public HandlesStyle ControlHandlesStyle { get; set; }
        public ControlMouseAction ControlMouseAction { get; set; }
        public DelKeyAction DelKeyAction { get; set; }
        public MouseButtonActions MiddleButtonActions { get; set; }
        public MouseButtonActions RightButtonActions { get; set; }
        public ModificationStart ModificationStart { get; set; }
        public Cursor AllowLinkCursor { get; set; }
        public Cursor DrawLinkCursor { get; set; }
        public float ScrollX { get; set; }
        public float ScrollY { get; set; }
        public ToolTip ToolTipControl { get; } = new ToolTip();
    }
}
