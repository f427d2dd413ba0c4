using ZALDETIA.TELDATORCore.Elements.Component;

namespace ZALDETIA.TELDATORDesigner.Controls
{
   /// <summary>
   /// Summary of the diagnostic results as a result of loading one or more DXF Models storedin the specified file.
   /// </summary>
   public class DXFImportItem
   {
      private AComponent[] oLoadedComponents;
      private string sFileName = string.Empty;

      /// <summary>
      /// Raised when one or more models have been loaded from a DXF Library file.
      /// </summary>
      public DXFImportItem(string NewFileName, AComponent[] NewLoadedComponents)
      {
         // Null arguments are stored as given; a null file name replaces the empty-string default.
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

         // Setters are protected, so outside a derived class the values are fixed once
         // constructed.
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

         // The array is held by reference; changes to its elements remain visible through this
         // item.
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
