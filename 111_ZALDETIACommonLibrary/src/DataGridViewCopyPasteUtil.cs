using System;
using System.Windows.Forms;
using System.Linq;

namespace ZALDETIA.CommonLibrary
{
  /// <summary>
  /// This class adds copy and paste functionality to a DataGrid View
  /// </summary>
  public class DataGridViewCopyPasteManager
  {
    public delegate void DataGridViewBeforeCommitEditEventHandler(Object sender, DataGridViewBeforeCommitEditEventArgs e);
    public event DataGridViewBeforeCommitEditEventHandler BeforeCommitPaste;

    public event DataGridViewAfterCommitEditEventHandler AfterCommitPaste;

    /// <summary>
    /// Triggered after the value has been committed.
    /// You may:
    ///   Perform additional operations (i.e. add to backing DataSet/etc.)
    /// </summary>
    public delegate void DataGridViewAfterCommitEditEventHandler(Object sender, DataGridViewAfterCommitEditEventArgs e);

    /// <summary>
    /// Gets or sets the name of the column whose combo box cell could potentially have drop down items set at runtime.
    /// </summary>
    /// <remarks>
    /// DataGridView has a 65,500 entry limit on comboboxCell drop downs.  If you are expecting more possible values in a dropdown box, 
    /// set this property to the name of the column, and this class will handle the addition of those runtime items.
    /// </remarks>
    public string ColumnNameWithUnlimitedDropdown { get; set; }


    /// <summary>
    /// Copies the content of the selected cell to clipboard
    /// </summary>
    /// <param name="oGrid">A DataGridView</param>
    public static void CopySelectedToClipboard(DataGridView oGrid)
    {
      // When the grid gives no content, the selected text of the active editor is copied instead.
      object content = oGrid.GetClipboardContent();
      if (content != null)
      {
        try
        {
          // Clipboard errors, such as the clipboard being held open elsewhere, are ignored, so the
          // copy just does nothing.
          Clipboard.SetDataObject(content);
        }
        catch { }
      }
      else
      {
        if (oGrid.IsCurrentCellInEditMode && oGrid.EditingControl != null)
        {
          // what type of editing control to we have?
          String clip = null;
          if (oGrid.EditingControl is DataGridViewTextBoxEditingControl)
          {
            clip = (oGrid.EditingControl as DataGridViewTextBoxEditingControl).SelectedText;
          }
          else if (oGrid.EditingControl is DataGridViewComboBoxEditingControl)
          {
            DataGridViewComboBoxEditingControl comboEditor = oGrid.EditingControl as DataGridViewComboBoxEditingControl;
            // A DropDownList has no text selection, so its whole displayed text is copied.
            if (comboEditor.DropDownStyle == ComboBoxStyle.DropDownList)
            {
              clip = comboEditor.Text;
            }
            else
            {
              clip = comboEditor.SelectedText;
            }
          }
          if (clip != null)
          {
            try
            {
              Clipboard.SetText(clip);
            }
            catch { }
          }
        }
      }
    } //CopySelectedToClipboard


