using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Data;
using System.Drawing;

namespace TrackPointMaintenance
{
    public static class SharedFunctions
    {
        #region Enumerator Database Helper Methods

        /// <summary>
        /// Overload that types the value column with the enum's underlying type.
        /// </summary>
        public static DataTable ConvertEnumIntoDataTable(Type enumType, string DisplayMember, string ValueMember, bool AddBlankEntry)
        {
            return ConvertEnumIntoDataTable(enumType, DisplayMember, ValueMember, AddBlankEntry, null);
        }

        /// <summary>
        /// Builds a two-column lookup table from an enum, for use as a combo box source. When
        /// oOptionalType is given it sets the value column's type, otherwise the enum's underlying
        /// type is used.
        /// </summary>
        public static DataTable ConvertEnumIntoDataTable(Type enumType, string DisplayMember, string ValueMember, bool AddBlankEntry, Type oOptionalType)
        {

            DataTable oDt = new DataTable();
            oDt.Columns.Add(DisplayMember, typeof(string));

            if (oOptionalType != null)
                oDt.Columns.Add(ValueMember, oOptionalType);
            else
                oDt.Columns.Add(ValueMember, Enum.GetUnderlyingType(enumType));

            foreach (string sEnumName in Enum.GetNames(enumType))
            {
                // Convert.ToInt32 throws OverflowException for enum values beyond the Int32 range,
                // such as a large ulong-based enum.
                int val = Convert.ToInt32(Enum.Parse(enumType, sEnumName));
                if (val < 0)
                {
                    //Negative Enum values indicate an invalid/unknown value
                    //therefore it should be a NULL database value
                    oDt.Rows.Add(sEnumName, DBNull.Value);
                }
                else
                {
                    oDt.Rows.Add(sEnumName, Enum.Parse(enumType, sEnumName));
                }
            }

            if (AddBlankEntry)
            {
                //Add a blank entry
                DataRow oBlank = oDt.NewRow();
                oBlank[ValueMember] = DBNull.Value;
                oBlank[DisplayMember] = "";
                // The blank entry goes to index 0 so it appears first in the list.
                oDt.Rows.InsertAt(oBlank, 0);
            }

            return oDt;
        }
        #endregion

        #region Datagridview Blank/Error-free validation methods

        public static bool IsDecimalGreaterThanOrEqualTo0(string sDecimal)
        {
            decimal dOut = 0;
            // Parsing uses the current culture, so "1,5" and "1.5" are read differently from one
            // locale to another.
            return (decimal.TryParse(sDecimal, out dOut) && dOut >= 0);
        }

        public static bool IsIntGreaterThanOrEqualTo0(string sInt)
        {
            int iOut = 0;
            return (int.TryParse(sInt, out iOut) && iOut >= 0);
        }

        /// <summary>
        /// Check if the row specified has an error text in any of its cells; if
        /// it doesn't then set the error text on the row to be blank
        /// </summary>
        public static void CheckRowErrorText(DataGridView dgvCheck, int iRowIndex)
        {
            // Clears the row error only when no cell has error text, so a row-level message stays
            // while any cell is still invalid.
            bool bErrorInRow = false;

            for (int iCellIndex = 0; iCellIndex < dgvCheck.Columns.Count; iCellIndex++)
            {
                if (!string.IsNullOrEmpty(dgvCheck.Rows[iRowIndex].Cells[iCellIndex].ErrorText))
                {
                    bErrorInRow = true;
                    break;
                }
            }

            if (!bErrorInRow)
            {
                dgvCheck.Rows[iRowIndex].ErrorText = "";
            }
        }

