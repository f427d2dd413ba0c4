using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
  public static class DatatableExtensions
  {
    public static DataTable GetDataPage(this DataTable SourceDatatable, int PageSize, int PageNumber)
    {
      return GetDataPage(SourceDatatable, PageSize, PageNumber, null);
    }
    /// <summary>
    /// PageNumber is 1-based: page 3 with PageSize 20 returns sorted rows 40 to 59. A page past the
    /// end gives an empty table with the same columns, and a null source gives null.
    /// </summary>
    public static DataTable GetDataPage(this DataTable SourceDatatable, int PageSize, int PageNumber, Dictionary<int, SortOrder> SortList)
    {
      if (SourceDatatable == null)
        return null;
      // Clone copies the columns but no rows.
      DataTable DestinationTable = SourceDatatable.Clone();
      string SortString = "";
      //Iterate through all of our sort columns to give us a list of columns
      //and a sort order for each of them, ultimately to be fed into a Select statement below
      if (SortList != null)
        foreach (int columnIndex in SortList.Keys)
        {
          //This groups column by column and adds a descending value where requested.
          //In the end, you'll wind up with ColumnName ASC, ColumnName2 DESC, ColumnName3 ASC
          //depending on which columns and sorts have been requested.
          if (SortList.Keys.ToList().IndexOf(columnIndex) > 0)
            SortString += ", ";
          // Sort keys follow the dictionary's enumeration order, e.g. {0: Ascending, 2:
          // Descending} gives "Name ASC, Qty DESC".
          SortString += DestinationTable.Columns[columnIndex].ColumnName + (SortList[columnIndex] == SortOrder.Ascending ? " ASC" : " DESC");
        }
      //With our completed filtering/sorting list, we'll select all of our columns with the desired filter SortString
      //With the selected rows, we'll skip the number of rows in the last set, then grab up to the ItemsPerPage number of rows
      //and add them to the destination table.
      foreach (DataRow drRow in SourceDatatable.Select("", SortString).Skip((PageNumber - 1) * PageSize).Take(PageSize))
      {
        // ImportRow copies the values and row state into the cloned table.
        DestinationTable.ImportRow(drRow);
      }
      return DestinationTable;
    }
  }

}
