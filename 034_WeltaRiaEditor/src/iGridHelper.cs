/*
 * Static helpers over a TenTec iGrid in three groups. Selection queries use whole-row selection
 * when any rows are selected and otherwise fall back to the selected cells. Tree navigation treats
 * Rows as a flat list in which a row's descendants directly follow it with a higher Level, so
 * parents, children and siblings are found by scanning indices and comparing levels. Column
 * helpers convert between a column and its position among visible columns in display Order. Style
 * lookups resolve a cell's effective drop-down, type, value type, enabled and read-only settings
 * from the cell style, then the row's cell style, then the column's cell style.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;

namespace WeltaRiaEditor
{
	public static class iGridHelper
	{
		/// <summary>
		/// Returns one row index or -1. If exactly one row is selected it returns that row, and
		/// several selected rows give -1. With no row selection, selected cells must all lie in one
		/// row: cells in rows 3 and 3 give 3, cells in rows 3 and 4 give -1.
		/// </summary>
		public static int GetSelectedRowNumber(iGrid grid)
		{
			int intRow = -1;
			if (grid.SelectedRows.Count == 0)
			{
				if (grid.SelectedCells.Count > 0)
				{
					intRow = grid.SelectedCells[0].RowIndex;
					for (int i = 1; i < grid.SelectedCells.Count; i++)
					{
						if (grid.SelectedCells[i].RowIndex != intRow)
						{
							intRow = -1;
							break;
						}
					}
				}
			}
			else if (grid.SelectedRows.Count == 1)
			{
				intRow = grid.SelectedRows[0].Index;
			}

			return intRow;
		}

		/// <summary>
		/// Returns distinct row indices in the order the selection reports them, with duplicates
		/// from several cells in one row dropped. Nothing selected yields an empty list.
		/// </summary>
		public static List<int> GetSelectedRowNumbers(iGrid grid)
		{
			List<int> rowIndices;
			if (grid.SelectedRows.Count == 0)
			{
				rowIndices = new List<int>(grid.SelectedCells.Count);
				
				foreach (iGCell cell in grid.SelectedCells)
				{
					if (!rowIndices.Contains(cell.RowIndex))
					{
						rowIndices.Add(cell.RowIndex);					
					}
				}
			}
			else
			{
				rowIndices = new List<int>(grid.SelectedRows.Count);
				
				foreach (iGRow row in grid.SelectedRows)
				{
					rowIndices.Add(row.Index);
				}
			}

			return rowIndices;
		}

		public static List<iGRow> GetSelectedRows(iGrid grid)
		{
			// Order and contents match GetSelectedRowNumbers, mapped through grid.Rows.
			List<int> rowNumbers = iGridHelper.GetSelectedRowNumbers(grid);
			List<iGRow> rows = new List<iGRow>(rowNumbers.Count);
			
			foreach (int rowNumber in rowNumbers)
			{
				rows.Add(grid.Rows[rowNumber]);
			}

			return rows;
		}

		public static void ClearGridSelections(iGrid grid, bool ClearRows, bool ClearCells)
		{
			if (ClearRows)
			{
				grid.PerformAction(iGActions.ClearAllRowsSelection);
			}

			if (ClearCells)
			{
				// Any in-progress edit of the current cell is committed before the current cell is
				// cleared, so the typed value is kept rather than lost with the cell.
				grid.CommitEditCurCell();
				grid.CurCell = null;
				grid.PerformAction(iGActions.ClearAllCellsSelection);
			}
		}

		/// <summary>
		/// Row selection wins over cell selection; with nothing selected the result stays -1.
		/// </summary>
		public static int GetMaxSelectedRowIndex(iGrid grid)
		{
			int iMax = -1;

			if (grid.SelectedRows.Count > 0)
			{
				foreach (iGRow row in grid.SelectedRows)
				{
					if (row.Index > iMax)
					{
						iMax = row.Index;
					}
				}
			}
			else if (grid.SelectedCells.Count > 0)
			{
				foreach (iGCell cell in grid.SelectedCells)
				{
					if (cell.RowIndex > iMax)
					{
						iMax = cell.RowIndex;
					}
				}
			}

			return iMax;
		}

		public static int GetMinSelectedRowIndex(iGrid grid)
		{
			int iMin = int.MaxValue;

			if (grid.SelectedRows.Count > 0)
			{
				foreach (iGRow row in grid.SelectedRows)
				{
					if (row.Index < iMin)
					{
						iMin = row.Index;
					}
				}
			}
			else if (grid.SelectedCells.Count > 0)
			{
				foreach (iGCell cell in grid.SelectedCells)
				{
					if (cell.RowIndex < iMin)
					{
						iMin = cell.RowIndex;
					}
				}
			}

			// int.MaxValue serves as the "nothing found" marker and is turned into -1, matching
			// GetMaxSelectedRowIndex.
			return (iMin != int.MaxValue ? iMin : -1);
		}

		/// <summary>
		/// Collects only direct children, skipping deeper descendants, and stops at the first row
		/// above the child level. For levels [0,1,2,1,0], parent 0 yields rows 1 and 3 and stops at
		/// 4. ParentRowIndex -1 gives child level 0, which lists every root row from index 0.
		/// </summary>
		public static List<iGRow> GetChildren(iGrid Grid, int ParentRowIndex)
		{
            int intParentLevel = (ParentRowIndex >= 0 ? Grid.Rows[ParentRowIndex].Level : -1);
            int intChildLevel = intParentLevel + 1;

			List<iGRow> Children = new List<iGRow>();
			for (int iRowIndex = ParentRowIndex + 1; iRowIndex < Grid.Rows.Count; iRowIndex++)
			{
                iGRow curRow = Grid.Rows[iRowIndex];

                if (curRow.Level == intChildLevel)
				{
                    Children.Add(curRow);
				}
                else if (curRow.Level < intChildLevel)
				{
					break;
				}
			}

            return Children;
		}

		/// <summary>
		/// Returns the index of the last descendant, or ParentRowIndex itself when the next row is
		/// not deeper. For levels [0,1,2,1,0], parent 0 stops at i = 4 and returns 3.
		/// </summary>
		public static int GetLastChildRow(iGrid Grid, int ParentRowIndex)
		{
			int ParentLevel = Grid.Rows[ParentRowIndex].Level;
			int i = ParentRowIndex + 1;
			while (Grid.Rows.Count > i && Grid.Rows[i].Level > ParentLevel)
			{
				i++;
			}

			return i - 1;
		}

        /// <summary>
        /// Root rows (level 0) return -1. Otherwise it walks back to the first row with a smaller
        /// level.
        /// </summary>
        public static int GetParentRow(iGrid Grid, int ChildRowIndex)
        {
            int intChildLevel = Grid.Rows[ChildRowIndex].Level;
            if(intChildLevel < 1)
            {
                return -1; 
            }

            int intParentCand = ChildRowIndex - 1;
            while (intParentCand >= 0 && Grid.Rows[intParentCand].Level >= intChildLevel)
            {
                intParentCand--;
            }

            return intParentCand;
        }

        /// <summary>
        /// Rows deeper than RowIndex belong to an earlier sibling's subtree and are skipped.
        /// Reaching a shallower row means the parent was hit first, so the result is -1.
        /// </summary>
        public static int GetPreviousSiblingRow(iGrid Grid, int RowIndex)
        {
            int intLevel = Grid.Rows[RowIndex].Level;
            int intSiblingCand = RowIndex - 1;
            while (intSiblingCand >= 0 && Grid.Rows[intSiblingCand].Level > intLevel)
            {
                intSiblingCand--;
            }

            if(intSiblingCand >= 0 && Grid.Rows[intSiblingCand].Level == intLevel)
            {
                return intSiblingCand;
            }

            return -1; 
        }

        /// <summary>
        /// Mirror of GetPreviousSiblingRow scanning forward; running off the end or meeting a
        /// shallower row gives -1.
        /// </summary>
        public static int GetNextSiblingRow(iGrid Grid, int RowIndex)
        {
            int intLevel = Grid.Rows[RowIndex].Level;
            int intSiblingCand = RowIndex + 1;
            while (intSiblingCand < Grid.Rows.Count && Grid.Rows[intSiblingCand].Level > intLevel)
            {
                intSiblingCand++;
            }

            if (intSiblingCand < Grid.Rows.Count && Grid.Rows[intSiblingCand].Level == intLevel)
            {
                return intSiblingCand;
            }

            return -1;
        }

        /// <summary>
        /// Returns RowIndex itself if it is a root, else the nearest level-0 row above it. The loop
        /// ends at -1 if no root precedes it.
        /// </summary>
        public static int GetParentRootRow(iGrid Grid, int RowIndex)
        {
            int intRet = RowIndex;
            while (intRet >= 0 && Grid.Rows[intRet].Level > 0)
            {
                intRet--;
            }

            return intRet;
        }

        /// <summary>
        /// Returns the first root row after RowIndex, or -1 when only descendants or nothing
        /// follow.
        /// </summary>
        public static int GetNextRootRow(iGrid Grid, int RowIndex)
        {
            int intRet = RowIndex + 1;
            while (Grid.Rows.Count > intRet && Grid.Rows[intRet].Level > 0)
            {
                intRet++;
            }

            if(intRet >= Grid.Rows.Count)
            {
                return -1;
            }

            return intRet;
        }

		/// <summary>
		/// Counts visible columns with a smaller Order; hidden columns return -1. With orders 0
		/// visible, 1 hidden and 2 visible, the column at order 2 gives 1.
		/// </summary>
		public static int GetColumnVisibleOrder(iGCol Col)
		{
			if (!Col.Visible)
			{
				return -1;
			}

			int thisOrder = Col.Order;
			int VisibleOrder = 0;
			foreach (iGCol c in Col.Grid.Cols)
			{
				if (c.Order < thisOrder && c.Visible)
				{
					VisibleOrder++;
				}
			}

			return VisibleOrder;
		}

		/// <summary>
		/// Inverse of GetColumnVisibleOrder, walking display positions via FromOrder; an
		/// out-of-range VisibleOrder returns null.
		/// </summary>
		public static iGCol GetColumnFromVisibleOrder(iGrid grid, int VisibleOrder)
		{
			int CurVisOrder = -1;
			for (int AllOrder = 0; AllOrder < grid.Cols.Count; AllOrder++)
			{
				iGCol col = grid.Cols.FromOrder(AllOrder);
				if (col.Visible)
				{
					CurVisOrder++;
					if (CurVisOrder == VisibleOrder)
					{
						return col;
					}
				}
			}

			return null;
		}

		/// <summary>
		/// The minimum row and the minimum column Order are found independently, so the returned
		/// cell need not itself be selected. Selected cells at (row 2, order 5) and (row 4, order
		/// 1) give row 2 in the order-1 column. MinColIndex keeps that column's index because the
		/// Cells indexer takes indices, not Order.
		/// </summary>
		public static iGCell GetUpperLeftSelectedCell(iGrid grid, bool IgnoreInvisibleCols)
		{
			int minRow = int.MaxValue;
			int MinColIndex = int.MaxValue;
			int minOrder = int.MaxValue;
			
			foreach (iGCell cell in grid.SelectedCells)
			{
				if (IgnoreInvisibleCols && !cell.Col.Visible)
				{
					continue;
				}

				if (cell.RowIndex < minRow)
				{
					minRow = cell.RowIndex;
				}

				if (cell.Col.Order < minOrder)
				{
					minOrder = cell.Col.Order;
					MinColIndex = cell.ColIndex;
				}
			}

			if (minRow == int.MaxValue)
			{
				return null;
			}
			
			return grid.Cells[minRow, MinColIndex];
		}

		/// <summary>
		/// Precedence is cell style, then row cell style, then column cell style; null when none
		/// sets a drop-down. The next four methods follow the same order.
		/// </summary>
		public static IiGDropDownControl GetCellDropDownControl(iGCell Cell)
		{
			if (Cell.Style != null && Cell.Style.DropDownControl != null)
			{
				return Cell.Style.DropDownControl;
			}

			if (Cell.Row.CellStyle != null && Cell.Row.CellStyle.DropDownControl != null)
			{
				return Cell.Row.CellStyle.DropDownControl;
			}

			if (Cell.Col.CellStyle != null && Cell.Col.CellStyle.DropDownControl != null)
			{
				return Cell.Col.CellStyle.DropDownControl;
			}

			return null;
		}

		public static iGCellType GetCellType(iGCell Cell)
		{
			if (Cell.Style != null && Cell.Style.Type != iGCellType.NotSet)
			{
				return Cell.Style.Type;
			}

			if (Cell.Row.CellStyle != null && Cell.Row.CellStyle.Type != iGCellType.NotSet)
			{
				return Cell.Row.CellStyle.Type;
			}

			if (Cell.Col.CellStyle != null && Cell.Col.CellStyle.Type != iGCellType.NotSet)
			{
				return Cell.Col.CellStyle.Type;
			}

			return iGCellType.NotSet;
		}

		public static Type GetCellValueType(iGCell Cell)
		{
			if (Cell.Style != null && Cell.Style.ValueType != null)
			{
				return Cell.Style.ValueType;
			}

			if (Cell.Row.CellStyle != null && Cell.Row.CellStyle.ValueType != null)
			{
				return Cell.Row.CellStyle.ValueType;
			}

			if (Cell.Col.CellStyle != null && Cell.Col.CellStyle.ValueType != null)
			{
				return Cell.Col.CellStyle.ValueType;
			}

			return null;
		}

		public static iGBool GetCellEnabled(iGCell Cell)
		{
			if (Cell.Style != null && Cell.Style.Enabled != iGBool.NotSet)
			{
				return Cell.Style.Enabled;
			}

			if (Cell.Row.CellStyle != null && Cell.Row.CellStyle.Enabled != iGBool.NotSet)
			{
				return Cell.Row.CellStyle.Enabled;
			}

			if (Cell.Col.CellStyle != null && Cell.Col.CellStyle.Enabled != iGBool.NotSet)
			{
				return Cell.Col.CellStyle.Enabled;
			}

			return iGBool.NotSet;
		}

		public static iGBool GetCellReadOnly(iGCell Cell)
		{
			if (Cell.Style != null && Cell.Style.ReadOnly != iGBool.NotSet)
			{
				return Cell.Style.ReadOnly;
			}

			if (Cell.Row.CellStyle != null && Cell.Row.CellStyle.ReadOnly != iGBool.NotSet)
			{
				return Cell.Row.CellStyle.ReadOnly;
			}

			if (Cell.Col.CellStyle != null && Cell.Col.CellStyle.ReadOnly != iGBool.NotSet)
			{
				return Cell.Col.CellStyle.ReadOnly;
			}

			return iGBool.NotSet;
		}

		/// <summary>
		/// NotSet counts as unlocked; only an explicit Enabled False or ReadOnly True locks the
		/// cell.
		/// </summary>
		public static bool IsCellUnlocked(iGCell Cell)
		{
			return (GetCellEnabled(Cell) != iGBool.False && GetCellReadOnly(Cell) != iGBool.True);
		}

		public static List<iGCol> GetVisibleColumnsInDisplayOrder(iGrid grid)
		{
			List<iGCol> cols = new List<iGCol>(grid.Cols.Count);
			
			for (int iColIndex = 0; iColIndex < grid.Cols.Count; iColIndex++)
			{
				iGCol c = grid.Cols.FromOrder(iColIndex);
				if (c.Visible)
				{
					cols.Add(c);
				}
			}
			
			return cols;
		}

		public static List<iGCell> GetVisibleCellsInDisplayOrder(iGRow Row)
		{
			// Row.Cells is indexed by the column's Index, not its Order, so display order comes
			// from the column list.
			List<iGCol> cols = GetVisibleColumnsInDisplayOrder(Row.Grid);
			List<iGCell> cells = new List<iGCell>(cols.Count);
			
			foreach (iGCol col in cols)
			{
				cells.Add(Row.Cells[col.Index]);
			}

			return cells;
		}

		/// <summary>
		/// Finds the drop-down item by value first, then by the cell text, and stores the match in
		/// AuxValue. With no drop-down or no match, AuxValue is left unchanged.
		/// </summary>
		public static void SetCellAuxValueBasedOnValue(iGCell Cell)
		{
			IiGDropDownControl ddl = iGridHelper.GetCellDropDownControl(Cell);

			if (ddl != null)
			{
				// the value is used when checking for the key
				object Item = ddl.GetItemByValue(Cell.Value, false);

				// to check for the key use the text as well
				if (Item == null)
				{
					Item = ddl.GetItemByText(Cell.Text);
				}

				if (Item != null)
				{
					int ItemImageIndex = ddl.GetItemImageIndex(Item);
					if (ItemImageIndex == -1)
					{
						ItemImageIndex = Cell.ImageIndex;
					}

					Cell.AuxValue = Item;
				}
			}
		}
	}
}
