using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace DorroTo.LineItemControl
{
   /// <summary>
   /// LineItemDisplayDataList class
   /// </summary>
   public class LineItemDisplayDataList : IList<LineItemDisplayData>
   {
      //*************************************
      #region Variable Declarations
      //*************************************
      private ObservableCollection<LineItemDisplayData> m_oCollection;

      #endregion

      //*************************************
      #region Constructor
      //*************************************
      /// <summary>
      /// Constructor
      /// </summary>
      public LineItemDisplayDataList(ObservableCollection<LineItemDisplayData> data)
      {
         // The list wraps the given collection rather than copying it, so every add, insert or
         // remove here changes the caller's ObservableCollection and raises its change
         // notifications.
         m_oCollection = data;
      }

      #endregion

      //*********************************
      #region Methods
      //*********************************

      /// <summary>
      /// ContainsLIM
      /// </summary>
      public bool ContainsLIM(Guid lineItemMasterID)
      {
         // Return value
         bool blnContains = false;

         // LoopThrough looking to see if the LIM is in the list
         foreach (LineItemDisplayData displayData in this)
         {
            // Every row is assumed to carry a LineItemMaster; a row with a null master would throw
            // here.
            if (displayData.LineItemMaster.LineItemMasterID == lineItemMasterID)
            {
               blnContains = true;
               break;
            }
         }

         return blnContains;
      }

      /// <summary>
      /// GetIndexForPreviousItem
      /// </summary>
      public int GetIndexForPreviousItem(clsLineItemMaster lineItemMaster, clsLineItem lineItem)
      {
         // Get the value of this item
         int value = lineItem.Number;

         // Set flag
         bool flagFound = false;
         int index = 0;

         // Find current item in list
         foreach (LineItemDisplayData displayData in this)
         {
            // Rows for one master are expected to sit next to each other, so the first row of a
            // different master after a match marks the end of that group.
            if (displayData.LineItemMaster.Equals(lineItemMaster))
            {
               flagFound = true;

               // Check this is a match
               if (displayData.LineItem != null && displayData.LineItem.Number > value)
               {
                  // Returns the position of the first row in the group whose number is higher, so
                  // a new item lands just before it and numbering order is kept.
                  return IndexOf(displayData);
               }
            }
            else if (flagFound)
            {
               // No higher-numbered row was found in the group, so the slot right after the
               // group's last row is returned.
               return index;
            }
            index++;
         }

         // Still here, then last item in list
         if (flagFound)
         {
            return index;
         }

         // -1 means the master has no rows in the list at all.
         return -1;
      }

      /// <summary>
      /// FindLineItemMaster
      /// </summary>
      public LineItemDisplayData FindLineItemMaster(Guid lineitemMasterID)
      {
         // Returnvalue
         LineItemDisplayData lidd = null;

         // Find the LineItemDisplayData we're interested in
         foreach (LineItemDisplayData item in this)
         {
            // A master can have several rows, one for itself and one per line item, so matching on
            // the ID alone is not enough.
            if (item.LineItemMaster.LineItemMasterID == lineitemMasterID)
            {
               // Check for the level at which we're interested in
               // We need the LineItemMaster level, so if the LIM
               // has 1 or less LineItems then this is the info we're
               // interested in. Or, if the LIM has more than 1 LineItem
               // then we need the LID for the LIM itself, which has a null
               // value for LineItem
               if (item.LineItemMaster.LineItems.Count <= 1 ||
                  (item.LineItemMaster.LineItems.Count > 1 && item.LineItem == null))
               {
                  lidd = item;
                  break;
               }
            }
         }

         return lidd;
      }

      /// <summary>
      /// FindLineItem
      /// </summary>
      public LineItemDisplayData FindLineItem(Guid lineItemID)
      {
         // Returnvalue
         LineItemDisplayData lidd = null;

         // Find the LineItemDisplayData we're interested in
         foreach (LineItemDisplayData item in this)
         {
            // Master-level rows have a null LineItem and are skipped, so only line-item rows can
            // match.
            if (item.LineItem != null && item.LineItem.LineItemID == lineItemID)
            {
               lidd = item;
               break;
            }
         }

         return lidd;
      }

      /// <summary>
      /// RemoveLineItemMaster
      /// </summary>
      public void RemoveLineItemMaster(Guid lineItemMasterID)
      {
         // Find the LIM and remove it
         foreach (LineItemDisplayData item in this)
         {
            // Only the first row with this master ID is removed; any further rows for the same
            // master stay in the list.
            if (item.LineItemMaster.LineItemMasterID == lineItemMasterID)
            {
               // Breaking straight after Remove is required, because carrying on with the
               // enumeration after the collection changes would throw.
               Remove(item);
               break;
            }
         }
      }

      #endregion

      //*********************************
      #region IList<LineItemMaster> Members

      /// <summary>
      /// IndexOf
      /// </summary>
      public int IndexOf(LineItemDisplayData item)
      {
         return m_oCollection.IndexOf(item);
      }

      /// <summary>
      /// Insert
      /// </summary>
      public void Insert(Int32 index, LineItemDisplayData item)
      {
         m_oCollection.Insert(index, item);
      }

      /// <summary>
      /// RemoveAt
      /// </summary>
      public void RemoveAt(Int32 index)
      {
         m_oCollection.RemoveAt(index);
      }

      /// <summary>
      /// this
      /// </summary>
      public LineItemDisplayData this[Int32 index]
      {
         get
         {
            return m_oCollection[index];
         }
         set
         {
            m_oCollection[index] = value;
         }
      }

      #endregion

      //*********************************
      #region ICollection<LineItemMaster> Members

      /// <summary>
      /// Add
      /// </summary>
      public void Add(LineItemDisplayData item)
      {
         m_oCollection.Add(item);
      }

      /// <summary>
      /// Clear
      /// </summary>
      public void Clear()
      {
         m_oCollection.Clear();
      }

      /// <summary>
      /// Contains
      /// </summary>
      public bool Contains(LineItemDisplayData item)
      {
         return m_oCollection.Contains(item);
      }

      /// <summary>
      /// CopyTo
      /// </summary>
      public void CopyTo(LineItemDisplayData[] array, Int32 arrayIndex)
      {
         m_oCollection.CopyTo(array, arrayIndex);
      }

      /// <summary>
      /// Count
      /// </summary>
      public Int32 Count
      {
         get { return m_oCollection.Count; }
      }

      /// <summary>
      /// IsReadOnly
      /// </summary>
      public bool IsReadOnly
      {
         get { return false; }
      }

      /// <summary>
      /// Remove
      /// </summary>
      public bool Remove(LineItemDisplayData item)
      {
         return m_oCollection.Remove(item);
      }

      #endregion

      //*********************************
      #region IEnumerable<LineItemMaster> Members

      /// <summary>
      /// IEnumerable<LineItemMaster>.GetEnumerator
      /// </summary>
      public IEnumerator<LineItemDisplayData> GetEnumerator()
      {
         return m_oCollection.GetEnumerator();
      }

      #endregion

      //*********************************
      #region IEnumerable Members

      /// <summary>
      /// IEnumerable.GetEnumerator
      /// </summary>
      IEnumerator IEnumerable.GetEnumerator()
      {
         return m_oCollection.GetEnumerator();
      }

      #endregion

      //*********************************
      #region IDisposable Members
      /// <summary>
      /// Dispose
      /// </summary>
      public void Dispose()
      {
         // After this call every member that reaches the wrapped collection throws, since the
         // reference is gone.
         m_oCollection = null;
      }

      #endregion

   }
}