    /// <summary>
    /// Pastes tab-separated clipboard rows into the grid, starting at the top-left of the
    /// selection. With InsertRows, new rows go after the current row (or at the end) and the paste
    /// starts at column 0.
    /// </summary>
    public void PasteClipboard(DataGridView oGrid, bool InsertRows)
    {
      try
      {
        //do nothing, empty grid
        if (oGrid.Columns.Count == 0 || (oGrid.Rows.Count == 0 && !InsertRows))
        {
          return;
        }

        string clipboard = Clipboard.GetText();
        // Windows line endings leave a trailing '\r' on each piece, which is stripped per value
        // below. A trailing newline gives an empty last piece, e.g. "a\tb\r\nc\r\n" gives
        // ["a\tb\r", "c\r", ""].
        string[] lines = clipboard.Split('\n');

        // keep track of row/col values to try to get a multiple selection paste
        int iRow = oGrid.CurrentCell != null ? oGrid.CurrentCell.RowIndex : oGrid.Rows.Count - 1; //current or last row
        // With no current cell, the paste starts at the last row and the first column.
        int iCol = oGrid.CurrentCell != null ? oGrid.CurrentCell.ColumnIndex : 0;

        // Row and column minimums are taken separately, so the start may be a corner cell that is
        // not itself selected.
        if (oGrid.SelectedCells.Count > 1)
        {
          // trust the selected cells to determine where to paste
          iRow = Int32.MaxValue;
          iCol = Int32.MaxValue;
          foreach (DataGridViewCell oCell in oGrid.SelectedCells)
          {
            if (oCell.RowIndex < iRow)
            {
              iRow = oCell.RowIndex;
            }
            if (oCell.ColumnIndex < iCol)
            {
              iCol = oCell.ColumnIndex;
            }
          }
        }

        // invalid clipboard
        if (lines == null || lines.Count() == 0)
        {
          return;
        }

        // for a single cell, try to paste that into the cell
        if (!InsertRows && TryPasteIntoEditControl(oGrid, clipboard, lines))
        {
          // success
          return;
        }

        // not editing a cell
        if (!InsertRows)
        {
          // Any pending edit is discarded before values are written straight to the cells.
          oGrid.CancelEdit();
        }

        // insert a row or more depending on the number of lines in the clipboard
        if (InsertRows)
        {
          // insert a row (relative to the current row, or at the end)
          iRow++;
          // iRow was just incremented, so rows go after the current one. On an empty grid with no
          // current cell, iRow is -1 and the rows are inserted at index 0.
          int iNewRows = lines.Count(l => l.Length > 0);
          if (iNewRows > 0)
          {
            oGrid.Rows.Insert(iRow, iNewRows);
          }
          // start at the first column
          iCol = 0;
        }

        // paste data into the current row/col
        foreach (string line in lines)
        {
          // check to see if the clipboard has more rows than the grid,
          // and if the current line is an empty row
          if (iRow < oGrid.RowCount && line.Length > 0)
          {
            // split into columns, the first column could be a an empty string due to copying from the row header, so check that and skip
            string[] oVals = line.Split('\t');
            // A row copied with its row header begins with an empty value. With a 3-column grid,
            // "\ta\tb\tc" has 4 values and the first is empty, so a, b and c are pasted.
            int iSkipFirstColumn = (oVals.Length > oGrid.Columns.Count) && (oVals.Length > 0) && string.IsNullOrEmpty(oVals[0]) ? 1 : 0;
            // The loop stops at the grid's right edge and drops any extra values. E.g. starting at
            // column 1 with 3 values in a 3-column grid fills columns 1 and 2 only.
            for (int iCol2 = iCol, iVal = iSkipFirstColumn; (iCol2 < (((iCol + oVals.Length) - 1) < oGrid.ColumnCount ? (iCol + oVals.Length) : oGrid.ColumnCount)); iCol2++, iVal++)
            {
              // paste into the current cell, if it is not read only
              DataGridViewCell oCell = oGrid[iCol2, iRow];
              // A read-only cell still consumes its value, so later values stay lined up with
              // their columns.
              if (oCell.ReadOnly == false)
              {
                TryCommitPaste(oCell, new DataGridViewBeforeCommitEditEventArgs(oGrid, oCell, oVals[iVal].Trim().Replace("\r", "")));
              }
            }
            // move to the next row
            iRow++;
          }
        }
      }
      catch (System.FormatException)
      {
        // Only format errors get a message; any other exception leaves this method.
        MessageBox.Show("The data you pasted is in the wrong format for the cell");
      }
    } //PasteClipboard

