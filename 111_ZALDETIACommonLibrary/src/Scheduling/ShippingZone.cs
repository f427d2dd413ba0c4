/*
 * Holds one shipping zone (a Guid, a name, notes and an integration ID) and converts it to and
 * from a small XML fragment and to and from the binary format of its WELLERIABinarySerialization
 * base. The XML path writes a shippingzone element with id, name, notes and integrationid
 * children, and LoadSerialization reads them back by child name, so the element names on both
 * sides must stay in step. The binary path writes a version stamp and then the fields in a fixed
 * order, and LoadBinarySerialization reads them back in that same order.
 */
using WeltaRia.WebCommon;
using System;
using System.IO;
using System.Xml;


namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class ShippingZone : WELLERIABinarySerialization
    {
        /// <summary>
        /// Version stamp written first in the binary form; LoadBinarySerialization throws on any
        /// other value, so raise it whenever the binary field set or order changes.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public ShippingZone()
        {
            ShippingZoneID = Guid.Empty;
            Name = null;
            Notes = null;
            // IntegrationID starts empty, and a new zone keeps that value when loaded from XML
            // that has no integrationid element.
            IntegrationID = string.Empty;
        }

        public Guid ShippingZoneID { get; set; }

        public string Name { get; set; }

        public string Notes { get; set; }

        public string IntegrationID { get; set; }

        public string GetSerialization()
        {
            var data = new System.Text.StringBuilder();
            using (XmlWriter xmlWriter = XmlWriter.Create(data, XmlSettingHelper.GetSettings()))
            {
                xmlWriter.WriteStartElement("shippingzone");

                // Write data
                xmlWriter.WriteStartElement("id", null);
                xmlWriter.WriteString(ShippingZoneID.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("name", null);
                xmlWriter.WriteString(Name);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("notes", null);
                xmlWriter.WriteString(Notes);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("integrationid", null);
                xmlWriter.WriteString(IntegrationID);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteEndElement();
                xmlWriter.Flush();
                xmlWriter.Close();

            }

            return data.ToString();
        }

        /// <summary>
        /// Parses the whole string as an XmlDocument and passes its root element to the node
        /// overload, so the string must be one complete shippingzone document.
        /// </summary>
        public void LoadSerialization(string serializedData)
        {
            var doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode rootNode = doc.DocumentElement;

            // Now load things into the properties
            LoadSerialization(rootNode);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // id, name and notes are required: SelectSingleNode returns null for a missing child,
            // and reading InnerText on that null throws, as new Guid does on a malformed id.
            // integrationid is optional, so XML written without it still loads.
            ShippingZoneID = new Guid(rootNode.SelectSingleNode("id").InnerText);
            Name = rootNode.SelectSingleNode("name").InnerText;
            Notes = rootNode.SelectSingleNode("notes").InnerText;

            var integrationId = rootNode.SelectSingleNode("integrationid");
            if (integrationId != null)
                IntegrationID = integrationId.InnerText;
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Write order is version, Name, Notes, IntegrationID, then ID; LoadBinarySerialization
            // reads in exactly this order through the matching BinaryReader calls, so a change
            // here must be made on both sides.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            ((BinaryWriter)writer).Write(Name);
            ((BinaryWriter)writer).Write(Notes);
            ((BinaryWriter)writer).Write(IntegrationID);
            writer.Write(ShippingZoneID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            int iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw (new Exception(SerializationReader.GetVersionMismatchMessage()));
            }

            Name = ((BinaryReader)reader).ReadString();
            Notes = ((BinaryReader)reader).ReadString();
            IntegrationID = ((BinaryReader)reader).ReadString();
            ShippingZoneID = reader.ReadGuid();

            // A top-level load closes the reader; when a parent is loading this zone as part of a
            // larger stream, the reader stays open for the parent's remaining data.
            if (!CalledFromParent)
                ((BinaryReader)reader).Close();
        }

        public override string ToString()
        {
            return Name;
        }
    }
}
