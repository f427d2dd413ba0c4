/*
 * A typed list of SetupChargeLineItem. It writes XML by placing each item's own fragment under a
 * SetupChargeLineItemList root, and it loads by building one item from each child of that root.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
   using System;
   using System.Xml;
   using System.Text;
   using WeltaRia.WebCommon;
   
   public class SetupChargeLineItemList : ZALDETIAArrayList
   {
      private const int SerializationVersion = 1;
      protected override short BinarySerializeVersion { get { return 1;} }

      private const int m_iBinarySerializeVersion = 1;
      
      public SetupChargeLineItem this[int indexin]
      {
         get
         {
            return (SetupChargeLineItem)base[indexin];
         }
         set
         {
            base[indexin] = value;
         }
      }
      protected override Type ChildObjectType { get {return typeof(SetupChargeLineItem);}}

      public string GetSerialization()
      {
         StringBuilder returnValue = new StringBuilder();
         XmlWriter xw = XmlWriter.Create(returnValue, XmlSettingHelper.GetSettings());
         xw.WriteStartElement("SetupChargeLineItemList");

         foreach (SetupChargeLineItem oSCLI in this)
         {
            // WriteRaw inserts the item's XML as markup, not as escaped text, so the loader can
            // walk the child elements directly.
            xw.WriteRaw(oSCLI.GetSerialization());
         }

         xw.WriteEndElement();

         xw.Flush();
         xw.Close();

         return returnValue.ToString();
      }

      public void LoadSerialization(string sXML)
      {
         XmlDocument xmlDoc = new XmlDocument();
         xmlDoc.LoadXml(sXML);


         // Loaded items are appended after any already in the list; they do not replace them.
         foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
         {
            SetupChargeLineItem oSCLI = new SetupChargeLineItem();
            oSCLI.LoadSerialization(node);
            this.Add(oSCLI);
         }

      }
   }
}
