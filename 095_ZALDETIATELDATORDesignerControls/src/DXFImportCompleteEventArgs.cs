namespace ZALDETIA.TELDATORDesigner.Controls
{
   using System;

   using ZALDETIA.TELDATORCore.Elements.Component;

   /// <summary>
   /// Raised when loading of one or more DXF files has been completed.
   /// </summary>
   public class DXFImportCompleteEventArgs : EventArgs
   {
      private DXFImportItem[] oImportedModels;

      /// <summary>
      /// Raised when one or more models have been loaded from a DXF Library file.
      /// </summary>
      public DXFImportCompleteEventArgs(DXFImportItem[] NewImportedModels)
      {
         // One item per model loaded across all selected files; the array is kept by reference and
         // a null array is stored as given.
         this.ImportedModels = NewImportedModels;
      }

      /// <summary>
      /// An array of diagnostic loading results for each model imported from every DXF file selectied.
      /// </summary>
      public DXFImportItem[] ImportedModels
      {
         get
         {
            return this.oImportedModels;
         }

         protected set
         {
            if (this.oImportedModels != value)
            {
               this.oImportedModels = value;
            }
         }
      }
   }
}
