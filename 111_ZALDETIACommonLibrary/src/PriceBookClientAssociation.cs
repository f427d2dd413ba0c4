/*
 * Links a client Guid to a price book ID, with a flag for whether that book is the client's
 * default. The link converts to and from two formats: a versioned binary layout through the
 * WELLERIABinarySerialization overrides, and an XML element whose fragment the list type embeds
 * raw. The binary read must consume fields in exactly the order the write produced them.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Text;
    using System.Xml;
    using System.Globalization;

    public class PriceBookClientAssociation : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public Guid ClientID { get; set; }
        public int PriceBookID { get; set; }
        public bool IsDefault { get; set; }

        /// <summary>
        /// Writes the version first, then ClientID, PriceBookID and IsDefault;
        /// LoadBinarySerialization reads the same sequence, so a layout change needs both methods
        /// edited together.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(ClientID);
            writer.WriteOptimized(PriceBookID);
            writer.Write(IsDefault);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // A stored version other than 1 throws before any field is read, leaving this object
            // unchanged.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

            this.ClientID = reader.ReadGuid();
            this.PriceBookID = reader.ReadOptimizedInt32();
            this.IsDefault = reader.ReadBoolean();

            // Only a top-level load closes the reader; when CalledFromParent is true the reader is
            // left open for the caller.
            if (!CalledFromParent)
                reader.Close();
        }

        public string GetSerialization()
        {
            StringBuilder output = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            // With no XML declaration, PriceBookClientAssociationList can insert this output with
            // WriteRaw inside its own root element.
            settings.OmitXmlDeclaration = true;
            XmlWriter writer = XmlWriter.Create(output, settings);

            IFormatProvider format = CultureInfo.InvariantCulture;

            writer.WriteStartElement("PriceBookClientAssociation");

            writer.WriteStartElement("ClientID");
            writer.WriteString(this.ClientID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("PriceBookID");
            writer.WriteString(this.PriceBookID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("IsDefault");
            writer.WriteString(this.IsDefault.ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return output.ToString();
        }
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }
        /// <summary>
        /// ClientID and PriceBookID must be present, or the InnerText read on the null node throws;
        /// a missing IsDefault leaves the current value. Boolean.Parse accepts the "True"/"False"
        /// that bool.ToString writes.
        /// </summary>
        public void LoadSerialization(XmlNode Root)
        {
            IFormatProvider format = CultureInfo.InvariantCulture;

            XmlNode node = Root.SelectSingleNode("ClientID");
            this.ClientID = new Guid(node.InnerText);

            node = Root.SelectSingleNode("PriceBookID");
            this.PriceBookID = Int32.Parse(node.InnerText);

            node = Root.SelectSingleNode("IsDefault");
            if (node != null)
            {
                this.IsDefault = Boolean.Parse(node.InnerText);
            }
        }
    }
}
