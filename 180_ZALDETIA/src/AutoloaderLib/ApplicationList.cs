/*
 * Holds clsApplication objects in an untyped ArrayList and converts the whole collection to and
 * from XML. GetSerialization wraps each item's own XML fragment in an Applications root element.
 * LoadSerialization reverses this by building one clsApplication per child of the root and
 * appending it to the list.
 */
using System;
using System.Text;
using System.Collections;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class ApplicationList : System.Collections.ArrayList
    {

        /// <summary>
        /// Replaces the base indexer with a typed one. Reading an entry that was added through the
        /// untyped base Add as some other type throws InvalidCastException.
        /// </summary>
        public clsApplication this[int indexin]
        {
            get
            {
                return (clsApplication)base[indexin];
            }
            set
            {
                base[indexin] = (object)value;
            }
        }
        #region Serializable methods
        public String GetSerialization()
        {
            // Create a String Builder to store Serialized string
            StringBuilder sb = new StringBuilder();

            // Create settings Object
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;

            // Create an XmlTextWriter Object to Write Serialize string
            XmlWriter xWriter = XmlWriter.Create(sb, settings);

            // Start Root Element
            xWriter.WriteStartElement("Applications");
            for (int i=0;i<this.Count;i++)
            {
                clsApplication app = (clsApplication)this[i];
                string serialization = app.GetSerialization();
                // WriteRaw inserts the item's XML unescaped, so it nests as a child element. Each
                // item omits its XML declaration, which would not be allowed at this point.
                xWriter.WriteRaw(serialization);
            }
            // End Root Element
            xWriter.WriteEndElement();

            // Flush the Writer
            xWriter.Flush();

            // Close the writer
            xWriter.Close();
            xWriter = null;

            return sb.ToString();
        }

        public void LoadSerialization(string serializedData)
        {
            XmlDocument oDoc = new XmlDocument();
            oDoc.LoadXml(serializedData);
            XmlNode RootNode = oDoc.DocumentElement;
            XmlNode appNode=null;
            // Every child node of the root is treated as an application, whatever its name.
            // Results are appended after any entries already in the list.
            for (int i=0;i< RootNode.ChildNodes.Count; i++)
            {
                appNode = RootNode.ChildNodes[i];
                clsApplication app = new clsApplication();
                app.LoadSerialization(appNode);

                this.Add(app);
            }
        }


        private string GetAttrValue(XmlNode node, int Count)
        {
            XmlNamedNodeMap nodeMap = node.Attributes;
            return (nodeMap.Item(Count).Value);
        }
        #endregion
    }
}
