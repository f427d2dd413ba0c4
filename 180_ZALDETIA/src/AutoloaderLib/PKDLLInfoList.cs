/*
 * Keeps a list of PKDLLInfo entries and stores it as one <PKDLLInfoList> element whose children
 * are each entry's own serialization, rebuilding entries from that XML in the same order.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class PKDLLInfoList : List<PKDLLInfo>
    {
        public string GetSerialization()
        {
            StringBuilder SBResult = new StringBuilder();
            XmlWriterSettings XWSettings = new XmlWriterSettings();
            XWSettings.Indent = true;
            XWSettings.OmitXmlDeclaration = true;
            XmlWriter XWSerializer = XmlWriter.Create(SBResult, XWSettings);
            XWSerializer.WriteStartElement("PKDLLInfoList");
            foreach(PKDLLInfo APKD in this) {
                // WriteRaw inserts the entry's XML unescaped, so each entry becomes a child
                // element rather than text.
                XWSerializer.WriteRaw(APKD.GetSerialization());
            }
            XWSerializer.WriteEndElement();
            XWSerializer.Flush();
            XWSerializer.Close();

            return SBResult.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument XD = new XmlDocument();
            XD.LoadXml(sXML);
            XmlNode MainList = XD.DocumentElement;
            PKDLLInfo Entry;
            // Each child node becomes a new entry appended after whatever the list already holds;
            // nothing is cleared first.
            foreach(XmlNode SubList in MainList.ChildNodes) {
                // Load the production key information
                Entry = new PKDLLInfo();
                Entry.LoadSerialization(SubList);
                Add(Entry);
            }
        }
    }
}
