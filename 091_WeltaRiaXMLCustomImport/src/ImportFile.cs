/*
 * Represents one import file definition, made of a Guid, a name and its FieldList, serialized as
 * an EDIImportFile element with ID, Name and a Fields block. The output methods build an indented
 * XmlTextWriter over a MemoryStream and call GetSerialization(ref). One decodes the bytes to a
 * string and the other returns the stream itself. LoadSerialization(XmlNode) reads an element of
 * the same shape, which ImportFileList passes in for each child of its root.
 */
using System;
using System.IO;
using System.Xml;

namespace WeltaRia.XMLCustomImport
{
    /// <summary>
    /// Summary description for ImportFile.
    /// </summary>
    public class ImportFile
    {
        private FieldList fieldlist;
        private Guid gID = Guid.Empty;
        private string sName = String.Empty;

        /// <summary>
        /// Both constructors generate a new Guid and an empty FieldList, so FieldList is not null
        /// after construction. This one also sets the name.
        /// </summary>
        public ImportFile(string Name)
        {
            this.sName = Name;
            this.gID = Guid.NewGuid();
            this.fieldlist = new FieldList();
        }

        public ImportFile()
        {
            this.gID = Guid.NewGuid();
            this.fieldlist = new FieldList();
        }

        public Guid ID
        {
            get { return this.gID; }
            set { this.gID = value; }
        }

        public string Name
        {
            get { return this.sName; }
            set { this.sName = value; }
        }

        public FieldList FieldList
        {
            get { return this.fieldlist; }
            set { this.fieldlist = value; }
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument myDoc = new XmlDocument();
            myDoc.LoadXml(serialization);
        }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode myNode = node.SelectSingleNode("ID");
            if (myNode != null)
            {
                this.ID = new Guid(myNode.InnerText);
            }
            myNode = node.SelectSingleNode("Name");
            if (myNode != null)
            {
                this.Name = myNode.InnerText;
            }
            myNode = node.SelectSingleNode("Fields");
            if (myNode != null)
            {
                // The Fields node is serialized back to a string and re-parsed by FieldList, which
                // clears itself and then sorts the loaded fields by display name.
                this.fieldlist.LoadSerialization(myNode.OuterXml);
            }
        }

        public string GetSerialization()
        {
            XmlTextWriter myXmlTextWriter = null;
            byte[] arrByte = null;

            MemoryStream arrMemStream = new MemoryStream();

            // A null encoding makes the writer produce UTF-8 with no encoding attribute, which
            // matches the UTF8 decode below. No XML declaration appears because WriteStartDocument
            // is never called.
            myXmlTextWriter = new XmlTextWriter(arrMemStream, null);
            myXmlTextWriter.Formatting = Formatting.Indented;

            this.GetSerialization(ref myXmlTextWriter);

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            arrByte = arrMemStream.ToArray();

            return System.Text.Encoding.UTF8.GetString(arrByte);
        }

        public MemoryStream GetSerializationOutMemoryStream()
        {
            XmlTextWriter myXmlTextWriter = null;
            MemoryStream arrMemStream = new MemoryStream();

            myXmlTextWriter = new XmlTextWriter(arrMemStream, null);
            myXmlTextWriter.Formatting = Formatting.Indented;

            this.GetSerialization(ref myXmlTextWriter);

            // The writer is flushed but not closed, so the stream stays open. Its Position is left
            // at the end of the data, so a reader must seek to zero before reading.
            myXmlTextWriter.Flush();

            return arrMemStream;
        }

        public void GetSerialization(ref XmlTextWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("EDIImportFile");

            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteCData(this.ID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteCData(this.Name);
            myXmlTextWriter.WriteEndElement();

            this.fieldlist.GetSerialization(ref myXmlTextWriter);

            myXmlTextWriter.WriteEndElement();
        }
    }
}
