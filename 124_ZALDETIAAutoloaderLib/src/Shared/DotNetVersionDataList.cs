/*
 * Serializes a list of DotNetVersionData entries under a DotNetVersionDataList root and rebuilds
 * the list from that XML. Each entry writes its own fragment, which is inserted raw. On reading,
 * each child node of the root is handed to a new entry's node-based loader.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib.Shared
{
    public class DotNetVersionDataList : List<DotNetVersionData>
    {
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            var settings = new System.Xml.XmlWriterSettings { Indent = true, OmitXmlDeclaration = true };
            XmlWriter writer = XmlWriter.Create(sb, settings);

            writer.WriteStartElement("DotNetVersionDataList");
            foreach (DotNetVersionData oDotNetVersionData in this)
            {
                // WriteRaw inserts the entry's text without checking it. The fragment carries no
                // XML declaration because the entry's writer omits one.
                writer.WriteRaw(oDotNetVersionData.GetSerialization());
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            if (string.IsNullOrEmpty(sXML))
                return;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);
            if (xmlDoc.DocumentElement != null)
            {
                // Every child node becomes a new entry appended to the current list; the list is
                // not cleared first.
                foreach (XmlNode childNode in xmlDoc.DocumentElement.ChildNodes)
                {
                    DotNetVersionData data = new DotNetVersionData();
                    data.LoadSerialization(childNode);
                    this.Add(data);
                }
            }
        }
    }
}
