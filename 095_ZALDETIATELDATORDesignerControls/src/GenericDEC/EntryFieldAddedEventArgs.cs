namespace ZALDETIA.TELDATORDesigner.Controls.GenericDEC
{
   using System;
   
   /// <summary>
   /// Event args that indicate that an entry field has been added to a parent entry field group.
   /// </summary>
   public class EntryFieldAddedEventArgs : EventArgs
   {
      private EntryFieldControl oNewEntryField;

      /// <summary>
      /// Default constructor.
      /// </summary>
      public EntryFieldAddedEventArgs(EntryFieldControl NewNewEntryField)
      {
         // Stores the reference as given; handlers receive the very control that is now in the
         // group's EntryFields list.
         this.oNewEntryField = NewNewEntryField;
      }

      /// <summary>
      /// Gets a reference to the entry field that was added.
      /// </summary>
      public EntryFieldControl NewEntryField
      {
         get
         {
            return this.oNewEntryField;
         }
      }
   }
}
