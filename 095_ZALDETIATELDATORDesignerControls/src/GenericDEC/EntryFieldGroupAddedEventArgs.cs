namespace ZALDETIA.TELDATORDesigner.Controls.GenericDEC
{
   using System;

   /// <summary>
   /// Event args that indicate that an entry field group has been added to a parent entry field group.
   /// </summary>
   public class EntryFieldGroupAddedEventArgs : EventArgs
   {
      private EntryFieldGroupControl oNewEntryFieldGroup;

      /// <summary>
      /// Default constructor.
      /// </summary>
      public EntryFieldGroupAddedEventArgs(EntryFieldGroupControl NewNewEntryFieldGroup)
      {
         // Stores the reference as given; handlers receive the same control that is in the
         // parent's EntryFieldGroups list and already docked to the top.
         this.oNewEntryFieldGroup = NewNewEntryFieldGroup;
      }

      /// <summary>
      /// Gets a reference to the entry field group that was added.
      /// </summary>
      public EntryFieldGroupControl NewEntryFieldGroup
      {
         get
         {
            return this.oNewEntryFieldGroup;
         }
      }
   }
}
