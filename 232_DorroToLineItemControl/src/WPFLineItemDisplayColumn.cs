/*
 * Keeps one column record per display-column enum value, keyed by that value, and builds filtered
 * copies that hold only the visible columns or only the visible price columns. The constructor
 * fills an entry for every enum member when Init is true, and leaves the dictionary empty when it
 * is false so the filtering getters can build their own lists. Each record holds the column's
 * visibility, its grid ColumnDefinition, a separate splitter ColumnDefinition, and display indexes
 * for the main grid and the price grid.
 */
using ZALDETIA.CommonLibrary;
using System.Collections.Generic;
using System.Windows.Controls;

namespace DorroTo.LineItemControl
{
   /// <summary>
   /// WPFLineItemDisplayColumnList class
   /// </summary>
   public class WPFLineItemDisplayColumnList : Dictionary<LineItemDisplayColumns, WPFLineItemDisplayColumn>
   {
      /// <summary>
      /// Constructor
      /// </summary>
      public WPFLineItemDisplayColumnList(bool Init)
      {
         // When Init is false the dictionary stays empty; Visible and VisiblePriceColumns depend
         // on this to start their results with no default entries.
         if (Init)
         {
            // Generate list from enumeration - this will ensure that each selection type will be tested for
            foreach (LineItemDisplayColumns type in System.Enum.GetValues(typeof(LineItemDisplayColumns)))
            {
               // A new record starts with Visible false, both ColumnDefinitions null and every
               // index zero, so callers must set these before using it.
               WPFLineItemDisplayColumn lineItemDisplayColumn = new WPFLineItemDisplayColumn(type);
               this.Add(type, lineItemDisplayColumn);
            }
         }
      }

      /// <summary>
      /// Visible
      /// </summary>
      public WPFLineItemDisplayColumnList Visible
      {
         get 
         {
            // Each read builds a new list, but its entries are the same column objects, so
            // changing one through the result also changes it here.
            WPFLineItemDisplayColumnList list = new WPFLineItemDisplayColumnList(false);
            foreach (WPFLineItemDisplayColumn visible in this.Values)
            {
               if (visible.Visible)
               {
                  list.Add(visible.LineItemDisplayColumn, visible);
               }
            }
            return list;
         }
      }

      /// <summary>
      /// VisiblePriceColumns
      /// </summary>
      public WPFLineItemDisplayColumnList VisiblePriceColumns
      {
         get
         {
            WPFLineItemDisplayColumnList list = new WPFLineItemDisplayColumnList(false);
            foreach (WPFLineItemDisplayColumn visible in this.Values)
            {
               if (visible.Visible)
               {
                  // Only these four types count as price columns; any other visible column is left
                  // out.
                  switch (visible.LineItemDisplayColumn)
                  {
                     case LineItemDisplayColumns.MfrPrice:
                     case LineItemDisplayColumns.MfrExtPrice:
                     case LineItemDisplayColumns.CtrPrice:
                     case LineItemDisplayColumns.CtrExtPrice:
                        {
                           list.Add(visible.LineItemDisplayColumn, visible);
                           break;
                        }
                  }
               }
            }
            return list;
         }
      }

      /// <summary>
      /// GetColumn
      /// </summary>
      public WPFLineItemDisplayColumn GetColumn(LineItemDisplayColumns type)
      {
         // SplitterWidth is refused even when it is present as a key; a splitter is reached
         // through the SplitterColumn of its own column.
         if (type == LineItemDisplayColumns.SplitterWidth)
         {
            throw new System.Exception("Splitter columns cannot be returned from this function. To get the splitter, ask for the actual column type, and then access the SplitterColumn property");
         }
         else
         {
            // The indexer throws KeyNotFoundException when the type is absent, as in any list
            // built with Init false.
            return this[type];
         }
      }
   }

   /// <summary>
   /// WPFLineItemDisplayColumn class
   /// </summary>
   public class WPFLineItemDisplayColumn
   {
      /// <summary>
      /// constructor
      /// </summary>
      public WPFLineItemDisplayColumn(LineItemDisplayColumns type)
      {
         this.LineItemDisplayColumn = type;
      }
      public LineItemDisplayColumns LineItemDisplayColumn { get; set; }
      public bool Visible { get; set; }
      public ColumnDefinition Column { get; set; }
      public ColumnDefinition SplitterColumn { get; set; }
      public int DisplayIndex { get; set; }
      public int DisplayIndexForPriceGrid { get; set; }
      public int SplitterDisplayIndex { get; set; }
      public int SplitterDisplayIndexForPriceGrid { get; set; }
   }
}
