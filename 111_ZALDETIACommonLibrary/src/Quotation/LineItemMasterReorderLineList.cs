/*
 * A collection of reorder lines that adds deep cloning and XML round-tripping on top of the
 * binary-serializing base list; the two overrides supply that base with its version and its item
 * type.
 */
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemMasterReorderLineList : WELLERIABinarySerializationList<LineItemMasterReorderLine>
    {
        private short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion => m_iBinarySerializeVersion;

        protected override System.Type ChildObjectType => typeof(LineItemMasterReorderLine);

        #region Functions

        public LineItemMasterReorderLineList Clone()
        {
            var clone = new LineItemMasterReorderLineList();

            foreach (var line in this) clone.Add(line.Clone());

            return clone;
        }

        public string GetSerialization()
        {
            var xmlOutput = new StringBuilder();
            // Uses its own writer settings, indented and without an XML declaration. The details
            // class embeds this output raw inside its ReorderLines element, where a declaration
            // would not be valid mid-document.
            var oXwSettings = new XmlWriterSettings();
            oXwSettings.Indent = true;
            oXwSettings.OmitXmlDeclaration = true;
            var xw = XmlWriter.Create(xmlOutput, oXwSettings);

            xw.WriteStartElement("LineItemMasterReorderLineList");

            foreach (var reorderLine in this) xw.WriteRaw(reorderLine.GetSerialization());

            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return xmlOutput.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            var xnd = new XmlDocument();
            xnd.LoadXml(sXML);

            // Each child of the root element becomes a new line appended to the list. Existing
            // items are not removed, and an empty list element adds nothing.
            foreach (XmlNode xn in xnd.DocumentElement.ChildNodes)
            {
                var line = new LineItemMasterReorderLine();
                line.LoadSerialization(xn);
                Add(line);
            }
        }

        #endregion Functions
    }
}
