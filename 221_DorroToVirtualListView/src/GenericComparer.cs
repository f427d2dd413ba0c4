/*
 * Sorts ListViewItems by comparing the text of the subitem at SortByColumn, for use wherever a
 * non-generic IComparer is accepted.
 */
using System;
using System.Collections;

namespace DorroTo.VirtualListView
{
	public class GenericComparer: IComparer
	{
		private int _SortByColumn;
		public int SortByColumn 
		{
			get { return _SortByColumn; }
			set { this._SortByColumn=value; }
		}


		public GenericComparer()
		{		
		}

		#region IComparer Members

		public int Compare(object x, object y)
		{
			if (x is System.Windows.Forms.ListViewItem && y is System.Windows.Forms.ListViewItem)
			{
				System.Windows.Forms.ListViewItem item1 = x as System.Windows.Forms.ListViewItem;
				System.Windows.Forms.ListViewItem item2 = y as System.Windows.Forms.ListViewItem;
				// An item with too few subitems (e.g. two subitems when SortByColumn is 2)
				// compares equal to anything, as do non-ListViewItem arguments.
				if (item1.SubItems.Count > _SortByColumn && item2.SubItems.Count > _SortByColumn)
				{
					return item1.SubItems[_SortByColumn].Text.CompareTo(item2.SubItems[_SortByColumn].Text);
				}
			}		
			return 0;

		}

		#endregion
	}
}
