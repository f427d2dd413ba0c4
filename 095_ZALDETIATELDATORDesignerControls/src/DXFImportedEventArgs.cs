namespace ZALDETIA.TELDATORDesigner.Controls
{
   using System;

   using ZALDETIA.TELDATORCore.Elements.Component;

   /// <summary>
   /// Loading of one or more models from a DXF file has been completed, display the results.
   /// </summary>
   public class DXFImportedEventArgs : EventArgs
   {
      /// <summary>
      /// The array is held by reference, so handlers see any later change the raiser makes to its
      /// elements.
      /// </summary>
      private AComponent[] oLoadedComponents;
      private string sFileName = string.Empty;

      /// <summary>
      /// Raised when one or more models have been loaded from a DXF Library file.
      /// </summary>
      public DXFImportedEventArgs(string NewFileName, AComponent[] NewLoadedComponents)
      {
         // Both values go through the protected setters; a null file name replaces the
         // empty-string default, so FileName can be null.
         this.FileName = NewFileName;
         this.LoadedComponents = NewLoadedComponents;
      }

      /// <summary>
      /// Specifies the file name where the loaded DXF model originated.
      /// </summary>
      public string FileName
      {
         get
         {
            return this.sFileName;
         }

         protected set
         {
            if (this.sFileName != value)
            {
               this.sFileName = value;
            }
         }
      }

      /// <summary>
      /// Specifies the AComponent model(s) that were loaded from the DXF file.
      /// </summary>
      public AComponent[] LoadedComponents
      {
         get
         {
            return this.oLoadedComponents;
         }

         protected set
         {
            if (this.oLoadedComponents != value)
            {
               this.oLoadedComponents = value;
            }
         }
      }
   }
}
