/*
 * Finds the list view's native header control with LVM_GETHEADER, then, for each column, reads
 * that header item's format flags, clears both sort-arrow bits and sets one of them on the
 * requested column only. Nothing is done until the list view's handle exists.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Shows which column a details list view is sorted by: the sort arrow in that column's
    /// header (up for ascending, down for descending), none in the others. The arrows are the
    /// Windows header control's own; where the list view has no native header (not Windows) nothing
    /// is drawn.
    /// </summary>
    public static class ListViewExtensions
    {
        private const int LVM_FIRST = 0x1000;
        private const int LVM_GETHEADER = LVM_FIRST + 31;
        private const int HDM_FIRST = 0x1200;
        private const int HDM_GETITEM = HDM_FIRST + 11;
        private const int HDM_SETITEM = HDM_FIRST + 12;
        private const int HDI_FORMAT = 0x0004;
        private const int HDF_SORTUP = 0x0400;
        private const int HDF_SORTDOWN = 0x0200;

        /// <summary>
        /// Sequential layout keeps the fields in the order of the native header item record, which
        /// HDM_GETITEM fills and HDM_SETITEM reads through the ref parameter.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        private struct HDITEM
        {
            public int mask;
            public int cxy;
            public IntPtr pszText;
            public IntPtr hbm;
            public int cchTextMax;
            public int fmt;
            public IntPtr lParam;
            public int iImage;
            public int iOrder;
            public uint type;
            public IntPtr pvFilter;
            public uint state;
        }

        /// <summary>
        /// SendMessage is imported twice: this signature passes an HDITEM by reference for the get
        /// and set calls, and the one below takes plain pointers for LVM_GETHEADER.
        /// </summary>
        [DllImport("user32.dll", EntryPoint = "SendMessage")]
        private static extern IntPtr SendMessageItem(IntPtr hWnd, int msg, IntPtr wParam, ref HDITEM lParam);

        [DllImport("user32.dll")]
        private static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam);

        public static void SetSortIcon(this ListView listView, int columnIndex, SortOrder order)
        {
            // Without a created handle there is no header to send messages to, so the call does
            // nothing and must be repeated once the handle exists.
            if (Environment.OSVersion.Platform != PlatformID.Win32NT || !listView.IsHandleCreated)
            {
                return;
            }
            IntPtr header = SendMessage(listView.Handle, LVM_GETHEADER, IntPtr.Zero, IntPtr.Zero);
            for (int column = 0; column < listView.Columns.Count; column++)
            {
                // A mask of only HDI_FORMAT limits both the read and the write to fmt, so the
                // header item's text, width and image are left untouched.
                HDITEM item = new HDITEM { mask = HDI_FORMAT };
                SendMessageItem(header, HDM_GETITEM, new IntPtr(column), ref item);
                // Both arrow bits are cleared on every column, so the previous sort column loses
                // its arrow. With SortOrder.None, or a columnIndex that matches no column, every
                // column ends up without an arrow.
                item.fmt &= ~(HDF_SORTUP | HDF_SORTDOWN);
                if (column == columnIndex && order == SortOrder.Ascending)
                {
                    item.fmt |= HDF_SORTUP;
                }
                else if (column == columnIndex && order == SortOrder.Descending)
                {
                    item.fmt |= HDF_SORTDOWN;
                }
                // Writes back the fmt value that was read, so other format bits such as alignment
                // are kept.
                SendMessageItem(header, HDM_SETITEM, new IntPtr(column), ref item);
            }
        }
    }
}
