// Stand-in for the iGrid control (not served by NuGet): a grid of rows, keyed columns and cells with
// selection and sort/group lists, written from the callers in DorroTo.GroupGrid. It paints the column headers and the
// rows' texts and selects a row on a click.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TenTec.Windows.iGridLib
{
    public class iGrid : Control, ISupportInitialize
    {
        private readonly List<iGRow> m_oSelected = new List<iGRow>();
        private int m_iCurRow = -1;

        public iGrid()
        {
            Rows = new iGRowCollection(this);
            Cols = new iGColCollection(this);
            Cells = new iGCellCollection(this);
            Header = new iGHeader(this);
            SelectedRows = new ReadOnlyCollection<iGRow>(m_oSelected);
            SortObject.Grid = this;
            GroupObject.Grid = this;
        }

        public iGRowCollection Rows { get; }
        public iGColCollection Cols { get; }
        public iGCellCollection Cells { get; }
        public ReadOnlyCollection<iGRow> SelectedRows { get; }
        public iGSortObject SortObject { get; } = new iGSortObject();
        public iGSortObject GroupObject { get; } = new iGSortObject();
        public iGGroupBox GroupBox { get; } = new iGGroupBox();
        public iGRowPattern DefaultAutoGroupRow { get; } = new iGRowPattern();
        public iGColPattern DefaultCol { get; } = new iGColPattern();
        public iGGridLines GridLines { get; } = new iGGridLines();
        public iGScrollBar VScrollBar { get; } = new iGScrollBar();
        public ImageList ImageList { get; set; }
        public bool UseXPStyles { get; set; }
        public bool RowMode { get; set; }
        public iGSelectionMode SelectionMode { get; set; }

        private int m_iCurCol = -1;
        public void SetCurRow(int rowIndex)
        {
            bool changed = m_iCurRow != rowIndex;
            m_iCurRow = rowIndex;
            if (changed) CurRowChanged?.Invoke(this, EventArgs.Empty);
        }
        public void SetCurCell(int rowIndex, int colIndex) { m_iCurCol = colIndex; SetCurRow(rowIndex); }
        public void SetCurCell(int rowIndex, string colKey) { iGCol col = Cols[colKey]; SetCurCell(rowIndex, col == null ? -1 : col.Index); }
        public iGCell CurCell { get { iGRow row = CurRow; return row == null || m_iCurCol < 0 || m_iCurCol >= Cols.Count ? null : row.Cells[m_iCurCol]; } set { if (value == null) SetCurCell(-1, -1); else SetCurCell(value.RowIndex, value.ColIndex); } }
        public event EventHandler CurRowChanged;
        public event iGCustomSortEventHandler CustomSort;
        public iGRowPattern DefaultRow { get; } = new iGRowPattern();
        public iGRowHeader RowHeader { get; } = new iGRowHeader();
        public iGBorderStyle BorderStyle { get; set; }
        public event iGBeforeCommitEditEventHandler BeforeCommitEdit;
        /// <summary>The stand-in edits no cell in place: there is never an edit to commit or cancel.</summary>
        public bool CommitEditCurCell() { return true; }
        public void CancelEditCurCell() { }
        public iGTreeLines TreeLines { get; } = new iGTreeLines();
        public iGCol TreeCol { get; set; }
        public bool AutoResizeCols { get; set; }
        public iGAutoWidthColMode AutoWidthColMode { get; set; }
        public iGPressedMouseMoveMode PressedMouseMoveMode { get; set; }
        public Color SelCellsBackColorNoFocus { get; set; }
        public Color SelCellsForeColorNoFocus { get; set; }
        public bool SortByLevels { get; set; }
        // It measures no text, so the columns keep their widths.
        public void DoAutoResizeCols() { }
        public iGRow CurRow { get { return m_iCurRow < 0 || m_iCurRow >= Rows.Count ? null : Rows[m_iCurRow]; } set { SetCurRow(value == null ? -1 : value.Index); } }
        /// <summary>The text box the grid edits a cell's text in.</summary>
        public TextBox TextBox { get; } = new TextBox();
        /// <summary>
        /// Of the events declared on this class, the stub itself raises only CurRowChanged,
        /// SelectionChanged, BeforeContentsGrouped and AfterContentsGrouped. RequestEdit, the text
        /// box events, the click, double-click, mouse, header, row state, drag and commit events
        /// are never raised here, whereas iGrid raises them on the matching user action or edit.
        /// </summary>
        public event iGRequestEditEventHandler RequestEdit;
        public event iGTextBoxTextChangedEventHandler TextBoxTextChanged;
        public event iGTextBoxFilterCharEventHandler TextBoxFilterChar;
        public event iGRowHdrClickEventHandler RowHdrClick;
        /// <summary>Clears the row or cell selection (the stand-in selects whole rows).</summary>
        public void PerformAction(iGActions action)
        {
            foreach (iGRow row in Rows)
                row.Selected = false;
        }
        public Color BackColorEvenRows { get; set; }
        public Color BackColorOddRows { get; set; }
        public iGFrozenArea FrozenArea { get; } = new iGFrozenArea();
        public iGRowResizeMode RowResizeMode { get; set; }
        public iGRowSelectionInCellModeTypes RowSelectionInCellMode { get; set; }
        public int RowTextStartColNear { get; set; }
        public iGHeader Header { get; }
        public event iGAfterCommitEditEventHandler AfterCommitEdit;
        public event iGCellMouseEnterLeaveEventHandler CellMouseEnter;
        public event iGColHdrMouseEnterLeaveEventHandler ColHdrMouseEnter;
        public event iGColHdrMouseEnterLeaveEventHandler ColHdrMouseLeave;
        public event iGCellMouseMoveEventHandler CellMouseMove;
        public event iGCellDoubleClickEventHandler CellDoubleClick;
        public event iGCellClickEventHandler CellClick;
        public event iGColOrderChangedEventHandler ColOrderChanged;
        public event iGAfterRowStateChangedEventHandler AfterRowStateChanged;
        public event iGStartDragCellEventHandler StartDragCell;
        public event iGAfterAutoGroupRowCreatedEventHandler AfterAutoGroupRowCreated;
        public event iGColHdrClickEventHandler ColHdrClick;
        /// <summary>The text line under each row (one cell per row).</summary>
        public iGRowTextCol RowTextCol { get; } = new iGRowTextCol();
        /// <summary>Whether the text line under each row shows.</summary>
        public bool RowTextVisible { get; set; }
        /// <summary>Sorts the rows by the first column of SortObject, if any.</summary>
        public void Sort()
        {
            // Only the first sort item is used here, compared by value whatever its SortType. The
            // stub raises neither CustomSort nor the contents-sorted events. iGrid sorts by every
            // item of SortObject in turn.
            if (SortObject.Count > 0)
                Rows.SortBy(Cols[SortObject[0].ColIndex], SortObject[0].SortOrder);
        }

        public bool ReadOnly { get; set; }
        public bool SingleClickEdit { get; set; }
        public bool HighlightSelCells { get; set; } = true;
        public bool UniqueKeys { get; set; }
        public event EventHandler SelectionChanged;

        /// <summary>The cells of the selected rows, row by row.</summary>
        public ReadOnlyCollection<iGCell> SelectedCells
        {
            get
            {
                var cells = new List<iGCell>();
                foreach (iGRow row in m_oSelected)
                    foreach (iGCol col in Cols) cells.Add(row.GetCell(col));
                return cells.AsReadOnly();
            }
        }

        // Grouping only tells the subclass; the rows are painted again after an update.
        public void BeginUpdate() { }
        public void EndUpdate() { Invalidate(); }
        public void Group()
        {
            // In this stub Group only raises the two events and inserts no group rows, so the rows
            // stay as they are. iGrid's Group builds auto group rows for the columns in
            // GroupObject.
            OnBeforeContentsGrouped(EventArgs.Empty);
            OnAfterContentsGrouped(EventArgs.Empty);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }

        internal void DeselectRows(IEnumerable<iGRow> rows)
        {
            bool changed = false;
            foreach (iGRow row in rows)
                changed |= row.ClearSelected() && m_oSelected.Remove(row);
            if (!changed) return;
            OnSelectionChanged(EventArgs.Empty);
            Invalidate();
        }

        internal void SetSelected(iGRow row, bool selected)
        {
            if (selected) m_oSelected.Add(row); else m_oSelected.Remove(row);
            OnSelectionChanged(EventArgs.Empty);
            Invalidate();
        }

        /// <summary>Paints the column headers and the visible rows' texts (a group row: its row text), the selected rows highlighted.</summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            const TextFormatFlags flags = TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix;
            int top = CellsAreaBounds.Y;
            if (Header.Visible)
            {
                e.Graphics.FillRectangle(SystemBrushes.Control, 0, 0, Width, top);
                int left = 0;
                foreach (iGCol col in Cols)
                {
                    if (!col.Visible) continue;
                    TextRenderer.DrawText(e.Graphics, Convert.ToString(col.Text), Font, new Rectangle(left + 2, 0, col.Width - 2, top), ForeColor, flags);
                    left += col.Width;
                }
            }
            foreach (iGRow row in Rows)
            {
                if (!row.Visible) continue;
                Rectangle bounds = new Rectangle(0, row.Y, Width, row.ShownHeight);
                if (bounds.Y > Height) break;
                Color fore = row.Selected ? SystemColors.HighlightText : ForeColor;
                if (row.Selected) e.Graphics.FillRectangle(SystemBrushes.Highlight, bounds);
                int left = row.Level * 16;
                if (row.Type == iGRowType.AutoGroupRow)
                {
                    TextRenderer.DrawText(e.Graphics, row.RowTextCell.Text, Font, new Rectangle(left + 2, bounds.Y, Width - left, bounds.Height), fore, flags);
                    continue;
                }
                foreach (iGCol col in Cols)
                {
                    if (!col.Visible) continue;
                    TextRenderer.DrawText(e.Graphics, row.Cells[col.Index].Text, Font, new Rectangle(left + 2, bounds.Y, col.Width - 2, bounds.Height), fore, flags);
                    left += col.Width;
                }
            }
        }

        /// <summary>A left click on a row makes it the one selected and current row.</summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            iGRow row = Rows.FromY(e.Y);
            // SelectionMode and the modifier keys are not consulted in this stub, so a Ctrl or
            // Shift click still leaves exactly one row selected. iGrid's multi-selection modes add
            // to or extend the selection instead.
            if (e.Button != MouseButtons.Left || row == null || !row.Selectable) return;
            foreach (iGRow selected in m_oSelected.ToArray())
                if (selected != row) selected.Selected = false;
            row.Selected = true;
            SetCurRow(row.Index);
        }

        protected virtual void OnSelectionChanged(EventArgs e) { SelectionChanged?.Invoke(this, e); }
        protected virtual void OnBeforeContentsSorted(EventArgs e) { BeforeContentsSorted?.Invoke(this, e); }
        protected virtual void OnAfterContentsSorted(EventArgs e) { AfterContentsSorted?.Invoke(this, e); }
        protected virtual void OnBeforeContentsGrouped(EventArgs e) { BeforeContentsGrouped?.Invoke(this, e); }
        protected virtual void OnAfterContentsGrouped(EventArgs e) { AfterContentsGrouped?.Invoke(this, e); }
        public event EventHandler BeforeContentsSorted;
        public event EventHandler AfterContentsSorted;
        public event EventHandler BeforeContentsGrouped;
        public event EventHandler AfterContentsGrouped;
        public event iGCustomGroupValueEventHandler CustomGroupValue;
        public event iGCellMouseEnterLeaveEventHandler CellMouseLeave;
        /// <summary>The styles of the group rows, one a grouping level.</summary>
        public iGCellStyle[] GroupRowLevelStyles { get; set; } = new iGCellStyle[0];
        /// <summary>The stand-in edits no cell in place.</summary>
        public bool IsEditing { get { return false; } }
        /// <summary>The area under the column header where the rows are drawn.</summary>
        public Rectangle CellsAreaBounds { get { int top = Header.Visible ? (Header.Height > 0 ? Header.Height : Font.Height + 6) : 0; return new Rectangle(0, top, Width, Math.Max(0, Height - top)); } }
        /// <summary>
        /// These hooks are empty in this stub and nothing here calls them, so CustomSort and
        /// CustomGroupValue are never raised and no cell gets dynamic formatting. iGrid calls them
        /// while sorting, grouping, drawing cells and on a mouse press in a cell.
        /// </summary>
        protected virtual void OnCustomSort(iGCustomSortEventArgs e) { }
        protected virtual void OnCustomGroupValue(iGCustomGroupValueEventArgs e) { }
        protected virtual void OnCellDynamicFormatting(iGCellDynamicFormattingEventArgs e) { }
        protected virtual void OnCellMouseDown(iGCellMouseDownEventArgs e) { }
    }

    /// <summary>The column header: one row of header cells, one a column.</summary>
    public class iGHeader
    {
        private readonly iGrid m_oGrid;
        private readonly Dictionary<iGCol, iGCell> m_oCells = new Dictionary<iGCol, iGCell>();
        internal iGHeader(iGrid grid) { m_oGrid = grid; }
        public int Height { get; set; }
        public bool Visible { get; set; } = true;
        public bool AllowPress { get; set; } = true;
        public iGHdrHotTrackFlags HotTrackFlags { get; set; }
        public iGHdrAutoHeightFlags AutoHeightFlags { get; set; }
        public void AutoHeight() { }
        public iGCell this[int rowIndex, int colIndex] { get { return GetCell(colIndex); } }
        public iGHeader Cells { get { return this; } }
        internal iGCell GetCell(int colIndex)
        {
            iGCol col = m_oGrid.Cols[colIndex];
            iGCell cell;
            if (!m_oCells.TryGetValue(col, out cell)) m_oCells[col] = cell = new iGCell(null, col);
            return cell;
        }
    }

    public class iGCol
    {
        internal iGCol(string key, object text, int index) { Key = key; Text = text; Index = index; Order = index; }

        public bool Visible { get; set; } = true;
        public iGColHdrStyle ColHdrStyle { get; set; }
        public int ImageIndex { get; set; } = -1;
        public int Order { get; set; }
        public string Key { get; set; }
        public object Text { get; set; }
        public object Tag { get; set; }
        public int Index { get; internal set; }
        public bool AllowMoving { get; set; } = true;
        public iGSortType SortType { get; set; }
        public iGSortOrder SortOrder { get; set; }
        public iGCellStyle CellStyle { get; set; } = new iGCellStyle();
        public object DefaultCellValue { get; set; }
        public int Width { get; set; }
        public int MinWidth { get; set; }
        public int MaxWidth { get; set; }
        /// <summary>
        /// Does nothing in this stub, and Cols.AutoWidth only calls it for each column, so widths
        /// stay as set. iGrid fits the column width to its contents.
        /// </summary>
        public void AutoWidth() { }
        public bool ShowWhenGrouped { get; set; }
        public bool AllowGrouping { get; set; } = true;
        public bool AllowSizing { get; set; } = true;
        public bool CustomGrouping { get; set; }
        /// <summary>The column's place in the grid's GroupObject (-1: not grouped).</summary>
        public int GroupIndex { get { return Grid == null ? -1 : Grid.GroupObject.IndexOf(Index); } }
        /// <summary>Fits the width to the cells of a row range; the stand-in measures no text.</summary>
        public void AutoWidth(int firstRowIndex, int rowCount, bool includeHeader) { }
        /// <summary>The column's cells, by row index.</summary>
        public iGColCellCollection Cells { get { return new iGColCellCollection(this); } }
        public iGrid Grid { get; internal set; }
        /// <summary>Sorts the grid's rows by this column's cell values.</summary>
        public void DoDefaultSort(Keys modifierKeys, iGSortOrder order)
        {
            SortOrder = order;
            if (Grid != null) Grid.Rows.SortBy(this, order);
        }
    }

    public class iGColCollection : IEnumerable<iGCol>
    {
        private readonly iGrid m_oGrid;
        private readonly List<iGCol> m_oCols = new List<iGCol>();
        internal iGColCollection(iGrid grid) { m_oGrid = grid; }

        public int Count { get { return m_oCols.Count; } }
        public iGCol this[int index] { get { return m_oCols[index]; } }
        public iGCol this[string key] { get { return m_oCols.Find(c => c.Key == key); } }
        public void AutoWidth() { foreach (iGCol col in m_oCols) col.AutoWidth(); }

        public iGCol Add(string key, string text, int width)
        {
            iGCol col = Add(key, text);
            col.Width = width;
            return col;
        }

        /// <summary>A column of the grid's default width (DefaultCol), as the callers that give none size it afterwards.</summary>
        public iGCol Add(string key, string text)
        {
            var col = new iGCol(key, text, m_oCols.Count) { Grid = m_oGrid, Width = m_oGrid.DefaultCol.Width };
            m_oCols.Add(col);
            return col;
        }

        public bool KeyExists(string key) { return this[key] != null; }
        public iGCol FromOrder(int order) { return m_oCols.Find(c => c.Order == order); }
        public iGCol Add() { return Add(null, null); }
        public iGCol Add(string key, string text, iGColPattern pattern)
        {
            iGCol col = Add(key, text, pattern.Width);
            col.CellStyle = pattern.CellStyle;
            col.ColHdrStyle = pattern.ColHdrStyle;
            return col;
        }
        public void AddRange(int count)
        {
            for (int i = 0; i < count; i++) Add();
        }
        public void AddRange(iGColPattern[] patterns)
        {
            foreach (iGColPattern p in patterns)
            {
                iGCol col = Add(p.Key, p.Text as string, p.Width);
                col.CellStyle = p.CellStyle;
                col.ColHdrStyle = p.ColHdrStyle;
                col.ShowWhenGrouped = p.ShowWhenGrouped;
                col.SortType = p.SortType;
                col.CustomGrouping = p.CustomGrouping;
                col.Visible = p.Visible;
            }
        }
        public void RemoveRange(int index, int count)
        {
            m_oCols.RemoveRange(index, count);
            for (int i = index; i < m_oCols.Count; i++) m_oCols[i].Index = i;
        }
        /// <summary>Sort and group items name columns, so they go with them.</summary>
        public void Clear()
        {
            m_oCols.Clear();
            m_oGrid.SortObject.Clear();
            m_oGrid.GroupObject.Clear();
        }

        public IEnumerator<iGCol> GetEnumerator() { return m_oCols.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class iGRow
    {
        private readonly iGrid m_oGrid;
        private readonly Dictionary<iGCol, iGCell> m_oCells = new Dictionary<iGCol, iGCell>();
        private bool m_bSelected;

        internal iGRow(iGrid grid)
        {
            m_oGrid = grid;
            Cells = new iGRowCellCollection(this);
            RowTextCell = new iGCell(this, null);
        }

        public int Index { get; internal set; }
        public object Tag { get; set; }
        public string Key { get; set; }
        public int Level { get; set; }
        public bool Expanded { get; set; } = true;
        public iGRowType Type { get; internal set; }
        public bool Selectable { get; set; } = true;
        public bool Sortable { get; set; } = true;
        public iGBool ReadOnly { get; set; }
        public iGRowCellCollection Cells { get; }
        public iGCell RowTextCell { get; }
        public iGCellStyle CellStyle { get; set; } = new iGCellStyle();
        public int Height { get; set; }
        public bool Visible { get; set; } = true;
        public iGTreeButtonState TreeButton { get; set; }
        public void AutoHeight() { }
        /// <summary>The row's top in the grid: the heights of the visible rows above it, under the header.</summary>
        public int Y
        {
            get
            {
                int y = m_oGrid.CellsAreaBounds.Y;
                for (int i = 0; i < Index; i++) if (m_oGrid.Rows[i].Visible) y += m_oGrid.Rows[i].ShownHeight;
                return y;
            }
        }
        /// <summary>The height the row is drawn with: its own, else one line of text.</summary>
        internal int ShownHeight { get { return Height > 0 ? Height : m_oGrid.Font.Height + 4; } }
        /// <summary>The stand-in scrolls nothing, so every row counts as shown.</summary>
        public void EnsureVisible() { }
        /// <summary>Moves the row to stand before the row now at the index (after the last row for the count).</summary>
        public void Move(int index) { m_oGrid.Rows.Move(this, index); }
        private iGRowPattern m_oPattern;
        /// <summary>Setting a pattern gives the row the pattern's style, height, level and tree button.</summary>
        public iGRowPattern Pattern
        {
            get { return m_oPattern; }
            set
            {
                m_oPattern = value;
                if (value == null) return;
                CellStyle = value.CellStyle;
                Height = value.Height;
                Level = value.Level;
                TreeButton = value.TreeButton;
                if (value.Key != null) Key = value.Key;
            }
        }

        /// <summary>Unselects the row without telling the grid; whether it was selected.</summary>
        internal bool ClearSelected()
        {
            bool wasSelected = m_bSelected;
            m_bSelected = false;
            return wasSelected;
        }

        public bool Selected
        {
            get { return m_bSelected; }
            set
            {
                if (m_bSelected == value) return;
                m_bSelected = value;
                m_oGrid.SetSelected(this, value);
            }
        }

        internal iGCell GetCell(iGCol col)
        {
            if (col == null) return null;
            iGCell cell;
            if (!m_oCells.TryGetValue(col, out cell))
                m_oCells[col] = cell = new iGCell(this, col) { Value = col.DefaultCellValue };
            return cell;
        }

        public iGrid Grid { get { return m_oGrid; } }
    }

    public class iGRowCellCollection : IEnumerable<iGCell>
    {
        private readonly iGRow m_oRow;
        internal iGRowCellCollection(iGRow row) { m_oRow = row; }

        public iGCell this[int colIndex] { get { return m_oRow.GetCell(m_oRow.Grid.Cols[colIndex]); } }
        public iGCell this[string colKey] { get { return m_oRow.GetCell(m_oRow.Grid.Cols[colKey]); } }
        public int Count { get { return m_oRow.Grid.Cols.Count; } }
        public IEnumerator<iGCell> GetEnumerator() { foreach (iGCol col in m_oRow.Grid.Cols) yield return m_oRow.GetCell(col); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class iGRowCollection : IEnumerable<iGRow>
    {
        private readonly iGrid m_oGrid;
        private readonly List<iGRow> m_oRows = new List<iGRow>();
        internal iGRowCollection(iGrid grid) { m_oGrid = grid; }

        public int Count { get { return m_oRows.Count; } }
        public iGRow this[int index] { get { return m_oRows[index]; } }

        public iGRow this[string key] { get { return m_oRows.Find(r => r.Key == key); } }
        public bool KeyExists(string key) { return this[key] != null; }
        // Rows keep one height here (nothing is measured), so fitting the rows to their texts changes nothing.
        public void AutoHeight() { }
        /// <summary>The visible row at a Y position in the grid (null above or below the rows).</summary>
        public iGRow FromY(int y) { int rowIndex, yDiff; return FromY(y, out rowIndex, out yDiff); }
        public iGRow FromY(int y, out int rowIndex, out int yDiff)
        {
            foreach (iGRow row in m_oRows)
            {
                if (!row.Visible) continue;
                int top = row.Y;
                if (y >= top && y < top + row.ShownHeight) { rowIndex = row.Index; yDiff = y - top; return row; }
            }
            rowIndex = -1; yDiff = 0;
            return null;
        }
        public iGRow Add() { return Insert(m_oRows.Count); }
        public iGRow Add(iGRowPattern pattern) { return Insert(m_oRows.Count, pattern); }
        public iGRow Insert(int index, iGRowPattern pattern)
        {
            iGRow row = Insert(index);
            row.Pattern = pattern;
            return row;
        }
        internal void SortBy(iGCol col, iGSortOrder order)
        {
            var sorted = new List<iGRow>(m_oRows);
            sorted.Sort((a, b) =>
            {
                // The column's SortType and the rows' Sortable flag are ignored here. Every row,
                // group rows included, is ordered by Comparer.Default over the cell values, and
                // Descending just negates the result.
                int r = Comparer.Default.Compare(a.Cells[col.Index].Value, b.Cells[col.Index].Value);
                return order == iGSortOrder.Descending ? -r : r;
            });
            m_oRows.Clear();
            m_oRows.AddRange(sorted);
            Renumber(0);
        }
        public void RemoveRange(int index, int count)
        {
            for (int i = 0; i < count; i++) RemoveAt(index);
        }

        /// <summary>Adds one row per pattern; the cell patterns fill the rows' cells in order, row after row.</summary>
        public void AddRange(iGRowPattern[] rowPatterns, iGCellPattern[] cellPatterns)
        {
            int cellsPerRow = rowPatterns.Length == 0 ? 0 : cellPatterns.Length / rowPatterns.Length;
            for (int r = 0; r < rowPatterns.Length; r++)
            {
                iGRow row = Add(rowPatterns[r]);
                for (int c = 0; c < cellsPerRow && c < m_oGrid.Cols.Count; c++)
                {
                    iGCellPattern cell = cellPatterns[r * cellsPerRow + c];
                    row.Cells[c].Value = cell.Value;
                    if (cell.Style != null)
                        row.Cells[c].Style = cell.Style;
                }
            }
        }

        public iGRow Insert(int index)
        {
            var row = new iGRow(m_oGrid);
            m_oRows.Insert(index, row);
            Renumber(index);
            return row;
        }

        internal void Move(iGRow row, int index)
        {
            int from = row.Index;
            m_oRows.RemoveAt(from);
            m_oRows.Insert(index > from ? index - 1 : index, row);
            Renumber(0);
        }

        public void RemoveAt(int index)
        {
            m_oRows[index].Selected = false;
            m_oRows.RemoveAt(index);
            Renumber(index);
        }

        /// <summary>The rows go together, then their selection with one SelectionChanged, so no handler sees a half-cleared grid.</summary>
        public void Clear()
        {
            List<iGRow> rows = new List<iGRow>(m_oRows);
            m_oRows.Clear();
            m_oGrid.DeselectRows(rows);
        }

        public void CollapseAll() { SetExpanded(false); }
        public void ExpandAll() { SetExpanded(true); }

        private void SetExpanded(bool expanded)
        {
            foreach (iGRow row in m_oRows)
                if (row.Type == iGRowType.AutoGroupRow) row.Expanded = expanded;
        }

        private void Renumber(int from)
        {
            for (int i = from; i < m_oRows.Count; i++) m_oRows[i].Index = i;
            m_oGrid.Invalidate();
        }

        public IEnumerator<iGRow> GetEnumerator() { return m_oRows.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class iGCellCollection : IEnumerable<iGCell>
    {
        private readonly iGrid m_oGrid;
        internal iGCellCollection(iGrid grid) { m_oGrid = grid; }

        public iGCell this[int rowIndex, int colIndex] { get { return m_oGrid.Rows[rowIndex].Cells[colIndex]; } }
        public iGCell this[int rowIndex, string colKey] { get { return m_oGrid.Rows[rowIndex].Cells[colKey]; } }
        /// <summary>The cell at a point in the grid (null outside the cells).</summary>
        public iGCell FromPoint(int x, int y)
        {
            iGRow row = m_oGrid.Rows.FromY(y);
            if (row == null) return null;
            int left = 0;
            foreach (iGCol col in m_oGrid.Cols)
            {
                if (!col.Visible) continue;
                if (x >= left && x < left + col.Width) return row.Cells[col.Index];
                left += col.Width;
            }
            return null;
        }
        public IEnumerator<iGCell> GetEnumerator() { foreach (iGRow row in m_oGrid.Rows) foreach (iGCell cell in row.Cells) yield return cell; }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class iGCell
    {
        private readonly iGCol m_oCol;
        internal iGCell(iGRow row, iGCol col) { Row = row; m_oCol = col; }

        public iGRow Row { get; }
        public int RowIndex { get { return Row == null ? -1 : Row.Index; } }
        public bool Selected { get { return Row != null && Row.Selected; } set { if (Row != null) Row.Selected = value; } }
        public iGCellTypeFlags TypeFlags { get; set; }
        public int ColIndex { get { return m_oCol == null ? -1 : m_oCol.Index; } }
        public string ColKey { get { return m_oCol == null ? null : m_oCol.Key; } }
        public object Value { get; set; }
        /// <summary>The cell's own images (ImageIndex picks one) and where it is drawn.</summary>
        public ImageList ImageList { get; set; }
        public iGContentAlignment ImageAlign { get; set; }
        public string FormatString { get; set; }
        public int ImageIndex { get; set; } = -1;
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
        public Font Font { get; set; }
        public iGContentAlignment TextAlign { get; set; }
        public iGCellType Type { get; set; }
        public iGBool ReadOnly { get; set; }
        public iGBool Enabled { get; set; }
        public iGBool Selectable { get; set; }
        public iGCellStyle Style { get; set; }
        /// <summary>The list the cell drops down (an iGDropDownList or another IiGDropDownControl).</summary>
        public IiGDropDownControl DropDownControl { get; set; }
        public Type ValueType { get; set; }
        public iGBool SingleClickEdit { get; set; }
        /// <summary>A second value the cell keeps beside the shown one (sorting by it: iGSortType.ByAuxValue).</summary>
        public object AuxValue { get; set; }
        public iGCol Col { get { return m_oCol; } }
        public iGrid Grid { get { return Row != null ? Row.Grid : m_oCol == null ? null : m_oCol.Grid; } }
        /// <summary>The cell's rectangle in the grid.</summary>
        public Rectangle Bounds
        {
            get
            {
                if (Row == null || m_oCol == null) return Rectangle.Empty;
                int left = 0;
                foreach (iGCol col in Row.Grid.Cols) { if (col == m_oCol) break; if (col.Visible) left += col.Width; }
                return new Rectangle(left, Row.Y, m_oCol.Width, Row.ShownHeight);
            }
        }

        public string Text
        {
            get
            {
                if (Value == null) return string.Empty;
                return FormatString == null ? Value.ToString() : string.Format(FormatString, Value);
            }
        }
    }

    public class iGSortItem
    {
        internal iGSortItem(int index, int colIndex, iGSortOrder order, iGSortType type)
        {
            Index = index; ColIndex = colIndex; SortOrder = order; SortType = type;
        }

        public int Index { get; }
        public int ColIndex { get; }
        public iGSortOrder SortOrder { get; set; }
        public iGSortType SortType { get; set; }
    }

    public class iGRowTextCol
    {
        public iGRowTextColCells Cells { get; } = new iGRowTextColCells();
        public bool ShowWhenGrouped { get; set; }
        public iGCellStyle CellStyle { get; set; } = new iGCellStyle();
    }

    public class iGRowTextColCells
    {
        private readonly Dictionary<int, iGCell> m_oCells = new Dictionary<int, iGCell>();
        public iGCell this[int rowIndex]
        {
            get
            {
                iGCell cell;
                if (!m_oCells.TryGetValue(rowIndex, out cell)) m_oCells[rowIndex] = cell = new iGCell(null, null);
                return cell;
            }
        }
    }

    public class iGSortObject
    {
        private readonly List<iGSortItem> m_oItems = new List<iGSortItem>();

        internal iGrid Grid { get; set; }
        public int Count { get { return m_oItems.Count; } }

        public iGSortItem Add(string colKey)
        {
            return Add(Grid.Cols[colKey].Index, iGSortOrder.Ascending, iGSortType.Default);
        }
        public iGSortItem this[int index] { get { return m_oItems[index]; } }
        public iGSortItem Add(string colKey, iGSortOrder order)
        {
            return Add(Grid.Cols[colKey].Index, order, iGSortType.Default);
        }
        public iGSortItem Add(string colKey, iGSortOrder order, iGSortType type)
        {
            return Add(Grid.Cols[colKey].Index, order, type);
        }

        public iGSortItem Add(int colIndex, iGSortOrder order)
        {
            return Add(colIndex, order, iGSortType.Default);
        }

        public iGSortItem Add(int colIndex, iGSortOrder order, iGSortType type)
        {
            var item = new iGSortItem(m_oItems.Count, colIndex, order, type);
            m_oItems.Add(item);
            return item;
        }

        public bool Contains(int colIndex) { return IndexOf(colIndex) >= 0; }
        public bool Contains(string colKey) { iGCol col = Grid.Cols[colKey]; return col != null && Contains(col.Index); }
        public int IndexOf(int colIndex) { return m_oItems.FindIndex(i => i.ColIndex == colIndex); }
        public void Clear() { m_oItems.Clear(); }
    }
    public class iGColCellCollection : System.Collections.IEnumerable
    {
        private readonly iGCol m_oCol;
        internal iGColCellCollection(iGCol col) { m_oCol = col; }
        public iGCell this[int rowIndex] { get { return m_oCol.Grid.Rows[rowIndex].Cells[m_oCol.Index]; } }
        public int Count { get { return m_oCol.Grid.Rows.Count; } }
        /// <summary>The column's cells, row by row.</summary>
        public System.Collections.IEnumerator GetEnumerator()
        {
            for (int i = 0; i < Count; i++)
                yield return this[i];
        }
    }
}
