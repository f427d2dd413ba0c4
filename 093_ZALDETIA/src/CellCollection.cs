/*
 * Holds Cell controls in an untyped ArrayList and exposes them through IList, with range and null
 * checks on the typed members. The public Add accepts any Cell without notifying anyone, whereas
 * the IList.Add path checks the type and raises InnerStyleChanged after the item is stored.
 * GetRowAndColumnCount scans the stored cells to report how many distinct row and column numbers
 * they carry.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;

namespace ZALDETIA
{
	/// <summary>
	/// Summary description for CellCollection.
	/// </summary>
	public class CellCollection: IList
	{
		private ArrayList items;

		public event EventHandler InnerStyleChanged;

		#region Constructors
		public CellCollection()
		{
			items = new ArrayList();
		}
		#endregion

		#region Public Indexer

		public Cell this[int index]
		{
			get { if (index < 0 || index >= items.Count)
					throw new ArgumentOutOfRangeException("Invalid Argumnet {0}: {1}", "index", index.ToString());
				return (Cell)(items[index]); }
		}

		object IList.this[int index]
		{
			get { return this[index]; }
			// Setting through the interface relies on the cast alone: a non-Cell value throws
			// InvalidCastException, and the index range is left to ArrayList to check.
			set { items[index] = (Cell)(value); }
		}

		#endregion

		#region Public Methods

		public int Add(Cell item)
		{
		    // Unlike IList.Add, this accepts null and raises no InnerStyleChanged.
		    return items.Add(item);
		}

		public IEnumerator GetEnumerator()
		{
			return items.GetEnumerator();
		}

		public void RemoveAt(int index)
		{
			if (index < 0 || index >= items.Count)
				throw new ArgumentOutOfRangeException("Invalid Argumnet {0}: {1}", "index", index.ToString());
			items.RemoveAt(index);
		}

		public void Remove(Object item)
		{
			// An item not in the list is ignored rather than reported.
			int index = items.IndexOf(item, 0);
			if (index != -1)
				RemoveAt(index);
		}

		public void Insert(int index, Object item)
		{
			if (item == null)
				throw new ArgumentNullException(String.Format("Invalid Argument {0}: {1}", "value", "null"));
			// An index equal to Count is rejected, so Insert cannot append; use Add to put a cell
			// at the end.
			if (index < 0 || index >= items.Count)
				throw new ArgumentOutOfRangeException("Invalid Argumnet {0}: {1}", "index", index.ToString());
			items.Insert(index, item);
		}

		public int IndexOf(Object item)
		{
			if (item == null)
				throw new ArgumentNullException(String.Format("Invalid Argument {0}: {1}", "value", "null"));
			return items.IndexOf (item, 0);
		}

		public void Clear()
		{
			items.Clear();
		}

		public bool Contains(Object item)
		{
			// Contains(null) throws through the null check in IndexOf instead of returning false.
			return (IndexOf(item) == -1 ? false : true);
		}

		/// <summary>
		/// Writes item i to dest[i + index], so dest must have Count free slots from index on.
		/// </summary>
		void ICollection.CopyTo(Array dest, int index)
		{
			int length = items.Count;
			for (int i = 0; i < length; i++)
			{
				dest.SetValue(items[i], i + index);
			}
		}

		[Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int Count
		{
			get { return items.Count; }
		}

		public void CopyTo(Array array, int index)
		{
			items.CopyTo(array, index);
		}

		[Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool IsSynchronized
		{
			get { return false; }
		}

		[Browsable(false),
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object SyncRoot
		{
			// The collection itself is the lock object; IsSynchronized is false, so callers that
			// share it across threads must lock it themselves.
			get { return this; }
		}
		#endregion

		#region IList Members

		bool IList.IsFixedSize
		{
			get { return false; }
		}

		bool IList.IsReadOnly
		{
			get { return false; }
		}

		int IList.Add(object item)
		{
			if (item == null) 
				throw new ArgumentNullException( "item" );
			if (!(item is Cell)) 
				throw new ArgumentException( "item must be a Cell" );
			int ret = Add((Cell) item);
			OnStyleChanged(EventArgs.Empty);
			return ret;
		}

		void IList.Clear()
		{
			Clear ();
		}

		bool IList.Contains(object item)
		{
			return Contains (item as Cell);
		}

		int IList.IndexOf(object item)
		{
			if (item == null) 
				throw new ArgumentNullException( "item" );
			if (!(item is Cell)) 
				throw new ArgumentException( "item must be a Cell" );
			return IndexOf ((Cell) item);
		}

		void IList.Insert(int index, object item)
		{
			if (item == null) 
				throw new ArgumentNullException( "item" );
			if (!(item is Cell)) 
				throw new ArgumentException( "item must be a Cell" );
			Insert (index, (Cell) item);
		}

		void IList.Remove(object item)
		{
			if (item == null) 
				throw new ArgumentNullException( "item" );
			if (!(item is Cell)) 
				throw new ArgumentException( "item must be a Cell" );
			Remove ((Cell) item);
		}

		void IList.RemoveAt(int index)
		{
			RemoveAt (index);
		}

		#endregion


		#region Event handling

		private void BindStyle(int index)
		{
			this[index].StyleChanged += new EventHandler(StyleChanged);
		}

		private void StyleChanged(object sender, EventArgs e)
		{
			OnStyleChanged(e);
		}

		/// <summary>
		/// Always sends EventArgs.Empty with the collection as sender, whatever argument arrived.
		/// </summary>
		private void OnStyleChanged(EventArgs e)
		{
			if (InnerStyleChanged != null)
				InnerStyleChanged(this, EventArgs.Empty);
		}

		public override string ToString()
		{
			return (this.GetType().Name);
		}

		#region	Extension
		//Returns the number of rows and columns in the cell collection
		public void GetRowAndColumnCount(out int Columns, out int Rows) 
		{
			// Counts distinct Row and Col values, not the extent: cells at (0,0), (0,1) and (1,1)
			// give Rows 2 and Columns 2, and cells only in rows 0 and 5 still give Rows 2.
			// Unplaced cells with -1 add one more value. The out parameters come Columns first,
			// then Rows.
			Columns = 0;
			Rows = 0;

			List<int> rows = new List<int>();
			List<int> cols = new List<int>();
						
			foreach(Cell cell in this) 
			{
				int row = cell.Row;
				if(!rows.Contains(row)) 
				{
					Rows++;
					rows.Add(row);
				}

				int col = cell.Col;
				if(!cols.Contains(col)) 
				{
					Columns++;
					cols.Add(col);
				}
			}
		}
		#endregion
		#endregion
	}
}
