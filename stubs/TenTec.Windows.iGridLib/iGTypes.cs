// Stand-in for the iGrid library (not served by NuGet): the enums, styles and event arguments that
// DorroTo.GroupGrid uses, written from its callers.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace TenTec.Windows.iGridLib
{
    public enum iGSortOrder { None, Ascending, Descending }
    public enum iGSortType { Default, ByValue, ByText, ByImageIndex, Custom, CustomCompareMethod, String, ByAuxValue, DateTimeOutlookStyle, CaseSensitive, UserDefined = Custom }
    public enum iGRowType { Normal, AutoGroupRow, AutoGroup = AutoGroupRow, DataRow = Normal, FirstLevel = AutoGroupRow }
    /// <summary>NotSet: the style leaves the type to the row's or column's style.</summary>
    public enum iGCellType { NotSet, Text, Check, CheckBox = Check, Bool }
    public enum iGBool { NotSet, True, False }
    [Flags] public enum iGCellFlags { None = 0, DisplayText = 1, DisplayImage = 2 }
    public enum iGStringTrimming { None, Character, Word, EllipsisCharacter, EllipsisWord, EllipsisPath }
    public enum iGSelectionMode { None, One, MultiSimple, MultiExtended }
    public enum iGElemControl { None, CheckBox }
    public enum iGContentAlignment { TopLeft, TopCenter, TopRight, MiddleLeft, MiddleCenter, MiddleRight, BottomLeft, BottomCenter, BottomRight }

    public enum iGRowResizeMode { None, ColumnHeaderAndRows, NotAllowed }
    public enum iGRowSelectionInCellModeTypes { None, CurCellRow, SingleRow, MultipleRows }
    [Flags] public enum iGStringFormatFlags { None = 0, WordBreak = 1, WordWrap = 2, EndEllipsis = 4 }
    [Flags] public enum iGCellTypeFlags { None = 0, NoTextEdit = 1, DisplayStringCollection = 2, DropDownControl = 4, EditEnabled = 8 }
    public enum iGBorderStyle { None, Flat, System }
    public enum iGEmptyStringAs { EmptyString, Null, DBNull, Empty = EmptyString }
    [Flags] public enum iGHdrHotTrackFlags { None = 0 }
    [Flags] public enum iGHdrAutoHeightFlags { None = 0, All = 1 }
    public enum iGPressedMouseMoveMode { None }
    [Flags] public enum iGTreeButtonState { Hidden = 0, Visible = 1, Collapsed = 2 }
    public enum iGAutoWidthColMode { None, ColHeader }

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
        public iGBool Selectable { get; set; }
        public iGCellFlags Flags { get; set; } = iGCellFlags.DisplayText;
        public iGStringTrimming TextTrimming { get; set; }
        public iGEmptyStringAs EmptyStringAs { get; set; }
        public Color ForeColor { get; set; }
        public string Name { get; set; }
        public iGCellStyle Clone() { return (iGCellStyle)MemberwiseClone(); }
        public IFormatProvider FormatProvider { get; set; }
        public string FormatString { get; set; }
        public IiGDropDownControl DropDownControl { get; set; }
        public iGCellTypeFlags TypeFlags { get; set; }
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
        public string Name { get; set; }
        public Font Font { get; set; }
        public iGColHdrFlags Flags { get; set; } = iGColHdrFlags.DisplayText;
    }
    [Flags] public enum iGColHdrFlags { None = 0, DisplayText = 1, DisplayImage = 2 }

    public class iGColHdrStyleDesign : iGColHdrStyle { }
    public class iGCellStyleDesign : iGCellStyle { }
    public class iGFrozenArea { public int ColCount { get; set; } public int RowCount { get; set; } public iGPenStyle ColsEdge { get; } = new iGPenStyle(); }

    public class iGColPattern
    {
        public string Key { get; set; }
        public object Text { get; set; }
        /// <summary>A column's width unless one is given: the designer's patterns and the grid's DefaultCol leave it.</summary>
        public int Width { get; set; } = 100;
        public iGColHdrStyle ColHdrStyle { get; set; } = new iGColHdrStyle();
        public bool AllowGrouping { get; set; } = true;
        public bool AllowMoving { get; set; } = true;
        public iGCellStyle CellStyle { get; set; } = new iGCellStyle();
        public bool AllowSizing { get; set; } = true;
        public bool ShowWhenGrouped { get; set; }
        public iGSortType SortType { get; set; }
        public bool CustomGrouping { get; set; }
        public bool Visible { get; set; } = true;
        public int MinWidth { get; set; }
        public int MaxWidth { get; set; }
        public iGSortOrder SortOrder { get; set; }
        public iGColPattern Clone() { iGColPattern p = (iGColPattern)MemberwiseClone(); p.CellStyle = CellStyle == null ? null : CellStyle.Clone(); return p; }
    }

    /// <summary>A cell as the designer lays it out: its value and style, given to AddRange with the row patterns.</summary>
    public class iGCellPattern
    {
        public object Value { get; set; }
        public iGCellStyle Style { get; set; }
    }

    public class iGRowPattern
    {
        public bool Expanded { get; set; } = true;
        public iGCellStyle CellStyle { get; set; } = new iGCellStyle();
        public int Height { get; set; }
        public int NormalCellHeight { get; set; }
        public int Level { get; set; }
        public iGTreeButtonState TreeButton { get; set; }
        /// <summary>The key a row added with this pattern takes (where the pattern gives one).</summary>
        public string Key { get; set; }
        public iGRowPattern Clone() { iGRowPattern p = (iGRowPattern)MemberwiseClone(); p.CellStyle = CellStyle == null ? null : CellStyle.Clone(); return p; }
    }
    public class iGRowHeader { public bool Visible { get; set; } public int Width { get; set; } }
    public class iGTreeLines { public Color Color { get; set; } public bool Visible { get; set; } = true; }
    public class iGGroupBox { public bool Visible { get; set; } }
    public class iGScrollBar { public int Value { get; set; } public int Maximum { get; set; } public int SmallChange { get; set; } = 1; }
    public class iGPenStyle
    {
        public iGPenStyle() { }
        public iGPenStyle(Color color, int width, System.Drawing.Drawing2D.DashStyle dashStyle) { Color = color; Width = width; DashStyle = dashStyle; }
        public int Width { get; set; } = 1;
        public Color Color { get; set; }
        public System.Drawing.Drawing2D.DashStyle DashStyle { get; set; }
    }

    public class iGGridLines
    {
        public iGPenStyle Vertical { get; set; } = new iGPenStyle();
        public iGPenStyle VerticalLastCol { get; set; } = new iGPenStyle();
        public iGPenStyle Horizontal { get; set; } = new iGPenStyle();
        public iGPenStyle HorizontalLastRow { get; set; } = new iGPenStyle();
        public iGPenStyle GroupRows { get; set; } = new iGPenStyle();
        public iGGridLinesMode Mode { get; set; }
    }
    public enum iGGridLinesMode { None, Vertical, Horizontal, Both }

    public class iGCustomGroupValueEventArgs : EventArgs
    {
        public int RowIndex { get; set; }
        public int ColIndex { get; set; }
        public object Value { get; set; }
    }

    public delegate void iGCustomGroupValueEventHandler(object sender, iGCustomGroupValueEventArgs e);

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
    public class iGColHdrMouseEnterLeaveEventArgs : EventArgs { public iGColHdrMouseEnterLeaveEventArgs(int colIndex) { ColIndex = colIndex; } public int ColIndex { get; } }
    public delegate void iGColHdrMouseEnterLeaveEventHandler(object sender, iGColHdrMouseEnterLeaveEventArgs e);
    public class iGCellMouseMoveEventArgs : iGCellEventArgs { public iGCellMouseMoveEventArgs(int r, int c) : base(r, c) { } }
    public delegate void iGCellMouseMoveEventHandler(object sender, iGCellMouseMoveEventArgs e);
    public class iGCellDoubleClickEventArgs : iGCellEventArgs { public iGCellDoubleClickEventArgs(int r, int c) : base(r, c) { } }
    public class iGCellClickEventArgs : iGCellEventArgs { public iGCellClickEventArgs(int r, int c) : base(r, c) { } public iGElemControl ElemControl { get; set; } }
    public class iGColOrderChangedEventArgs : EventArgs { }
    public delegate void iGAfterCommitEditEventHandler(object sender, iGAfterCommitEditEventArgs e);
    public delegate void iGCellMouseEnterLeaveEventHandler(object sender, iGCellMouseEnterLeaveEventArgs e);
    public delegate void iGCellDoubleClickEventHandler(object sender, iGCellDoubleClickEventArgs e);
    public delegate void iGCellClickEventHandler(object sender, iGCellClickEventArgs e);
    public delegate void iGColOrderChangedEventHandler(object sender, iGColOrderChangedEventArgs e);
    public delegate void iGCustomSortEventHandler(object sender, iGCustomSortEventArgs e);

    // The drop-down editor a cell or column shows (CenterpointQuoteControls' date and text pop-ups).
    public interface IiGDropDownControl
    {
        object GetItemByValue(object value, bool firstByOrder);
        object GetItemValue(object item);
        object GetItemByText(string text);
        int GetItemImageIndex(object item);
        Control GetDropDownControl(iGrid grid, Font font, Type interfaceType);
        void OnShow();
        void OnShowing();
        void OnHide();
        object SelectedItem { get; set; }
        int Width { get; }
        int Height { get; }
        ImageList ImageList { get; }
        bool Sizeable { get; }
        bool CommitOnHide { get; }
        bool AutoSubstitution { get; }
        bool HideColHdrDropDown { get; }
        bool CloseButton { get; }
        string Text { get; }
    }
    public enum iGEditResult { Default, Proceed, Cancel }
    public class iGBeforeCommitEditEventArgs : iGCellEventArgs
    {
        public iGBeforeCommitEditEventArgs(int r, int c, object newValue) : base(r, c) { NewValue = newValue; }
        /// <summary>An edit with its text, value, image and drop-down item (the last argument: none of the callers gives one).</summary>
        public iGBeforeCommitEditEventArgs(int r, int c, string newText, object newValue, int newImageIndex, object newDropDownControlItem, object newAuxValue) : base(r, c)
        { NewText = newText; NewValue = newValue; NewImageIndex = newImageIndex; NewDropDownControlItem = newDropDownControlItem; }
        public object NewValue { get; set; }
        public int NewImageIndex { get; set; } = -1;
        public object NewDropDownControlItem { get; set; }
        public string NewText { get; set; }
        public iGEditResult Result { get; set; }
    }
    public class iGColHdrClickEventArgs : EventArgs
    {
        public iGColHdrClickEventArgs(int colIndex) { ColIndex = colIndex; }
        public int ColIndex { get; }
        /// <summary>False: the grid does not sort by the clicked column itself.</summary>
        public bool DoDefault { get; set; } = true;
    }
    public class iGAfterAutoGroupRowCreatedEventArgs : EventArgs
    {
        public iGAfterAutoGroupRowCreatedEventArgs(int autoGroupRowIndex, int groupedRowIndex, int groupedColIndex)
        { AutoGroupRowIndex = autoGroupRowIndex; GroupedRowIndex = groupedRowIndex; GroupedColIndex = groupedColIndex; }
        public int AutoGroupRowIndex { get; }
        public int GroupedRowIndex { get; }
        public int GroupedColIndex { get; }
    }
    public delegate void iGBeforeCommitEditEventHandler(object sender, iGBeforeCommitEditEventArgs e);
    public delegate void iGColHdrClickEventHandler(object sender, iGColHdrClickEventArgs e);
    public delegate void iGAfterAutoGroupRowCreatedEventHandler(object sender, iGAfterAutoGroupRowCreatedEventArgs e);
    public class iGAfterRowStateChangedEventArgs : EventArgs
    {
        public iGAfterRowStateChangedEventArgs(int rowIndex) { RowIndex = rowIndex; }
        public iGAfterRowStateChangedEventArgs(int rowIndex, bool expanded) { RowIndex = rowIndex; Expanded = expanded; }
        public int RowIndex { get; }
        public bool Expanded { get; }
    }
    public delegate void iGAfterRowStateChangedEventHandler(object sender, iGAfterRowStateChangedEventArgs e);
    public class iGStartDragCellEventArgs : iGCellEventArgs { public iGStartDragCellEventArgs(int r, int c) : base(r, c) { } }
    public delegate void iGStartDragCellEventHandler(object sender, iGStartDragCellEventArgs e);
    // The list a cell drops down (029's pricing profile grid), its items value and text.
    public class iGDropDownListItem
    {
        public iGDropDownListItem(object value, string text) { Value = value; Text = text; }
        public iGDropDownListItem() { }
        public object Value { get; set; }
        public string Text { get; set; }
    }
    public class iGDropDownListItemCollection : System.Collections.Generic.List<iGDropDownListItem>
    {
        public iGDropDownListItem Add(object value, string text) { iGDropDownListItem item = new iGDropDownListItem(value, text); Add(item); return item; }
        /// <summary>A value shown as its own text.</summary>
        public iGDropDownListItem Add(object value) { return Add(value, value == null ? string.Empty : value.ToString()); }
    }
    public class iGDropDownList : IiGDropDownControl
    {
        public iGDropDownListItemCollection Items { get; } = new iGDropDownListItemCollection();
        public bool AutoSubstitution { get; set; }
        // As a cell's drop-down: its items looked up by value or text; the stand-in shows no list of its own.
        object IiGDropDownControl.GetItemByValue(object value, bool firstByOrder) { return Items.Find(i => Equals(i.Value, value)); }
        public object GetItemByText(string text) { return Items.Find(i => i.Text == text); }
        int IiGDropDownControl.GetItemImageIndex(object item) { return -1; }
        object IiGDropDownControl.GetItemValue(object item) { return item == null ? null : ((iGDropDownListItem)item).Value; }
        Control IiGDropDownControl.GetDropDownControl(iGrid grid, Font font, Type interfaceType) { return null; }
        void IiGDropDownControl.OnShow() { }
        void IiGDropDownControl.OnShowing() { }
        void IiGDropDownControl.OnHide() { }
        public object SelectedItem { get; set; }
        int IiGDropDownControl.Width { get { return 0; } }
        int IiGDropDownControl.Height { get { return 0; } }
        ImageList IiGDropDownControl.ImageList { get { return null; } }
        bool IiGDropDownControl.Sizeable { get { return false; } }
        bool IiGDropDownControl.CommitOnHide { get { return true; } }
        bool IiGDropDownControl.AutoSubstitution { get { return AutoSubstitution; } }
        bool IiGDropDownControl.HideColHdrDropDown { get { return false; } }
        bool IiGDropDownControl.CloseButton { get { return false; } }
        string IiGDropDownControl.Text { get { return null; } }
    }
    public class iGRequestEditEventArgs : iGCellEventArgs
    {
        public iGRequestEditEventArgs(int r, int c, char keyChar, string text) : base(r, c) { KeyChar = keyChar; Text = text; }
        public char KeyChar { get; }
        public string Text { get; set; }
        public bool DoDefault { get; set; } = true;
    }
    public class iGTextBoxTextChangedEventArgs : iGCellEventArgs { public iGTextBoxTextChangedEventArgs(int r, int c) : base(r, c) { } }
    public class iGTextBoxFilterCharEventArgs : iGCellEventArgs
    {
        public iGTextBoxFilterCharEventArgs(int r, int c, char ch) : base(r, c) { Char = ch; }
        public char Char { get; set; }
    }
    public class iGRowHdrClickEventArgs : EventArgs
    {
        public iGRowHdrClickEventArgs(int rowIndex) { RowIndex = rowIndex; }
        public int RowIndex { get; }
    }
    /// <summary>The grid actions PerformAction runs.</summary>
    public enum iGActions { ClearRowsSelection, ClearCellsSelection, SelectNone, MarkNone, ClearAllRowsSelection, ClearAllCellsSelection }
    public delegate void iGRequestEditEventHandler(object sender, iGRequestEditEventArgs e);
    public delegate void iGTextBoxTextChangedEventHandler(object sender, iGTextBoxTextChangedEventArgs e);
    public delegate void iGTextBoxFilterCharEventHandler(object sender, iGTextBoxFilterCharEventArgs e);
    public delegate void iGRowHdrClickEventHandler(object sender, iGRowHdrClickEventArgs e);
}
