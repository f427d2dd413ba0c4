using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
  /// <summary>
  /// A collection of static methods to assist with DataGridView behavior.
  /// </summary>
  public static class DataGridViewHelper
  {
    public static DataGridViewTextBoxColumn MakeTextColumn(string DataProperty, string HeaderText, bool Visible)
    {
      return new DataGridViewTextBoxColumn()
      {
        DataPropertyName = DataProperty,
        Name = DataProperty,
        HeaderText = HeaderText,
        Visible = Visible
      };
    }

    public static DataGridViewComboBoxColumn MakeComboBoxLookupColumn(string HeaderText, Object DataSource, string DisplayMember, string ValueMember, string PropertyMember)
    {
      return new DataGridViewComboBoxColumn()
      {
        HeaderText = HeaderText,
        DisplayMember = DisplayMember,
        ValueMember = ValueMember,
        DataSource = DataSource,
        Name = PropertyMember,
        DataPropertyName = PropertyMember
      };
    }

    public static DataGridViewCheckBoxColumn MakeCheckBoxColumn(string DataProperty, string HeaderText, bool Visible)
    {
      return new DataGridViewCheckBoxColumn()
      {
        DataPropertyName = DataProperty,
        HeaderText = HeaderText,
        Visible = Visible,
        Name = DataProperty
      };
    }

    public static DataGridViewImageColumn MakeImageColumn(string DataPropertyName, string HeaderText, bool Visible)
    {
      return new DataGridViewImageColumn()
      {
        Name = DataPropertyName,
        DataPropertyName = DataPropertyName,
        HeaderText = HeaderText,
        Visible = Visible,
        ImageLayout = DataGridViewImageCellLayout.Zoom
      };
    }

    /// <summary>
    /// For a MouseDown handler: picks the selection mode that matches where the click landed. A
    /// cell selects cells, and a row header selects rows. A column header selects columns only when
    /// allowColumnSelection is set.
    /// </summary>
    public static void SetSelectionModeOnMouseDown(DataGridView grid, MouseEventArgs e, bool allowColumnSelection)
    {
      DataGridView.HitTestInfo hit = grid.HitTest(e.X, e.Y);

      // Holds the mode to switch to, and keeps the current mode for hit types not listed below,
      // such as the top-left header.
      DataGridViewSelectionMode oldSelMode = grid.SelectionMode;
      switch (hit.Type)
      {
        case DataGridViewHitTestType.Cell:
          oldSelMode = DataGridViewSelectionMode.CellSelect;
          break;
        case DataGridViewHitTestType.ColumnHeader:
          if (allowColumnSelection == true)
          {
            oldSelMode = DataGridViewSelectionMode.ColumnHeaderSelect;
          }
          break;
        case DataGridViewHitTestType.RowHeader:
          oldSelMode = DataGridViewSelectionMode.RowHeaderSelect;
          break;
        case DataGridViewHitTestType.TopLeftHeader:
          // do nothing
          break;
      }
      // Only reset the selection mode if it's changing.
      if (grid.SelectionMode != oldSelMode)
      {
        grid.SelectionMode = oldSelMode;
      }
    }

    /// <summary>
    /// Goes back to cell selection once no whole row or column is selected, so the mode chosen by a
    /// header click does not stick.
    /// </summary>
    public static void SetSelectionModeOnCurrentCellChanged(DataGridView grid)
    {
      if (grid.SelectionMode != DataGridViewSelectionMode.CellSelect &&
          grid.SelectedRows.Count == 0 &&
          grid.SelectedColumns.Count == 0)
      {
        // The selected cells are copied before the mode changes and are reselected afterwards, so
        // the user's cell selection survives the switch.
        DataGridViewCell[] aSelectedCells = new DataGridViewCell[grid.SelectedCells.Count];
        grid.SelectedCells.CopyTo(aSelectedCells, 0);
        grid.SelectionMode = DataGridViewSelectionMode.CellSelect;
        foreach (DataGridViewCell oCell in aSelectedCells)
        {
          oCell.Selected = true;
        }
      }
    }

    /// <summary>
    /// Will edit control show a context menu with cut/copy/paste when called
    /// </summary>
    /// <param name="grid">A DataGridView</param>
    /// <returns>True if the edit control will show a context menu</returns>
    public static bool WillEditControlShowContextMenu(DataGridView grid)
    {
      // Only editors with editable text get the cut/copy/paste menu; a DropDownList combo has no
      // text to select.
      if (grid.IsCurrentCellInEditMode && grid.EditingControl != null)
      {
        // what type of editing control to we have?
        if (grid.EditingControl is DataGridViewTextBoxEditingControl)
        {
          return true;
        }
        else if (grid.EditingControl is DataGridViewComboBoxEditingControl)
        {
          return (grid.EditingControl as DataGridViewComboBoxEditingControl).DropDownStyle != ComboBoxStyle.DropDownList;
        }
      }
      return false;
    }

    /// <summary>
    /// Handle (and prevent the display of) commit-time conversion errors.
    /// </summary>
    /// <param name="sender">DataGridView reporting the error</param>
    /// <param name="e">Arguments</param>
    public static void HandleNumericDataError(Object sender, DataGridViewDataErrorEventArgs e)
    {
      // default to rethrowing the exception
      e.ThrowException = true;

      // Conversion from the cell value to the underlying type (e.g. Double)
      // failed on commit (e.g. moving to different cell)
      // so the user will not be able to move off the cell
      if ((e.Context & DataGridViewDataErrorContexts.Commit) == DataGridViewDataErrorContexts.Commit)
      {
        // ThrowException stays true for everything not handled here, so other errors still
        // surface.
        DataGridView grid = sender as DataGridView;
        // do a sanity check on the grid
        if (grid != null && e.RowIndex >= 0 && e.RowIndex < grid.Rows.Count && e.ColumnIndex >= 0 && e.ColumnIndex < grid.Columns.Count)
        {
          // get the proposed type for the new value
          Type newValueType = grid[e.ColumnIndex, e.RowIndex].ValueType;
          // Only these value types are handled; e.g. a short or DateTime conversion error is still
          // rethrown.
          if (newValueType == typeof(float) ||
              newValueType == typeof(double) ||
              newValueType == typeof(Int32) ||
              newValueType == typeof(Decimal) ||
              newValueType == typeof(Int64))
          {
            e.ThrowException = false;
            // Cancel keeps the user on the cell so the input can be corrected after the message.
            e.Cancel = true;
            // get the title of the form for the message box
            Form frm = grid.FindForm();
            // Falls back to a fixed title when the grid is not on a form.
            string title = (frm == null) ? "Numeric Text Entry" : frm.Text;
            // allow the user to fix their input.
            MessageBox.Show(grid, "The value must be numeric. Enter a valid number.", title, MessageBoxButtons.OK, MessageBoxIcon.None);
          }
        }
      }
    }
  }
}
