/*
 * Converts .NET version records to XML and back. Each DotNetVersionData writes a
 * <DotNetVersionData> element with optional InstallLocation and TargetVersion children, and
 * DotNetVersionDataList wraps those item strings in a <DotNetVersionDataList> root. On load, the
 * list parses one document and passes each child of the root to a new item's node-level
 * LoadSerialization.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.Autoloader.Shared
{
    public class DotNetVersionData
    {
        public DotNetVersionData()
        {
            // Default install path. LoadSerialization replaces it only when an InstallLocation
            // element is present, so documents without one keep this value.
            InstallLocation = @"\Microsoft.NET\Framework\";
        }

        public string InstallLocation { get; set; }
        public string TargetVersion { get; set; }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true;
            XmlWriter writer = XmlWriter.Create(sb, xmlWriterSettings);
            
            writer.WriteStartElement("DotNetVersionData");
            // Null or empty values are left out entirely. For example, an InstallLocation of "" is
            // not written, so loading that XML into a new object brings back the constructor
            // default instead of the empty string.
            if (!string.IsNullOrEmpty(InstallLocation))
            {
                writer.WriteStartElement("InstallLocation");
                writer.WriteString(this.InstallLocation);
                writer.WriteEndElement();
            }
            if (!string.IsNullOrEmpty(TargetVersion))
            {
                writer.WriteStartElement("TargetVersion");
                writer.WriteString(TargetVersion);
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string sXml)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(sXml);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            // A bare name matches only a direct child element; if the child is missing, the
            // current property value stays as it is.
            XmlNode xnTemp = node.SelectSingleNode("InstallLocation");
            if (xnTemp != null)
            {
                InstallLocation = xnTemp.InnerText;
            }

            xnTemp = node.SelectSingleNode("TargetVersion");
            if (xnTemp != null)
            {
                TargetVersion = xnTemp.InnerText;
            }

        }
    }

    public class DotNetVersionDataList : List<DotNetVersionData>
    {
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true;
            XmlWriter writer = XmlWriter.Create(sb, xmlWriterSettings);
            //Start Element
            writer.WriteStartElement("DotNetVersionDataList");

            foreach (DotNetVersionData oDotNetVersionData in this)
            {
                // WriteRaw inserts the item's XML text as it is, with no escaping or re-indenting,
                // so the list output is well formed only because each item string is one complete
                // element with no declaration.
                writer.WriteRaw(oDotNetVersionData.GetSerialization());
            }

            //Close Element
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            if (string.IsNullOrEmpty(sXML))
            {
                return;
            }
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(sXML);
            if (xmlDoc.DocumentElement != null)
            {
                // Every child node of the root, not only elements, becomes an item, and items are
                // appended to whatever the list already holds. A null or empty string returns
                // without touching the list.
                foreach (XmlNode oNode in xmlDoc.DocumentElement.ChildNodes)
                {
                    DotNetVersionData oDotNetVersionData = new DotNetVersionData();
                    oDotNetVersionData.LoadSerialization(oNode);
                    Add(oDotNetVersionData);
                }
            }
        }

    }

}
