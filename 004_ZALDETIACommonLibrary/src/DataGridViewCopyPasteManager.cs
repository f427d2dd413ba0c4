using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Event arguments for the DataGridViewCopyPasteManager.BeforeCommitPasteHandler event.
    /// </summary>
    public class DataGridViewBeforeCommitEditEventArgs
    {
        /// <summary>
        /// Gets the grid view that was being edited when the paste action occurred.
        /// </summary>
        public DataGridView GridView { get; private set; }
        /// <summary>
        /// Gets the cell in edit mode when the paste occurred.
        /// </summary>
        public DataGridViewCell Cell { get; private set; }
        /// <summary>
        /// Gets a string value that should be parsed into a new value for a cell.
        /// </summary>
        public string TextToParse { get; private set; }
        /// <summary>
        /// Gets the value that will be committed, if the result is set to Commit.
        /// </summary>
        public object NewValue { get; set; }
        /// <summary>
        /// Determines whether the paste continues or cancels.
        /// </summary>
        public DataGridViewEditResult Result { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="DataGridViewBeforeCommitEditEventArgs" /> class.
        /// </summary>
        /// <param name="dataGridView">The data grid view.</param>
        /// <param name="cell">The cell.</param>
        /// <param name="value">The value.</param>
        public DataGridViewBeforeCommitEditEventArgs(DataGridView dataGridView, DataGridViewCell cell, string value)
        {
            // NewValue starts as the raw text and Result as Commit. TryCommitPaste replaces both
            // with the parsed result before raising BeforeCommitPaste.
            this.Cell = cell;
            this.GridView = dataGridView;
            this.NewValue = value;
            this.Result = DataGridViewEditResult.Commit;
            this.TextToParse = value;
        }
    }

    /// <summary>
    /// Event arguments for the DataGridViewCopyPasteManager.CommitPasteHandler event.
    /// </summary>
    public class DataGridViewAfterCommitEditEventArgs
    {
        /// <summary>
        /// Gets the cell that was edited.
        /// </summary>
        public DataGridViewCell Cell { get; private set; }
        /// <summary>
        /// Gets the grid view that was being edited when the paste action occurred.
        /// </summary>
        public DataGridView GridView { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="DataGridViewAfterCommitEditEventArgs" /> class.
        /// </summary>
        /// <param name="dataGridView">The data grid view.</param>
        /// <param name="cell">The cell.</param>
        public DataGridViewAfterCommitEditEventArgs(DataGridView dataGridView, DataGridViewCell cell)
        {
            this.Cell = cell;
            this.GridView = dataGridView;
        }
    }

    /// <summary>
    /// This class is used to provide Copy and Paste support to a DataGridView.
    /// </summary>
    public class DataGridViewCopyPasteManager
    {
        /// <summary>
        /// Gets or sets the name of the column with unlimited dropdown.
        /// </summary>
        /// <value>The name of the column with unlimited dropdown.</value>
        /// <remarks>The only reason this is needed is for backwards compatibility with existing clients that
        /// used Client Table Export. The old code would create columns that would allow edits
        /// without restricting the dropdown to just existing values and they want to preserve that behavior
        /// but only on one specific column.</remarks>
        public string ColumnNameWithUnlimitedDropdown { get; set; }

        /// <summary>
        /// Delegate used for BeginCommitPasteEvent.
        /// </summary>
        /// <param name="sender">Data grid view being pasted on.</param>
        /// <param name="e">Cancellable event arguments.</param>
        public delegate void DataGridViewBeforeCommitEditEventHandler(object sender, DataGridViewBeforeCommitEditEventArgs e);

        /// <summary>
        /// Event fired before a clipboard value is committed to a cell. Provides cancel support.
        /// </summary>
        public event DataGridViewBeforeCommitEditEventHandler BeforeCommitPaste;

        /// <summary>
        /// Delegate used for DataGridViewPasteManager.CommitPasteEvent.
        /// </summary>
        /// <param name="sender">Data grid view being pasted on.</param>
        /// <param name="e">Event arguments.</param>
        public delegate void DataGridViewAfterCommitEditEventHandler(object sender, DataGridViewAfterCommitEditEventArgs e);

        /// <summary>
        /// Event fired after a clipboard value has been committed to a cell.
        /// </summary>
        public event DataGridViewAfterCommitEditEventHandler AfterCommitPaste;

        /// <summary>
        /// Copies the selected cells to the clipboard.
        /// </summary>
        /// <param name="oGrid">Data grid view to copy from.</param>
        public static void CopySelectedToClipboard(DataGridView oGrid)
        {
            // let the grid try to create a content object
            object content = oGrid.GetClipboardContent();
            // Null means the grid had nothing to copy. The code then falls back to the text
            // selected inside the editing control.
            if (content != null)
            {
                // have the grid, set it in the clipboard
                try 
	            {	        
                    // Clipboard failures, such as the clipboard being held open by another
                    // process, are ignored and nothing is copied.
                    Clipboard.SetDataObject(content);
                }
                catch
                {
                }
	        }
            else if (oGrid.IsCurrentCellInEditMode && oGrid.EditingControl != null)
            {
                // if in edit mode, check for partial selection of editing control
                string selection = null;
                if (oGrid.EditingControl is DataGridViewTextBoxEditingControl)
                {
                    selection = (oGrid.EditingControl as DataGridViewTextBoxEditingControl).SelectedText;
                }
                else if (oGrid.EditingControl is DataGridViewComboBoxEditingControl)
                {
                    DataGridViewComboBoxEditingControl comboBox = oGrid.EditingControl as DataGridViewComboBoxEditingControl;
                    // A DropDownList has no text selection, so its whole shown text is copied.
                    if(comboBox.DropDownStyle == ComboBoxStyle.DropDownList)
                    {
                        selection = comboBox.Text;
                    }
                    else
                    {
                        selection = comboBox.SelectedText;
                    }
                }

                // if partial selection, just set clipboard to that
                if (selection != null)
                {
                    try 
	                {
                        Clipboard.SetText(selection);
                    }
                    catch
                    {
                    }
	                
                }
            }
        }

        /// <summary>
        /// Pastes the clipboard. Can also insert new rows if InsertRows is true.
        /// </summary>
        /// <param name="oGrid">Data grid view to paste on.</param>
        /// <param name="InsertRows">if set to <c>true</c> [insert rows].</param>
        public void PasteClipboard(DataGridView oGrid, bool InsertRows)
        {
            try
            {
                // There is nothing to paste into without columns, or without rows unless rows are
                // being inserted.
                if (oGrid.Columns.Count == 0 || (oGrid.Rows.Count == 0 && !InsertRows))
                {
                    return;
                }

                List<DataGridViewColumn> VisibleCols = DataGridViewHelper.GetVisibleColumnsInDisplayOrder(oGrid);

                if (VisibleCols.Count == 0)
                {
                    return;
                }

                // get the clipboard as text
                string ClipboardString = GetStringFromClipboard();
                // A null or empty clipboard gives no lines, which ends the paste below.
                List<string> Lines = GetLines(ClipboardString);

                // if no clipboard, no rows to paste so exit
                if (Lines.Count == 0)
                {
                    return;
                }

                // set defaults from the current cell
                int currentRow = oGrid.CurrentCell != null ? oGrid.CurrentCell.RowIndex : oGrid.Rows.Count - 1;
                // IndexOf gives -1 when the current column is hidden. The value is clamped to 0
                // further down.
                int currentCol = oGrid.CurrentCell != null ? VisibleCols.IndexOf(oGrid.CurrentCell.OwningColumn) : 0;

                // if multiple cells are selected, find defaults
                if (oGrid.SelectedCells.Count > 1)
                {
                    // MaxValue acts as the starting point for the minimum search. The paste is
                    // anchored at the top-left of the selection, whatever cell is current.
                    currentRow = int.MaxValue;
                    currentCol = int.MaxValue;

                    // find the anchor for the paste based on the top left corner of the selection
                    foreach (DataGridViewCell cell in oGrid.SelectedCells)
                    {
                        // find the lowest row index
                        if (cell.RowIndex < currentRow)
                        {
                            currentRow = cell.RowIndex;
                        }

                        // find the lowest visible column
                        int colIndex = VisibleCols.IndexOf(cell.OwningColumn);
                        if (colIndex >= 0 && colIndex < currentCol)
                        {
                            currentCol = colIndex;
                        }
                    }
                }

                if (currentCol < 0)
                {
                    currentCol = 0;
                }

                // try to paste directly into edit control if not doing an insert
                if (!InsertRows && TryPasteIntoEditControl(oGrid, ClipboardString, Lines.ToArray()))
                {
                    return;
                }

                // otherwise, the paste will be done to cells directly
                if (!InsertRows)
                {
                    // cancel any in-place editing before doing paste
                    oGrid.CancelEdit();
                }
                else
                {
                    // insert new rows starting after the currentRow
                    currentRow = DataGridViewHelper.InsertRows(oGrid, currentRow + 1, Lines.Count);

                    // rows could not be inserted
                    if (currentRow < 0)
                    {
                        return;
                    }

                    // start adding at 0 column
                    currentCol = 0;
                }

                // build a list of data rows and associated grid-rows to paste into
                List<Tuple<DataGridViewRow, object>> PasteRows = new List<Tuple<DataGridViewRow, object>>(Lines.Count);
                // Lines beyond the end of the grid are dropped. For example, 5 lines pasted at row
                // 8 of a 10-row grid fill only rows 8 and 9.
                while (currentRow < oGrid.RowCount && PasteRows.Count < Lines.Count)
                {
                    DataGridViewRow row = oGrid.Rows[currentRow++];
                    PasteRows.Add(new Tuple<DataGridViewRow, object>(row, row.DataBoundItem));
                }

                // loop through rows in the paste list
                for (int iPasteRow = 0; iPasteRow < PasteRows.Count; iPasteRow++)
                {
                    // get lines for this row
                    string[] cols = Lines[iPasteRow].Split(new char[] { '\t' });

                    // get bound object and row
                    object dataObj = PasteRows[iPasteRow].Item2;
                    DataGridViewRow gridRow = PasteRows[iPasteRow].Item1;

                    int FirstColumnIndex = 0;
                    // A line with more fields than visible columns and an empty first field is
                    // taken to start with a blank row-header cell. That first field is skipped.
                    if (cols.Length > VisibleCols.Count && cols.Length > 0 && string.IsNullOrEmpty(cols[0]))
                    {
                        FirstColumnIndex = 1;
                    }

                    int pasteCellIndex = FirstColumnIndex;
                    // This is an exclusive end. With 4 fields, the first skipped, and currentCol
                    // 2, it is 4 - 1 + 2 = 5, so fields 1 to 3 go to visible columns 2 to 4. The
                    // cap drops fields past the last visible column.
                    int lastCellIndex = cols.Length - pasteCellIndex + currentCol;

                    // limit the last cell to the number of columns
                    if (lastCellIndex > VisibleCols.Count)
                    {
                        lastCellIndex = VisibleCols.Count;
                    }

                    for (int iCell = currentCol; iCell < lastCellIndex; iCell++)
                    {
                        // make sure the data row is associated with the grid row
                        if (dataObj != null && gridRow.DataBoundItem != dataObj)
                        {
                            // get the grid row for this data
                            gridRow = null;
                            foreach (DataGridViewRow row in oGrid.Rows)
                            {
                                if (row.DataBoundItem == dataObj)
                                {
                                    gridRow = row;
                                }
                            }

                            // if no grid row, exit
                            if (gridRow == null)
                            {
                                return;
                            }
                        }

                        // get the cell to update
                        DataGridViewCell curCell = gridRow.Cells[VisibleCols[iCell].Index];

                        // start paste event
                        if (!curCell.ReadOnly)
                        {
                            TryCommitPaste(curCell, new DataGridViewBeforeCommitEditEventArgs(oGrid, curCell, cols[pasteCellIndex]));
                        }
                        // The field index advances even for read-only cells, so later fields stay
                        // lined up with their columns.
                        pasteCellIndex++;
                    }
                }
            }
            catch (FormatException)
            {
                MessageBox.Show("The data you pasted is in the wrong format for the cell");
            }
        }

        /// <summary>
        /// Tries to paste into the edit control.
        /// </summary>
        /// <param name="grid">The grid with the edit control.</param>
        /// <param name="fullClipboard">The full text for the clipboard.</param>
        /// <param name="lines">The lines split by tabs.</param>
        /// <returns>True if the text was pasted into the edit control, false otherwise.</returns>
        private bool TryPasteIntoEditControl(DataGridView grid, string fullClipboard, string[] lines)
        {
            if (grid.IsCurrentCellInEditMode && grid.EditingControl != null)
            {
                // Check if clipboard value can be pasted on the current selection of the edit control
                if (grid.EditingControl is DataGridViewTextBoxEditingControl)
                {
                    DataGridViewTextBoxEditingControl oTextEditorControl = grid.EditingControl as DataGridViewTextBoxEditingControl;
                    // A paste goes into the editor only when its whole text is not selected.
                    // Selecting all, or an empty editor, sends the paste to the cells instead.
                    // Multi-line text needs a multiline editor.
                    if ((lines.Length == 1 || oTextEditorControl.Multiline) && oTextEditorControl.SelectionLength != oTextEditorControl.Text.Length)
                    {
                        oTextEditorControl.Paste(fullClipboard);
                        return true;
                    }
                }
                else if (grid.EditingControl is DataGridViewComboBoxEditingControl && lines.Length == 1)
                {
                    DataGridViewComboBoxEditingControl oComboEditorControl = grid.EditingControl as DataGridViewComboBoxEditingControl;
                    if (oComboEditorControl.DropDownStyle != ComboBoxStyle.DropDownList && oComboEditorControl.SelectionLength != oComboEditorControl.Text.Length)
                    {
                        // The text is spliced into the selection and the caret placed after it.
                        // For example, "abcd" with SelectionStart 1 and SelectionLength 2, pasting
                        // "XY", gives "aXYd" with the caret at 3.
                        int nSelStart = oComboEditorControl.SelectionStart + fullClipboard.Length;
                        oComboEditorControl.Text = oComboEditorControl.Text.Substring(0, oComboEditorControl.SelectionStart) + fullClipboard + oComboEditorControl.Text.Substring(oComboEditorControl.SelectionStart + oComboEditorControl.SelectionLength);
                        oComboEditorControl.SelectionLength = 0;
                        oComboEditorControl.SelectionStart = nSelStart;
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Tries to commit a single paste operation on one cell from the clipboard and exits.
        /// </summary>
        /// <param name="pasteCell">Cell being pasted on.</param>
        /// <param name="oBeforeCommitArgs">Arguments to pass into the BeforeCommit event.</param>
        private void TryCommitPaste(DataGridViewCell pasteCell, DataGridViewBeforeCommitEditEventArgs oBeforeCommitArgs)
        {
            if (pasteCell != null && !pasteCell.ReadOnly)
            {
                // parse the string into the cell's type
                object newValue = null;
                if (pasteCell.ValueType != null)
                {
                    // try to convert as much into the formatted value type first and then the value type
                    if (pasteCell.FormattedValueType == typeof(string))
                    {
                        // first try to see if the formatted value type can handle the new text
                        try
                        {
                            newValue = pasteCell.ParseFormattedValue(oBeforeCommitArgs.TextToParse, pasteCell.Style, null, null);
                        }
                        catch (System.FormatException)
                        {
                            //ignore, we'll try to convert below
                        }
                    }

                    // try different ways to convert the text to the real value type
                    if (newValue == null)
                    {
                        try
                        {
                            newValue = System.Convert.ChangeType(oBeforeCommitArgs.TextToParse, pasteCell.ValueType);
                        }
                        catch
                        {
                            // ignore if this fails, value will be set null
                        }
                    }

                    if (newValue == null && pasteCell.ValueType == typeof(bool))
                    {
                        // empty string or null could map to 0 when pasting into bool
                        switch (oBeforeCommitArgs.TextToParse.ToLowerInvariant())
                        {
                            case "true":
                            case "t":
                            case "yes":
                            case "y":
                            case "xx":
                            case "x":
                            case "1":
                                newValue = true;
                                break;
                            case "false":
                            case "f":
                            case "no":
                            case "n":
                            case "":
                            case "0":
                                newValue = false;
                                break;
                        }
                    }
                }

                // provide the results to the OnBeforeCommit event
                oBeforeCommitArgs.NewValue = newValue;
                // Text that nothing could parse is cancelled by default. A BeforeCommitPaste
                // handler may supply a value and set Result back to Commit.
                oBeforeCommitArgs.Result = newValue == null ? DataGridViewEditResult.Cancel : DataGridViewEditResult.Commit;
                if (BeforeCommitPaste != null)
                {
                    BeforeCommitPaste(this, oBeforeCommitArgs);
                }

                // change was committed, update the value in the cell for this paste
                if (oBeforeCommitArgs.Result == DataGridViewEditResult.Commit)
                {
                    // There is column with a special flag (from client table exports) that allows 
                    // unlimited items in the combobox, so add the value to the combobox items if it doesn't 
                    // already exist.
                    if (ColumnNameWithUnlimitedDropdown != null && pasteCell is DataGridViewComboBoxCell
                        && pasteCell.OwningColumn.Name == ColumnNameWithUnlimitedDropdown)
                    {
                        // The value is added to this cell's own item list, so the combo accepts a
                        // value that was not offered before.
                        DataGridViewComboBoxCell ComboCell = (DataGridViewComboBoxCell)pasteCell;
                        if (!ComboCell.Items.Contains(oBeforeCommitArgs.NewValue))
                        {
                            ComboCell.Items.Add(oBeforeCommitArgs.NewValue);
                        }
                    }

                    // set the new value in the cell
                    pasteCell.Value = oBeforeCommitArgs.NewValue;
                    if (pasteCell.IsInEditMode)
                    {
                        // RefreshEdit makes an open editor show the pasted value.
                        oBeforeCommitArgs.GridView.RefreshEdit();
                    }

                    // fire after paste event
                    if (AfterCommitPaste != null)
                    {
                        AfterCommitPaste(this, new DataGridViewAfterCommitEditEventArgs(oBeforeCommitArgs.GridView, pasteCell));
                    }
                }
            }

        }

        /// <summary>
        /// Get the text from the clipboard.
        /// </summary>
        /// <returns>The string on the clipboard, null if it can't be gotten.</returns>
        private static string GetStringFromClipboard()
        {
            try
            {
                // The clipboard raises ExternalException when it cannot be opened. Null is
                // returned and the paste does nothing.
                IDataObject iData = Clipboard.GetDataObject();
                if (iData.GetDataPresent(typeof(string)))
                {
                    return iData.GetData(typeof(string)) as string;
                }
                else
                {
                    return null;
                }
            }
            catch (System.Runtime.InteropServices.ExternalException)
            {
                return null;
            }
        }

        /// <summary>
        /// Gets the lines of text from the string given.
        /// </summary>
        /// <param name="text">The text to get lines for.</param>
        /// <returns>A list of lines in the text.</returns>
        private static List<string> GetLines(string text)
        {
            List<string> lines = new List<string>();
            if (!string.IsNullOrEmpty(text))
            {
                // ReadLine splits on CRLF, LF or CR and yields no empty entry after a trailing
                // line break. For example, "a\tb\r\nc\r\n" gives two lines.
                using (StringReader reader = new StringReader(text))
                {
                    string line = reader.ReadLine();
                    while (line != null)
                    {
                        lines.Add(line);
                        line = reader.ReadLine();
                    }
                }
            }
            return lines;
        }
    }
}
