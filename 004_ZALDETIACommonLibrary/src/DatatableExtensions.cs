using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Linq.Expressions;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary 
{
    /// <summary>
    /// A static class containing extension methods for data tables.
    /// </summary>
    public static class DatatableExtensions
    {
        /// <summary>
        /// Gets a page from a Datatable with a specified pagesize.
        /// </summary>
        /// <param name="SourceDatatable">The source datatable.</param>
        /// <param name="PageSize">The requested number of rows in the page.</param>
        /// <param name="PageNumber">The page number, 1 based indexing.</param>
        /// <returns></returns>
        public static DataTable GetDataPage(this DataTable SourceDatatable, int PageSize, int PageNumber)
        {
            return GetDataPage(SourceDatatable, PageSize, PageNumber, null);
        }

        /// <summary>
        /// Gets a page of a Datatable with a specified pagesize and sorted based upon a dictionary of sort values.
        /// The dictionary key should be the ordinal of the column to sort and the value (sortorder) should
        /// be asc or desc.
        /// </summary>
        /// <param name="SourceDatatable">The source datatable.</param>
        /// <param name="PageSize">The requested number of rows in the page.</param>
        /// <param name="PageNumber">The page number, 1 based indexing.</param>
        /// <param name="SortList">The sort list.</param>
        /// <returns></returns>
        public static DataTable GetDataPage(this DataTable SourceDatatable, int PageSize, int PageNumber, Dictionary<int, SortOrder> SortList)
        {
            if (SourceDatatable == null)
            {
                return null;
            }

            // Clone copies only the schema, so the page starts empty with the same columns.
            DataTable dtMain = SourceDatatable.Clone();
            string strSort = "";
            if (SortList != null)
            {
                // The keys are column ordinals, joined in the order the dictionary yields them.
                // For example, {2: Ascending, 0: Descending} gives "C2 ASC, C0 DESC" when the
                // columns are named C0 to C2. Any order other than Ascending, None included, sorts
                // descending.
                foreach (int Index in SortList.Keys)
                {
                    if (SortList.Keys.ToList().IndexOf(Index) > 0)
                    {
                        strSort += ", ";
                    }
                    strSort += dtMain.Columns[Index].ColumnName + (SortList[Index] == SortOrder.Ascending ? " ASC" : " DESC");
                }
            }
            // An empty filter selects every row. Page 3 of size 20 takes sorted rows 40 to 59. A
            // page past the end gives an empty table, and a page number of 0 or less gives the
            // first page.
            DataRow[] PageRows = SourceDatatable.Select("", strSort)
                                .Skip((PageNumber - 1) * PageSize)
                                .Take(PageSize)
                                .ToArray();

            foreach (DataRow row in PageRows)
            {
                // ImportRow copies values and row state into the page table.
                dtMain.ImportRow(row);
            }

            return dtMain;
        }
    }
}
