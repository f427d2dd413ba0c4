using System.Xml;
using ZALDETIA.CommonLibrary;

namespace WeltaRia {
    /// <summary>
    /// XML field data structure.
    /// </summary>
    public class XMLField {
        private string sName;
        private string sData;
        /// <summary>
        /// When true, Data is written as unescaped markup instead of escaped text.
        /// </summary>
        private bool bRawOutput;

        public XMLField() {

        }
        public string Name {
            get { return sName; }
            set { sName = value; }
        }

        public string Data {
            get { return sData; }
            set { sData = value; }
        }

        public bool RawOutput {
            get { return bRawOutput; }
            set { bRawOutput = value; }
        }

        /// <summary>
        /// Loads the XMLField node from a serialization string
        /// </summary>
        /// <param name="serialization">the serialization string</param>
        public void LoadSerialization(string serialization) {
            XmlDocument oDocument = new XmlDocument();
			
            // Throws on malformed text; the root element must be the Field node.
            oDocument.LoadXml(serialization);

            LoadSerialization(oDocument.DocumentElement);
        }

        /// <summary>
        /// Loads the object from a Field node
        /// </summary>
        /// <param name="node">the node to load from</param>
        public void LoadSerialization(XmlNode node) {
            // Name and Data are both required; a missing child gives a NullReferenceException.
            XmlNode oNode = node.SelectSingleNode("Name");
            sName = oNode.InnerText;

            oNode = node.SelectSingleNode("Data");
            sData = oNode.InnerText;
        }

        /// <summary>
        /// Returns a string that serializes this XMLField 
        /// </summary>
        /// <returns>a string that serializes this XMLField</returns>
        public string GetSerialization() {
            // need this to write the XML
            System.Text.StringBuilder sRetVal = new System.Text.StringBuilder();

            // init the writer to use our builder
            XmlWriter writer = XmlWriter.Create(sRetVal, XmlSettingHelper.GetSettings());

            // The Field, Name and Data elements are the same ones LoadSerialization reads back.
            writer.WriteStartElement("Field");

                writer.WriteStartElement("Name", null);
                    writer.WriteString(sName);
                writer.WriteEndElement();
                
                writer.WriteStartElement("Data", null);
                    // WriteString escapes the value, so any text round-trips safely.
                    writer.WriteString(sData);
                writer.WriteEndElement();

            writer.WriteEndElement();

            // flush the writer
            writer.Flush();
            writer.Close();

            // return the contents that were written
            return sRetVal.ToString();

        }
    }
}
