/*
 * Extends the iGrid control with its own column model, rows loaded through formatters, checkbox
 * and selection commands for a toolbar, and a summary row under each group. Callers fill Columns,
 * then call AddRow once per record; when the column counts disagree, AddRow first rebuilds the
 * grid columns through RefreshGridColumns, which also builds the two index maps and the aggregate
 * templates and reapplies the sort and grouping. Each cell's style and value go through the row
 * formatter and then the column's CellFormatProvider. Before every sort or grouping, summary rows
 * are removed; afterwards CalculateAggregates rebuilds them and the scroll position is restored.
 * Selection changes made by code are wrapped in BeginSelecting and EndSelecting so that
 * OnSelectionChanged runs once for the whole batch.
 */
namespace DorroTo.GroupGrid {
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using DorroTo.GroupGrid.Aggregates;
    using TenTec.Windows.iGridLib;
    using System.Text;

    /// <summary>
    /// Defines a GroupGridControl.
    /// </summary>
    public partial class GroupGridControl : iGrid {
        #region Const
        /// <summary>
        /// Key of the checkbox column, which RefreshGridColumns adds first when ShowCheckBoxes is
        /// on; every check helper finds the cell by this key.
        /// </summary>
        private const string CHECK_BOX_COLUMN_KEY = "CheckBox";
        /// <summary>
        /// Key of the image column, which RefreshGridColumns always adds before the data columns;
        /// its index is kept in m_iImageColumnIndex.
        /// </summary>
        private const string IMAGE_COLUMN_KEY = "ImageColumn";
        /// <summary>
        /// Tag of summary rows. Rows are tested with a reference comparison, so only rows whose Tag
        /// is this same string instance, as CalculateAggregates assigns it, count as summary rows.
        /// </summary>
        private const string SUMMARY_ROW_TAG = "Summary";
        #endregion

        #region Members
        /// <summary>
        /// Backing field for HideGroupBox.
        /// </summary>
        private bool m_bHideGroupBox;
        /// <summary>
        /// Grid index of the image column, or -1 until RefreshGridColumns runs; AddRow and
        /// GetCellValue compare against it.
        /// </summary>
        private int m_iImageColumnIndex = -1;
        /// <summary>
        /// Set only by BeginLoading(string) and cleared by EndLoading; OnPaint draws the loading
        /// text only while it is true.
        /// </summary>
        private bool m_bLoading;
        /// <summary>
        /// When true, AddAggregates shows the group box only while the grid is grouped, and Clear
        /// and RefreshGridColumns hide it.
        /// </summary>
        private bool m_bManageGroupBox = true;
        /// <summary>
        /// Set while code changes the selection, so OnSelectionChanged skips its group expansion,
        /// the checking and the base event until EndSelecting.
        /// </summary>
        private bool m_bSelecting;
        /// <summary>
        /// Aggregate templates keyed by column key, one for each column with an AggregateAction
        /// other than None that is not a group column. CalculateAggregates never fills these; it
        /// makes fresh copies for each group through AggregateFactory.
        /// </summary>
        private Dictionary<string, IGroupAggregate> m_oAggregates = new Dictionary<string, IGroupAggregate>();
        private CheckBoxBehavior m_oCheckBoxBehavior = new CheckBoxBehavior(false);
        /// <summary>
        /// Sort or group state saved per column name by SaveSortObject. AddSortInfoToSortObject
        /// reads it when the columns are rebuilt, so a user sort can survive Clear(true).
        /// </summary>
        private Dictionary<string, SortInfo> m_oColumnSortOrder = new Dictionary<string, SortInfo>();
        /// <summary>
        /// Vertical scroll value taken before a sort or grouping and put back afterwards, once the
        /// summary rows have been rebuilt.
        /// </summary>
        private int m_iScrollPosition;
        /// <summary>
        /// Outline pen for the loading text, made in Init from BackColor at that moment and
        /// disposed in Dispose.
        /// </summary>
        private Pen m_oLoadingBackColor;
        /// <summary>
        /// Fill brush for the loading text, made in Init from ForeColor and disposed in Dispose.
        /// </summary>
        private Brush m_oLoadingForeColor;
        /// <summary>
        /// Lock object that BeginSelecting and EndSelecting hold while writing m_bSelecting.
        /// </summary>
        private object m_oSelectionLock = new object();
        /// <summary>
        /// Row-level formatter. AddRow runs it once per row, and it runs before a column's
        /// CellFormatProvider in the other format and value paths.
        /// </summary>
        private IGroupGridCellFormatter m_oRowFormatter;
        /// <summary>
        /// Toolbar items the host can place on its own tool strip; Init adds fourteen items in a
        /// fixed order.
        /// </summary>
        private List<ToolStripItem> m_oToolBarButtons = new List<ToolStripItem>();
        /// <summary>
        /// Maps a grid column index to an index in Columns, with -1 for the checkbox and image
        /// columns. With checkboxes shown, the grid columns are CheckBox, ImageColumn, then data,
        /// so the map reads -1, -1, 0, 1 and so on.
        /// </summary>
        private int[] m_oIGridColumnToGroupGridColumnIndex;
        /// <summary>
        /// Reverse map from an index in Columns to a grid column index, or -1 when the key is not
        /// among the grid columns; with checkboxes shown, Columns[0] maps to 2.
        /// </summary>
        private int[] m_oGroupGridColumnToIGridColumnIndex;
        /// <summary>
        /// Text that OnPaint draws while loading; BeginLoading() resets it to empty.
        /// </summary>
        private string m_sLoadingText = string.Empty;
        /// <summary>
        /// Marker for missing values. AddRow stores this exact instance, and OnCustomSort and
        /// CalculateAggregates recognise it by reference, not by text.
        /// </summary>
        private string m_sNotFound = "Not Found";
        #endregion

        #region Properties

        /// <summary>helper to get and set checkbox column properties
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public CheckBoxBehavior CheckBoxBehavior {
            // Creates a default behaviour with checkboxes off if the field is null, so callers
            // never get null.
            get {
                if (m_oCheckBoxBehavior == null) {
                    m_oCheckBoxBehavior = new CheckBoxBehavior(false);
                }
                return m_oCheckBoxBehavior;
            }
            set {
                // A null value is ignored and the previous behaviour stays; otherwise the six
                // check toolbar items are shown or hidden together to match ShowCheckBoxes.
                if (value != null) {
                    m_oCheckBoxBehavior = value;
                    tbCheckSeperator.Visible = value.ShowCheckBoxes;
                    tbCheckSelected.Visible = value.ShowCheckBoxes;
                    tbUncheckSelection.Visible = value.ShowCheckBoxes;
                    tbCheckAll.Visible = value.ShowCheckBoxes;
                    tbCheckNone.Visible = value.ShowCheckBoxes;
                    tbCheckLabel.Visible = value.ShowCheckBoxes;
                }
            }
        }

        /// <summary>gets al rows that have been checked.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public List<iGRow> CheckedRows {
            // Walks every row and leaves out summary rows; a row counts only when its checkbox
            // cell holds a boxed bool that is true. Returns an empty list when checkboxes are off.
            get {
                var Checked = new List<iGRow>();
                if (CheckBoxBehavior.ShowCheckBoxes) {
                    foreach (iGRow row in this.Rows) {
                        //we now use the column name instead of the indexz
                        if (row.Tag != (object)SUMMARY_ROW_TAG && row.Cells[CHECK_BOX_COLUMN_KEY].Value != null &&
                            row.Cells[CHECK_BOX_COLUMN_KEY].Value is bool &&
                            (bool)row.Cells[CHECK_BOX_COLUMN_KEY].Value)
                            Checked.Add(row);
                    }
                }
                return Checked;
            }
        }

        /// <summary>
        /// Inverts the Expanded flag of DefaultAutoGroupRow, the template iGrid uses for the group
        /// rows it creates, so true makes new groups start collapsed.
        /// </summary>
        [Browsable(true)]
        [DefaultValue(false)]
        public bool CollapseGroupsWhenLoading {
            get { return !this.DefaultAutoGroupRow.Expanded; }
            set { this.DefaultAutoGroupRow.Expanded = !value; }
        }

        /// <summary>helper to get and set column collection
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public GroupGridColumnCollection Columns { get; set; }

