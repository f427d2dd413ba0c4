using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Contains common methods used to manage the DataGridView control.
    /// </summary>
    public static class DataGridViewHelper
    {
        /// <summary>
        /// Make textbox column that is bound to the property and visibility indicated.
        /// </summary>
        /// <param name="DataProperty">The name of the data property to bind the column to.</param>
        /// <param name="HeaderText">The column heading.</param>
        /// <param name="Visible">True if the column is visible, false otherwise.</param>
        /// <returns>A instance of a DataGridViewTextBoxColumn</returns>
        public static DataGridViewTextBoxColumn MakeTextColumn(string DataProperty, string HeaderText, bool Visible)
        {
            // Name is set to the bound property as well, so the column can be looked up in Columns
            // by the property it shows.
            DataGridViewTextBoxColumn TextColumn = new DataGridViewTextBoxColumn();
            TextColumn.DataPropertyName = DataProperty;
            TextColumn.Name = DataProperty;
            TextColumn.HeaderText = HeaderText;
            TextColumn.Visible = Visible;

            return TextColumn;
        }

        /// <summary>
        /// Make a combo box column that is bound to lookup data.
        /// </summary>
        /// <param name="HeaderText">The column heading.</param>
        /// <param name="DataSource">The source for the lookup values.</param>
        /// <param name="DisplayMember">The name of the display member in the data source.</param>
        /// <param name="ValueMember">The name of the value member in the data source.</param>
        /// <param name="PropertyMember">The property in the data source that the column is bound to.</param>
        /// <returns>A instance of a DataGridViewComboBoxColumn</returns>
        public static DataGridViewComboBoxColumn MakeComboBoxLookupColumn(string HeaderText, object DataSource, string DisplayMember, string ValueMember, string PropertyMember)
        {
            DataGridViewComboBoxColumn ComboBoxColumn = new DataGridViewComboBoxColumn();

            ComboBoxColumn.HeaderText = HeaderText;
            ComboBoxColumn.DisplayMember = DisplayMember;
            ComboBoxColumn.ValueMember = ValueMember;
            ComboBoxColumn.DataSource = DataSource;
            // Name and DataPropertyName both take the bound property, so the column is looked up
            // by the field it writes to, not by its heading.
            ComboBoxColumn.Name = PropertyMember;
            ComboBoxColumn.DataPropertyName = PropertyMember;
            ComboBoxColumn.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox;
            ComboBoxColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat;

            return ComboBoxColumn;
        }

        /// <summary>
        /// Make check box column that is bound to the property and visibility indicated.
        /// </summary>
        /// <param name="DataProperty">The name of the data property to bind the column to.</param>
        /// <param name="HeaderText">The column heading.</param>
        /// <param name="Visible">True if the column is visible, false otherwise.</param>
        /// <returns>A instance of a DataGridViewCheckBoxColumn</returns>
        public static DataGridViewCheckBoxColumn MakeCheckBoxColumn(string DataProperty, string HeaderText, bool Visible)
        {
            DataGridViewCheckBoxColumn CheckBoxColumn = new DataGridViewCheckBoxColumn();

            CheckBoxColumn.DataPropertyName = DataProperty;
            CheckBoxColumn.HeaderText = HeaderText;
            CheckBoxColumn.Visible = Visible;
            CheckBoxColumn.Name = DataProperty;

            return CheckBoxColumn;
        }

        /// <summary>
        /// Make image column that is bound to the property and visibility indicated.
        /// </summary>
        /// <param name="DataPropertyName">The name of the data property to bind the column to.</param>
        /// <param name="HeaderText">The column heading.</param>
        /// <param name="Visible">True if the column is visible, false otherwise.</param>
        /// <returns>A instance of a DataGridViewImageColumn</returns>
        public static DataGridViewImageColumn MakeImageColumn(string DataPropertyName, string HeaderText, bool Visible)
        {
            DataGridViewImageColumn imgCol = new DataGridViewImageColumn();
            imgCol.Name = DataPropertyName;
            imgCol.DataPropertyName = DataPropertyName;
            imgCol.HeaderText = HeaderText;
            imgCol.Visible = Visible;
            // Zoom scales the image to fit the cell and keeps its aspect ratio.
            imgCol.ImageLayout = DataGridViewImageCellLayout.Zoom;

            return imgCol;
        }

        /// <summary>
        /// Sets the selection mode appropriately depending on where the mouse is clicked.
        /// </summary>
        /// <param name="grid">The grid that the event occurred on.</param>
        /// <param name="e">The eventargs of the mouse down event.</param>
        /// <param name="allowColumnSelection">if set to <c>true</c> [allow column selection].</param>
        public static void SetSelectionModeOnMouseDown(DataGridView grid, MouseEventArgs e, bool allowColumnSelection)
        {
            // Clicks on anything other than a cell or a header leave the selection mode as it is,
            // because newMode starts from the current mode.
            DataGridView.HitTestInfo hitTest = grid.HitTest(e.X, e.Y);
            DataGridViewSelectionMode newMode = grid.SelectionMode;

            switch (hitTest.Type)
            {
                case DataGridViewHitTestType.Cell:
                    newMode = DataGridViewSelectionMode.CellSelect;
                    break;
                case DataGridViewHitTestType.ColumnHeader:
                    // The grid rejects ColumnHeaderSelect while any column's SortMode is
                    // Automatic, so callers with such columns must pass false. Column header
                    // clicks then keep the current mode.
                    if (allowColumnSelection)
                    {
                        newMode = DataGridViewSelectionMode.ColumnHeaderSelect;
                    }
                    break;
                case DataGridViewHitTestType.RowHeader:
                    newMode = DataGridViewSelectionMode.RowHeaderSelect;
                    break;
            }

            // Changing SelectionMode drops the current selection, so it is only assigned when the
            // mode really changes.
            if (grid.SelectionMode != newMode)
            {
                grid.SelectionMode = newMode;
            }
        }

        /// <summary>
        /// Sets the selection mode appropriately depending on what has been selected.
        /// </summary>
        /// <param name="grid">The grid that the event occurred on.</param>
        public static void SetSelectionModeOnCurrentCellChanged(DataGridView grid)
        {
            // In a header mode with no whole row or column selected, the selection has moved to
            // single cells. The mode then drops back to CellSelect.
            if (grid.SelectionMode != DataGridViewSelectionMode.CellSelect &&
                grid.SelectedRows.Count == 0 &&
                grid.SelectedColumns.Count == 0)
            {
                // The selected cells are copied before the switch, because changing the mode
                // clears them. They are reselected afterward.
                DataGridViewCell[] SelectedCells = new DataGridViewCell[grid.SelectedCells.Count];
                grid.SelectedCells.CopyTo(SelectedCells, 0);
                grid.SelectionMode = DataGridViewSelectionMode.CellSelect;
                foreach (DataGridViewCell cell in SelectedCells)
                {
                    cell.Selected = true;
                }
            }
        }

        /// <summary>
        /// Wills the type of the edit control show context menu provide a specific context menu for the type of control.
        /// </summary>
        /// <param name="grid">The grid with the edit control.</param>
        /// <returns>True if the control in edit mode is either a textbox or an editable combo box.</returns>
        public static bool WillEditControlShowContextMenu(DataGridView grid)
        {
            // A DropDownList combo has no editable text, so it gets no text context menu. Returns
            // false whenever no cell is being edited.
            if (grid.IsCurrentCellInEditMode && grid.EditingControl != null)
            {
                if (grid.EditingControl is DataGridViewTextBoxEditingControl)
                {
                    return true;
                }
                else if (grid.EditingControl is DataGridViewComboBoxEditingControl)
                {
                    return !((grid.EditingControl as DataGridViewComboBoxEditingControl).DropDownStyle
                        == ComboBoxStyle.DropDownList);
                }
            }
            return false;
        }

        /// <summary>
        /// Gets the list of visible columns in display order.
        /// </summary>
        /// <param name="grid">The grid to get the visible columns from.</param>
        /// <returns>A list of visible columns.</returns>
        public static List<DataGridViewColumn> GetVisibleColumnsInDisplayOrder(DataGridView grid)
        {
            // Columns enumerates in add order, not on-screen order. Sorting by DisplayIndex
            // follows any reordering done by the user.
            List<DataGridViewColumn> VisibleCols = new List<DataGridViewColumn>(grid.Columns.Count);

            foreach (DataGridViewColumn col in grid.Columns)
            {
                if (col.Visible)
                {
                    VisibleCols.Add(col);
                }
            }

            VisibleCols.Sort(delegate(DataGridViewColumn x, DataGridViewColumn y)
            {
                return x.DisplayIndex.CompareTo(y.DisplayIndex);
            });

            return VisibleCols;
        }

        /// <summary>
        /// Handles the numeric data error.
        /// </summary>
        /// <param name="sender">The grid with the error.</param>
        /// <param name="e">An instance of a DataGridViewDataErrorEventArgs.</param>
        public static void HandleNumericDataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            // Errors keep throwing by default. Only commit errors on a numeric cell are turned
            // into a message.
            e.ThrowException = true;

            if ((e.Context & DataGridViewDataErrorContexts.Commit) == DataGridViewDataErrorContexts.Commit)
            {
                DataGridView DG = sender as DataGridView;
                // Header cells report -1 indexes, so the bounds are checked before the cell is
                // read.
                if (DG != null && e.RowIndex >= 0 && e.RowIndex < DG.Rows.Count
                    && e.ColumnIndex >= 0 && e.ColumnIndex < DG.Columns.Count)
                {
                    Type valType = DG[e.ColumnIndex, e.RowIndex].ValueType;
                    // Only these exact types match. Other numeric types, including nullable forms,
                    // still throw.
                    if (valType == typeof(float) || valType == typeof(double) || valType == typeof(int) ||
                        valType == typeof(decimal) || valType == typeof(long))
                    {
                        e.ThrowException = false;
                        // Cancel stops the commit so the bad text is not written to the value.
                        e.Cancel = true;

                        Form ParentForm = DG.FindForm();
                        // A grid that is not on a form gets a fixed caption instead of the form
                        // title.
                        string Caption = ParentForm == null ? "Numeric Text Entry" : ParentForm.Text;

                        MessageBox.Show(DG, "The value must be numeric. Enter a valid number.", Caption, MessageBoxButtons.OK, MessageBoxIcon.None);
                    }
                }
            }
        }

        /// <summary>
        /// Handles the delete key down.
        /// </summary>
        /// <param name="sender">The grid that the delete key was pressed on.</param>
        /// <param name="e">An instance of a KeyEventArgs event.</param>
        /// <param name="useDBNullForValueTypes">if set to <c>true</c> [use DB null for value types].</param>
        /// <param name="useEmptyString">if set to <c>true</c> [use empty string for string value].</param>
        /// <param name="useFalse">if set to <c>true</c> [use false for boolean value].</param>
        public static void HandleDeleteKeyDown(object sender, KeyEventArgs e, bool useDBNullForValueTypes, bool useEmptyString, bool useFalse)
        {
            DataGridView DG;

            // A read-only or disabled grid ignores Delete. Read-only cells inside an editable grid
            // are skipped one by one.
            if (e.KeyCode == Keys.Delete && (DG = sender as DataGridView) != null && !DG.ReadOnly && DG.Enabled)
            {
                foreach (DataGridViewCell cell in DG.SelectedCells)
                {
                    if (!cell.ReadOnly)
                    {
                        // Null is the default. The checks below pick a typed blank in order
                        // string, bool, then any value type. A value type with no matching flag
                        // gets null.
                        object Value = null;
                        if (cell.ValueType != null)
                        {
                            if (useEmptyString & cell.ValueType == typeof(string))
                            {
                                Value = string.Empty;
                            }
                            else if (useFalse & cell.ValueType == typeof(bool))
                            {
                                Value = false;
                            }
                            else if (useDBNullForValueTypes && cell.ValueType.IsValueType)
                            {
                                Value = DBNull.Value;
                            }
                        }

                        // A cell that rejects the blank is skipped, and the remaining selected
                        // cells are still cleared.
                        try
                        {
                            cell.Value = Value;
                        }
                        catch
                        {
                            //ignore errors, value will remain unchanged
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Checks the grid edit state.
        /// </summary>
        /// <param name="grid">The grid to check.</param>
        /// <param name="cancelEdit">if set to <c>true</c> [cancel edit before committing changes].</param>
        /// <returns>True if the grid can be save off, false otherwise.</returns>
        public static bool CheckGridEditState(DataGridView grid, bool cancelEdit)
        {
            if (grid.IsCurrentCellInEditMode)
            {
                // With cancelEdit, pending text is thrown away before EndEdit, so only the last
                // committed value stays.
                if (cancelEdit && grid.IsCurrentCellDirty)
                {
                    grid.CancelEdit();
                }
                // EndEdit returns false when the value cannot be committed. Callers should not
                // save in that case.
                return grid.EndEdit();
            }
            return true;
        }

        /// <summary>
        /// Removes the selected rows.
        /// </summary>
        /// <param name="grid">The grid to remove the rows from.</param>
        /// <returns>True if any rows were removed, false otherwise.</returns>
        public static bool RemoveSelectedRows(DataGridView grid)
        {
            bool rowsWereDeleted = false;

            // Whole-row selection wins. Otherwise every row that holds a selected cell is removed.
            // The new-row placeholder is never removed.
            if (grid.SelectedRows.Count > 0)
            {
                foreach (DataGridViewRow row in grid.SelectedRows)
                {
                    if (!row.IsNewRow && row.Index >= 0)
                    {
                        rowsWereDeleted = true;
                        grid.Rows.Remove(row);
                    }
                }
            }
            else if (grid.SelectedCells.Count > 0)
            {
                foreach (DataGridViewCell cell in grid.SelectedCells)
                {
                    DataGridViewRow row = cell.OwningRow;
                    // A removed row reports Index -1, so a row reached through several selected
                    // cells is removed only once.
                    if (row != null && !row.IsNewRow && row.Index >= 0)
                    {
                        rowsWereDeleted = true;
                        grid.Rows.Remove(row);
                    }
                }
            }

            return rowsWereDeleted;
        }

        /// <summary>
        /// Inserts a row where the current cell is.
        /// </summary>
        /// <param name="grid">The grid to insert the row into.</param>
        /// <returns>The row index where the row was inserted at.</returns>
        public static int InsertRow(DataGridView grid)
        {
            // The row goes below the current cell. For example, with the current cell in row 3 the
            // row is inserted at 4. With no current cell it is appended at the end, always ahead
            // of the new-row placeholder.
            int InsertRowIndex = grid.CurrentCell != null ? grid.CurrentCell.RowIndex + 1 : grid.RowCount;
            if (grid.NewRowIndex >= 0 && InsertRowIndex > grid.NewRowIndex)
            {
                InsertRowIndex = grid.NewRowIndex;
            }
            return InsertRows(grid, InsertRowIndex, 1);
        }

        /// <summary>
        /// Inserts a row where the current cell is.
        /// </summary>
        /// <param name="grid">The grid to insert the row into.</param>
        /// <param name="gridRowIndex">The row index where the rows should be inserted at.</param>
        /// <param name="count">The number of rows to insert.</param>
        /// <returns>The row index of the first row inserted.</returns>
        public static int InsertRows(DataGridView grid, int gridRowIndex, int count)
        {
            if (count <= 0)
            {
                throw new ArgumentException("Count must be positive");
            }

            // An unbound grid takes the rows directly at the requested index.
            if (grid.DataSource == null)
            {
                grid.Rows.Insert(gridRowIndex, count);
                return gridRowIndex;
            }

            DataView DV = grid.DataSource as DataView;
            if (DV == null)
            {
                DataTable DT = grid.DataSource as DataTable;
                if (DT != null)
                {
                    DV = DT.DefaultView;
                }
            }

            // Only DataView and DataTable sources are handled. Any other source returns -1 and
            // nothing is inserted.
            if (DV == null)
            {
                return -1;
            }

            List<DataRow> NewRows = new List<DataRow>();

            for (int i = 0; i < count; i++)
            {
                DataRow NewRow = DV.Table.NewRow();
                NewRows.Add(NewRow);
                // The index applies to the table, not the view. Positions past the end of the
                // table append.
                DV.Table.Rows.InsertAt(NewRow, gridRowIndex + i);
            }

            // A sorted or filtered view can place the new rows anywhere, so the grid is searched
            // for the first row bound to one of them. The result is -1 if none is visible.
            foreach (DataGridViewRow gridRow in grid.Rows)
            {
                DataRowView DVR = gridRow.DataBoundItem as DataRowView;
                if (DVR != null && NewRows.Contains(DVR.Row))
                {
                    return gridRow.Index;
                }
            }
            return -1;
        }

    }
}
