/*
 * Defines a list of grid positions that answers questions about where its items sit in a row and
 * column grid. These include whether an item touches row or column zero, whether it lies in one
 * row, column bounds, and membership of given rows or columns. Each query scans the positions in
 * list order. Clone copies each position, so a copy can be changed without affecting the original.
 */
using System;
using System.Collections;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	public class GridPositionList : ZALDETIAArrayList, ICloneable
	{
		public GridPositionList() { }

		public GridPositionList(int capacity) : base(capacity) { }

		public GridPositionList(ICollection collection) : base(collection) { }

		public new GridPosition this[int indexin]
		{
			get
			{
				return ((GridPosition)base[indexin]);
			}
			set
			{
				base[indexin] = value;
			}
		}

		/// <summary>
		/// Builds a new list and adds each position's Clone in the same order.
		/// </summary>
		public override object Clone()
		{
			GridPositionList oGridPositionList = new GridPositionList();
			foreach(GridPosition o in this)
				oGridPositionList.Add( o.Clone() );
			return oGridPositionList;
		}

		/// <summary>
		/// Returns true when some position is in row 0 and some position is in column 0; these need
		/// not be the same position. For example, (0,2) and (3,0) together give true.
		/// </summary>
		public bool InZeroZero()
		{
			bool blnItemHasPositionInZeroZero = false;
			bool blnItemHasPositionInRowZero = false;
			bool blnItemHasPositionInColumnZero = false;
			foreach(GridPosition oGridPosition in this)
			{
				if(oGridPosition.Row == 0)
					blnItemHasPositionInRowZero = true;
				if(oGridPosition.Column == 0)
					blnItemHasPositionInColumnZero = true;
			}
			if(blnItemHasPositionInRowZero && blnItemHasPositionInColumnZero)
				blnItemHasPositionInZeroZero = true;
			return(blnItemHasPositionInZeroZero);
		}

		/// <summary>
		/// Stops at the first position in row 0; an empty list gives false.
		/// </summary>
		public bool InRowZero()
		{
			bool blnItemHasPositionInRowZero = false;
			foreach(GridPosition oGridPosition in this)
				if(oGridPosition.Row == 0)
				{
					blnItemHasPositionInRowZero = true;
					break;
				}
			return(blnItemHasPositionInRowZero);
		}
		/// <summary>
		/// row holds the row of the previous position, so each change of row is counted.
		/// The result is true only when the positions all share one row.
		/// </summary>
		public bool InOneRow()
		{
			// Counts how many times the row differs from the previous position's row, starting
			// from -1. Rows 2,2,2 give one change, so the result is true. Rows 2,3,2 give three
			// changes, so the result is false. An empty list gives zero changes, so the result is
			// false.
			bool blnItemInOneRow = false;
			int row = -1;
			int changedRows = 0;
			foreach(GridPosition gridPosition in this)
			{
				if(gridPosition.Row != row)
				{
					changedRows++;
					row = gridPosition.Row;
				}
			}
			if(changedRows == 1)
				blnItemInOneRow = true;
			return(blnItemInOneRow);
		}
		
        /// <summary>
        /// Returns true as soon as any position's column is strictly below the given column.
        /// </summary>
        public bool HasColumnLessThan( int Column )
        {
            bool lla = false;
            foreach(GridPosition oGridPosition in this)
            {
                if(oGridPosition.Column < Column)
                {
                    lla = true;
                    break;
                }
            }
            return(lla);
        }

        public bool HasColumnEqualOrGreater(int Column)
		{
			bool blnItemHasPositionInColumn = false;
			foreach(GridPosition oGridPosition in this)
				if(oGridPosition.Column >= Column)
				{
					blnItemHasPositionInColumn = true;
					break;
				}
			return(blnItemHasPositionInColumn);
		}

		public bool HasColumnGreater(int Column)
		{
			bool blnItemHasPositionInColumn = false;
			foreach(GridPosition oGridPosition in this)
				if(oGridPosition.Column > Column)
				{
					blnItemHasPositionInColumn = true;
					break;
				}
			return(blnItemHasPositionInColumn);
		}


		/// <summary>
		/// Returns -1 for an empty list, so callers can tell "no positions" from column 0.
		/// </summary>
		public int GetMaxColumn()
		{
			int iMaxColumn = -1;
			foreach(GridPosition o in this)
				if(o.Column > iMaxColumn)
					iMaxColumn = o.Column;
			return(iMaxColumn);
		}

		/// <summary>
		/// Returns -1 for an empty list.
		/// </summary>
		public int GetMaxRow()
		{
			int iMaxRow = -1;
			foreach(GridPosition o in this)
				if(o.Row > iMaxRow)
					iMaxRow = o.Row;
			return(iMaxRow);
		}

		/// <summary>
		/// Returns Int32.MaxValue for an empty list, because no position lowers the starting value.
		/// </summary>
		public int GetFirstColumn()
		{
			int iFirstColumn = System.Int32.MaxValue;
			foreach(GridPosition o in this)
				if(o.Column < iFirstColumn)
					iFirstColumn = o.Column;
			return(iFirstColumn);
		}

		/// <summary>
		/// Returns Int32.MaxValue for an empty list.
		/// </summary>
		public int GetFirstRow()
		{
			int iFirstRow = System.Int32.MaxValue;
			foreach(GridPosition o in this)
				if(o.Row < iFirstRow)
					iFirstRow = o.Row;
			return(iFirstRow);
		}

		public bool InColumnZero()
		{
			bool blnItemHasPositionInColumnZero = false;
			foreach(GridPosition o in this)
				if(o.Column == 0)
				{
					blnItemHasPositionInColumnZero = true;
					break;
				}
			return(blnItemHasPositionInColumnZero);
		}

		/// <summary>
		/// Returns one boxed int per position in list order, duplicates included. For example,
		/// positions in columns 1,1,2 give 1,1,2.
		/// </summary>
		public System.Collections.ArrayList GetColumns()
		{
			System.Collections.ArrayList oColumns = new System.Collections.ArrayList();
			foreach(GridPosition o in this)
				oColumns.Add( o.Column );
			return(oColumns);
		}
		public System.Collections.ArrayList GetRows()
		{
			System.Collections.ArrayList oRows = new System.Collections.ArrayList();
			foreach(GridPosition o in this)
				oRows.Add( o.Row );
			return(oRows);
		}
		/// <summary>
		/// Uses ArrayList.Contains, which compares with Equals, so the list must hold int values to
		/// match. True if any position's column is in it.
		/// </summary>
		public bool HasColumn(System.Collections.ArrayList Columns)
		{
			bool res = false;
			foreach(GridPosition oGridPosition in this)
			{
				if(Columns.Contains(oGridPosition.Column))
				{
					res = true;
					break;
				}
			}
			return(res);
		}
		/// <summary>
		/// Same check as the column overload, applied to rows.
		/// </summary>
		public bool HasRow(System.Collections.ArrayList Rows)
		{
			bool res = false;
			foreach(GridPosition oGridPosition in this)
			{
				if(Rows.Contains(oGridPosition.Row))
				{
					res = true;
					break;
				}
			}
			return(res);
		}

		/// <summary>
		/// Returns true on the first position whose column equals the argument.
		/// </summary>
		public bool HasColumn(int Column)
		{
			bool blnItemHasPositionInColumn = false;
			foreach(GridPosition oGridPosition in this)
				if(oGridPosition.Column == Column)
				{
					blnItemHasPositionInColumn = true;
					break;
				}
			return(blnItemHasPositionInColumn);
		}

		public bool HasRow(int Row)
		{
			bool blnItemHasPositionInRow = false;
			foreach(GridPosition oGridPosition in this)
				if(oGridPosition.Row == Row)
				{
					blnItemHasPositionInRow = true;
					break;
				}
			return( blnItemHasPositionInRow );
		}
	}
}