        /// <summary>gets or sets the visibility of the Group Box.
        /// </summary>
        [Browsable(true)]
        [DefaultValue(false)]
        public bool HideGroupBox {
            get { return m_bHideGroupBox; }
            // Setting true hides the group box and turns ManageGroupBox off; setting false only
            // stores the flag and leaves the box as it is.
            set {
                m_bHideGroupBox = value;
                if (value) {
                    base.GroupBox.Visible = !m_bHideGroupBox;
                    ManageGroupBox = false;
                }
            }
        }

        /// <summary>gets or sets if the control will manage the visibility of the Group Box. The Group Box will only show when groups are present.
        /// </summary>
        [Browsable(true)]
        [DefaultValue(true)]
        public bool ManageGroupBox {
            get { return m_bManageGroupBox; }
            // AllowGrouping on the default column is set to the opposite of this flag. Setting
            // true also clears HideGroupBox; because each setter calls the other only for its own
            // true value, the two never call each other in a loop.
            set {
                m_bManageGroupBox = value;
                this.DefaultCol.AllowGrouping = !m_bManageGroupBox;
                if (value) {
                    HideGroupBox = false;
                }
            }
        }

        /// <summary>helper to get and set formatcellprovider
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public IGroupGridCellFormatter RowFormatter {
            get { return m_oRowFormatter; }
            set { m_oRowFormatter = value; }
        }

        /// <summary>helper to get and set color array
        /// </summary>
        [Browsable(true)]
        public Color[] SummaryRowColors { get; set; }

