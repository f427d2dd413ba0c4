using System;

namespace ZALDETIA.TELDATORDesigner.Controls.GenericDEC
{
   /// <summary>
   /// Event args that simply include a reference to the EntryField that was updated.
   /// </summary>
   public class EntryFieldValueChangedEventArgs : EventArgs
   {
      private EntryFieldControl oUpdatedField;

      /// <summary>
      /// Default constructor.
      /// </summary>
      public EntryFieldValueChangedEventArgs(EntryFieldControl NewUpdatedField)
      {
         // May be null: the group passes sender cast with 'as', which gives null if the sender is
         // not an EntryFieldControl.
         this.oUpdatedField = NewUpdatedField;
      }

      /// <summary>
      /// Gets a reference to the entry field that was updated.
      /// </summary>
      public EntryFieldControl UpdatedField
      {
         get
         {
            return this.oUpdatedField;
         }
      }
   }
}