        /// <summary>
        /// Check if the provided grid has any error text
        /// </summary>
        /// <param name="dgvCheckForError">The grid to check for error text</param>
        public static bool GridHasErrorText(DataGridView dgvCheckForError)
        {
            bool bGridHasError = false;

            //Check if we have any rows; if not move on
            if (dgvCheckForError.Rows != null && dgvCheckForError.Rows.Count > 0)
            {
                // Rows with no bound DataRowView, such as the new-row placeholder, are skipped.
                // Only row-level ErrorText is checked, not cell ErrorText.
                for (int i = 0; i < dgvCheckForError.Rows.Count; i++)
                {
                    //We don't want to ignore added rows, because if you paste a bunch of data in the grid and then
                    //It doesn't pass validation, you won't be notified, if you don't care about invalid data in a new
                    //row then just clear out the error text of that row, and we'll ignore it

                    //Ignore cleared rows
                    System.Data.DataRowView drvCheckRow = (System.Data.DataRowView)dgvCheckForError.Rows[i].DataBoundItem;
                    if (drvCheckRow != null 
                        && !string.IsNullOrEmpty(dgvCheckForError.Rows[i].ErrorText))
                    {
                        //Indicate there is some row (or cell) that has error text and exit
                        bGridHasError = true;
                        break;
                    }
                }
            }

            return bGridHasError;
        }
        #endregion


        /// <summary>
        /// Ties a new child row to the item master current in the child binding's parent
        /// BindingSource, through the given relation. With no current item master nothing is set.
        /// </summary>
        public static void SetParentToCurrentItemMaster(BindingSource bsChild, DataRow newRow, DataRelation relation)
        {
            BindingSource bsItemMasters = bsChild.DataSource as BindingSource;
            DataRowView drvItemMaster = (bsItemMasters != null) ? bsItemMasters.Current as DataRowView : null;
            if (drvItemMaster != null)
            {
                newRow.SetParentRow(drvItemMaster.Row, relation);
            }
        }

        public static void CopyFromDataGrid(DataGridView dgvToCopyFrom)
        {
            // Returns null when nothing is selected. In that case the clipboard is left as it was.
            DataObject doClipboard = dgvToCopyFrom.GetClipboardContent();

            if (doClipboard != null)
            {
                Clipboard.SetDataObject(doClipboard);
            }
        }

        /// <summary>
        /// Paste data from clipboard to the data grid view
        /// </summary>
        /// <param name="dtUnderlying">Datatable to add new rows to</param>
        public static void PasteToDataGrid(DataGridView dgvToPasteTo, DataTable dtUnderlying)
        {
            //Do not skip any columns because we don't pass anything
            PasteToDataGrid(dgvToPasteTo, dtUnderlying, new List<string>());
        }

        public static void PasteToDataGrid(DataGridView dgvToPasteTo, DataTable dtUnderlying, List<string> alColumnsToSkip)
        {
            PasteToDataGrid(dgvToPasteTo, dtUnderlying, alColumnsToSkip, false);
        }

