/*
 * Wraps a single PKDLLList string in a <GetPKDLLListOutputParams> XML document and reads it back.
 * The string loader parses the text and passes the root element to the node loader, which takes
 * the inner text of the PKDLLList child.
 */
using System.Linq;
using System.Text;
using System.Xml;
using System.IO;

namespace ZALDETIA.Autoloader.Shared
{
    public class GetPKDLLListOutputParams
    {
        public const string SerializationName = "GetPKDLLListOutputParams";

        public string PKDLLList { get; set; }

        public GetPKDLLListOutputParams()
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

            writer.WriteStartElement("PKDLLList");
            // The value is written as escaped text, so markup characters inside the list survive;
            // on load, InnerText returns them unescaped.
            writer.WriteString(PKDLLList);
            writer.WriteEndElement();
            
            //Close root element
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string xml)
        {
            // Null or empty input is ignored, so PKDLLList keeps its prior value.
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
            //get the nodes from the rootNode
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                // Only element children are read. If there is no PKDLLList element the property
                // stays unchanged, and an empty element loads as an empty string.
                if (node.NodeType == XmlNodeType.Element)
                {
                    //get the info for each element
                    switch (node.Name)
                    {
                        case "PKDLLList":
                            PKDLLList = node.InnerText;
                            break;
                    }//End Select
                }
            }
        }
    }
}
