/*
 * Copies rows or rectangular cell selections of an iGrid to the clipboard and pastes them back,
 * either as its own serializable objects or as tab-separated text. Copying records each cell's
 * value, value type and text with its row offset and visible-column offset from an anchor cell,
 * and stores that list next to plain-text and CSV renderings of the same data. Pasting tries the
 * custom clipboard formats first and otherwise splits clipboard text by lines and tabs; row pastes
 * ask the host through RequestRowForPaste which grid row receives each copied row. Every cell
 * write goes through one pipeline: a value is found by type match, drop-down lookup or
 * ParseTextToPaste plus standard parsing, then BeforeCommitPaste may veto it and AfterCommitPaste
 * reports it.
 */
using System;
using System.IO;
using System.Text;
using System.Collections.Generic;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;

namespace WeltaRiaEditor
{
    /// <summary>
    /// Holds no grid or clipboard state of its own; every public method takes the grid it acts on,
    /// and the only shared state is the four event subscriptions.
    /// </summary>
    public class iGridCopyPasteManager
    {
        /// <summary>
        /// Raised once per target cell just before the value is written; TryCommitPaste resets
        /// Result to Default first, so a handler cancels that cell by setting any other result.
        /// </summary>
        public event iGBeforeCommitEditEventHandler BeforeCommitPaste;

        /// <summary>
        /// Raised only after a cell's Value, AuxValue and ImageIndex have all been written,
        /// carrying that cell's row and column index.
        /// </summary>
        public event iGAfterCommitEditEventHandler AfterCommitPaste;

        /// <summary>
        /// Raised whenever text must become a cell value; a handler that leaves Result as
        /// NotHandled lets StandardParseTextToPaste try, while DoNotPaste skips the cell.
        /// </summary>
        public event ParseTextToPasteHandler ParseTextToPaste;

        /// <summary>
        /// Row pastes return at once if nothing subscribes here, because only the handler can say
        /// which grid row takes each copied row.
        /// </summary>
        public event RequestRowForPasteHandler RequestRowForPaste;

        public delegate void ParseTextToPasteHandler(object sender, ParseTextToPasteEventArgs e);

        public delegate void RequestRowForPasteHandler(object sender, RequestRowForPasteEventArgs ea);

        /// <summary>
        /// Marks the first tab-separated field of each row line in the text format; text pastes of
        /// rows accept only lines that start with it.
        /// </summary>
        private const String ROWTYPE_PREFIX = "RowType=";

        #region CopyRowsToClipboard

        /*
         * Copies a list of rows and a corresponding list of row types to the clipboard. 
         * The rows and RowTypes must have the same count for this method to work properly.
         * The RowTypes should describe what should come in each row, since the clipboard stores no row information (other than rows can be pasted into rows).
         */
        public void CopyRowsToClipboard(List<iGRow> Rows, List<String> RowTypes)
        {
            // Commits the first row's grid edit so that a value still being typed is read as the
            // cell's Value rather than its stale content.
            if (Rows == null || RowTypes == null) { return; }
            if (Rows.Count > 0) { Rows[0].Grid.CommitEditCurCell(); }
            // Each CopiedRow anchors at its own first visible cell, so every row's cells have
            // relative row 0 and visible offsets 0, 1, 2 and so on.
            var CopiedRows = new CopiedRowList(Rows.Count);
            for (int Index = 0; Index < Rows.Count; Index++)
            {
                CopiedRows.Add(new CopiedRow(RowTypes[Index], Rows[Index]));
            }
            // One DataObject carries three formats: the serializable list for pasting back into a
            // grid, tab-separated text for text editors, and CSV for spreadsheets.
            var data = new DataObject();
            data.SetData(CopiedRowList.DataFormat.Name, CopiedRows);
            data.SetData(DataFormats.StringFormat, CopiedRows.ToString());
            data.SetData(DataFormats.CommaSeparatedValue, CopiedRows.ToCSV());
            // Passing true keeps the data on the clipboard after the application exits; an
            // ExternalException, raised when the clipboard cannot be opened, leaves the copy
            // undone without error.
            try { Clipboard.SetDataObject(data, true); }
            catch (System.Runtime.InteropServices.ExternalException) { }
        }

        #endregion

        #region PasteRowsFromClipboard

