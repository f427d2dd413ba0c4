namespace ZALDETIA.CommonLibrary
{
	using System;
	using System.Collections;
	using System.Windows.Forms;

	/// <summary>
	/// Our ListView Item comparer.  Used for sorting the ListView.
	/// </summary>
	public class ListViewItemComparer : IComparer
	{
		/// <summary>
		/// Sorts by the Text of one subitem. The column must exist on every item or indexing
		/// throws.
		/// </summary>
		private int m_iCol;                 // Column to sort by
		private SortOrder m_eSortOrder;     // Ascending or Descending sort
		/// <summary>
		/// Null selects culture-sensitive String.Compare. A type sends both texts to
		/// ZALDETIAComparer with that type.
		/// </summary>
		private Type m_oType;


		/// <summary>
		/// Sort Order Overload 1
		/// </summary>
		public ListViewItemComparer()
		{
			m_iCol = 0;
			m_eSortOrder = SortOrder.Ascending;
			m_oType = null;
		}


		/// <summary>
		/// Internal column index, string comparison
		/// </summary>
		public ListViewItemComparer(int Column, SortOrder Order)
		{
			m_iCol = Column;
			m_eSortOrder = Order;
			m_oType = null;
		}

		/// <summary>
		/// Internal column index, typed comparison
		/// </summary>
		public ListViewItemComparer(int Column, SortOrder Order, Type DataType)
		{
			m_iCol = Column;
			m_eSortOrder = Order;
			m_oType = DataType;
		}


		/// <summary>
		/// Gets or sets the internal column index
		/// </summary>
		public int Column
		{
			get { return m_iCol; }
			set { m_iCol = value; }
		}
			
		/// <summary>
		/// Gets or sets the sort order
		/// </summary>
		public SortOrder Order
		{
			get { return m_eSortOrder; }
			set { m_eSortOrder = value; }
		}

		/// <summary>
		/// Gets or sets the type of data for typed compare
		/// </summary>
		public Type DataType
		{
			get { return m_oType; }
			set { m_oType = value; }
		}

		/// <SUMMARY>
		/// Compares two ListViewItems based on the current compare
		/// criteria.  Used internally by the .NET framework and should 
		/// never be called by user code.
		/// </SUMMARY>
        public int Compare(object o1, object o2)
        {

            int iResult;

            // If this is a type comparison, use our type compare, else use
            // the string compare.

            if (m_oType != null)
            {
                // Both arguments must be ListViewItems, or the cast throws.
                string sSubItemValue1 = ((ListViewItem)o1).SubItems[m_iCol].Text;
                string sSubItemValue2 = ((ListViewItem)o2).SubItems[m_iCol].Text;

                iResult = ZALDETIAComparer.Compare(sSubItemValue1, sSubItemValue2, m_oType);
            }
            else
            {
                string sSubItemValue1 = ((ListViewItem)o1).SubItems[m_iCol].Text;
                string sSubItemValue2 = ((ListViewItem)o2).SubItems[m_iCol].Text;

                iResult = String.Compare(sSubItemValue1, sSubItemValue2);
            }
            // Only Descending reverses the result, so None also sorts ascending. A result of 1
            // becomes -1.
            if (m_eSortOrder == SortOrder.Descending)
            {
                iResult *= -1;
            }

            return iResult;
        }
	}
}
