/*
 * Records one history event for a quote (the quote, the user, the machine, when it happened, the
 * action, a note and a status) and converts it to and from XML and a binary stream. Each loader
 * reads back the fields its writer emits. In the binary form they must come in exactly the
 * writer's order. The nested detail-header list is serialized by its own class and embedded in
 * both forms. The XML loader accepts documents that lack the later, optional elements, and it
 * chooses how to parse the entry date from the NewDateFormat attribute. The binary loader rejects
 * any stream whose leading version is not 2.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
    using WeltaRia.WebCommon;
    using System;
    using System.Globalization;
    using System.IO;
    using System.Text;
    using System.Xml;

    public class HistoryEntry : WELLERIABinarySerialization
    {
        //Additionally, any classes built on this one will want to have a
        //const variable defining their version.  Start it at one and
        //deserialize that value during LoadBinarySerialization(), and
        //switch on it as well, so that as the code is upgraded, the
        //loading code can accept the old files and act accordingly
        //instead of throwing an exception
        private const int m_iBinarySerializeVersion = 2;
        protected Guid gID;
        protected Guid gQuoteID;
        protected string sUserName;
        protected Guid gMachineID;
        protected DateTime dtEntryDate;
        protected HistoryAction eHistoryAction;
        /// <summary>
        /// Sequence is carried only by the binary form; the XML writer and loader do not touch it.
        /// </summary>
        protected int iSequence;
        private string sNote;
        private QuoteStatus m_eStatus;
        protected HistoryEntryDetailHeaderList alHistoryEntryDetailHeaderList;
        /// <summary>
        /// Set to true whenever a value goes through the Status setter, even the enum's default
        /// value, so callers can tell an assigned status from an untouched one. Apart from that
        /// setter, only the two loaders change this flag.
        /// </summary>
        private bool m_bHaveValidQuoteStatus;

        public HistoryEntry() : this(Guid.Empty)
        {
        }

        public HistoryEntry(Guid quoteID)
        {
            // Every new entry gets a fresh ID, including one made by the parameterless
            // constructor; both loaders then overwrite it with the stored ID.
            this.gID = Guid.NewGuid();
            this.QuoteID = quoteID;
            // Created up front because both loaders load into this existing list rather than
            // assigning a new one.
            this.alHistoryEntryDetailHeaderList = new HistoryEntryDetailHeaderList();
            this.iSequence = 0;
        }

        public Guid ID
        {
            get
            {
                return this.gID;
            }
            set
            {
                this.gID = value;
            }
        }

        public Guid QuoteID
        {
            get
            {
                return this.gQuoteID;
            }
            set
            {
                this.gQuoteID = value;
            }
        }

        public string UserName
        {
            get
            {
                return this.sUserName;
            }
            set
            {
                this.sUserName = value;
            }
        }

        public DateTime EntryDate
        {
            get
            {
                return this.dtEntryDate;
            }
            set
            {
                this.dtEntryDate = value;
            }
        }

        public HistoryAction HistoryAction
        {
            get
            {
                return this.eHistoryAction;
            }
            set
            {
                this.eHistoryAction = value;
            }
        }

        public HistoryEntryDetailHeaderList HistoryEntryDetailHeaderList
        {
            get
            {
                return this.alHistoryEntryDetailHeaderList;
            }
            set
            {
                this.alHistoryEntryDetailHeaderList = value;
            }
        }

        public QuoteStatus Status
        {
            get
            {
                return this.m_eStatus;
            }
            set
            {
                this.m_eStatus = value;
                this.m_bHaveValidQuoteStatus = true;
            }
        }

        public string Note
        {
            get
            {
                return this.sNote;
            }
            set
            {
                // Over-long notes are cut, not rejected: a 200-character note keeps its first 150
                // characters. Both loaders assign through this setter, so loaded notes are cut the
                // same way.
                if (value != null && value.Length > 150)
                {
                    this.sNote = value.Substring(0, 150);
                }
                else
                {
                    this.sNote = value;
                }
            }
        }

        public int Sequence
        {
            get
            {
                return this.iSequence;
            }
            set
            {
                this.iSequence = value;
            }
        }

        public string AdditionalDetail { get; set; }

        public Guid MachineID
        {
            get
            {
                return this.gMachineID;
            }
            set
            {
                this.gMachineID = value;
            }
        }

        public bool HaveValidQuoteStatus
        {
            get { return m_bHaveValidQuoteStatus;  }
        }

        public DateTime QuoteLastModified { get; set; }
        public Guid DetailFK { get; set; }

        public virtual string GetSerialization()
        {
            StringBuilder returnValue = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(returnValue, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("HistoryEntry");
            // Marks the output as using the fixed entry-date format below, which LoadSerialization
            // checks before choosing an exact parse over a loose one.
            xw.WriteAttributeString("NewDateFormat", true.ToString());
            IFormatProvider culture = CultureInfo.InvariantCulture;

            xw.WriteStartElement("id");
            xw.WriteString(this.gID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("quoteid");
            xw.WriteString(this.gQuoteID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("machineid");
            xw.WriteString(this.gMachineID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("username");
            xw.WriteString(this.UserName);
            xw.WriteEndElement();

            xw.WriteStartElement("note");
            xw.WriteString(this.Note);
            xw.WriteEndElement();

            // Written only when it has content. When the element is absent, the loader leaves
            // AdditionalDetail as it was.
            if (!string.IsNullOrEmpty(this.AdditionalDetail))
            {
               xw.WriteStartElement("AdditionalDetail");
               xw.WriteString(this.AdditionalDetail);
               xw.WriteEndElement();
            }

            xw.WriteStartElement("entrydate");
            // Fractional seconds are dropped, so an entry made at 14:03:27.512 reloads as
            // 14:03:27.
            xw.WriteString(this.dtEntryDate.ToString("yyyy-MM-dd HH:mm:ss", culture));
            xw.WriteEndElement();

            xw.WriteStartElement("historyaction");
            // Enums are stored as their integer values and cast back on load without checking that
            // the value is defined.
            xw.WriteString(Convert.ToInt32(this.eHistoryAction).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("HistoryEntryDetailHeaderList");
            // The list's own XML is written as escaped text rather than as markup. The loader gets
            // it back through InnerText and hands the string to the list's string loader.
            xw.WriteString(this.HistoryEntryDetailHeaderList.GetSerialization());
            xw.WriteEndElement();


            xw.WriteStartElement("status");
            xw.WriteString(Convert.ToInt32(this.m_eStatus).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("HaveValidQuoteStatus");
            // bool.ToString gives "True" or "False", which bool.Parse accepts on load.
            xw.WriteString(this.HaveValidQuoteStatus.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("QuoteLastModified");
            // The round-trip "o" format keeps fractional seconds and the DateTime kind, unlike the
            // entry date.
            xw.WriteString(this.QuoteLastModified.ToString("o", culture));
            xw.WriteEndElement();

            xw.WriteStartElement("DetailFK");
            xw.WriteString(this.DetailFK.ToString());
            xw.WriteEndElement();

            xw.WriteEndElement();

            // Flushing and closing before reading the builder makes sure all buffered output has
            // reached it.
            xw.Flush();
            xw.Close();

            return returnValue.ToString();
        }

        /// <summary>
        /// Expects the HistoryEntry element itself as the node, because every lookup below selects
        /// a direct child by name.
        /// </summary>
        public virtual void LoadSerialization(XmlNode node)
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;
            XmlNode attrib;
            bool bHaveDateFormat = false;

            // A CultureInfo attribute, if present, replaces the invariant culture for parsing the
            // entry date only. GetSerialization never writes this attribute.
            if (node.Attributes != null)
            {
                attrib = node.Attributes.GetNamedItem("CultureInfo");
                if (attrib != null)
                {
                    culture = new CultureInfo(attrib.Value, true);
                }
                if (node.Attributes.GetNamedItem("NewDateFormat") != null)
                {
                    bHaveDateFormat = true;
                }
            }

            // The id, quoteid, machineid, username, note, entrydate and historyaction elements are
            // required: if one is missing, attrib is null and the InnerText access throws.
            attrib = node.SelectSingleNode("id");
            this.gID = new Guid(attrib.InnerText);

            attrib = node.SelectSingleNode("quoteid");
            this.gQuoteID = new Guid(attrib.InnerText);

            attrib = node.SelectSingleNode("machineid");
            this.gMachineID = new Guid(attrib.InnerText);

            attrib = node.SelectSingleNode("AdditionalDetail");
            if (attrib != null)
            {
              this.AdditionalDetail = attrib.InnerText;
            }

            attrib = node.SelectSingleNode("username");
            this.UserName = attrib.InnerText;

            attrib = node.SelectSingleNode("note");
            this.Note = attrib.InnerText;

            attrib = node.SelectSingleNode("entrydate");
            // With NewDateFormat the text must match yyyy-MM-dd HH:mm:ss exactly; without it, any
            // format the chosen culture accepts is taken.
            if (bHaveDateFormat)
                this.dtEntryDate = DateTime.ParseExact(attrib.InnerText, "yyyy-MM-dd HH:mm:ss", culture);
            else
                this.dtEntryDate = DateTime.Parse(attrib.InnerText, culture);

            attrib = node.SelectSingleNode("historyaction");
            this.eHistoryAction = (HistoryAction) int.Parse(attrib.InnerText);

            attrib = node.SelectSingleNode("status");
            if (attrib != null)
            {
                // Assigned to the field rather than the Status property, so loading a status does
                // not by itself mark it valid; validity comes only from the HaveValidQuoteStatus
                // element.
                this.m_eStatus = (QuoteStatus) int.Parse(attrib.InnerText);
            }

            attrib = node.SelectSingleNode("HaveValidQuoteStatus");
            if (attrib != null)
            {
                // If the element is absent, the flag keeps its current value, which is false on a
                // new instance.
                this.m_bHaveValidQuoteStatus = bool.Parse(attrib.InnerText);
            }

            attrib = node.SelectSingleNode("HistoryEntryDetailHeaderList");
            if (attrib != null)
            {
                // InnerText unescapes the list's XML, which is then loaded into the existing list
                // object.
                this.HistoryEntryDetailHeaderList.LoadSerialization(attrib.InnerText);
            }

            // QuoteLastModified is written in the invariant round-trip format; older XML written with
            // the current culture's default format falls back to Convert.ToDateTime.
            attrib = node.SelectSingleNode("QuoteLastModified");
            if (attrib != null)
            {
              DateTime dtLastModified;
              if (DateTime.TryParseExact(attrib.InnerText, "o", CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, out dtLastModified))
                this.QuoteLastModified = dtLastModified;
              else
                this.QuoteLastModified = Convert.ToDateTime(attrib.InnerText);
            }

            attrib = node.SelectSingleNode("DetailFK");
            if(attrib != null)
            {
              // Optional, like QuoteLastModified: when the element is absent, the previous value
              // stays.
              this.DetailFK = new Guid(attrib.InnerText);
            }
        }

        /// <summary>
        /// The sequence of writes is the wire format. LoadBinarySerialization reads the same fields
        /// in the same order, so adding or moving a field needs the same change on both sides.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Leading version marker; the reader throws for any value other than 2.
            writer.WriteOptimized(2);
            writer.Write(this.EntryDate);
            writer.WriteOptimized(Convert.ToInt32(this.HistoryAction));
            writer.Write(this.ID);
            // From here on, null strings (Note, UserName, AdditionalDetail) are written as empty
            // strings, so after a binary round trip they come back as "" rather than null.
            writer.Write(this.MachineID);
            ((BinaryWriter)writer).Write(this.Note ?? string.Empty);
            writer.Write(this.QuoteID);
            writer.WriteOptimized(this.Sequence);
            ((BinaryWriter)writer).Write(this.UserName ?? string.Empty);
            writer.WriteOptimized(Convert.ToInt32(this.Status));
            // The flag travels as a 0 or 1 short and is turned back into a bool with
            // Convert.ToBoolean.
            writer.WriteOptimized(Convert.ToInt16(this.HaveValidQuoteStatus));
            ((BinaryWriter)writer).Write(this.AdditionalDetail ?? string.Empty);
            writer.Write(this.QuoteLastModified);
            writer.Write(this.DetailFK);
            // serialize it
            this.HistoryEntryDetailHeaderList.GetBinarySerialization(writer);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The check throws before any field is assigned, so a mismatched stream leaves the
            // entry unchanged.
            if (reader.ReadOptimizedInt16() != 2)
            {
                throw new Exception("Version mismatch - verify that client & server have same DLL versions");
            }
            this.EntryDate = reader.ReadDateTime();
            this.HistoryAction = (HistoryAction) reader.ReadOptimizedInt32();
            this.ID = reader.ReadGuid();
            this.MachineID = reader.ReadGuid();
            // Assigned through the Note setter, so the 150-character cut applies here too.
            this.Note = ((BinaryReader)reader).ReadString();
            this.QuoteID = reader.ReadGuid();
            this.Sequence = reader.ReadOptimizedInt32();
            this.UserName = ((BinaryReader)reader).ReadString();
            // The Status setter marks the status valid. The next line must come after it, because
            // it overwrites that flag with the stored value.
            this.Status = (QuoteStatus) reader.ReadOptimizedInt32();
            this.m_bHaveValidQuoteStatus = Convert.ToBoolean(reader.ReadOptimizedInt16());
            this.AdditionalDetail = ((BinaryReader)reader).ReadString();
            this.QuoteLastModified = reader.ReadDateTime();
            this.DetailFK = reader.ReadGuid();
            // The nested list reads from the same reader, so it must come last to mirror the
            // writer.
            this.HistoryEntryDetailHeaderList.LoadBinarySerialization(reader);

            // Only a top-level load closes the reader. When this entry is loaded as part of a
            // parent, the reader stays open so the parent can keep reading.
            if (!CalledFromParent)
            {
                ((BinaryReader)reader).Close();
            }
        }
    }
}
