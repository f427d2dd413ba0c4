using System.Collections;
using System.Collections.Generic;
using System;

namespace WeltaRia.BusinessLogic
{
   /// <summary>
   /// A list containing DrawingStatusMessages that adds and alters 
   /// a specific type of message as it is added.  This list calls on the
   /// DrawingStatusMessageType.
   /// </summary>
   public class DrawingStatusMessageList : IList<DrawingStatusMessage>
   {
      /// <summary>
      /// The three collections stay in step only through Add and Clear; Remove, RemoveAt and the
      /// setter touch _messages alone, so a removed type still counts and is never re-added.
      /// </summary>
      private List<DrawingStatusMessage> _messages;
      /// <summary>
      /// Counts every message of a type, including ones merged away, so the third message of a type
      /// is the first to switch it to the Additional text.
      /// </summary>
      private Dictionary<DrawingStatusMessageType, int> _countOfTypesUsed;
      /// <summary>
      /// Holds the first message added for each type; later messages of that type only change this
      /// one instance.
      /// </summary>
      private Dictionary<DrawingStatusMessageType, DrawingStatusMessage> _messagesByType;

      public DrawingStatusMessageList()
      {
         _messages = new List<DrawingStatusMessage>();
         _messagesByType = new Dictionary<DrawingStatusMessageType, DrawingStatusMessage>();
         _countOfTypesUsed = new Dictionary<DrawingStatusMessageType, int>();
      }

      /// <summary>
      /// Indexer to get at specific DrawingStatusMessages
      /// </summary>
      public DrawingStatusMessage this[int index]
      {
         get { return _messages[index]; }
         set { _messages[index] = value; }
      }

      /// <summary>
      /// Count 
      /// </summary>
      public int Count
      {
         get { return _messages.Count; }
      }

      /// <summary>
      /// Readonly --always false
      /// </summary>
      public bool IsReadOnly
      {
         get { return false; }
      }

      /// <summary>
      /// Will add a message to this list that is dependent on specific
      /// types.
      /// Will increment the count of the type used but only 
      /// add one of each type to the list.
      /// Will update the text of that specific message type to reflect
      /// numbers of messages coming across.
      /// </summary>
      public void Add(DrawingStatusMessage item)
      {
         // Keyed by the type of the incoming item, so after the stored message becomes a Complete
         // or Additional type, further base-type items still find it here.
         if (_countOfTypesUsed.ContainsKey(item.MessageType))
         {
            _countOfTypesUsed[item.MessageType]++;
         }
         else
         {
            _countOfTypesUsed.Add(item.MessageType, 1);
            // Only the first message of a type is stored, so Count is the number of distinct types
            // seen, not messages added.
            _messages.Add(item);
            _messagesByType.Add(item.MessageType, item);
         }

         if (item.IsComplete)
         {
            // The stored instance is changed, not the item passed in, and IsComplete is never set
            // back to false by a later incomplete message.
            _messagesByType[item.MessageType].IsComplete = item.IsComplete;
            if (item.MessageType == DrawingStatusMessageType.ProductSelection)
            {
               // Rewriting the type switches the shown text to the complete string; the dictionary
               // key stays ProductSelection.
               _messagesByType[DrawingStatusMessageType.ProductSelection].MessageType = DrawingStatusMessageType.ProductSelectionComplete;
            }
            else if (item.MessageType == DrawingStatusMessageType.Dimensions)
            {
               _messagesByType[DrawingStatusMessageType.Dimensions].MessageType = DrawingStatusMessageType.DimensionsComplete;
            }

         }
         else
         {
            // A count of 3 or more is needed: the first message shows the initial text and the
            // second leaves it unchanged. For example, three Dimensions messages give one entry
            // with the DimensionsAdditional text.
            if (_countOfTypesUsed[item.MessageType] > 2)
            {
               // An incomplete message after completion can swap a Complete type back to
               // Additional, while IsComplete stays true.
               if (item.MessageType == DrawingStatusMessageType.ProductSelection)
               {
                  _messagesByType[DrawingStatusMessageType.ProductSelection].MessageType = DrawingStatusMessageType.ProductSelectionAdditional;
               }
               else if (item.MessageType == DrawingStatusMessageType.Dimensions)
               {
                  _messagesByType[DrawingStatusMessageType.Dimensions].MessageType = DrawingStatusMessageType.DimensionsAdditional;
               }
               else if (item.MessageType == DrawingStatusMessageType.Questions)
               {
                  _messagesByType[DrawingStatusMessageType.Questions].MessageType = DrawingStatusMessageType.QuestionsAdditional;
               }
            }
         }
      }

      /// <summary>
      /// Clears messages and count of types used
      /// </summary>
      public void Clear()
      {
         _messages.Clear();
         _countOfTypesUsed.Clear();
         _messagesByType.Clear();
      }

      /// <summary>
      /// Contains
      /// </summary>
      public bool Contains(DrawingStatusMessage item)
      {
         return _messages.Contains(item);
      }

      /// <summary>
      /// CopyTo
      /// </summary>
      public void CopyTo(DrawingStatusMessage[] array, int arrayIndex)
      {
         _messages.CopyTo(array, arrayIndex);
      }

      /// <summary>
      /// GetEnumerator
      /// </summary>
      /// <returns>IEnumerator</returns>
      IEnumerator System.Collections.IEnumerable.GetEnumerator()
      {
         return GetEnumerator();
      }

      /// <summary>
      /// GetEnumerator
      /// </summary>
      /// <returns>IEnumerator</returns>
      public IEnumerator<DrawingStatusMessage> GetEnumerator()
      {
         // List<T>.GetEnumerator returns a struct that implements IEnumerator<T>, so the cast
         // boxes it and always succeeds.
         return (IEnumerator<DrawingStatusMessage>)_messages.GetEnumerator();
      }

      /// <summary>
      /// IndexOf
      /// </summary>
      /// <returns>int</returns>
      public int IndexOf(DrawingStatusMessage item)
      {
         return _messages.IndexOf(item);
      }

      /// <summary>
      /// Insert is not supported by this list
      /// </summary>
      public void Insert(int index, DrawingStatusMessage item)
      {
         // Throws because inserting would bypass the per-type merging done in Add.
         throw new NotSupportedException();
      }

      /// <summary>
      /// Remove
      /// </summary>
      /// <returns>bool</returns>
      public bool Remove(DrawingStatusMessage item)
      {
         return _messages.Remove(item);
      }

      /// <summary>
      /// Removes an item based on the position in the 
      /// list.
      /// </summary>
      public void RemoveAt(int index)
      {
         _messages.RemoveAt(index);
      }
   }
}
