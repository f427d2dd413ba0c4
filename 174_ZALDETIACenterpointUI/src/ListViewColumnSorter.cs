using System;
using System.Collections;
using System.Windows.Forms;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Orders ListView rows by the text of one subitem, either case-insensitively as text or as a
    /// currency amount. Descending negates the result, and None makes all rows compare equal.
    /// </summary>
    public class ListViewColumnSorter : IComparer
    {
        /// <summary>
        /// Specifies the column to be sorted
        /// </summary>
        private int ColumnToSort;
        /// <summary>
        /// Specifies the order in which to sort (i.e. 'Ascending').
        /// </summary>
        private SortOrder OrderOfSort;
        /// <summary>
        /// Case insensitive comparer object
        /// </summary>
        private CaseInsensitiveComparer ObjectCompare;
        /// <summary>
        /// Data type we are sorting on
        /// </summary>
        private string TypeOfData;

        public ListViewColumnSorter()
        {
            // Initialize the column to '0'
            ColumnToSort = 0;
            // Initialize the sort order to 'none'
            OrderOfSort = SortOrder.None;
            // Initialize the CaseInsensitiveComparer object
            ObjectCompare = new CaseInsensitiveComparer();
            //Default to text sorting
            TypeOfData = "Text";
        }

        public int Compare(object x, object y)
        {
            int compareResult;
            ListViewItem listviewX, listviewY;

            //// Cast the objects to be compared to ListViewItem objects
            listviewX = (ListViewItem)x;
            listviewY = (ListViewItem)y;

            // Matched by exact string, so anything but "Currency" sorts as text.
            switch (TypeOfData)
            {
                case "Currency":
                    // Only "$" is removed, and the rest must parse as a number in the current
                    // culture or the sort throws. Every row needs a subitem at ColumnToSort.
                    double dx = double.Parse(listviewX.SubItems[ColumnToSort].Text.Replace("$", ""));
                    double dy = double.Parse(listviewY.SubItems[ColumnToSort].Text.Replace("$", ""));
                    // The result is always -1, 0 or 1. For example, 12.50 against 9.99 gives 1.
                    if (dx < dy)
                    {
                        compareResult = -1;
                    }
                    else if (dx > dy)
                    {
                        compareResult = 1;
                    }
                    else
                    {
                        compareResult = 0;
                    }
                    break;
                case "Text":
                default:
                    // "abc" and "ABC" compare equal here.
                    compareResult = ObjectCompare.Compare(
                        listviewX.SubItems[ColumnToSort].Text, listviewY.SubItems[ColumnToSort].Text);
                    break;
            }

            if (OrderOfSort == SortOrder.Ascending)
            {
                // Return the result of the comparison
                return compareResult;
            }
            else if (OrderOfSort == SortOrder.Descending)
            {
                // Return the result of the comparison
                return -compareResult;
            }
            else
            {
                return 0;
            }
        }

        public int SortColumn
        {
            set
            {
                ColumnToSort = value;
            }
            get
            {
                return ColumnToSort;
            }
        }

        public SortOrder Order
        {
            set
            {
                OrderOfSort = value;
            }
            get
            {
                return OrderOfSort;
            }
        }

        public string DataType
        {
            set
            {
                TypeOfData = value;
            }
            get
            {
                return TypeOfData;
            }
        }
    }
}
