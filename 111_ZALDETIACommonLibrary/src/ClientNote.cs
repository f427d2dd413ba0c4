/*
 * Holds a dated text note attached to a client, with an optional note type, and moves single notes
 * and lists of notes in and out of two formats: an XML string built with XmlWriter and a versioned
 * binary stream from the WeltaRia serialization base classes. Each format has a writer and a
 * loader whose field order must stay in step. The binary form records with a named bit flag
 * whether a note type follows. ClientNoteComparer orders notes by EntryDate, and
 * ClientNoteList.Sort uses it. The list writer wraps each note's own XML string, and the list
 * loader turns each child of the root back into a note.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Xml.XPath;
using System.Globalization;
using WeltaRia.WebCommon;
using System.IO;

namespace ZALDETIA.CommonLibrary
{

    //Note: This class contains a Compare method to compare two ClientNote objects by entry date.
    public class ClientNoteComparer : System.Collections.Generic.IComparer<ClientNote>
    {
        //returns -1 if x comes before y; 0 if they are equal; 1 if x comes after y
        public int Compare(ClientNote x, ClientNote y)
        {
            // Ordering uses EntryDate alone; two notes stamped with the same time return 0, and
            // neither argument may be null because both are dereferenced.
            if (x.EntryDate < y.EntryDate)
                return -1;
            else if (x.EntryDate == y.EntryDate)
                return 0;
            else
                return 1;
        }
    }

    public class ClientNote : WELLERIABinarySerialization
    {
        #region Member variables

        private System.Guid m_gID;
        private System.String m_sNote;
        /// <summary>
        /// Null means the note has no type; both serializers treat the type as optional.
        /// </summary>
        private ClientNoteType m_oClientNoteType;
        private System.DateTime m_dtEntryDate;
        private System.String m_sExtraField1;
        private System.Guid m_gClientID;

        #endregion
        #region Serialization Members

        /// <summary>
        /// Written first in every binary record; LoadBinarySerialization rejects any record whose
        /// leading value differs, so this must change whenever the binary field order below
        /// changes.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(ClientNote.m_iBinarySerializeVersion);
            FENMEROBitContainerCollection fenmeroBCC = this.CreateFENMEROBitContainerCollection();
            // The flag tells the reader whether a nested ClientNoteType record follows the GUIDs;
            // e.g. a note with NoteType null writes false and no nested bytes, and the reader then
            // goes straight on to the strings.
            fenmeroBCC["HasClientNoteType"] = (m_oClientNoteType != null);
            fenmeroBCC.GetBinarySerialization(writer);
            // From here the write order (date, client ID, ID, optional type, extra field, note)
            // must match the read order in LoadBinarySerialization exactly.
            writer.Write(this.m_dtEntryDate);
            writer.Write(this.m_gClientID);
            writer.Write(this.m_gID);
            if (m_oClientNoteType != null)
                m_oClientNoteType.GetBinarySerialization(writer);
            writer.Write(this.m_sExtraField1);
            writer.Write(this.m_sNote);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != ClientNote.m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            // Built from the same single field name as on write, so the flag lookup by name lines
            // up with what the writer stored.
            FENMEROBitContainerCollection fenmeroBCC = this.CreateFENMEROBitContainerCollection();
            fenmeroBCC.LoadBinarySerialization(reader);
            m_dtEntryDate = reader.ReadDateTime();
            m_gClientID = reader.ReadGuid();
            m_gID = reader.ReadGuid();
            // A fresh ClientNoteType is created only when the flag is set; otherwise the field
            // keeps whatever it held before the load.
            if (fenmeroBCC["HasClientNoteType"])
            {
                m_oClientNoteType = new ClientNoteType();
                m_oClientNoteType.LoadBinarySerialization(reader);
            }
            m_sExtraField1 = reader.ReadString();
            m_sNote = reader.ReadString();
            // A nested load leaves the reader open so the parent can continue reading its own
            // fields.
            if (!CalledFromParent)
                reader.Close();
        }

        private FENMEROBitContainerCollection CreateFENMEROBitContainerCollection()
        {
            // Writer and reader both get their container from this one method, which keeps the two
            // bit layouts identical.
            List<string> fieldNames = new List<string>(new string[] { "HasClientNoteType" });
            return new FENMEROBitContainerCollection(fieldNames);
        }

        #endregion

        //constructors
        public ClientNote()
        {		//default constructor
            // Each new note gets a fresh ID and the current local time, and has no client until
            // ClientID is set.
            this.m_gID = System.Guid.NewGuid();
            this.m_sNote = "";
            this.m_oClientNoteType = null;
            this.m_dtEntryDate = System.DateTime.Now;
            this.m_sExtraField1 = "";
            this.m_gClientID = Guid.Empty;
        }

        //accessors
        public System.Guid ID
        {
            get { return this.m_gID; }
            set { this.m_gID = value; }
        }
        public System.Guid ClientID
        {
            get { return this.m_gClientID; }
            set { this.m_gClientID = value; }
        }
        public System.String Note
        {
            get { return this.m_sNote; }
            set { this.m_sNote = value; }
        }
        public ClientNoteType NoteType
        {
            get { return this.m_oClientNoteType; }
            set { this.m_oClientNoteType = value; }
        }
        public System.DateTime EntryDate
        {
            get { return this.m_dtEntryDate; }
            set { this.m_dtEntryDate = value; }
        }
        public System.String ExtraField1
        {
            get { return this.m_sExtraField1; }
            set { this.m_sExtraField1 = value; }
        }

        public string GetSerialization()
        {

            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("ClientNote");

            writer.WriteStartElement("ID");
            writer.WriteString(this.ID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ClientID");
            writer.WriteString(this.ClientID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Note");
            writer.WriteString(this.Note);
            writer.WriteEndElement();

            writer.WriteStartElement("EntryDate");
            // Seconds precision in the invariant culture: a time with 250 ms comes back with the
            // milliseconds dropped, and LoadSerialization parses exactly this pattern.
            writer.WriteString(this.EntryDate.ToString(@"yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("NoteType");
            // An empty NoteType element stands for a null type; the loader checks the InnerXml
            // length to tell the two cases apart.
            if (this.m_oClientNoteType != null)
            {
                // The type's XML is inserted unescaped, so it becomes child elements of NoteType
                // rather than text.
                writer.WriteRaw(this.m_oClientNoteType.GetSerialization());
            }
            writer.WriteEndElement();

            writer.WriteStartElement("ExtraField1");
            writer.WriteString(this.ExtraField1);
            writer.WriteEndElement();

            writer.WriteEndElement();	// ClientNote
            
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode rootNode = doc.DocumentElement;

            this.LoadSerialization(rootNode);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Each SelectSingleNode looks for a direct child by name; a missing element returns
            // null, and the InnerText access then throws.
            ID = new Guid(rootNode.SelectSingleNode("ID").InnerText);
            ClientID = new Guid(rootNode.SelectSingleNode("ClientID").InnerText);
            Note = rootNode.SelectSingleNode("Note").InnerText;
            ExtraField1 = rootNode.SelectSingleNode("ExtraField1").InnerText;

            XmlNode templateChildNode = rootNode.SelectSingleNode("NoteType");
            // Only a non-empty NoteType creates a new type object; an empty or absent one leaves
            // NoteType as it was.
            if (templateChildNode != null && templateChildNode.InnerXml.Length > 0)
            {
                NoteType = new ClientNoteType();
                NoteType.LoadSerialization(templateChildNode.InnerXml);
            }

            EntryDate = DateTime.ParseExact(rootNode.SelectSingleNode("EntryDate").InnerText, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
        }


    }


    public class ClientNoteList : WELLERIABinarySerializationList<ClientNote>
    {
        #region Serialization Members

        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(ClientNote); }
        }

        #endregion

        public void Sort()
        {
            // Sorts in place by EntryDate, earliest first.
            base.Sort(new ClientNoteComparer());
        }

        public string GetSerialization()
        {

            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            // The loader does not check this root name; it reads every child of the document
            // element.
            writer.WriteStartElement("ClientNoteTypeList");

            foreach (ClientNote cntNote in this)
            {
                // Each note's XML string is embedded unescaped, giving one ClientNote element per
                // note.
                writer.WriteRaw(cntNote.GetSerialization());
            }
            writer.WriteEndElement();	// ClientNoteTypeList

            writer.Flush();
            writer.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);
            XmlNodeList cntNodes = doc.DocumentElement.ChildNodes;
            // Every child node becomes a note and is appended, so loading into a non-empty list
            // adds to what is already there.
            foreach (XmlNode cntNoteNode in cntNodes)
            {
                ClientNote clientNote = new ClientNote();
                clientNote.LoadSerialization(cntNoteNode);
                this.Add(clientNote);
            }
        }
    }
}