        public void PasteRowsFromClipboard(iGrid grid, Boolean InsertRows)
        {
            // Also commits the current edit before reading the clipboard so the in-progress cell
            // is not overwritten later by the editor's pending value.
            if (grid == null || RequestRowForPaste == null) { return; }
            grid.CommitEditCurCell();
            CopiedRowList CopiedRows = GetRowsFromClipboard();
            if (CopiedRows != null)
            {
                // Copied rows are pasted anchored at the cell in the first displayed column,
                // matching the anchor used when the row was copied; a grid with no visible column
                // pastes nothing.
                iGCol col = iGridHelper.GetColumnFromVisibleOrder(grid, 0);
                if (col == null) { return; }
                if (InsertRows)
                {
                    // Starts at -1 so the first RequestRowForPaste call reports no previous row;
                    // each later call receives the row index the handler chose last time, letting
                    // it insert rows one after another.
                    Int32 iRow = -1;
                    foreach (var CopyRow in CopiedRows)
                    {
                        RequestRowForPasteEventArgs RRFP_EA = new RequestRowForPasteEventArgs(CopyRow.RowType, iRow, grid);
                        RequestRowForPaste(this, RRFP_EA);
                        // Halt stops the whole paste, leaving rows already pasted in place; a
                        // RowIndex left at -1 or outside the grid skips only that copied row.
                        if (RRFP_EA.Halt) { break; }
                        iRow = RRFP_EA.RowIndex;
                        if (0 <= iRow && iRow < grid.Rows.Count) { PasteCopiedCells(CopyRow.CopiedCells, col.Cells[iRow]); }
                    }
                }
                else
                {
                    // One copied row is repeated into every selected row; with several, they go
                    // into consecutive rows starting at the first selected row, e.g. three rows
                    // with row 4 selected fill rows 4, 5 and 6.
                    if (CopiedRows.Count == 1)
                    {
                        List<Int32> SelectedRowNumbers = iGridHelper.GetSelectedRowNumbers(grid);
                        foreach (Int32 iRow in SelectedRowNumbers) { PasteCopiedCells(CopiedRows[0].CopiedCells, col.Cells[iRow]); }
                        return;
                    }
                    Int32 iRowFirst = iGridHelper.GetSelectedRowNumber(grid);
                    if (iRowFirst < 0) { return; }
                    foreach (var CopyRow in CopiedRows)
                    {
                        // Rows past the end of the grid are skipped rather than added, so the loop
                        // simply runs out without error.
                        if (0 <= iRowFirst && iRowFirst < grid.Rows.Count) { PasteCopiedCells(CopyRow.CopiedCells, col.Cells[iRowFirst]); }
                        iRowFirst++;
                    }
                }
            }
            else
            {
                // Falls back to plain text, such as text copied from this or another application,
                // when the clipboard has no CopiedRowList.
                string text = GetStringFromClipboard();
                if (!string.IsNullOrEmpty(text))
                {
                    List<iGCol> visCols = iGridHelper.GetVisibleColumnsInDisplayOrder(grid);
                    if (visCols.Count == 0) { return; }
                    StringReader reader = new StringReader(text);
                    string StartRow = reader.ReadLine();
                    if (InsertRows)
                    {
                        Int32 iRow = -1;
                        // Processes lines only while they carry the row-type prefix; the first
                        // empty or unprefixed line ends the paste, as does the end of the text.
                        while (StartRow != null && StartRow.Length > 0 && StartRow.StartsWith(ROWTYPE_PREFIX))
                        {
                            // The row type is the text between the prefix and the first tab, or
                            // the rest of the line when no tab follows, e.g. "RowType=Item\t5\tx"
                            // gives "Item".
                            int iTab = StartRow.IndexOf('\t', ROWTYPE_PREFIX.Length);
                            string RowType;
                            if (iTab < 0) { RowType = StartRow.Substring(ROWTYPE_PREFIX.Length); }
                            else { RowType = StartRow.Substring(ROWTYPE_PREFIX.Length, iTab - ROWTYPE_PREFIX.Length); }
                            RequestRowForPasteEventArgs RRFP_EA = new RequestRowForPasteEventArgs(RowType, iRow, grid);
                            RequestRowForPaste(this, RRFP_EA);
                            if (RRFP_EA.Halt) { break; }
                            iRow = RRFP_EA.RowIndex;
                            // Passing true skips the row-type field so the next field lands in the
                            // first displayed column.
                            if (0 <= iRow && iRow < grid.Rows.Count) { PasteStringCells(StartRow, iRow, visCols, 0, true); }
                            StartRow = reader.ReadLine();
                        }
                    }
                    else
                    {
                        // Peek returning -1 right after the first ReadLine means the text held a
                        // single line, which is then pasted into every selected row with its first
                        // field dropped.
                        if (reader.Peek() == -1)
                        {
                            List<Int32> SelectedRowNumbers = iGridHelper.GetSelectedRowNumbers(grid);
                            foreach (Int32 iRow in SelectedRowNumbers) { PasteStringCells(StartRow, iRow, visCols, 0, true); }
                            return;
                        }
                        Int32 iRowFirst = iGridHelper.GetSelectedRowNumber(grid);
                        if (iRowFirst < 0) { return; }
                        while (StartRow != null && StartRow.Length > 0 && StartRow.StartsWith(ROWTYPE_PREFIX))
                        {
                            if (0 <= iRowFirst && iRowFirst < grid.Rows.Count) { PasteStringCells(StartRow, iRowFirst, visCols, 0, true); }
                            iRowFirst++;
                            StartRow = reader.ReadLine();
                        }
                    }
                    // Closed only after both branches finish; the early returns above leave the
                    // StringReader to be collected.
                    reader.Close();
                }
            }
        }

        #endregion

        #region CopyCellsToClipboard/PasteCopiedCells

        public void CopyCellsToClipboard(iGrid grid)
        {
            // Nothing is copied when no selected cell lies in a visible column, which also covers
            // a null grid and an empty selection.
            if (!CanCopyCellsToClipboard(grid)) { return; }
            grid.CommitEditCurCell();
            var CopiedCells = new CopiedCellList(grid.SelectedCells.Count);
            // All copied offsets are taken relative to the upper-left selected cell, so that cell
            // later maps onto the paste start cell.
            iGCell CurrentCell = iGridHelper.GetUpperLeftSelectedCell(grid, true);
            foreach (iGCell SelectedCell in grid.SelectedCells)
            {
                // Cells in hidden columns are left out, since visible-column offsets could not
                // locate them again.
                if (SelectedCell.Col.Visible) { CopiedCells.Add(new CopiedCell(CurrentCell, SelectedCell)); }
            }
            var data = new DataObject();
            data.SetData(CopiedCellList.DataFormat.Name, CopiedCells);
            data.SetData(DataFormats.StringFormat, CopiedCells.ToString());
            data.SetData(DataFormats.CommaSeparatedValue, CopiedCells.ToCSV());
            try { Clipboard.SetDataObject(data, true); }
            catch (System.Runtime.InteropServices.ExternalException) { }
        }

