// Stand-in for the iGrid library (not served by NuGet): the enums, styles and event arguments that
// DorroTo.GroupGrid uses, written from its callers.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TenTec.Windows.iGridLib
{
    public enum iGSortOrder { None, Ascending, Descending }
    public enum iGSortType { Default, ByValue, ByText, ByImageIndex, Custom, CustomCompareMethod }
    public enum iGRowType { Normal, AutoGroupRow }
    public enum iGCellType { Text, Check }
    public enum iGBool { NotSet, True, False }
    [Flags] public enum iGCellFlags { None = 0, DisplayText = 1, DisplayImage = 2 }
    public enum iGStringTrimming { None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum iGSelectionMode { None, One, MultiSimple, MultiExtended }
    public enum iGContentAlignment { TopLeft, TopCenter, TopRight, MiddleLeft, MiddleCenter, MiddleRight, BottomLeft, BottomCenter, BottomRight }

    public class iGCellStyle
    {
        public Color BackColor { get; set; }
        public Font Font { get; set; }
        public iGCellType Type { get; set; }
        public iGBool ReadOnly { get; set; }
        public iGBool SingleClickEdit { get; set; }
        public iGCellFlags Flags { get; set; } = iGCellFlags.DisplayText;
        public iGStringTrimming TextTrimming { get; set; }
    }

    public class iGColPattern
    {
        public bool AllowGrouping { get; set; } = true;
        public bool AllowMoving { get; set; } = true;
        public iGCellStyle CellStyle { get; } = new iGCellStyle();
    }

    public class iGRowPattern { public bool Expanded { get; set; } = true; }
    public class iGGroupBox { public bool Visible { get; set; } }
    public class iGScrollBar { public int Value { get; set; } }
    public class iGPenStyle { public int Width { get; set; } = 1; }

    public class iGGridLines
    {
        public iGPenStyle Vertical { get; set; } = new iGPenStyle();
        public iGPenStyle VerticalLastCol { get; set; } = new iGPenStyle();
        public iGPenStyle Horizontal { get; set; } = new iGPenStyle();
        public iGPenStyle HorizontalLastRow { get; set; } = new iGPenStyle();
        public iGPenStyle GroupRows { get; set; } = new iGPenStyle();
    }

    public class iGCustomGroupValueEventArgs : EventArgs
    {
        public int RowIndex { get; set; }
        public int ColIndex { get; set; }
        public object Value { get; set; }
    }

    public class iGCellDynamicFormattingEventArgs : EventArgs
    {
        public int RowIndex { get; set; }
        public int ColIndex { get; set; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
        public Font Font { get; set; }
    }

    public class iGCellMouseDownEventArgs : EventArgs
    {
        public int RowIndex { get; set; }
        public int ColIndex { get; set; }
        public MouseButtons Button { get; set; }
        public Keys ModifierKeys { get; set; }
    }

    public class iGCustomSortEventArgs : EventArgs
    {
        public int ColIndex { get; set; }
        public object Value1 { get; set; }
        public object Value2 { get; set; }
        public int Result { get; set; }
    }
}
