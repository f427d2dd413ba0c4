/*
 * Holds application entries in an untyped ArrayList and turns the whole set into or out of one XML
 * fragment. GetSerialization wraps each entry's own XML, written by
 * clsApplication.GetSerialization, inside an Applications element. LoadSerialization reads each
 * child of the root element into a fresh clsApplication and appends it.
 */
using System.Text;

using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class ApplicationList : System.Collections.ArrayList
    {
        /// <summary>
        /// Casts on read, so an element added through the base ArrayList methods that is not a
        /// clsApplication throws InvalidCastException here.
        /// </summary>
        public new clsApplication this[int indexin]
        {
            get { return (clsApplication)base[indexin]; }
            set { base[indexin] = value; }
        }

        public string GetSerialization()
        {
            StringBuilder sw = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true; // write XML w/o preceding <?xml version="1.0" encoding="utf-8" ?> tag

            System.Xml.XmlWriter writer = XmlWriter.Create(sw, xmlWriterSettings);
            writer.WriteStartElement("Applications");

            for (int i = 0; i < this.Count; i++)
            {
                string tempStr = this[i].GetSerialization();
                // WriteRaw inserts the entry's text unescaped; entries omit their XML declaration
                // so they nest as plain child elements.
                writer.WriteRaw(tempStr);
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            writer = null;

            return sw.ToString();
        }

        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);

            XmlNode node = doc.DocumentElement;
            XmlNode subNode = null;

            // Existing entries are kept; loaded ones are appended after them.
            for (int i = 0; i < node.ChildNodes.Count; i++)
            {
                subNode = node.ChildNodes[i];

                clsApplication app = new clsApplication();
                app.LoadSerialization(subNode);

                this.Add(app);
            }
        }

        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }
    }
}
