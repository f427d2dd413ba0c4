/*
 * Sorts ListView items by the text of one subitem column, ignoring case, in the direction held by
 * Order. SortOrder.None makes every pair compare equal, so callers set SortColumn and Order before
 * the list sorts.
 */
using ZALDETIA.UserManagement;
using System;
using System.Collections;
using System.Windows.Forms;

namespace ZALDETIA.UserManagement
{
    public class ListViewColumnSorter : IComparer
    {
        private int m_iColumnToSort;

        private SortOrder m_OrderOfSort2;

        private CaseInsensitiveComparer m_oCompare;

        public int SortColumn
        {
            get
            {
                return this.m_iColumnToSort;
            }
            set
            {
                this.m_iColumnToSort = value;
            }
        }

        public SortOrder Order
        {
            get
            {
                return this.m_OrderOfSort2;
            }
            set
            {
                this.m_OrderOfSort2 = value;
            }
        }

        public ListViewColumnSorter()
        {
            this.m_iColumnToSort = 0;
            this.m_OrderOfSort2 = SortOrder.None;
            this.m_oCompare = new CaseInsensitiveComparer();
        }

        /// <summary>
        /// Both arguments are cast to ListViewItem, so any other object throws
        /// InvalidCastException. If SortColumn is past either item's last subitem, the indexer
        /// throws ArgumentOutOfRangeException. That exception is caught, a warning box is shown,
        /// and the pair is treated as equal, so the box can appear once per comparison.
        /// </summary>
        public int Compare(object o1, object o2)
        {
            int num;
            ListViewItem listViewItem = (ListViewItem)o1;
            ListViewItem listViewItem1 = (ListViewItem)o2;
            try
            {
                num = this.m_oCompare.Compare(listViewItem.SubItems[this.m_iColumnToSort].Text, listViewItem1.SubItems[this.m_iColumnToSort].Text);
                if (this.m_OrderOfSort2 == SortOrder.Ascending)
                {
                    return num;
                }
                if (this.m_OrderOfSort2 == SortOrder.Descending)
                {
                    // Negating the result reverses the order: "apple" against "Banana" is negative
                    // when ascending and positive when descending.
                    return -num;
                }
                return 0;
            }
            catch (ArgumentOutOfRangeException)
            {
                MessageBox.Show(UserManagementResources.Strings.UnableToSortOtherTypesThanString, UserManagementResources.Strings.Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return 0;
            }
        }
    }
}