        /// <summary>
        /// Chooses a strategy from the shape of the copied data and of the current selection,
        /// falling back to tab-separated text from the clipboard when it holds no CopiedCellList.
        /// </summary>
        public void PasteCellsFromClipboard(iGrid grid)
        {
            if (grid == null) { return; }
            iGCell StartPaste = iGridHelper.GetUpperLeftSelectedCell(grid, true);
            // With no selection the current cell serves as the paste start; with neither, nothing
            // happens.
            if (StartPaste == null) { StartPaste = grid.CurCell; }
            if (StartPaste == null) { return; }
            grid.CommitEditCurCell();
            CopiedCellList CopiedCells = GetCellsFromClipboard();
            if (CopiedCells != null)
            {
                if (CopiedCells.Count == 0) { return; }
                // When cells are copied but nothing is selected, the block is pasted once at the
                // current cell.
                if (grid.SelectedCells.Count == 0) { PasteCopiedCells(CopiedCells, StartPaste); return; }
                // A single copied cell is written into every selected cell, so one value fills a
                // whole selection.
                if (CopiedCells.Count == 1)
                {
                    for (int i = 0; i < grid.SelectedCells.Count; i++) { PasteCopiedCells(CopiedCells, grid.SelectedCells[i]); }
                    return;
                }
                // A copied single row is pasted once per distinct selected row, always starting in
                // the start cell's column, e.g. selecting cells in rows 2, 2 and 5 pastes into
                // rows 2 and 5 only.
                if (CopiedCells.IsSingleRow())
                {
                    List<Int32> RowsCopied = new List<Int32>(grid.SelectedCells.Count);
                    for (int i = 0; i < grid.SelectedCells.Count; i++)
                    {
                        Int32 Index = grid.SelectedCells[i].RowIndex;
                        if (RowsCopied.Contains(Index)) { continue; }
                        PasteCopiedCells(CopiedCells, grid.Cells[Index, StartPaste.ColIndex]);
                        RowsCopied.Add(Index);
                    }
                    return;
                }
                // A copied single column is pasted once per distinct selected column, always
                // starting in the start cell's row.
                if (CopiedCells.IsSingleColumn())
                {
                    List<Int32> ColsCopied = new List<Int32>(grid.SelectedCells.Count);
                    for (int i = 0; i < grid.SelectedCells.Count; i++)
                    {
                        Int32 Index = grid.SelectedCells[i].ColIndex;
                        if (ColsCopied.Contains(Index)) { continue; }
                        PasteCopiedCells(CopiedCells, grid.Cells[StartPaste.RowIndex, Index]);
                        ColsCopied.Add(Index);
                    }
                    return;
                }
                // A block of several rows and columns is pasted once at the start cell, whatever
                // the shape of the selection.
                PasteCopiedCells(CopiedCells, StartPaste);
                return;
            }
            string text = GetStringFromClipboard();
            if (!string.IsNullOrEmpty(text))
            {
                // The start cell's position among displayed columns tells where the first tab
                // field goes; it stays 0 if the start column is not among the visible columns.
                Int32 StartVisCol = 0;
                List<iGCol> visCols = iGridHelper.GetVisibleColumnsInDisplayOrder(grid);
                for (int i = 0; i < visCols.Count; i++)
                {
                    if (visCols[i].Index == StartPaste.ColIndex) { StartVisCol = i; break; }
                }
                StringReader reader = new StringReader(text);
                Int32 iRow = 0;
                string line = reader.ReadLine();
                string sFirstRow = line;
                // Each text line goes into the next grid row below the start; an empty line, the
                // end of the text or the end of the grid stops it, and no rows are added.
                while (line != null && line.Length > 0)
                {
                    Int32 iPasteRow = StartPaste.RowIndex + iRow;
                    if (iPasteRow >= grid.Rows.Count) { break; }
                    PasteStringCells(line, iPasteRow, visCols, StartVisCol, false);
                    line = reader.ReadLine();
                    iRow++;
                }
                reader.Close();
                // Reached only when exactly one line was pasted into the start row, to spread that
                // line over the rest of a multi-cell selection.
                if (iRow == 1 && grid.SelectedCells.Count > 1)
                {
                    //This is a 1 row paste and multiple cells are selected so we should copy to those cells.
                    if (sFirstRow.Contains("\t"))
                    {
                        //This text has tabs so we should paste all cells like we are pasting the whole row. (Don't paste row in the selected cells.)
                        List<Int32> RowsCopied = new List<int>(grid.SelectedCells.Count);
                        // The start row already received the line, so seeding the list with it
                        // stops a second paste into that row.
                        RowsCopied.Add(StartPaste.RowIndex);
                        for (int i = 0; i < grid.SelectedCells.Count; i++)
                        {
                            Int32 Index = grid.SelectedCells[i].RowIndex;
                            if (RowsCopied.Contains(Index)) { continue; }
                            // The line is written from the start column in each other selected
                            // row, regardless of which columns in that row were selected.
                            PasteStringCells(sFirstRow, Index, visCols, StartVisCol, false);
                            RowsCopied.Add(Index);
                        }
                    }
                    else
                    {
                        for (int i = 0; i < grid.SelectedCells.Count; i++)
                        {
                            iGCell cell = grid.SelectedCells[i];
                            // Tab-free text is a single value: it goes into each other selected
                            // unlocked cell, skipping the start cell, which already received it.
                            if (cell.RowIndex == StartPaste.RowIndex && cell.ColIndex == StartPaste.ColIndex) { continue; }
                            if (!iGridHelper.IsCellUnlocked(cell)) { continue; }
                            var BEA_EventArgs = OnParseTextToPaste(cell, sFirstRow);
                            TryCommitPaste(cell, BEA_EventArgs);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Places every copied cell at its recorded offset from the start cell; cells that fall
        /// outside the grid, beyond the visible columns or on a locked cell are skipped without
        /// stopping the rest.
        /// </summary>
        private void PasteCopiedCells(CopiedCellList CopiedCells, iGCell StartPaste)
        {
            foreach (var CopCell in CopiedCells)
            {
                iGCell PasteCell = CopCell.GetCellToPaste(StartPaste, true);
                if (PasteCell == null) { continue; }
                var BEA_EventArgs = GetValueToPaste(PasteCell, CopCell);
                TryCommitPaste(PasteCell, BEA_EventArgs);
            }
        }

        /// <summary>
        /// Splits one text line on tabs and writes field i into the displayed column iStartVisCol +
        /// i of row iRow, stopping at the last visible column and skipping locked cells.
        /// </summary>
        private void PasteStringCells(String sRow, Int32 iRow, List<iGCol> lVisCols, Int32 iStartVisCol, Boolean SkipFirstField)
        {
            string Row = sRow;
            string[] fields = Row.Split('\t');
            int iField = 0;
            if (SkipFirstField)
            {
                iField = 1;
                // Shifting the start left by one cancels the skipped field's index, e.g. with
                // start 0 field 1 lands in displayed column 0.
                iStartVisCol -= 1;
            }
            while (iField < fields.Length)
            {
                Int32 iCurrrentVisCol = iStartVisCol + iField;
                if (lVisCols.Count <= iCurrrentVisCol) { return; }
                iGCell PasteCell = lVisCols[iCurrrentVisCol].Cells[iRow];
                if (!iGridHelper.IsCellUnlocked(PasteCell)) { iField++; continue; }
                var BEA_EventArgs = OnParseTextToPaste(PasteCell, fields[iField]);
                TryCommitPaste(PasteCell, BEA_EventArgs);
                iField++;
            }
        }
        
        /// <summary>
        /// A null BEA means no usable value was found, so nothing is written and neither event
        /// fires.
        /// </summary>
        private void TryCommitPaste(iGCell PasteCell, iGBeforeCommitEditEventArgs BEA)
        {
            if (BEA != null)
            {
                BEA.Result = iGEditResult.Default;
                if (BeforeCommitPaste != null) { BeforeCommitPaste(this, BEA); }
                // Only an unchanged Default result writes the cell; the value, drop-down item and
                // image index are set together so they stay consistent.
                if (BEA.Result == iGEditResult.Default)
                {
                    PasteCell.Value = BEA.NewValue;
                    PasteCell.AuxValue = BEA.NewDropDownControlItem;
                    PasteCell.ImageIndex = BEA.NewImageIndex;
                    if (AfterCommitPaste != null) { AfterCommitPaste(this, new iGAfterCommitEditEventArgs(PasteCell.RowIndex, PasteCell.ColIndex)); }
                }
            }
        }

        /// <summary>
        /// Builds the commit arguments for one copied cell, preferring the stored value over its
        /// text when the source and target columns hold the same value type.
        /// </summary>
        private iGBeforeCommitEditEventArgs GetValueToPaste(iGCell PasteCell, CopiedCell CopCell)
        {
            // A copied null clears the target: empty text, null value and drop-down item, and the
            // target's current image kept.
            if (CopCell.Value == null) { return new iGBeforeCommitEditEventArgs(PasteCell.RowIndex, PasteCell.ColIndex, string.Empty, null, PasteCell.ImageIndex, null, null); }

            // Types are compared by reference and a null type never matches, so a cell of unknown
            // type always goes through text parsing.
            if (ReferenceEquals(CopCell.ValueType, iGridHelper.GetCellValueType(PasteCell)) && CopCell.ValueType != null)
            {
                /* 
                 * The value types are the same
                 * Get the drop down control and look for the corresponding value
                */
                IiGDropDownControl DDC = iGridHelper.GetCellDropDownControl(PasteCell);
                if (DDC != null)
                {
                    // The drop-down is searched by the copied value first and by its displayed
                    // text second; when neither matches, null is returned and the cell is not
                    // pasted.
                    Object Item = DDC.GetItemByValue(CopCell.Value, false);
                    if (Item == null) { Item = DDC.GetItemByText(CopCell.Text); }
                    if (Item != null)
                    {
                        int image = DDC.GetItemImageIndex(Item);
                        // An item without its own image (index -1) keeps the target cell's current
                        // image.
                        if (image == -1) { image = PasteCell.ImageIndex; }
                        return new iGBeforeCommitEditEventArgs(PasteCell.RowIndex, PasteCell.ColIndex, Item.ToString(), CopCell.Value, image, Item, null);
                    }
                }
                else { return new iGBeforeCommitEditEventArgs(PasteCell.RowIndex, PasteCell.ColIndex, CopCell.Value.ToString(), CopCell.Value, PasteCell.ImageIndex, null, null); }
            }
            else { return OnParseTextToPaste(PasteCell, CopCell.Text); }
            return null;
        }

        /// <summary>
        /// Raises ParseTextToPaste, then runs the standard parse only if no handler claimed the
        /// text; anything other than Handled afterwards, including DoNotPaste, yields null so the
        /// cell is skipped.
        /// </summary>
        private iGBeforeCommitEditEventArgs OnParseTextToPaste(iGCell PasteCell, string Text)
        {
            ParseTextToPasteEventArgs ea = new ParseTextToPasteEventArgs(PasteCell.RowIndex, PasteCell.ColIndex, Text);
            if (ParseTextToPaste != null) { ParseTextToPaste(this, ea); }

            if (ea.Result == ParseTextToPasteEventArgs.ParseResult.NotHandled) { StandardParseTextToPaste(PasteCell, ea); }
            if (ea.Result == ParseTextToPasteEventArgs.ParseResult.Handled)
            {
                return new iGBeforeCommitEditEventArgs(PasteCell.RowIndex, PasteCell.ColIndex, ea.TextToPaste, ea.NewValue, ea.NewImageIndex, ea.NewDropDownItem, null);
            }
            return null;
        }

        /// <summary>
        /// Public so a ParseTextToPaste handler can fall back to it; it starts from NotHandled and
        /// sets Handled only when the text became a value.
        /// </summary>
        public static void StandardParseTextToPaste(iGCell PasteCell, ParseTextToPasteEventArgs ea)
        {
            ea.Result = ParseTextToPasteEventArgs.ParseResult.NotHandled;
            IiGDropDownControl DDC = iGridHelper.GetCellDropDownControl(PasteCell);
            if (DDC != null)
            {
                // Drop-down cells accept only text that matches an item's displayed text;
                // unmatched text leaves the result NotHandled and the cell unchanged.
                Object Item = DDC.GetItemByText(ea.TextToPaste);
                if (Item != null)
                {
                    ea.NewValue = DDC.GetItemValue(Item);
                    ea.NewDropDownItem = Item;
                    ea.NewImageIndex = DDC.GetItemImageIndex(Item);
                    if (ea.NewImageIndex == -1) { ea.NewImageIndex = PasteCell.ImageIndex; }
                    ea.Result = ParseTextToPasteEventArgs.ParseResult.Handled;
                    return;
                }
            }
            else
            {
                object objValue = null;
                Type CellType = iGridHelper.GetCellValueType(PasteCell);

                // String cells take the text as it is; the other listed types use TryParse with
                // the current culture, and text that does not parse leaves objValue null.
                if (ReferenceEquals(CellType, typeof(String))) { objValue = ea.TextToPaste; }
                else if (ReferenceEquals(CellType, typeof(Boolean)))
                {
                    Boolean bValue;
                    if (Boolean.TryParse(ea.TextToPaste, out bValue)) { objValue = bValue; }
                }
                else if (ReferenceEquals(CellType, typeof(Int32)))
                {
                    Int32 iValue;
                    if (Int32.TryParse(ea.TextToPaste, out iValue)) { objValue = iValue; }
                }
                else if (ReferenceEquals(CellType, typeof(Single)))
                {
                    Single fValue;
                    if (Single.TryParse(ea.TextToPaste, out fValue)) { objValue = fValue; }
                }
                else if (ReferenceEquals(CellType, typeof(Double)))
                {
                    Double dValue;
                    if (Double.TryParse(ea.TextToPaste, out dValue)) { objValue = dValue; }
                }
                else if (ReferenceEquals(CellType, typeof(DateTime)))
                {
                    DateTime dtValue;
                    if (DateTime.TryParse(ea.TextToPaste, out dtValue)) { objValue = dtValue; }
                }
                // Any type not listed above also leaves objValue null, so such cells are never
                // filled from text by this method.
                if (objValue != null)
                {
                    ea.NewDropDownItem = null;
                    ea.NewImageIndex = PasteCell.ImageIndex;
                    ea.NewValue = objValue;
                    ea.Result = ParseTextToPasteEventArgs.ParseResult.Handled;
                }
            }
        }

        #endregion

        #region CanPaste/Copy Methods

        /// <summary>
        /// Accepts a CopiedRowList, or text whose first characters are the row-type prefix; any
        /// other text is rejected.
        /// </summary>
        public bool CanPasteRowsFromClipboard(iGrid grid)
        {
            if (grid == null) { return false; }
            if (GetRowsFromClipboard() != null) { return true; }
            string Text = GetStringFromClipboard();
            return Text != null && Text.StartsWith(ROWTYPE_PREFIX);
        }

        /// <summary>
        /// True only if at least one selected cell sits in a visible column, the same test
        /// CopyCellsToClipboard uses to skip hidden columns.
        /// </summary>
        public bool CanCopyCellsToClipboard(iGrid grid)
        {
            if (grid == null) { return false; }
            if (grid.SelectedCells.Count == 0) { return false; }
            foreach (iGCell cell in grid.SelectedCells)
            {
                if (cell.Col.Visible) { return true; }
            }
            return false;
        }

        /// <summary>
        /// Unlike row pasting, any clipboard string is accepted here, since text is split into
        /// cells by tabs whatever its origin.
        /// </summary>
        public bool CanPasteCellsFromClipboard(iGrid grid)
        {
            if (grid == null) { return false; }
            if (grid.SelectedCells.Count == 0 && grid.CurCell == null) { return false; }
            if (GetCellsFromClipboard() != null) { return true; }
            return GetStringFromClipboard() != null;
        }

        #endregion

        #region The Clipboard Methods

        /// <summary>
        /// Returns null when the clipboard lacks the row format, holds an object of another type,
        /// or cannot be opened.
        /// </summary>
        private static CopiedRowList GetRowsFromClipboard()
        {
            try
            {
                IDataObject data = Clipboard.GetDataObject();
                if (data.GetDataPresent(CopiedRowList.DataFormat.Name)) { return data.GetData(CopiedRowList.DataFormat.Name) as CopiedRowList; }
            }
            catch (System.Runtime.InteropServices.ExternalException) { }
            return null;
        }

        /// <summary>
        /// Returns null when the clipboard lacks the cell format, holds an object of another type,
        /// or cannot be opened.
        /// </summary>
        private static CopiedCellList GetCellsFromClipboard()
        {
            try
            {
                IDataObject data = Clipboard.GetDataObject();
                if (data.GetDataPresent(CopiedCellList.DataFormat.Name)) { return data.GetData(CopiedCellList.DataFormat.Name) as CopiedCellList; }
            }
            catch (System.Runtime.InteropServices.ExternalException) { }
            return null;
        }

        /// <summary>
        /// Asks for data convertible to string, so the text written by the copy methods and text
        /// from other programs are both read.
        /// </summary>
        private static string GetStringFromClipboard()
        {
            try
            {
                IDataObject data = Clipboard.GetDataObject();
                if (data.GetDataPresent(typeof(string))) { return data.GetData(typeof(string)) as string; }
            }
            catch (System.Runtime.InteropServices.ExternalException) { }
            return null;
        }

        #endregion
                
        #region private serializable helper structures

        /// <summary>
        /// Marked Serializable so the list and its rows and cells can be stored on the clipboard
        /// under the custom format.
        /// </summary>
        [Serializable]
        private class CopiedRowList : List<CopiedRow>
        {
            /// <summary>
            /// Registers, or looks up, a clipboard format named after this type's full name; the
            /// same name is used to set and to read the data.
            /// </summary>
            public static DataFormats.Format DataFormat = DataFormats.GetFormat(typeof(CopiedRowList).FullName);

            public CopiedRowList() : base() { }
            public CopiedRowList(int capacity) : base(capacity) { }
            public CopiedRowList(IEnumerable<CopiedRow> collection) : base(collection) { }

            public override string ToString()
            {
                StringBuilder sb = new StringBuilder();
                foreach (var CopyRow in this)
                {
                    // Each row becomes one line of the form "RowType=X", a tab, then the cells
                    // separated by tabs; the cell text already ends with a line break, so only
                    // cell-less rows add one.
                    sb.Append(ROWTYPE_PREFIX + CopyRow.RowType);
                    if (CopyRow.CopiedCells.Count > 0)
                    {
                        sb.Append('\t');
                        sb.Append(CopyRow.CopiedCells.ToString());
                    }
                    else { sb.AppendLine(); }
                }
                return sb.ToString();
            }

            public string ToCSV()
            {
                StringBuilder sb = new StringBuilder();
                foreach (var CopyRow in this)
                {
                    // Same layout as the text form, with the row-type field quoted and commas
                    // between fields.
                    sb.Append("\"" + ROWTYPE_PREFIX + CopyRow.RowType + "\"");
                    if (CopyRow.CopiedCells.Count > 0)
                    {
                        sb.Append(',');
                        sb.Append(CopyRow.CopiedCells.ToCSV());
                    }
                    else { sb.AppendLine(); }
                }
                return sb.ToString();
            }
        }

        [Serializable]
        private class CopiedCellList : List<CopiedCell>
        {
            public static DataFormats.Format DataFormat = DataFormats.GetFormat(typeof(CopiedCellList).FullName);

            public CopiedCellList() : base() { }
            public CopiedCellList(int capacity) : base(capacity) { }
            public CopiedCellList(IEnumerable<CopiedCell> collection) : base(collection) { }

            /// <summary>
            /// True for zero or one cell, or when every cell has the same relative row.
            /// </summary>
            public bool IsSingleRow()
            {
                if (Count > 1)
                {
                    Int32 iRow = this[0].RelativeRowIndex;
                    for (int i = 1; i < Count; i++)
                    {
                        if (iRow != this[i].RelativeRowIndex) { return false; }
                    }
                }
                return true;
            }
            
            /// <summary>
            /// True for zero or one cell, or when every cell has the same visible-column offset.
            /// </summary>
            public bool IsSingleColumn()
            {
                if (Count > 1)
                {
                    Int32 iCol = this[0].RelativeVisColOrder;
                    for (int i = 1; i < Count; i++)
                    {
                        if (iCol != this[i].RelativeVisColOrder) { return false; }
                    }
                }
                return true;
            }

            public override string ToString()
            {
                // Lays the cells out on the smallest rectangle spanning their offsets; offsets may
                // be negative when the anchor is not the top-left cell.
                if (Count == 0) { return string.Empty; }
                int iMinRow = this[0].RelativeRowIndex;
                int iMinCol = this[0].RelativeVisColOrder;
                int iMaxRow = iMinRow;
                int iMaxCol = iMinCol;
                for (int i = 1; i < Count; i++)
                {
                    if (this[i].RelativeRowIndex < iMinRow) { iMinRow = this[i].RelativeRowIndex; }
                    if (this[i].RelativeVisColOrder < iMinCol) { iMinCol = this[i].RelativeVisColOrder; }
                    if (this[i].RelativeRowIndex > iMaxRow) { iMaxRow = this[i].RelativeRowIndex; }
                    if (this[i].RelativeVisColOrder > iMaxCol) { iMaxCol = this[i].RelativeVisColOrder; }
                }
                int nRows = iMaxRow - iMinRow + 1;
                int nCols = iMaxCol - iMinCol + 1;
                string[,] Cells = new string[nRows, nCols];
                // Positions with no copied cell stay null and append as empty fields, e.g. cells
                // at offsets (0,0), (0,2) and (1,1) give the lines "a\t\tc" and "\tb\t".
                foreach (var CopyCell in this) { Cells[CopyCell.RelativeRowIndex - iMinRow, CopyCell.RelativeVisColOrder - iMinCol] = CopyCell.Text; }
                StringBuilder sb = new StringBuilder();
                for (int r = 0; r < nRows; r++)
                {
                    sb.Append(Cells[r, 0]);
                    for (int c = 1; c < nCols; c++)
                    {
                        sb.Append('\t');
                        sb.Append(Cells[r, c]);
                    }
                    sb.AppendLine();
                }
                return sb.ToString();
            }

            /// <summary>
            /// Uses the same rectangle as ToString, but wraps every field in double quotes and
            /// separates fields with commas.
            /// </summary>
            public string ToCSV()
            {
                if (Count == 0) { return string.Empty; }
                int iMinRow = this[0].RelativeRowIndex;
                int iMinCol = this[0].RelativeVisColOrder;
                int iMaxRow = iMinRow;
                int iMaxCol = iMinCol;
                for (int i = 1; i < Count; i++)
                {
                    if (this[i].RelativeRowIndex < iMinRow) { iMinRow = this[i].RelativeRowIndex; }
                    if (this[i].RelativeVisColOrder < iMinCol) { iMinCol = this[i].RelativeVisColOrder; }
                    if (this[i].RelativeRowIndex > iMaxRow) { iMaxRow = this[i].RelativeRowIndex; }
                    if (this[i].RelativeVisColOrder > iMaxCol) { iMaxCol = this[i].RelativeVisColOrder; }
                }
                int nRows = iMaxRow - iMinRow + 1;
                int nCols = iMaxCol - iMinCol + 1;
                string[,] Cells = new string[nRows, nCols];
                foreach (var CopyCell in this) { Cells[CopyCell.RelativeRowIndex - iMinRow, CopyCell.RelativeVisColOrder - iMinCol] = CopyCell.Text; }
                StringBuilder sb = new StringBuilder();
                for (int r = 0; r < nRows; r++)
                {
                    sb.Append("\"" + Cells[r, 0] + "\"");
                    for (int c = 1; c < nCols; c++)
                    {
                        sb.Append(',');
                        sb.Append("\"" + Cells[r, c] + "\"");
                    }
                    sb.AppendLine();
                }
                return sb.ToString();
            }
        }

        [Serializable]
        private class CopiedRow
        {
            private string m_sRowType;
            public string RowType { get { return m_sRowType; } }

            private CopiedCellList m_lCopiedCells;
            public CopiedCellList CopiedCells { get { return m_lCopiedCells; } }

            /// <summary>
            /// A null row type is stored as an empty string so the text form still writes
            /// "RowType=".
            /// </summary>
            public CopiedRow(string RowType, iGRow Row)
            {
                m_sRowType = RowType;
                if (m_sRowType == null) { m_sRowType = string.Empty; }
                List<iGCell> VisibleCells = iGridHelper.GetVisibleCellsInDisplayOrder(Row);
                m_lCopiedCells = new CopiedCellList(VisibleCells.Count);
                if (VisibleCells.Count == 0) { return; }
                // Offsets are relative to the row's first displayed cell, matching the
                // first-visible-column anchor used when rows are pasted.
                var StartCell = VisibleCells[0];
                foreach (var CopyCell in VisibleCells) { m_lCopiedCells.Add(new CopiedCell(StartCell, CopyCell)); }
            }
            
        }

        /// <summary>
        /// Snapshot of one cell: value, value type, displayed text, and its row and visible-column
        /// distance from the copy anchor.
        /// </summary>
        [Serializable]
        private class CopiedCell
        {
            private Int32 m_iRelativeRowIndex;
            public Int32 RelativeRowIndex { get { return m_iRelativeRowIndex; } }

            private Int32 m_iRelativeVisColOrder;
            public Int32 RelativeVisColOrder { get { return m_iRelativeVisColOrder; } }

            private Type m_oValueType;
            public Type ValueType { get { return m_oValueType; } }

            private Object m_oValue;
            public Object Value { get { return m_oValue; } }

            private String m_sText;
            public String Text { get { return m_sText; } }

            public CopiedCell(iGCell CurrentCell, iGCell CellToCopy)
            {
                // Row offset is a plain index difference, e.g. copying row 7 with anchor row 5
                // stores 2.
                m_iRelativeRowIndex = CellToCopy.RowIndex - CurrentCell.RowIndex;
                m_oValueType = iGridHelper.GetCellValueType(CellToCopy);
                m_oValue = CellToCopy.Value;
                m_sText = CellToCopy.Text;
                // Columns are measured in displayed order rather than by column index, so a paste
                // follows what the user saw even if columns were reordered or hidden.
                Int32 iCurVisOrder = iGridHelper.GetColumnVisibleOrder(CurrentCell.Col);
                Int32 iCopyVisOrder = iGridHelper.GetColumnVisibleOrder(CellToCopy.Col);
                m_iRelativeVisColOrder = iCopyVisOrder - iCurVisOrder;
            }

            /// <summary>
            /// Applies the stored offsets to a new anchor; null means the target row is outside the
            /// grid, no column has that displayed position, or (with CheckEditable) the target is
            /// locked.
            /// </summary>
            public iGCell GetCellToPaste(iGCell CurrentCell, Boolean CheckEditable)
            {
                Int32 iRowIndex = CurrentCell.RowIndex + m_iRelativeRowIndex;
                if (iRowIndex < 0 || CurrentCell.Grid.Rows.Count <= iRowIndex) { return null; }
                Int32 iVisOrder = iGridHelper.GetColumnVisibleOrder(CurrentCell.Col);
                Int32 iPasteVisOrder = iVisOrder + m_iRelativeVisColOrder;
                var PasteCol = iGridHelper.GetColumnFromVisibleOrder(CurrentCell.Grid, iPasteVisOrder);
                if (PasteCol == null) { return null; }
                iGCell PasteCell = PasteCol.Cells[iRowIndex];
                if (CheckEditable && !iGridHelper.IsCellUnlocked(PasteCell)) { return null; }
                return PasteCell;
            }
        }

        #endregion

        #region ParseTextToPasteEventArgs

        /// <summary>
        /// Lets a handler turn pasted text into a cell's value, drop-down item and image; RowIndex
        /// and ColIndex name the target cell.
        /// </summary>
        public class ParseTextToPasteEventArgs : EventArgs
        {
            public enum ParseResult
            {
                /// <summary>
                /// NotHandled asks for the standard parse, Handled commits the New* values,
                /// DoNotPaste skips the cell without the standard parse.
                /// </summary>
                NotHandled = 0,
                Handled = 1,
                DoNotPaste = 2
            }

            public ParseTextToPasteEventArgs(Int32 RowIndex, Int32 ColIndex, String Text)
            {
                m_iRowIndex = RowIndex;
                m_iColIndex = ColIndex;
                m_sTextToPaste = Text;
                // Starts as NotHandled so a handler that does nothing leaves the text to
                // StandardParseTextToPaste.
                m_eResult = ParseResult.NotHandled;
            }

            private Int32 m_iRowIndex;
            public Int32 RowIndex { get { return m_iRowIndex; } }

            private Int32 m_iColIndex;
            public Int32 ColIndex { get { return m_iColIndex; } }

            private String m_sTextToPaste;
            /// <summary>
            /// Settable, so a handler may rewrite the text before the standard parse reads it;
            /// OnParseTextToPaste also commits this text with the value.
            /// </summary>
            public String TextToPaste
            {
                get { return m_sTextToPaste; }
                set { m_sTextToPaste = value; }
            }

            private Object m_oNewValue;
            public Object NewValue
            {
                get { return m_oNewValue; }
                set { m_oNewValue = value; }
            }

            private Object m_oNewDropDownItem;
            public Object NewDropDownItem
            {
                get { return m_oNewDropDownItem; }
                set { m_oNewDropDownItem = value; }
            }

            private Int32 m_iNewImageIndex;
            public Int32 NewImageIndex
            {
                get { return m_iNewImageIndex; }
                set { m_iNewImageIndex = value; }
            }

            private ParseResult m_eResult;
            public ParseResult Result
            {
                get { return m_eResult; }
                set { m_eResult = value; }
            }
        }

        #endregion

        #region RequestRowForPasteEventArgs

        /// <summary>
        /// Passed to RequestRowForPaste once per copied row: the handler reads RowType and
        /// PrevRowIndex and answers with RowIndex or Halt.
        /// </summary>
        public class RequestRowForPasteEventArgs : EventArgs
        {
            public RequestRowForPasteEventArgs(String RowType, Int32 PrevRowIndex, iGrid Grid)
            {
                m_oGrid = Grid;
                m_sRowType = RowType;
                m_iPrevRowIndex = PrevRowIndex;
                // Starts at -1, so a handler that sets no row makes the paste skip this copied
                // row.
                m_iRowIndex = -1;
                m_Halt = false;
            }

            private Int32 m_iRowIndex;
            /// <summary>
            /// The grid row index that will receive the copied row; values outside the grid are
            /// ignored.
            /// </summary>
            public Int32 RowIndex 
            {
                get { return m_iRowIndex; }
                set { m_iRowIndex = value; }
            }

            private String m_sRowType;
            public String RowType { get { return m_sRowType; } }

            private Int32 m_iPrevRowIndex;
            /// <summary>
            /// The row index the handler returned for the previous copied row, or -1 for the first.
            /// </summary>
            public Int32 PrevRowIndex { get { return m_iPrevRowIndex; } }

            private iGrid m_oGrid;
            public iGrid Grid { get { return m_oGrid; } }

            private Boolean m_Halt;
            /// <summary>
            /// Setting true stops the row paste before this row; earlier rows keep their pasted
            /// values.
            /// </summary>
            public Boolean Halt
            {
                get { return m_Halt; }
                set { m_Halt = value; }
            }
        }

        #endregion
    }
}