    /// <summary>
    /// If only a single cell is being replaced, handle replacement on the editcontrol instead for a better user experience
    /// </summary>
    private bool TryPasteIntoEditControl(DataGridView grid, string fullClipboard, string[] lines)
    {
      if (grid.IsCurrentCellInEditMode && grid.EditingControl != null)
      {
        // what type of editing control to we have?
        if (grid.EditingControl is DataGridViewTextBoxEditingControl)
        {
          DataGridViewTextBoxEditingControl txtControl = grid.EditingControl as DataGridViewTextBoxEditingControl;
          // When the whole text is selected, the paste falls through to the cell path, which
          // parses and commits the value instead.
          if ((lines.Length == 1 || txtControl.Multiline) && txtControl.SelectionLength != txtControl.Text.Length)
          {
            txtControl.Paste(fullClipboard);
            return true;
          }
        }
        else if (grid.EditingControl is DataGridViewComboBoxEditingControl && lines.Length == 1)
        {
          DataGridViewComboBoxEditingControl comboEditor = grid.EditingControl as DataGridViewComboBoxEditingControl;
          // lines.Length is 1 here, so the clipboard text has no line break to put into the combo
          // text.
          if (comboEditor.DropDownStyle != ComboBoxStyle.DropDownList && comboEditor.SelectionLength != comboEditor.Text.Length)
          {
            // after paste, put the cursor at the end of the pasted text
            int nStart = comboEditor.SelectionStart + fullClipboard.Length;
            // keep text after the selected text. (This way pasting over text still works)
            comboEditor.Text = comboEditor.Text.Substring(0, comboEditor.SelectionStart)
              + fullClipboard
              + comboEditor.Text.Substring(comboEditor.SelectionStart + comboEditor.SelectionLength);
            // reset and put the cursor at the end
            comboEditor.SelectionLength = 0;
            comboEditor.SelectionStart = nStart;
            // done.
            return true;
          }
        }
      }
      return false;
    }

    /// <summary>
    /// Parses the text in this order: the cell's own parser, then Convert.ChangeType, then common
    /// boolean words. BeforeCommitPaste handlers may then change NewValue or Result before the
    /// value is assigned.
    /// </summary>
    private void TryCommitPaste(DataGridViewCell pasteCell, DataGridViewBeforeCommitEditEventArgs oBeforeCommitArgs)
    {
      if (pasteCell != null && pasteCell.ReadOnly == false)
      {
        object oValue = null;
        if (pasteCell.ValueType != null)
        {
          if (pasteCell.FormattedValueType == typeof(string))
          {
            try
            {
              // Parsing uses the cell style's format and null settings. Only FormatException is
              // caught, so the next step can try.
              oValue = pasteCell.ParseFormattedValue(oBeforeCommitArgs.TextToParse, pasteCell.Style, null, null);
            }
            catch (System.FormatException) { }
          }
          if (oValue == null)
          {
            //parse the string into the generic object
            try
            {
              oValue = Convert.ChangeType(oBeforeCommitArgs.TextToParse, pasteCell.ValueType);
            }
            catch { }
          }
          // Reached only when the earlier steps give nothing. Matching ignores case, and empty
          // text counts as false; any other word leaves the value null, which rejects it.
          if (oValue == null && pasteCell.ValueType == typeof(bool))
          {
            switch (oBeforeCommitArgs.TextToParse.ToLowerInvariant())
            {
              case "true":    //booleans
              case "t":
              case "yes":
              case "y":
              case "xx":      //VFP xbase logic testing
              case "x":
              case "1":       //Fox pro literal
                oValue = true;
                break;
              case "false":
              case "f":
              case "no":
              case "n":
              case "":
              case "0":
                oValue = false;
                break;
              default:
                break;
            }
          }
        }

        // Replaces the raw text set by the constructor, so handlers see the parsed value and a
        // result that already reflects whether parsing worked.
        oBeforeCommitArgs.NewValue = oValue;
        oBeforeCommitArgs.Result = (oValue != null) ? DataGridViewEditResult.Commit : DataGridViewEditResult.Reject;

        if (BeforeCommitPaste != null)
        {
          BeforeCommitPaste(this, oBeforeCommitArgs);
        }
        if (oBeforeCommitArgs.Result == DataGridViewEditResult.Commit)
        {
          //If we are committing on this cell and it is a fixed size DGV,
          //the DGVCell will throw an error for values not contained in its
          //dropdown items.  To counteract this, we'll add the new value to the
          //available cell dropdown items.
          if((ColumnNameWithUnlimitedDropdown != null) &&
            (pasteCell is DataGridViewComboBoxCell) &&
            (pasteCell.OwningColumn.Name == ColumnNameWithUnlimitedDropdown))
          {
            DataGridViewComboBoxCell cboCell = (DataGridViewComboBoxCell)pasteCell;
            // The value is added only once, so repeated pastes do not grow the list.
            if(!cboCell.Items.Contains(oBeforeCommitArgs.NewValue))
            {
              cboCell.Items.Add(oBeforeCommitArgs.NewValue);
            }
          }
          pasteCell.Value = oBeforeCommitArgs.NewValue;
          if (pasteCell.IsInEditMode)
          {
            // The open editor would otherwise keep showing its old text over the new value.
            oBeforeCommitArgs.GridView.RefreshEdit();
          }
          if (AfterCommitPaste != null)
          {
            AfterCommitPaste(this, new DataGridViewAfterCommitEditEventArgs(oBeforeCommitArgs.GridView, pasteCell));
          }
        }
      }
    }
  }

