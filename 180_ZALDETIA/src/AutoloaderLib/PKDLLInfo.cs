/*
 * Turns a record of an ID, a name and two integers into a small XML element and back.
 * GetSerialization writes <PKDLLInfo> with one child per property. The string LoadSerialization
 * parses the text and hands its root to the node overload, which reads the same children by name.
 */
using System.Text;

using System.Xml;
using System.Xml.XPath;

namespace ZALDETIA.AutoloaderLib
{
    public class PKDLLInfo
    {
        public int ID { get { return m_iID; } set { m_iID = value; } }
        public string Name { get { return m_sName; } set { m_sName = value; } }
        public int PKDLLType { get { return m_ePKDLLType; } set { m_ePKDLLType = value; } }
        public int DLLPKVersion { get { return m_iDLLPKVersion; } set { m_iDLLPKVersion = value; } }

        private string m_sName;

        private int m_ePKDLLType;

        private int m_iDLLPKVersion;

        private int m_iID;

        public string GetSerialization()
        {
            StringBuilder SBResult = new StringBuilder();
            XmlWriterSettings XWSettings = new XmlWriterSettings();
            XWSettings.Indent = true;
            XWSettings.OmitXmlDeclaration = true;
            // The writer is closed below before the builder is read, so all buffered output is in
            // SBResult; the declaration is omitted so the result can be embedded raw in a list
            // element.
            XmlWriter XWSerializer = XmlWriter.Create(SBResult, XWSettings);
            XWSerializer.WriteStartElement("PKDLLInfo");
            // <ID>
            XWSerializer.WriteStartElement("ID");
            // Written with the current culture, as int.Parse reads it back on load.
            XWSerializer.WriteString(ID.ToString());
            XWSerializer.WriteEndElement();

            // <Name>
            XWSerializer.WriteStartElement("Name");
            XWSerializer.WriteString(Name);
            XWSerializer.WriteEndElement();

            // <PKDLLType>
            XWSerializer.WriteStartElement("PKDLLType");
            XWSerializer.WriteString(PKDLLType.ToString());
            XWSerializer.WriteEndElement();

            // <DLLPKVersion>
            XWSerializer.WriteStartElement("DLLPKVersion");
            XWSerializer.WriteString(DLLPKVersion.ToString());
            XWSerializer.WriteEndElement();
            XWSerializer.WriteEndElement();
            XWSerializer.Flush();
            XWSerializer.Close();

            return SBResult.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            // Children are found by name, so their order does not matter; for example <ID>7</ID>
            // sets ID to 7. A missing element makes SelectSingleNode return null and the InnerText
            // access throws, and non-numeric text makes int.Parse throw.
            XmlNode curNode = node.SelectSingleNode("ID");
            ID = int.Parse(curNode.InnerText);
            curNode = node.SelectSingleNode("Name");
            Name = curNode.InnerText;
            curNode = node.SelectSingleNode("PKDLLType");
            PKDLLType = int.Parse(curNode.InnerText);
            curNode = node.SelectSingleNode("DLLPKVersion");
            DLLPKVersion = int.Parse(curNode.InnerText);
        }
    }
}
