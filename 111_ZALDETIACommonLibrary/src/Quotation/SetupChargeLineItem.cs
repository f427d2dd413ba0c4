/*
 * Holds one line-item Guid and converts it to and from a one-element XML fragment and a versioned
 * binary stream. The string loader parses the text into a document and passes its root to the node
 * loader, which needs a LineItemID child holding a valid Guid.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
   using System;
   using System.IO;
   using System.Xml;
   using System.Text;
   using WeltaRia.WebCommon;

   public class SetupChargeLineItem: WELLERIABinarySerialization
   {
      private const int SerializationVersion = 1;

      private const int m_iBinarySerializeVersion = 1;
      private Guid m_gLineItemID;     


      public SetupChargeLineItem():this(Guid.Empty) {}
      public SetupChargeLineItem(Guid LineitemID)
      {
         m_gLineItemID =     LineitemID;        
      }

      public Guid LineItemID
      {
         get{ return m_gLineItemID;}
         set{m_gLineItemID = value;}
      }

      public virtual string GetSerialization()
      {
         StringBuilder returnValue = new StringBuilder();
         XmlWriter xw = XmlWriter.Create(returnValue, XmlSettingHelper.GetSettings());
         xw.WriteStartElement("SetupChargeLineItem");
         xw.WriteStartElement("LineItemID");
         xw.WriteString(this.m_gLineItemID.ToString());
         xw.WriteEndElement();
         xw.WriteEndElement();
         xw.Flush();
         xw.Close();

         return returnValue.ToString();
        
      }

      public virtual void LoadSerialization(string serialization)
      {
         XmlDocument xdTempPath = new XmlDocument();
         xdTempPath.LoadXml(serialization);
         // DocumentElement is the SetupChargeLineItem root, so the node loader finds LineItemID as
         // its direct child.
         this.LoadSerialization(xdTempPath.DocumentElement);
      }

      public virtual void LoadSerialization(XmlNode node)
      {
         XmlNode attr = node.SelectSingleNode("LineItemID");
         // Throws if the element is missing (attr is null) or if its text is not a valid Guid.
         this.m_gLineItemID = new Guid(attr.InnerText);
      }

      protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
      {
         // The version is written first, and LoadBinarySerialization rejects any other value.
         writer.WriteOptimized(m_iBinarySerializeVersion);

         writer.Write(this.LineItemID);
         return SerializationWriter.ReturnData(writer, CalledFromParent);
      }

      protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
      {
         if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
         {
            throw new Exception(SerializationReader.GetVersionMismatchMessage());
         }

         this.LineItemID = reader.ReadGuid();

         // Only a top-level load closes the reader; a parent loading this item keeps using it.
         if (!CalledFromParent)
         {
            ((BinaryReader)reader).Close();
         }
      }
   }
}