  public class DataGridViewBeforeCommitEditEventArgs
  {
    /// <summary>
    /// The instance of DataGridView that had paste executed on it's cell(s) 
    /// </summary>
    public DataGridView GridView { get; private set; }
    public DataGridViewCell Cell { get; private set; }

    /// <summary>
    /// The text from the clipboard that is meant to be parsed
    /// into a type readable by DataGridView.
    /// </summary>
    public string TextToParse { get; private set; }

    /// <summary>
    /// Allows editing of whether or not this cell's text is committed on paste.
    /// 
    /// By default, the result will be set to Commit since certain cells are automatically omitted 
    /// from paste by the copy paste helper
    /// </summary>
    public DataGridViewEditResult Result { get; set; }

    /// <summary>
    /// If you want to change the actual object that will be committed
    /// into the cell once Result = DataGridViewEditResult.Commit,
    /// change it here.
    /// 
    /// Initialized with the object that was parsed from the clipboard text.
    /// </summary>
    public object NewValue { get; set; }

    /// <summary>
    /// NewValue starts as the raw text and Result as Commit; TryCommitPaste overwrites both before
    /// any handler runs.
    /// </summary>
    public DataGridViewBeforeCommitEditEventArgs(DataGridView dataGridView, DataGridViewCell cell, string value)
    {
      this.Cell = cell;
      this.GridView = dataGridView;
      this.NewValue = value;
      this.Result = DataGridViewEditResult.Commit;
      this.TextToParse = value;
    }
  }

  /// <summary>
  /// Similar to the Initializing Edit event.  Useful for performing operations after the edit commits
  /// (i.e. adding to a datasource, etc.)
  /// </summary>
  public class DataGridViewAfterCommitEditEventArgs
  {
    /// <summary>
    /// The cell that was attempted to be pasted into.
    /// 
    /// Note, committed values can be access via this property.
    /// </summary>
    public DataGridViewCell Cell { get; private set; }

    /// <summary>
    /// The instance of DataGridView that had paste executed on it's cell(s) 
    /// </summary>
    public DataGridView GridView { get; private set; }

    public DataGridViewAfterCommitEditEventArgs(DataGridView dataGridView, DataGridViewCell cell)
    {
      this.Cell = cell;
      this.GridView = dataGridView;
    }
  }
}
