/*
 * Holds PriceBookClientAssociation items in the binary-serializable list base and adds an XML
 * form. GetSerialization wraps each item's own fragment in a PriceBookClientAssociationList root,
 * and LoadSerialization turns each child of the root back into an item.
 */
namespace ZALDETIA.CommonLibrary
{
    using System;
    using System.Text;

    using System.Xml;

    public class PriceBookClientAssociationList : WELLERIABinarySerializationList<PriceBookClientAssociation>
    {
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Binary format version reported to the list base; it matches the constant above.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override Type ChildObjectType { get { return typeof(PriceBookClientAssociation); } }

        public string GetSerialization()
        {
            StringBuilder output = new StringBuilder();

            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            XmlWriter writer = XmlWriter.Create(output, settings);

            writer.WriteStartElement("PriceBookClientAssociationList");

            foreach (PriceBookClientAssociation item in this)
            {
                // WriteRaw inserts the item's XML as is, without escaping it.
                writer.WriteRaw(item.GetSerialization());
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return output.ToString();
        }
        public void LoadSerialization(string sXML)
        {

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);

            // Items are appended to whatever the list already holds; the list is not cleared
            // first.
            foreach (XmlNode NoteNode in xmlDoc.DocumentElement.ChildNodes)
            {
                PriceBookClientAssociation note = new PriceBookClientAssociation();
                note.LoadSerialization(NoteNode);
                this.Add(note);
            }
        }
    }
}
