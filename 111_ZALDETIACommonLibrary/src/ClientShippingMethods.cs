/*
 * Pairs a shipping method ID with a DefaultFOB number and serializes the pair either as a small
 * ClientShippingMethod XML element or as a version-prefixed binary record. The XML loader finds
 * both values by element name, while the binary reader takes them back in the order the writer put
 * them, DefaultFOB before the Guid. A ClientShippingMethodsList uses these methods for each entry.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
    {
    public class ClientShippingMethods : WELLERIABinarySerialization
    {
	    /// <summary>
	    /// Written first in the binary record and compared on load; a mismatch throws before either
	    /// field is assigned.
	    /// </summary>
	    private const short m_iBinarySerializeVersion = (short)1;
        public Guid ShippingMethodID;
        public int DefaultFOB;

        public string GetSerialization()
        {
            System.Text.StringBuilder xmlString = new System.Text.StringBuilder();
            System.Xml.XmlWriter xmlWriter = System.Xml.XmlWriter.Create(xmlString, XmlSettingHelper.GetSettings());

            xmlWriter.WriteStartElement("ClientShippingMethod");
            xmlWriter.WriteStartElement("DefaultFOB");
            xmlWriter.WriteString(DefaultFOB.ToString());
            xmlWriter.WriteEndElement();
            xmlWriter.WriteStartElement("ShippingMethodID");
            xmlWriter.WriteString(ShippingMethodID.ToString());
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();

            xmlWriter.Flush();
            xmlWriter.Close();
            return (xmlString.ToString());
        }
        public void LoadSerialization(string serializedData)
        {
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            xmlDoc.LoadXml(serializedData);
            System.Xml.XmlNode rootNode = xmlDoc.DocumentElement;
            LoadSerialization(rootNode);
        }
        /// <summary>
        /// Both elements are required: if either is missing, SelectSingleNode returns null and
        /// reading InnerText throws. Non-numeric DefaultFOB text or a malformed Guid throws a
        /// FormatException, and DefaultFOB may already be set when the Guid read fails.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            DefaultFOB = int.Parse(rootNode.SelectSingleNode("DefaultFOB").InnerText);
            ShippingMethodID = new Guid(rootNode.SelectSingleNode("ShippingMethodID").InnerText);
        }

        /// <summary>
        /// The field order here, the int and then the Guid, is the order LoadBinarySerialization
        /// reads back.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.DefaultFOB);
            writer.Write(this.ShippingMethodID);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iClassVersion = reader.ReadOptimizedInt16();
            if (iClassVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            DefaultFOB = reader.ReadOptimizedInt32();
            ShippingMethodID = reader.ReadGuid();

            // Only a standalone call closes the reader; a parent list reading many entries keeps
            // it open.
            if (CalledFromParent == false)
                reader.Close();
        }
    }
}
