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
    public enum iGCellType { Text, Check, CheckBox = Check }
    public enum iGBool { NotSet, True, False }
    [Flags] public enum iGCellFlags { None = 0, DisplayText = 1, DisplayImage = 2 }
    public enum iGStringTrimming { None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum iGSelectionMode { None, One, MultiSimple, MultiExtended }
    public enum iGContentAlignment { TopLeft, TopCenter, TopRight, MiddleLeft, MiddleCenter, MiddleRight, BottomLeft, BottomCenter, BottomRight }

    public enum iGRowResizeMode { None, ColumnHeaderAndRows }
    public enum iGRowSelectionInCellModeTypes { None, CurCellRow }
    [Flags] public enum iGStringFormatFlags { None = 0, WordBreak = 1 }

    public class iGCellStyle
    {
        public iGCellStyle() { }
        public iGCellStyle(bool design) { }
        public Type ValueType { get; set; }
        public iGContentAlignment ImageAlign { get; set; }
        public iGContentAlignment TextAlign { get; set; }
        public iGStringFormatFlags TextFormatFlags { get; set; }
        public iGBool Enabled { get; set; }
        public ImageList ImageList { get; set; }
        public Color BackColor { get; set; }
        public Font Font { get; set; }
        public iGCellType Type { get; set; }
        public iGBool ReadOnly { get; set; }
        public iGBool SingleClickEdit { get; set; }
        public iGCellFlags Flags { get; set; } = iGCellFlags.DisplayText;
        public iGStringTrimming TextTrimming { get; set; }
    }

    public class iGColHdrStyle
    {
        public iGColHdrStyle() { }
        public iGColHdrStyle(bool design) { }
        public iGStringFormatFlags TextFormatFlags { get; set; }
        public iGStringTrimming TextTrimming { get; set; }
        public iGContentAlignment TextAlign { get; set; }
        public iGContentAlignment ImageAlign { get; set; }
        public ImageList ImageList { get; set; }
    }

    public class iGColHdrStyleDesign : iGColHdrStyle { }
    public class iGCellStyleDesign : iGCellStyle { }
    public class iGFrozenArea { public int ColCount { get; set; } public int RowCount { get; set; } }

    public class iGColPattern
    {
        public string Key { get; set; }
        public object Text { get; set; }
        public int Width { get; set; }
        public iGColHdrStyle ColHdrStyle { get; set; }
        public bool AllowGrouping { get; set; } = true;
        public bool AllowMoving { get; set; } = true;
        public iGCellStyle CellStyle { get; set; } = new iGCellStyle();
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

    public class iGCellEventArgs : EventArgs
    {
        public iGCellEventArgs(int rowIndex, int colIndex) { RowIndex = rowIndex; ColIndex = colIndex; }
        public int RowIndex { get; }
        public int ColIndex { get; }
    }
    public class iGAfterCommitEditEventArgs : iGCellEventArgs { public iGAfterCommitEditEventArgs(int r, int c) : base(r, c) { } }
    public class iGCellMouseEnterLeaveEventArgs : iGCellEventArgs { public iGCellMouseEnterLeaveEventArgs(int r, int c) : base(r, c) { } }
    public class iGCellDoubleClickEventArgs : iGCellEventArgs { public iGCellDoubleClickEventArgs(int r, int c) : base(r, c) { } }
    public class iGCellClickEventArgs : iGCellEventArgs { public iGCellClickEventArgs(int r, int c) : base(r, c) { } }
    public class iGColOrderChangedEventArgs : EventArgs { }
    public delegate void iGAfterCommitEditEventHandler(object sender, iGAfterCommitEditEventArgs e);
    public delegate void iGCellMouseEnterLeaveEventHandler(object sender, iGCellMouseEnterLeaveEventArgs e);
    public delegate void iGCellDoubleClickEventHandler(object sender, iGCellDoubleClickEventArgs e);
    public delegate void iGCellClickEventHandler(object sender, iGCellClickEventArgs e);
    public delegate void iGColOrderChangedEventHandler(object sender, iGColOrderChangedEventArgs e);
}