        /// <param name="PasteReadOnlyCellsForNewRows">If true then when pasting to new rows, 
        /// this method won't skip readonly values, if false it ignores readonly cells (default setting)</param>
        public static void PasteToDataGrid(DataGridView dgvToPasteTo, DataTable dtUnderlying, List<string> alColumnsToSkip, bool PasteReadOnlyCellsForNewRows)
        {
            //Get the data to enter
            string clipboardText = Clipboard.GetText();

            //Split the data on new lines
            string[] aLines = clipboardText.TrimEnd('\r', '\n').Replace("\r\n", "\n").Split('\n');

            //Break out of function if we don't have a current location to start pasting
            Point startLocation = dgvToPasteTo.CurrentCellAddress;
            // Pasting does nothing when there is no current cell.
            if (dgvToPasteTo.CurrentCell != null && aLines != null && aLines.Length > 0)
            {
                int RowIndex = dgvToPasteTo.CurrentCell.RowIndex;
                int ColumnIndex = dgvToPasteTo.CurrentCell.ColumnIndex;

                //Loop over each row enumerated by \n (a new row)
                for (int i = 0; i < aLines.Length; i++)
                {
                    //Start pasting at the current column for each pasted row
                    int CurrentColumnIndex = ColumnIndex;
                    bool PastingToNewRow = false;

                    string sRow = aLines[i];

                    //Split that row on tabs (a new column)
                    string[] aVals = sRow.Split('\t');

                    DataRow oRowToModify = null;

                    // The last grid row counts as a target for a new row, because with
                    // AllowUserToAddRows that last row is the placeholder row.
                    if (RowIndex >= dgvToPasteTo.Rows.Count - 1 ||
                        (dgvToPasteTo.Rows[RowIndex] != null && dgvToPasteTo.Rows[RowIndex].IsNewRow))
                    {
                        oRowToModify = dtUnderlying.NewRow();
                        PastingToNewRow = true;

                        //Ensure we are not in edit mode before changing the current cell
                        dgvToPasteTo.CancelEdit();
                        dgvToPasteTo.EndEdit();
                        dgvToPasteTo.CurrentCell = null;
                    }
                    else
                    {
                        DataRowView drvRow = (DataRowView)dgvToPasteTo.Rows[RowIndex].DataBoundItem;

                        oRowToModify = drvRow.Row;
                    }

                    //Check that we can tokenize values
                    if (aVals != null && aVals.Length > 0)
                    {
                        // DataIndex advances only for visible columns. Hidden columns are passed
                        // over without using up a pasted value. Example: with one hidden column in
                        // the range, 3 pasted values spread over 4 grid columns.
                        int DataIndex = 0;

                        //Loop over each value in the tokenized line
                        while (DataIndex < aVals.Length && CurrentColumnIndex < dgvToPasteTo.Columns.Count)
                        {
                            //NON Computed columns need a valid source of data to set
                            
                            if (!dgvToPasteTo.Columns[CurrentColumnIndex].ReadOnly ||
                                (PastingToNewRow && PasteReadOnlyCellsForNewRows != false))
                            {
                                //SYSTEM BEHAVIOR CHANGE
                                //In the pasted grid there is a new ID column, that allows the user to paste the ID in the grid
                                //however it explicitly causes an equality constraint violation for the DataSet
                                //Therefore we can't update or insert the given primary key, so we ignore it and don't update it's value
                                if (dgvToPasteTo.Columns[CurrentColumnIndex].Visible
                                    && !dtUnderlying.PrimaryKey.Contains(dtUnderlying.Columns[dgvToPasteTo.Columns[CurrentColumnIndex].DataPropertyName])
                                    && !alColumnsToSkip.Contains(dgvToPasteTo.Columns[CurrentColumnIndex].DataPropertyName))
                                {
                                    //SYSTEM BEHAVIOR CHANGE
                                    //Check if its  a combo box column
                                    //Handle pasting data from a combo box appropriately
                                    if (dgvToPasteTo.Columns[CurrentColumnIndex] is DataGridViewComboBoxColumn)
                                    {
                                        DataGridViewComboBoxColumn dgvPasteToComboBoxColumn = (DataGridViewComboBoxColumn)dgvToPasteTo.Columns[CurrentColumnIndex];
                                        DataTable dtValuesForPaste = null;
                                        Dictionary<byte, string> dBytesToStringsForPaste = null;

                                        //Figure out where the source of data for the combobox column is
                                        if (dgvPasteToComboBoxColumn.DataSource is DataTable)
                                        {
                                            dtValuesForPaste = (DataTable)dgvPasteToComboBoxColumn.DataSource;
                                        }
                                        else if (dgvPasteToComboBoxColumn.DataSource is BindingSource)
                                        {
                                            BindingSource bsDataSource = (BindingSource)dgvPasteToComboBoxColumn.DataSource;

                                            if (bsDataSource.DataSource is DataTable)
                                            {
                                                dtValuesForPaste = (DataTable)((BindingSource)dgvPasteToComboBoxColumn.DataSource).DataSource;
                                            }
                                            else if (bsDataSource.DataSource is DataView)
                                            {
                                                DataView dvDataSource = (DataView)bsDataSource.DataSource;
                                                dtValuesForPaste = dvDataSource.Table;
                                            }
                                            else if (bsDataSource.DataSource is DataSet)
                                            {
                                                DataSet dsDataSource = (DataSet)bsDataSource.DataSource;
                                                dtValuesForPaste = dsDataSource.Tables[bsDataSource.DataMember];
                                            }
                                            else if (bsDataSource.DataSource is Dictionary<byte, string>)
                                            {
                                                dBytesToStringsForPaste = (Dictionary<byte, string>)bsDataSource.DataSource;
                                            }
                                        }

                                        //If it is a datatable then see if what  was pasted is in that DataTable
                                        if (dtValuesForPaste != null)
                                        {
                                            //Search the data row here for the value we are pasting
                                            //If we find it set the correct, associated value from the value member
                                            DataRow[] drValueRow = dtValuesForPaste.Select(dgvPasteToComboBoxColumn.DisplayMember + "='" + aVals[DataIndex].Replace("'", "''") + "'");
                                            if (drValueRow != null && drValueRow.Length > 0)
                                            {
                                                if (drValueRow[0][dgvPasteToComboBoxColumn.ValueMember] == DBNull.Value)
                                                {
                                                    oRowToModify[dgvToPasteTo.Columns[CurrentColumnIndex].DataPropertyName] = DBNull.Value;
                                                }
                                                else
                                                {
                                                    //this code stops from casting 0 (ex. an item with a standard cost of 0)
                                                    //as a null, the DBNull check occurs above anyway
                                                    oRowToModify[dgvToPasteTo.Columns[CurrentColumnIndex].DataPropertyName] = Convert.ChangeType(drValueRow[0][dgvPasteToComboBoxColumn.ValueMember],
                                                        dgvToPasteTo[CurrentColumnIndex, i].ValueType);
                                                }
                                            }
                                        }
                                        //If it is a binary mapping then we know we are dealing with the Resell Unit/Cut Length Unit column
                                        //only (only binary value mapping in the system)
                                        //In this case set the appropriate byte based on what was pasted into the grid
                                        else if (dBytesToStringsForPaste != null)
                                        {
                                            if (aVals[DataIndex] == SharedConstants.PART_UNITOFMEASURE_SOURCE_CUT_LENGTH)
                                            {
                                                // Cut Length maps to 2 and Resell to 1. Any other
                                                // text leaves the field unchanged.
                                                oRowToModify[dgvToPasteTo.Columns[CurrentColumnIndex].DataPropertyName] = (byte)2;
                                            }
                                            else if (aVals[DataIndex] == SharedConstants.PART_UNITOFMEASURE_SOURCE_RESELL)
                                            {
                                                oRowToModify[dgvToPasteTo.Columns[CurrentColumnIndex].DataPropertyName] = (byte)1;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        //Change the type of the data to the type of the cell we are changing
                                        if (aVals[DataIndex].Length > 0)
                                        {
                                            oRowToModify[dgvToPasteTo.Columns[CurrentColumnIndex].DataPropertyName] = Convert.ChangeType(aVals[DataIndex],
                                                dgvToPasteTo[CurrentColumnIndex, i].ValueType);
                                        }
                                        else
                                        {
                                            oRowToModify[dgvToPasteTo.Columns[CurrentColumnIndex].DataPropertyName] = DBNull.Value;
                                        }                                        
                                    }                                    
                                } 
                            }

                            //only increment hte data index if the column we change is visible,
                            //NOTE: There are invisible columns because we need to pass in the primary keys of rows we add
                            //and there is no way for users to input them
                            if (dgvToPasteTo.Columns[CurrentColumnIndex].Visible)
                            {
                                DataIndex++;
                            }
                                
                            // Values beyond the last column to the right are not pasted; the loop
                            // stops once CurrentColumnIndex passes the last column.
                            CurrentColumnIndex++;
                        }
                    }

                    if (PastingToNewRow)
                    {
                       dtUnderlying.Rows.Add(oRowToModify);
                       // Count - 2 is the last real row once the new row is added, because the
                       // placeholder row stays last. The current cell goes back to the starting
                       // column.
                       dgvToPasteTo.CurrentCell = dgvToPasteTo[startLocation.X, dgvToPasteTo.Rows.Count - 2];
                       dgvToPasteTo.BeginEdit(false);
                    }

                    RowIndex++;
                }
            }
        }

        /// <summary>
        /// Color the row blue if it is an Added or Modified row, otherwise reset it to the grid's default color
        /// </summary>
        /// <param name="dgvToFormat">Datagridview that holds the rows which needs formatting</param>
        /// <param name="iRowIndex">Index of the row in the datagridview whose bound DataRow state decides the color</param>
        public static void FormatModifiedRows(DataGridView dgvToFormat, int iRowIndex)
        {
            // An iRowIndex out of range throws before the null check runs.
            DataGridViewRow dgRow = dgvToFormat.Rows[iRowIndex];

            if (dgRow != null)
            {
                DataRowView drvRow = (DataRowView)dgRow.DataBoundItem;

                if (drvRow != null)
                {
                    // Deleted, Unchanged and Detached rows fall through to the reset below.
                    if ((drvRow.Row.RowState == DataRowState.Added || drvRow.Row.RowState == DataRowState.Modified))
                    {
                        dgRow.DefaultCellStyle.BackColor = SharedConstants.MODIFIED_ROW_COLOR;
                        return;
                    }
                }

                //reset the default cell style color,
                //This is necessary since datagridview rows are reused when they are deleted/added, since the
                //row is used and modified before the dattable is updated, the row can get in an invalid state 
                //even if the row was not modified
                dgRow.DefaultCellStyle.BackColor = dgvToFormat.DefaultCellStyle.BackColor;
            }
        }

        /// <summary>
        /// Visits every row version of every table without doing anything with them, so calling it
        /// has no effect on the DataSet.
        /// </summary>
        public static void DisplayDataSet(DataSet oDs, string sTitle)
        {
            foreach (DataTable oDt in oDs.Tables)
            {
                foreach (DataRow oRow in oDt.Rows)
                {
                    if (oRow.HasVersion(DataRowVersion.Original))
                    {
                        foreach (DataColumn oCol in oDt.Columns)
                        {
                        }
                    }

                    if (oRow.HasVersion(DataRowVersion.Current))
                    {
                        foreach (DataColumn oCol in oDt.Columns)
                        {
                        }
                    }
                }
            }
        }

        public static void DisplayDataTable(DataTable oDt, string sTitle)
        {
            foreach (DataRow oRow in oDt.Rows)
            {
                if (oRow.HasVersion(DataRowVersion.Original))
                {
                    foreach (DataColumn oCol in oDt.Columns)
                    {
                    }
                }

                if (oRow.HasVersion(DataRowVersion.Current))
                {
                    foreach (DataColumn oCol in oDt.Columns)
                    {
                    }
                }
            }
        }
    }

    /// <summary>
    /// Class to represent the ToString() of a ItemMasterID and an EffectiveDate
    /// </summary>
    public class EffectiveDateHelper
    {
        /// <summary>
        /// ToString builds a key in the form "IM" + ID + "D" + short date. The date part uses the
        /// current culture, so the text differs from one locale to another.
        /// </summary>
        public EffectiveDateHelper(int IMID, DateTime EffDate)
        {
            this.ItemMasterID = IMID;
            this.EffectiveDate = EffDate;
        }
        public int ItemMasterID { get; set; }

        public DateTime EffectiveDate { get; set; }

        public override string ToString()
        {
            return "IM" + ItemMasterID.ToString() + "D" + EffectiveDate.Date.ToShortDateString();
        }
    }
}
