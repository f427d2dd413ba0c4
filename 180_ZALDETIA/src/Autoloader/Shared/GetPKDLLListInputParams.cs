/*
 * Carries a configurator ID and a PK version as a small XML document rooted at
 * <GetPKDLLListInputParams>. GetSerialization always writes both children. The string
 * LoadSerialization parses the text and passes the root element to the node overload, which reads
 * the known child elements by name.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;

namespace ZALDETIA.Autoloader.Shared
{
    public class GetPKDLLListInputParams
    {
        public const string SerializationName = "GetPKDLLListInputParams";

        public Guid ConfiguratorID { get; set; }
        public int PKVersion { get; set; }

        public GetPKDLLListInputParams()
        {
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true;
            XmlWriter writer = XmlWriter.Create(sb, xmlWriterSettings);
            //Open root element
            writer.WriteStartElement(SerializationName);
            //ConfiguratorID element
            writer.WriteStartElement("ConfiguratorID");
            // Written in the Guid default hyphenated form, which the Guid string constructor used
            // in LoadSerialization accepts back.
            writer.WriteString(ConfiguratorID.ToString());
            //Close ConfiguratorID element
            writer.WriteEndElement();
            //PKVersion element
            writer.WriteStartElement("PKVersion");
            writer.WriteString(PKVersion.ToString());
            //Close PKVersion element
            writer.WriteEndElement();

            //Close root element
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty input is ignored, and the current property values are kept.
            if (string.IsNullOrEmpty(xml))
            {
                return;
            }
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.LoadXml(xml);
            LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                // Non-element children such as comments or text are skipped, and unknown element
                // names fall through the switch. If an element appears twice, the later one
                // overwrites the earlier value.
                if (node.NodeType == XmlNodeType.Element)
                {
                    int nTempInt;
                    //get the info for each element
                    switch (node.Name)
                    {
                        case "ConfiguratorID":
                            // Unlike PKVersion, malformed text here is not tolerated: the Guid
                            // constructor throws FormatException and the load stops partway.
                            ConfiguratorID = new Guid(node.InnerText);
                            break;
                        case "PKVersion":
                            // Text that cannot be parsed, for example "abc", keeps the previous
                            // PKVersion instead of throwing.
                            if (int.TryParse(node.InnerText, out nTempInt))
                            {
                                PKVersion = nTempInt;
                            }
                            break;
                    }//End Select
                }
            }
        }
    }
}
