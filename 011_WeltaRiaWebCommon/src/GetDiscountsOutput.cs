using System;
using System.Xml;
using System.Text;

namespace WeltaRia.WebCommon
{
    /// <summary>
    /// This class represents CFV extension tookit method output params.
    /// </summary>
    public class GetDiscountsOutput
    {
        public const string SerializationName = "GetDiscountsOutput";

        /// <summary>
        /// Constructor.
        /// </summary>
        public GetDiscountsOutput() { }

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="serialization">The xml serialization as a string.</param>
        public GetDiscountsOutput(string serialization)
        {
            this.LoadSerialization(serialization);
        }

        public string DiscountsXML { get; set; }

        /// <summary>
        /// Serializes this object.
        /// </summary>
        /// <returns>The xml representation of this object.</returns>
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            using (XmlWriter writer = XmlWriter.Create(builder, settings))
            {
                writer.WriteStartElement(SerializationName);
                writer.WriteStartElement("DiscountsXML");
                // Written as CDATA so the embedded XML is carried as text. Content that contains
                // "]]>" cannot be written this way and makes the writer throw.
                writer.WriteCData(this.DiscountsXML);
                writer.WriteEndElement();
                writer.WriteEndElement();
                writer.Flush();
                writer.Close();
            }
            return builder.ToString();
        }

        /// <summary>
        /// Deserializes the object.
        /// </summary>
        /// <param name="xml">The xml to deserialize</param>
        public void LoadSerialization(string xml)
        {
            // Null or empty input leaves DiscountsXML unchanged.
            if (String.IsNullOrEmpty(xml))
            {
                return;
            }

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            XmlNode rootNode = doc.DocumentElement as XmlNode;
            this.LoadSerialization(rootNode);
        }

        /// <summary>
        /// Deserializes the object.
        /// </summary>
        /// <param name="rootNode">The root xml node.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                {
                    continue;
                }
                if (node.Name == "DiscountsXML")
                {
                    // InnerText returns the CDATA content as plain text. If the element appears
                    // more than once, the last one wins.
                    this.DiscountsXML = node.InnerText;
                }
            }
        }
    }
}