        /// <summary>helper to get and set list toolbar buttons
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public List<ToolStripItem> ToolBarButtons {
            get { return m_oToolBarButtons; }
            private set { m_oToolBarButtons = value; }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool SortIsOverridden {
            // Set to true by OnAfterContentsSorted after any finished sort and back to false by
            // ResetSort.
            get;
            private set;
        }

        /// <summary>determines whether a sort has occurred
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public bool IsSorted {
            // Counts only SortObject; grouping lives in GroupObject and does not make this true.
            get { return base.SortObject.Count > 0; }
        }

        #endregion

        /// <summary>
        /// Field initializers have already created the toolbar items by the time Init wires them.
        /// </summary>
        public GroupGridControl() {
            Init();
        }

        /// <summary>
        /// The grid as the scheduler's screens create it, with their licence key; this grid checks no licence.
        /// </summary>
        public GroupGridControl(string licenseKey) : this() {
        }

        /// <summary>
        /// Row holds one cell info per column, and index is the caller's record number, kept as the
        /// row's Tag and Key and passed to every formatter. buttonCount is the number of extra grid
        /// columns: the image column always, plus the checkbox column.
        /// </summary>
        public void AddRow(GroupGridCellInfo[] Row, int index) {
            int buttonCount = 1;
            if (CheckBoxBehavior.ShowCheckBoxes) {
                buttonCount++;
            }
            // The grid columns are rebuilt when Row and Columns disagree in length or the grid
            // lacks the extra columns. Example: three Columns with checkboxes shown need five grid
            // columns, so a grid with four is rebuilt.
            if ((Columns.Count != Row.Length) ||
                (Columns.Count + buttonCount != base.Cols.Count)) {
                RefreshGridColumns();
            }
            iGRow NewRow = base.Rows.Add();
            NewRow.Tag = index;
            NewRow.Key = index.ToString();
            // The row format starts from a not-found value with no image. The row formatter sets
            // the row-wide style and value, most usefully an image index, once per row, and every
            // cell below uses the result.
            GroupGridCellFormat rowFormat = new GroupGridCellFormat(new CellValue(-1, m_sNotFound), index);
            if (m_oRowFormatter != null) {
                rowFormat = m_oRowFormatter.FormatAppearance(rowFormat);
                rowFormat = m_oRowFormatter.FormatValue(rowFormat);
            }
            CellValue value;
            GroupGridCellFormat format;
            CellStyle style;
            for (int i = 0; i < Row.Length; i++) {
                // CollectionIndex names the Columns entry, and the reverse map turns it into the
                // grid column, so the order of cells in Row does not have to follow Columns.
                iGCell Cell = NewRow.Cells[m_oGroupGridColumnToIGridColumnIndex[Row[i].CollectionIndex]];
                object obj2 = Row[i].Value;
                // Null and any casing of "not found" or of m_sNotFound become the m_sNotFound
                // instance itself. Custom sort and the aggregates recognise it by reference.
                if ((obj2 == null) || obj2.ToString().Equals("not found", StringComparison.OrdinalIgnoreCase) ||
                    obj2.ToString().Equals(m_sNotFound, StringComparison.OrdinalIgnoreCase)) {
                    obj2 = m_sNotFound;
                }
                // Each cell format gets the row's four style values copied in, and then the
                // column's CellFormatProvider can change them.
                format = new GroupGridCellFormat(new CellValue(-1, obj2), index);
                format = GetCellFormat(Cell.ColIndex, rowFormat, format);
                style = format.CurrentStyle;
                // Each property is assigned only when it differs from the cell's current value.
                if (Cell.ForeColor != style.ForegroundColor) {
                    Cell.ForeColor = style.ForegroundColor;
                }
                if (Cell.BackColor != style.BackgroundColor) {
                    Cell.BackColor = style.BackgroundColor;
                }
                if (Cell.TextAlign != style.TextAlign) {
                    Cell.TextAlign = style.TextAlign;
                }
                if (style.Font != null) {
                    Cell.Font = style.Font;
                }
                // The value passes through the row's image index when it is 0 or above, then the
                // cell's existing image outside the image column, then the column's FormatValue.
                value = GetCellValue(Cell, rowFormat.CurrentValue, format.CurrentValue);
                Cell.Value = value.Value;
                // When the Columns entry at position i holds DateTime values, the cell is shown
                // with the short date pattern "{0:d}".
                if (Columns[i]
                    .ValueType == typeof(DateTime)) {
                    Cell.FormatString = "{0:d}";
                }
                if (Cell.ImageIndex != value.ImageIndex) {
                    Cell.ImageIndex = value.ImageIndex;
                }
            }
            // The image column cell gets its image from the row formatter's value. That column
            // maps to -1, so no column provider runs and the cell's own image does not override
            // it; with no row formatter, the image index stays -1.
            iGCell cell = NewRow.Cells[m_iImageColumnIndex];
            value = GetCellValue(cell, rowFormat.CurrentValue, new CellValue(-1, string.Empty));
            cell.ImageIndex = value.ImageIndex;
        }

        /// <summary>begin loading changes the mouse cursor to the waiting cursor to indicate to the user that we are loading data.
        /// </summary>
        public void BeginLoading() {
            // Clears the text and shows the wait cursor but leaves m_bLoading as it was, so no
            // loading text is painted.
            m_sLoadingText = string.Empty;
            Cursor = Cursors.WaitCursor;
        }

        public void BeginLoading(string Message) {
            // Sets the text and m_bLoading, so OnPaint draws the message until EndLoading clears
            // the flag.
            m_sLoadingText = Message;
            m_bLoading = true;
            Cursor = Cursors.WaitCursor;
        }

        /// <summary>helper to check all items in the list
        /// </summary>
        public void CheckAll() {
            // Does nothing when checkboxes are off; summary rows are skipped by their tag, and
            // every other row with a checkbox cell is set to true.
            if (CheckBoxBehavior.ShowCheckBoxes) {
                foreach (iGRow row in this.Rows) {
                    if (row.Tag != (object)SUMMARY_ROW_TAG && row.Cells[CHECK_BOX_COLUMN_KEY] != null) {
                        row.Cells[CHECK_BOX_COLUMN_KEY].Value = true;
                    }
                }
            }
        }

        /// <summary>checks the selected items in the list
        /// </summary>
        public void CheckSelection() {
            CheckSelection(true);
        }

        /// <summary>helper to check or uncheck selected items in the list
        /// </summary>
        public void CheckSelection(bool Check) {
            // With InvertCheckOnSelect set, each selected row toggles instead, with a null value
            // counted as unchecked, and Check is not used.
            if (CheckBoxBehavior.ShowCheckBoxes) {
                foreach (iGRow row in this.SelectedRows) {
                    if (row.Tag != (object)SUMMARY_ROW_TAG && row.Cells[CHECK_BOX_COLUMN_KEY] != null) {
                        if (CheckBoxBehavior.InvertCheckOnSelect) {
                            if (row.Cells[CHECK_BOX_COLUMN_KEY].Value == null || !(bool)row.Cells[CHECK_BOX_COLUMN_KEY].Value) {
                                row.Cells[CHECK_BOX_COLUMN_KEY].Value = true;
                            } else {
                                row.Cells[CHECK_BOX_COLUMN_KEY].Value = false;
                            }
                        } else {
                            row.Cells[CHECK_BOX_COLUMN_KEY].Value = Check;
                        }
                    }
                }
            }
        }

        /// <summary>calls the clear method
        /// </summary>
        public void Clear() {
            // Keeps the sort and grouping so the next column rebuild can reapply them.
            Clear(true);
        }

        /// <summary>
        /// Runs in two passes. The first rebuilds the saved map and keeps only the names already
        /// saved whose grid column is still grouped or sorted. The second adds or updates an entry
        /// for each Columns entry that is grouped or sorted now. Grouping takes precedence over
        /// sorting. The first pass is skipped while no grid columns exist, so an earlier save is
        /// kept.
        /// </summary>
        private void SaveSortObject() {
            if (m_oColumnSortOrder.Count > 0 && base.Cols.Count > 0) {
                Dictionary<string, SortInfo> columnSortOrder = new Dictionary<string, SortInfo>();
                foreach (string str in m_oColumnSortOrder.Keys) {
                    // Grid columns are found by header text, which RefreshGridColumns sets from
                    // each column's Name.
                    iGCol column = GetColumnByName(str);
                    if (column != null) {
                        if (base.GroupObject.Contains(column.Index)) {
                            columnSortOrder.Add(str, new SortInfo(base.GroupObject[base.GroupObject.IndexOf(column.Index)]));
                        } else if (base.SortObject.Contains(column.Index)) {
                            columnSortOrder.Add(str, new SortInfo(base.SortObject[base.SortObject.IndexOf(column.Index)]));
                        }
                    }
                }
                m_oColumnSortOrder = columnSortOrder;
            }
            if (Columns != null && Columns.Count > 0 && base.Cols.Count > 0) {
                foreach (GroupGridColumn column2 in Columns) {
                    iGCol column3 = GetColumnByName(column2.Name);
                    if (column3 != null) {
                        if (base.GroupObject.Contains(column3.Index)) {
                            if (!m_oColumnSortOrder.ContainsKey(column2.Name)) {
                                m_oColumnSortOrder.Add(column2.Name, new SortInfo(base.GroupObject[base.GroupObject.IndexOf(column3.Index)]));
                            } else {
                                m_oColumnSortOrder[column2.Name] = new SortInfo(base.GroupObject[base.GroupObject.IndexOf(column3.Index)]);
                            }
                        } else if (base.SortObject.Contains(column3.Index)) {
                            if (!m_oColumnSortOrder.ContainsKey(column2.Name)) {
                                m_oColumnSortOrder.Add(column2.Name, new SortInfo(base.SortObject[base.SortObject.IndexOf(column3.Index)]));
                            } else {
                                m_oColumnSortOrder[column2.Name] = new SortInfo(base.SortObject[base.SortObject.IndexOf(column3.Index)]);
                            }
                        }
                    }
                }
            }

        }

        /// <summary>clears grid; unless the sort information is saved, also clears any sort that has been applied
        /// </summary>
        public void Clear(bool SaveSortInformation) {
            // The save must come before Cols.Clear below, because SaveSortObject reads the grid's
            // column indexes.
            if (SaveSortInformation) {
                SaveSortObject();
            } else {
                this.ResetSort();
            }
            if (Columns != null) {
                // Columns is emptied as well, so callers must fill it again before the next
                // AddRow.
                Columns.Clear();
            }
            base.Rows.Clear();
            base.Cols.Clear();
            if (ManageGroupBox) {
                base.GroupBox.Visible = false;
            }
            // These four group toolbar items stay hidden until AddAggregates finds a grouping.
            tsGroupSeperator.Visible = false;
            tbGroupCollapse.Visible = false;
            tbGroupExpand.Visible = false;
            tbGroupLabel.Visible = false;
        }

        /// <summary>
        /// Linear, case-sensitive scan over header text that returns the first match or null.
        /// </summary>
        private iGCol GetColumnByName(string key) {
            foreach (iGCol column in base.Cols) {
                if (key.Equals(column.Text.ToString())) {
                    return column;
                }
            }
            return null;
        }

        /// <summary>clears the selected rows
        /// </summary>
        public void ClearSelection() {
            // Wrapped in BeginSelecting and EndSelecting, so OnSelectionChanged runs once at the
            // end instead of once per row. With CheckOnSelect, clearing the selection also
            // unchecks every row.
            if (this.Rows.Count > 0) {
                BeginSelecting();
                for (var i = 0; i < this.Rows.Count; i++) {
                    this.Rows[i].Selected = false;
                    if (CheckBoxBehavior.ShowCheckBoxes && CheckBoxBehavior.CheckOnSelect) {
                        if (this.Rows[i].Cells[CHECK_BOX_COLUMN_KEY] != null) {
                            this.Rows[i].Cells[CHECK_BOX_COLUMN_KEY].Value = false;
                        }
                    }
                }
                EndSelecting();
            }
        }

        /// <summary>indicates that the loading of data has completed. This will put the cursor back to the normal cursor icon. Should always be called after BeginLoading.
        /// </summary>
        public void EndLoading() {
            m_bLoading = false;
            Cursor = Cursors.Default;
        }

        /// <summary>gets the current sort description as a human readable string.
        /// </summary>
        /// <returns></returns>
        public string GetSortDescription() {
            // Lists only SortObject entries, in sort order. Example: Name ascending then Date
            // descending gives "Name (Asc) Date (Dsc) " with a trailing space; an item with any
            // other order adds only the column text.
            StringBuilder builder = new StringBuilder();
            for (int i = 0; i < SortObject.Count; i++) {
                iGSortItem item = SortObject[i];
                iGCol col = Cols[item.ColIndex];
                string str = null;
                switch (item.SortOrder) {
                    case iGSortOrder.Ascending:
                        str = "Asc";
                        break;
                    case iGSortOrder.Descending:
                        str = "Dsc";
                        break;
                }
                builder.Append(col.Text);
                if (str != null) {
                    builder.Append(" (").Append(str).Append(")");
                }
                builder.Append(" ");
            }
            return builder.ToString();
        }

        /// <summary>helper to select all items in the list
        /// </summary>
        public void SelectAll() {
            // Selects every row. A group row is selected, then SelectChildRows selects its
            // descendants and returns the index where it stopped; subtracting 1 offsets the loop's
            // i++. Example: a group at 0 with children 1 to 3 returns 4, i becomes 3, and the loop
            // goes on at 4.
            if (this.Rows.Count > 0) {
                BeginSelecting();
                for (int i = 0; i < this.Rows.Count; i++) {
                    if (this.Rows[i].Type == iGRowType.AutoGroupRow) { //if it's a new group, select all the children as well. 
                        this.Rows[i].Selected = true;
                        i = this.SelectChildRows(this.Rows[i]) - 1;
                    } else {
                        this.Rows[i].Selected = true;
                    }
                }
                // The check needs more than one selected row, matching OnSelectionChanged, so a
                // single selected row is never checked this way.
                if (CheckBoxBehavior.ShowCheckBoxes && CheckBoxBehavior.CheckOnSelect && base.SelectedRows.Count > 1) {
                    CheckSelection();
                }
                EndSelecting();
            }
        }


        /// <summary>selects a range of items, starting at index, selecting total number of items.
        /// </summary>
        /// <param name="index"></param>
        /// <param name="total"></param>
        public void SelectRange(int index, int total) {
            if (this.Rows.Count > 0) {
                BeginSelecting();
                // n counts the rows selected so far, including those that SelectChildRows selects
                // under groups.
                int n = 0;
                // index is the first row to look at. The loop runs while n < total, so up to
                // total selectable rows can be selected. Rows that are not selectable, such as
                // summary rows, are not counted.
                for (int i = index; i < this.Rows.Count && total > n; i++) {
                    if (this.Rows[i].Type == iGRowType.AutoGroupRow) { //if it's a new group, select all the children as well. 
                        // The group row itself is not selected here. SelectChildRows is called
                        // with total, so it skips nested group rows and stops once n reaches
                        // total; i takes the index it stopped at before the loop moves on.
                        i = SelectChildRows(this.Rows[i], ref n, total);
                    } else {
                        if (this.Rows[i].Selectable) {
                            this.Rows[i].Selected = true;
                            n++;
                        }
                    }
                }
                if (CheckBoxBehavior.ShowCheckBoxes && CheckBoxBehavior.CheckOnSelect && base.SelectedRows.Count > 1) {
                    CheckSelection();
                }
                EndSelecting();
            }
        }

        /// <summary>unchecks all the items.
        /// </summary>
        public void UncheckAll() {
            // Does nothing when checkboxes are off; summary rows are skipped by their tag.
            if (CheckBoxBehavior.ShowCheckBoxes) {
                foreach (iGRow row in this.Rows) {
                    if (row.Tag != (object)SUMMARY_ROW_TAG && row.Cells[CHECK_BOX_COLUMN_KEY] != null) {
                        row.Cells[CHECK_BOX_COLUMN_KEY].Value = false;
                    }
                }
            }
        }

        /// <summary>disposes of resources that have been allocated during interactions.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing) {
            // Only the loading pen and brush made in Init belong to this control; the grid's own
            // resources are released by the base call.
            if (disposing) {
                if (m_oLoadingBackColor != null) {
                    m_oLoadingBackColor.Dispose();
                }
                if (m_oLoadingForeColor != null) {
                    m_oLoadingForeColor.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary> Occurs after rows were assigned to groups by GroupObject object of iGrid.
        /// </summary>
        protected override void OnAfterContentsGrouped(EventArgs e) {
            // Summary rows are rebuilt for the new groups before the base event runs, and the
            // scroll value taken beforehand is put back.
            this.AddAggregates();
            base.OnAfterContentsGrouped(e);
            base.VScrollBar.Value = m_iScrollPosition;
        }

        /// <summary>Occurs after rows were assigned in the current sorting order of SortObject of
        /// iGrid.</summary>
        protected override void OnAfterContentsSorted(EventArgs e) {
            // Any finished sort counts as a user sort. Saving it here lets Clear(true) and a later
            // column rebuild restore it.
            SortIsOverridden = true;
            this.SaveSortObject();
            this.AddAggregates();
            base.OnAfterContentsSorted(e);
            base.VScrollBar.Value = m_iScrollPosition;
        }

        /// <summary> Occurs before rows are grouped by GroupOnject object.
        /// </summary>
        protected override void OnBeforeContentsGrouped(EventArgs e) {
            // The scroll value is taken and the summary rows are removed first, so they are not
            // grouped like data rows; OnAfterContentsGrouped adds them back.
            m_iScrollPosition = base.VScrollBar.Value;
            this.RemoveAggregates();
            base.OnBeforeContentsGrouped(e);
        }

        /// <summary> Occurs before rows are sorted by SortObject object.
        /// </summary>
        protected override void OnBeforeContentsSorted(EventArgs e) {
            // Same reason as before grouping: summary rows would otherwise be sorted as data.
            m_iScrollPosition = base.VScrollBar.Value;
            this.RemoveAggregates();
            base.OnBeforeContentsSorted(e);
        }

        protected override void OnCustomGroupValue(iGCustomGroupValueEventArgs e) {
            // A cell holding a SortByQuoteNumber is grouped by its text; any other value gets the
            // base grouping value.
            iGCell cell = base.Cells[e.RowIndex, e.ColIndex];
            if (cell.Value.GetType() == typeof(SortByQuoteNumber)) {
                e.Value = cell.Value.ToString();
                return;
            }
            base.OnCustomGroupValue(e);
        }

        /// <summary>handles cell dynamic formatting, used to color checked cells
        /// </summary>
        /// <param name="e"></param>
        protected override void OnCellDynamicFormatting(iGCellDynamicFormattingEventArgs e) {
            // Runs only when checkboxes are shown and skips group rows and summary rows. A checked
            // row takes CheckedStyle colors, and its font when one is set. An unchecked row gets
            // the row formatter and column provider again, or, with no row formatter, the
            // control's own font and colors.
            if (CheckBoxBehavior.ShowCheckBoxes) {
                if ((base.Rows[e.RowIndex].Type != iGRowType.AutoGroupRow) &&
                    ((base.Rows[e.RowIndex].Tag == null) || ((base.Rows[e.RowIndex].Tag != null) && (base.Rows[e.RowIndex].Tag != (object)SUMMARY_ROW_TAG)))) {
                    iGCell cell = base.Cells[e.RowIndex, e.ColIndex];
                    if (cell != null) {

                        // The row's Tag is cast to int, which is the record index AddRow stores on
                        // data rows.
                        GroupGridCellFormat format = new GroupGridCellFormat(
                            new CellValue(cell.ImageIndex, cell.Text),
                            (int)cell.Row.Tag);
                        if (cell.ColKey != null) {
                            // Starts from the colors iGrid already worked out and the cell's font,
                            // taken from the cell, then the row style, then the control.
                            format.CurrentStyle.ForegroundColor = e.ForeColor;
                            format.CurrentStyle.BackgroundColor = e.BackColor;
                            format.CurrentStyle.Font = this.GetCellFont(cell);
                            if (this.CheckBoxBehavior.ShowCheckBoxes && cell.Row.Cells["CheckBox"] != null) {
                                if ((bool)cell.Row.Cells["CheckBox"].Value) {
                                    format.CurrentStyle.BackgroundColor = this.CheckBoxBehavior.CheckedStyle.BackgroundColor;
                                    format.CurrentStyle.ForegroundColor = this.CheckBoxBehavior.CheckedStyle.ForegroundColor;
                                    if (this.CheckBoxBehavior.CheckedStyle.Font != null) {
                                        format.CurrentStyle.Font = this.CheckBoxBehavior.CheckedStyle.Font;
                                    }
                                } else {
                                    if (this.m_oRowFormatter != null) {
                                        format = this.GetCellFormat(cell.ColIndex, format);
                                    } else {
                                        format.CurrentStyle.Font = this.Font;
                                        format.CurrentStyle.BackgroundColor = this.BackColor;
                                        format.CurrentStyle.ForegroundColor = this.ForeColor;
                                    }
                                }
                            }
                            e.ForeColor = format.CurrentStyle.ForegroundColor;
                            e.BackColor = format.CurrentStyle.BackgroundColor;
                            if (format.CurrentStyle.Font != null) {
                                e.Font = format.CurrentStyle.Font;
                            }
                        }
                    }
                }
            }
            base.OnCellDynamicFormatting(e);
        }

        protected override void OnCellMouseDown(iGCellMouseDownEventArgs e) {
            // Right-click only. With Shift and an existing selection, the range from the first
            // selected row to the clicked row is selected. Without Ctrl, a click outside the
            // selection clears it first. The clicked row always ends up selected and current, so a
            // context menu acts on it.
            if (e.Button == MouseButtons.Right) {
                if (e.ModifierKeys == Keys.Shift && this.SelectedRows.Count > 0) {
                    if (base.SelectedRows.Count > 0) {
                        SelectRows(base.SelectedRows[0].Index, e.RowIndex);
                    }
                } else if (!this.SelectedRows.Contains(this.Rows[e.RowIndex]) && e.ModifierKeys != Keys.Control) {
                    ClearSelection();
                }
                this.Rows[e.RowIndex].Selected = true;
                this.SetCurRow(e.RowIndex);
            }
            base.OnCellMouseDown(e);
        }

        protected override void OnKeyDown(KeyEventArgs e) {
            // Ctrl+A selects through SelectAll, so group children and CheckOnSelect are handled;
            // the key still reaches the base grid.
            if (e.Control && e.KeyCode == Keys.A) {
                this.SelectAll();
            }
            base.OnKeyDown(e);
        }

        protected override void OnCustomSort(iGCustomSortEventArgs e) {
            // The not-found marker is compared by reference. A result of 1 puts the first value
            // after the second, so not-found values go after every other value, and two of them
            // are equal.
            if (e.Value1 == (object)m_sNotFound && e.Value2 == (object)m_sNotFound) {
                e.Result = 0;
            } else if (e.Value1 == (object)m_sNotFound) {
                e.Result = 1;
            } else if (e.Value2 == (object)m_sNotFound) {
                e.Result = -1;
            } else {
                // The grid column key finds the Columns entry. When it has a SortComparer, its
                // result is negated for a descending column, unless the comparer's ToString
                // contains a fixed adapter type name. Example: a comparer returning -1 on a
                // descending column gives 1. Without a comparer, Result is left as iGrid supplied
                // it.
                string str = this.Cols[e.ColIndex].Key;
                if (this.Columns[str].SortComparer != null) {
                    e.Result = this.Columns[str].SortComparer.Compare(e.Value1, e.Value2);
                    if (this.Columns[str].SortOrder == iGSortOrder.Descending &&
                        !this.Columns[str].SortComparer.ToString().Contains("ZALDETIA.View.ViewGridAdapter")) {
                        e.Result = e.Result * -1;
                    }
                }
            }
            base.OnCustomSort(e);
        }

        protected override void OnPaint(PaintEventArgs e) {
            // The loading text is drawn over the finished grid paint.
            base.OnPaint(e);
            if (m_bLoading) {
                // Size and position come from the word "Loading", centred in the control's own
                // client coordinates.
                Size messageSize = e.Graphics.MeasureString("Loading", this.Font).ToSize();
                Point location = new Point(base.Width / 2 - messageSize.Width / 2, base.Height / 2 - messageSize.Height / 2);
                // When the clip area misses that box, the whole control is invalidated so a later
                // paint covers the message area.
                if (e.ClipRectangle.IntersectsWith(new Rectangle(location, messageSize))) {
                    using (GraphicsPath path = new GraphicsPath()) {
                        using (Graphics graphics = CreateGraphics()) {
                            // The path uses the control font's size plus 5, scaled by DPI / 96.
                            // Example: 8.25 at 96 DPI gives 13.25, which Convert.ToInt32 rounds to
                            // 13; at 144 DPI it gives 19.875, which rounds to 20.
                            path.AddString(this.m_sLoadingText, this.Font.FontFamily, (int)this.Font.Style,
                                Convert.ToInt32(((this.Font.Size + 5f) * graphics.DpiX / 96f)), location, StringFormat.GenericDefault);
                            e.Graphics.SmoothingMode = SmoothingMode.HighQuality;
                            // The path is outlined with the pen and then filled with the brush.
                            e.Graphics.DrawPath(m_oLoadingBackColor, path);
                            e.Graphics.FillPath(m_oLoadingForeColor, path);
                        }
                        return;
                    }
                } else {
                    base.Invalidate();
                }
            }
        }

        protected override void OnSelectionChanged(EventArgs e) {
            // While code selection is in progress the whole method, base event included, is
            // skipped; EndSelecting calls it once afterwards. Otherwise, any selected group row
            // selects its children, and m_bSelecting is held during this so the changes do not
            // reach this method again.
            if (!m_bSelecting) {
                if (base.SelectedRows.Count > 0) {
                    m_bSelecting = true;
                    for (int i = 0; i < base.SelectedRows.Count; i++) {
                        if (base.SelectedRows[i].Type == iGRowType.AutoGroupRow) {
                            this.SelectChildRows(base.SelectedRows[i]);
                        }
                    }
                    // With CheckOnSelect, selecting more than one row checks all selected rows.
                    if (CheckBoxBehavior.ShowCheckBoxes && CheckBoxBehavior.CheckOnSelect && base.SelectedRows.Count > 1) {
                        CheckSelection();
                    }

                    m_bSelecting = false;
                }
                base.OnSelectionChanged(e);
            }
        }

        private void AddAggregates() {
            // Each CalculateAggregates call handles one row and its subtree and returns the index
            // to go on from. Example: group 0 with data rows 1 and 2 inserts a summary row at 3
            // and returns 3; the call on row 3 finds no children and returns 4.
            if (m_oAggregates.Count > 0 && base.Rows.Count > 0) {
                for (int i = 0; i < base.Rows.Count; i = this.CalculateAggregates(base.Rows[i], m_oAggregates)) {
                }
            }
            // The group box follows the grouping only while rows exist; the toolbar group items
            // follow GroupObject in any case.
            if (ManageGroupBox && base.Rows.Count > 0) {
                base.GroupBox.Visible = base.GroupObject.Count > 0;
            }
            bool flag = base.GroupObject.Count > 0;
            tbGroupLabel.Visible = flag;
            tsGroupSeperator.Visible = flag;
            tbGroupExpand.Visible = flag;
            tbGroupCollapse.Visible = flag;
        }

        private void BeginSelecting() {
            // The lock only covers writing the flag.
            lock (m_oSelectionLock) {
                m_bSelecting = true;
            }
        }

        /// <summary>
        /// The text before the first ':' of the group row's label is taken as a column name.
        /// foundColumn is set only when that column has HideSummary true, and then no summary row
        /// is added. When the label is not a string, the exception is swallowed and the label is
        /// ignored.
        /// </summary>
        private int CalculateAggregates(iGRow row, Dictionary<string, IGroupAggregate> ParentContext) {
            bool foundColumn = false;
            string rowColumn = "";
            try {
                if (row.RowTextCell.Value != null) {
                    rowColumn = ((string)row.RowTextCell.Value).Split(':')[0];
                }
            } catch { }
            if (!string.IsNullOrEmpty(rowColumn)) {
                foreach (var column in this.Columns) {
                    if (column.Name == rowColumn) {
                        if (column.HideSummary == false) {
                            break;
                        }
                        foundColumn = true;
                        break;
                    }
                }
            }
            bool expanded = row.Expanded;
            // The row is expanded while its children are walked, and the original state is
            // restored before the final return.
            row.Expanded = true;
            int index = row.Index + 1;
            int num2 = row.Level;
            // A row with nothing after it has no children and returns the next index.
            if (index >= base.Rows.Count) {
                return index;
            }
            int num3 = base.Rows[index].Level;
            // Fresh aggregates for this group are copied from the parent's through
            // AggregateFactory, so each group level keeps its own totals.
            Dictionary<string, IGroupAggregate> dictionary = new Dictionary<string, IGroupAggregate>();
            foreach (string str in ParentContext.Keys) {
                dictionary.Add(str, AggregateFactory.GetAggregate(ParentContext[str]));
            }
            bool flag2 = false;
            // The walk continues while the following rows are deeper than this row. A nested group
            // recurses and returns the index of its summary row; that row is then skipped by its
            // tag and the walk moves past it.
            while (num3 > num2) {
                flag2 = true;
                if (base.Rows[index].Type == iGRowType.AutoGroupRow) {
                    index = this.CalculateAggregates(base.Rows[index], dictionary);
                } else {
                    if (base.Rows[index].Tag != (object)SUMMARY_ROW_TAG) {
                        foreach (string str2 in dictionary.Keys) {
                            if (base.Cols.KeyExists(str2)) {
                                object obj2 = base.Rows[index].Cells[str2].Value;
                                // Values that are the not-found instance are left out of the
                                // aggregate; other values, null included, are passed to Add.
                                if (obj2 != (object)m_sNotFound) {
                                    dictionary[str2].Add(obj2);
                                }
                            }
                        }
                    }
                    index++;
                    if (index >= base.Rows.Count) {
                        break;
                    }
                }
                num3 = base.Rows[index].Level;
            }
            // A summary row is added only when the group had at least one child and its summary is
            // not hidden. It is inserted at index, the first row after the group, or appended when
            // index + 1 reaches the row count.
            if (flag2 && !foundColumn) {
                iGRow row2;
                if (index + 1 >= base.Rows.Count) {
                    row2 = base.Rows.Add();
                } else {
                    row2 = base.Rows.Insert(index);
                }
                if (CheckBoxBehavior.ShowCheckBoxes) {
                    // The checkbox cell becomes empty text, so the summary row shows no checkbox.
                    row2.Cells[CHECK_BOX_COLUMN_KEY].Type = iGCellType.Text;
                    row2.Cells[CHECK_BOX_COLUMN_KEY].Value = string.Empty;
                }
                row2.Level = num2;
                row2.Tag = SUMMARY_ROW_TAG;
                // The color is picked by level from SummaryRowColors: with the default six colors,
                // level 0 gets LightBlue and level 7 gets LightGreen, since 7 % 6 is 1.
                row2.CellStyle.BackColor = this.SummaryRowColors[num2 % this.SummaryRowColors.Length];
                // Not selectable or sortable, so the selection walks and iGrid's sort leave it
                // alone.
                row2.Selectable = false;
                row2.Sortable = false;

                foreach (string str3 in dictionary.Keys) {
                    if (base.Cols.KeyExists(str3)) {
                        // Each aggregate's formatted text is styled through the row formatter and
                        // the column provider looked up by key. The row's string tag gives
                        // GetCellValue a row index of -1.
                        CellValue value2 = new CellValue(-1, dictionary[str3].GetFormattedValue());
                        GroupGridCellFormat format = new GroupGridCellFormat(value2, -1);
                        format = this.GetCellFormat(str3, format);
                        row2.Cells[str3].ForeColor = format.CurrentStyle.ForegroundColor;
                        row2.Cells[str3].BackColor = format.CurrentStyle.BackgroundColor;
                        row2.Cells[str3].TextAlign = format.CurrentStyle.TextAlign;
                        if (format.CurrentStyle.Font != null) {
                            row2.Cells[str3].Font = format.CurrentStyle.Font;
                        }
                        value2 = this.GetCellValue(row2.Cells[str3], format.CurrentValue);
                        row2.Cells[str3].Value = value2.Value;
                        row2.Cells[str3].ImageIndex = value2.ImageIndex;
                    }
                }
                // Returning the summary row's index lets the caller step over it on its next
                // check.
                index = row2.Index;
            }
            row.Expanded = expanded;
            return index;
        }

        private void EndSelecting() {
            // The flag is cleared before OnSelectionChanged is called, so that call does the group
            // expansion, the checking and the base event for the whole batch.
            lock (m_oSelectionLock) {
                m_bSelecting = false;
            }
            this.OnSelectionChanged(new EventArgs());
        }

        /// <summary>
        /// The font comes from the cell, then the row style, then the control, and finally the
        /// system default.
        /// </summary>
        private Font GetCellFont(iGCell Cell) {
            if (Cell.Font != null) {
                return Cell.Font;
            }
            if (Cell.Row.CellStyle.Font != null) {
                return Cell.Row.CellStyle.Font;
            }
            if (this.Font != null) {
                return this.Font;
            }
            return SystemFonts.DefaultFont;
        }

        /// <summary>
        /// Used for summary rows: the row formatter's appearance first, then the provider of the
        /// column found by key. A null key or an unknown key skips the column step.
        /// </summary>
        private GroupGridCellFormat GetCellFormat(string columnKey, GroupGridCellFormat format) {
            if (m_oRowFormatter != null) {
                format = m_oRowFormatter.FormatAppearance(format);
            }
            GroupGridColumn column;
            if ((columnKey != null) && Columns.TryGetValue(columnKey, out column) &&
                (column.CellFormatProvider != null)) {
                format = column.CellFormatProvider.FormatAppearance(format);
            }
            return format;
        }

        /// <summary>
        /// Used by AddRow. The row formatter already ran once per row, so its four style values are
        /// copied in here without calling it again; then the column provider runs, unless the grid
        /// column maps to -1.
        /// </summary>
        private GroupGridCellFormat GetCellFormat(int? gridColIndex, GroupGridCellFormat rowFormat, GroupGridCellFormat format) {
            if (rowFormat != null) {
                format.CurrentStyle.BackgroundColor = rowFormat.CurrentStyle.BackgroundColor;
                format.CurrentStyle.Font = rowFormat.CurrentStyle.Font;
                format.CurrentStyle.ForegroundColor = rowFormat.CurrentStyle.ForegroundColor;
                format.CurrentStyle.TextAlign = rowFormat.CurrentStyle.TextAlign;

            }
            if (gridColIndex.HasValue && (m_oIGridColumnToGroupGridColumnIndex[gridColIndex.Value] >= 0)) {
                GroupGridColumn column = Columns[m_oIGridColumnToGroupGridColumnIndex[gridColIndex.Value]];
                if (column.CellFormatProvider != null) {
                    format = column.CellFormatProvider.FormatAppearance(format);
                }
            }
            return format;
        }

        /// <summary>
        /// Used while painting: the row formatter and then the column provider run on every call.
        /// </summary>
        private GroupGridCellFormat GetCellFormat(int? gridColIndex, GroupGridCellFormat format) {
            if (m_oRowFormatter != null) {
                format = m_oRowFormatter.FormatAppearance(format);
            }
            if (gridColIndex.HasValue && (m_oIGridColumnToGroupGridColumnIndex[gridColIndex.Value] >= 0)) {
                GroupGridColumn column = Columns[m_oIGridColumnToGroupGridColumnIndex[gridColIndex.Value]];
                if (column.CellFormatProvider != null) {
                    format = column.CellFormatProvider.FormatAppearance(format);
                }
            }
            return format;
        }

        /// <summary>
        /// Used for summary rows. An int Tag becomes the row index, anything else gives -1. After
        /// the row formatter's FormatValue, a cell outside the image column keeps its current
        /// image, and then the column provider runs. The final image and value are copied into
        /// value, which is returned.
        /// </summary>
        private CellValue GetCellValue(iGCell cell, CellValue value) {
            int colIndex = cell.ColIndex;
            int rowIndex = -1;
            object tag = cell.Row.Tag;
            if (tag is int) {
                rowIndex = (int)tag;
            }
            GroupGridCellFormat format = new GroupGridCellFormat(value, rowIndex);
            if (m_oRowFormatter != null) {
                format = m_oRowFormatter.FormatValue(format);
                if (colIndex != m_iImageColumnIndex) {
                    int imageIndex = cell.ImageIndex;
                    if (format.CurrentValue.ImageIndex != imageIndex) {
                        format.CurrentValue.ImageIndex = imageIndex;
                    }
                }
            }
            int index = m_oIGridColumnToGroupGridColumnIndex[colIndex];
            if (index >= 0) {
                IGroupGridCellFormatter cellFormatProvider = Columns[index]
                    .CellFormatProvider;
                if (cellFormatProvider != null) {
                    format = cellFormatProvider.FormatValue(format);
                }
            }
            if (format.CurrentValue != null) {
                value.ImageIndex = format.CurrentValue.ImageIndex;
                value.Value = format.CurrentValue.Value;
            }
            return value;

        }

        /// <summary>
        /// Used by AddRow. The row formatter is not called here; rowValue is its result from
        /// AddRow. The row index is set on the format only when the cell's column has a provider.
        /// </summary>
        private CellValue GetCellValue(iGCell cell, CellValue rowValue, CellValue value) {
            int colIndex = cell.ColIndex;
            GroupGridCellFormat format = new GroupGridCellFormat(value, -1);
            if (rowValue != null) {
                if (rowValue.ImageIndex >= 0) {
                    format.CurrentValue.ImageIndex = rowValue.ImageIndex;
                }
                if (colIndex != m_iImageColumnIndex) {
                    int imageIndex = cell.ImageIndex;
                    if (format.CurrentValue.ImageIndex != imageIndex) {
                        format.CurrentValue.ImageIndex = imageIndex;
                    }
                }
            }
            // A grid column that maps to -1, such as the checkbox or image column, gets no column
            // provider.
            int index = m_oIGridColumnToGroupGridColumnIndex[colIndex];
            if (index >= 0) {
                IGroupGridCellFormatter cellFormatProvider = Columns[index]
                    .CellFormatProvider;
                if (cellFormatProvider != null) {
                    object tag = cell.Row.Tag;
                    if (tag is int) {
                        format.RowIndex = (int)tag;
                    }
                    format = cellFormatProvider.FormatValue(format);
                }
            }
            if (format.CurrentValue != null) {
                value.ImageIndex = format.CurrentValue.ImageIndex;
                value.Value = format.CurrentValue.Value;
            }
            return value;

        }

        /// <summary>
        /// The group toolbar items start hidden until AddAggregates finds a grouping, and the check
        /// items until a CheckBoxBehavior with checkboxes is set; the select items are always
        /// shown.
        /// </summary>
        private void Init() {
            Columns = new GroupGridColumnCollection();
            if (this.Font == null) {
                this.Font = SystemFonts.DefaultFont;
            }
            // A GDI+ pen of width 0 draws the thinnest possible line.
            m_oLoadingBackColor = new Pen(this.BackColor, 0f);
            m_oLoadingForeColor = new SolidBrush(this.ForeColor);
            tbGroupExpand.Visible = false;
            tbGroupCollapse.Visible = false;
            tsGroupSeperator.Visible = false;
            tbGroupLabel.Visible = false;
            tbGroupLabel.Image = Properties.Resources.XPGroup.ToBitmap();
            tbGroupExpand.Click += new EventHandler(this.tbExpand_Click);
            tbGroupCollapse.Click += new EventHandler(this.tbCollapse_Click);
            tbCheckSelected.Visible = false;
            tbUncheckSelection.Visible = false;
            tbCheckSeperator.Visible = false;
            tbCheckLabel.Image = Properties.Resources.XPChecked_revised.ToBitmap();
            tbCheckLabel.Visible = false;
            tbCheckAll.Visible = false;
            tbCheckNone.Visible = false;

            tbCheckSelected.Click += new EventHandler(tbCheckSelected_Click);
            tbUncheckSelection.Click += new EventHandler(tbUncheckSelection_Click);
            tbCheckAll.Click += new EventHandler(tbCheckAll_Click);
            tbCheckNone.Click += new EventHandler(tbCheckNone_Click);

            tbSelectAll.Visible = true;
            tbUnselectAll.Visible = true;
            tbSelectSeperator.Visible = true;
            tbSelectLabel.Visible = true;

            tbSelectLabel.Image = Properties.Resources.XPSelect.ToBitmap();
            tbSelectAll.Click += new EventHandler(this.tbSelectAll_Click);
            tbUnselectAll.Click += new EventHandler(this.tbUnselectAll_Click);
            // The order added here is the order in which a host's tool strip shows the items.
            ToolBarButtons.Add(tbSelectSeperator);
            ToolBarButtons.Add(tbSelectLabel);
            ToolBarButtons.Add(tbSelectAll);
            ToolBarButtons.Add(tbUnselectAll);
            ToolBarButtons.Add(tbCheckSeperator);
            ToolBarButtons.Add(tbCheckLabel);
            ToolBarButtons.Add(tbCheckAll);
            ToolBarButtons.Add(tbCheckNone);
            ToolBarButtons.Add(tbCheckSelected);
            ToolBarButtons.Add(tbUncheckSelection);
            ToolBarButtons.Add(tsGroupSeperator);
            ToolBarButtons.Add(tbGroupLabel);
            ToolBarButtons.Add(tbGroupExpand);
            ToolBarButtons.Add(tbGroupCollapse);
            // New group rows start expanded.
            CollapseGroupsWhenLoading = false;
            // Going through the property setter hides the check toolbar items again.
            this.CheckBoxBehavior = new CheckBoxBehavior(false);
            // Summary rows pick from this palette by group level, wrapping around after six
            // levels.
            SummaryRowColors = new[] {
                Color.LightBlue, Color.LightGreen, Color.LightYellow, Color.LightSkyBlue, Color.LightSeaGreen,
                Color.LightGoldenrodYellow
            };
            base.UseXPStyles = true;
            base.RowMode = true;
            base.SelectionMode = iGSelectionMode.MultiExtended;
            // All grid lines are set to width 0 except the lines of group rows, which are 1 pixel.
            base.GridLines.Vertical.Width = 0;
            base.GridLines.VerticalLastCol.Width = 0;
            base.GridLines.Horizontal.Width = 0;
            base.GridLines.HorizontalLastRow.Width = 0;
            base.GridLines.GroupRows.Width = 1;
            base.DefaultCol.AllowMoving = false;
            base.GroupBox.Visible = false;
            base.DefaultCol.CellStyle.TextTrimming = iGStringTrimming.EllipsisWord;
        }

        /// <summary>
        /// Rebuilds every grid column from Columns and clears the grid's group state, sort state
        /// and aggregate templates. The order is checkbox column, then image column, then one
        /// column per Columns entry keyed by Key with Name as the header. The index maps and the
        /// sort state are rebuilt at the end.
        /// </summary>
        private void RefreshGridColumns() {
            base.Cols.Clear();
            base.GroupObject.Clear();
            base.SortObject.Clear();
            m_oAggregates.Clear();
            if (ManageGroupBox) {
                base.GroupBox.Visible = false;
            }
            tbGroupCollapse.Visible = false;
            tbGroupExpand.Visible = false;
            tsGroupSeperator.Visible = false;
            iGCol col = null;

            if (CheckBoxBehavior.ShowCheckBoxes) {
                // The check column is read-only, defaults to false and is 15 pixels wide.
                col = base.Cols.Add(CHECK_BOX_COLUMN_KEY, string.Empty);
                col.AllowMoving = false;
                col.SortType = iGSortType.ByValue;
                col.CellStyle.Type = iGCellType.Check;
                col.CellStyle.ReadOnly = iGBool.True;
                col.CellStyle.SingleClickEdit = iGBool.False;
                col.DefaultCellValue = false;
                col.Width = 15;
            }
            col = base.Cols.Add(IMAGE_COLUMN_KEY, string.Empty);
            m_iImageColumnIndex = col.Index;
            col.SortType = iGSortType.ByImageIndex;
            col.AllowMoving = false;
            col.CellStyle.ReadOnly = iGBool.False;
            // The image column is as wide as the ImageList images plus 5 pixels, or 0 pixels when
            // there is no ImageList.
            if (base.ImageList != null) {
                col.MinWidth = base.ImageList.ImageSize.Width;
                col.Width = base.ImageList.ImageSize.Width + 5;
            } else {
                col.Width = 0;
            }
            foreach (GroupGridColumn column2 in this.Columns) {
                col = base.Cols.Add(column2.Key, column2.Name);
                col.CellStyle.ReadOnly = iGBool.False;
                col.Width = column2.Width;
                switch (column2.ImageDisplayStyle) {
                    case CellImageDisplayStyle.Text:
                        col.CellStyle.Flags = iGCellFlags.DisplayText;
                        break;
                    case CellImageDisplayStyle.Image:
                        col.CellStyle.Flags = iGCellFlags.DisplayImage;
                        break;
                    case CellImageDisplayStyle.ImageAndText:
                        col.CellStyle.Flags = iGCellFlags.DisplayText | iGCellFlags.DisplayImage;
                        break;
                }
                // A column with a SortComparer gets the Custom sort type, so iGrid raises
                // OnCustomSort for it.
                if (column2.SortComparer == null) {
                    col.SortType = column2.SortType;
                } else {
                    col.SortType = iGSortType.Custom;
                }
                // A column with no sort order sorts ascending by default.
                if (column2.SortOrder == iGSortOrder.None) {
                    col.SortOrder = iGSortOrder.Ascending;
                } else {
                    col.SortOrder = column2.SortOrder;
                }
                // Group columns get no aggregate, since their values are the same across the
                // group.
                if ((column2.AggregateAction != Aggregates.AggregateAction.None) && !column2.IsGroup) {
                    m_oAggregates.Add(column2.Key, AggregateFactory.GetAggregate(column2.AggregateAction));
                }
            }
            // These maps must be built before AddRow or the format methods run, because both index
            // into them without checking.
            m_oIGridColumnToGroupGridColumnIndex = new int[base.Cols.Count];
            for (int i = 0; i < m_oIGridColumnToGroupGridColumnIndex.Length; i++) {
                string columnKey = base.Cols[i].Key;
                GroupGridColumn gridColumn;
                if (Columns.TryGetValue(columnKey, out gridColumn)) {
                    m_oIGridColumnToGroupGridColumnIndex[i] = Columns.IndexOf(gridColumn);
                } else {
                    m_oIGridColumnToGroupGridColumnIndex[i] = -1;
                }
            }
            m_oGroupGridColumnToIGridColumnIndex = new int[Columns.Count];
            for (int j = 0; j < m_oGroupGridColumnToIGridColumnIndex.Length; j++) {
                string key = Columns[j].Key;
                if (base.Cols.KeyExists(key)) {
                    m_oGroupGridColumnToIGridColumnIndex[j] = base.Cols[key].Index;
                } else {
                    m_oGroupGridColumnToIGridColumnIndex[j] = -1;
                }
            }
            // Runs last, since it needs the new grid column indexes.
            this.AddSortInfoToSortObject();

        }

        /// <summary>
        /// Drops saved and user sort state and applies the column defaults again.
        /// </summary>
        /// <summary>Drops the sort of the given columns and applies the rest (the view library's adapters, 075).</summary>
        public void ResetSort(List<GroupGridColumn> columns) {
            // Each given column gets SortIndex -1, so AddSortInfoToSortObject brings it back only
            // if it is a group column.
            columns.ForEach(c => c.SortIndex = -1);
            ResetSort();
        }

        public void ResetSort() {
            // Only SortObject and the saved state are cleared. GroupObject is left alone, and the
            // column defaults are then applied again.
            base.SortObject.Clear();
            SortIsOverridden = false;
            m_oColumnSortOrder.Clear();
            this.AddSortInfoToSortObject();
        }

        /// <summary>
        /// Takes the group columns and those with SortIndex 0 or above, ordered by SortIndex, so
        /// group columns at -1 come first. With a saved entry, a group column is grouped again, and
        /// a sort column returns only if its saved SortIndex is 0 or above. The column's own
        /// SortOrder and SortType are always used.
        /// </summary>
        private void AddSortInfoToSortObject() {
            if (this.Columns == null) {
                return;
            }
            List<GroupGridColumn> columnsWithSortOrder =
                Columns.FindAll(delegate(GroupGridColumn m) { return m.IsGroup || m.SortIndex >= 0; });
            // List.Sort is not stable, so columns with equal SortIndex, such as several group
            // columns, have no fixed order.
            columnsWithSortOrder.Sort(delegate(GroupGridColumn a, GroupGridColumn b) { return a.SortIndex.CompareTo(b.SortIndex); });
            foreach (GroupGridColumn column in columnsWithSortOrder) {
                iGCol gridColumn = this.GetColumnByName(column.Name);
                if (gridColumn != null) {
                    // The saved entry only decides whether a column is included; its saved order
                    // is not used here.
                    if (m_oColumnSortOrder.ContainsKey(column.Name)) {
                        var sortInfo = m_oColumnSortOrder[column.Name];
                        if (column.IsGroup) {
                            base.GroupObject.Add(gridColumn.Index, column.SortOrder, column.SortType);
                        } else if (sortInfo.SortIndex >= 0) {
                            if (!base.SortObject.Contains(gridColumn.Index)) {
                                base.SortObject.Add(gridColumn.Index, column.SortOrder, column.SortType);
                            }
                        }
                    } else if (column.IsGroup) {
                        base.GroupObject.Add(gridColumn.Index, column.SortOrder, column.SortType);
                    } else if (column.SortIndex >= 0) {
                        base.SortObject.Add(gridColumn.Index, column.SortOrder, column.SortType);
                    }
                }
            }
        }

        private void RemoveAggregates() {
            // After a removal i steps back, so the row that moved into slot i is checked too.
            for (int i = 0; i < base.Rows.Count; i++) {
                if ((base.Rows[i].Tag != null) && (base.Rows[i].Tag == (object)SUMMARY_ROW_TAG)) {
                    base.Rows.RemoveAt(i);
                    i--;
                }
            }
        }

        /// <summary>
        /// With total 0 there is no limit, and nested group rows are selected too.
        /// </summary>
        private int SelectChildRows(iGRow row) {
            int count = 0;
            return SelectChildRows(row, ref count, 0);
        }

        /// <summary>
        /// Selects every selectable row under a group, counting them in count. With total &gt; 0,
        /// nested group rows are not selected or counted, and the walk stops once count reaches
        /// total. Returns the index of the row where the walk stopped, which the callers take as
        /// the row after the group.
        /// </summary>
        private int SelectChildRows(iGRow row, ref int count, int total) {
            bool expanded = row.Expanded;
            row.Expanded = true;
            int index = row.Index + 1;
            int num2 = row.Level;
            // Reads the row right after the group row, which the walk treats as its first child.
            int num3 = base.Rows[index].Level;
            while (num3 > num2) {
                // With total above 0 only non-group rows are selected; with total 0 or less every
                // selectable row is.
                if ((total > 0) && (base.Rows[index].Type != iGRowType.AutoGroupRow) || (total <= 0)) {
                    if (base.Rows[index].Selectable) {
                        base.Rows[index].Selected = true;
                        count++;
                    }
                }
                if (index + 1 >= base.Rows.Count) {
                    break;
                }
                // When the next row is deeper, the current row is the parent of a nested group,
                // and the recursive call returns the index where that group ends.
                if (base.Rows[index + 1].Level > num3) {
                    index = this.SelectChildRows(base.Rows[index], ref count, total);
                } else {
                    index++;
                }
                // Once the limit is reached the walk stops at once, before reading the next row's
                // level.
                if ((total > 0) && (count >= total)) {
                    break;
                }
                num3 = base.Rows[index].Level;
            }
            row.Expanded = expanded;
            return index;
        }

        /// <summary>
        /// The bounds are swapped when needed, so SelectRows(7, 3) selects rows 3 to 7; group rows
        /// are skipped, and OnSelectionChanged runs once at the end.
        /// </summary>
        private void SelectRows(int first, int last) {
            BeginSelecting();
            if (first > last) {
                int num = first;
                first = last;
                last = num;
            }
            for (int i = first; i <= last; i++) {
                if ((this.Rows[i] != null) && (base.Rows[i].Type != iGRowType.AutoGroupRow)) {
                    base.Rows[i].Selected = true;
                }
            }
            EndSelecting();
        }

        private void tbCheckAll_Click(object sender, EventArgs e) {
            this.CheckAll();
        }

        private void tbCheckNone_Click(object sender, EventArgs e) {
            this.UncheckAll();
        }

        private void tbCheckSelected_Click(object sender, EventArgs e) {
            // With InvertCheckOnSelect set, the selected rows toggle instead of being checked.
            this.CheckSelection(true);
        }

        private void tbCollapse_Click(object sender, EventArgs e) {
            // Collapses or expands every group row; summary rows do not change.
            base.Rows.CollapseAll();
        }

        private void tbExpand_Click(object sender, EventArgs e) {
            base.Rows.ExpandAll();
        }

        private void tbSelectAll_Click(object sender, EventArgs e) {
            this.SelectAll();
        }

        private void tbUncheckSelection_Click(object sender, EventArgs e) {
            this.CheckSelection(false);
        }

        private void tbUnselectAll_Click(object sender, EventArgs e) {
            // Also unchecks all rows when CheckOnSelect is set.
            this.ClearSelection();
        }

        /// <summary>
        /// Call before AddRow: rows loaded earlier hold the old instance, which the reference tests
        /// in OnCustomSort and CalculateAggregates no longer match. string.Intern throws
        /// ArgumentNullException on null.
        /// </summary>
        public void Initialize(string notFoundValue) {
            m_sNotFound = string.Intern(notFoundValue);
        }

        /// <summary>
        /// Toolbar items created with the control; Init sets their images, visibility and click
        /// handlers and lists them in ToolBarButtons. An ampersand marks the access key letter.
        /// </summary>
        private ToolStripButton tbCheckAll = new ToolStripButton("All");
        private ToolStripLabel tbCheckLabel = new ToolStripLabel("Check: ");
        private ToolStripButton tbCheckNone = new ToolStripButton("None");
        private ToolStripButton tbCheckSelected = new ToolStripButton("&Selection");
        private ToolStripSeparator tbCheckSeperator = new ToolStripSeparator();
        private ToolStripButton tbGroupCollapse = new ToolStripButton("&Collapse");
        private ToolStripButton tbGroupExpand = new ToolStripButton("E&xpand");
        private ToolStripLabel tbGroupLabel = new ToolStripLabel("Groups: ");
        private ToolStripButton tbSelectAll = new ToolStripButton("&All");
        private ToolStripLabel tbSelectLabel = new ToolStripLabel("Select: ");
        private ToolStripSeparator tbSelectSeperator = new ToolStripSeparator();
        private ToolStripButton tbUncheckSelection = new ToolStripButton("&Uncheck Selection");
        private ToolStripButton tbUnselectAll = new ToolStripButton("&None");
        private ToolStripSeparator tsGroupSeperator = new ToolStripSeparator();
    }
}
