/*
 * Keeps the change history of quotes and line items and the parent/child links between quotes, and
 * turns them into XML strings or binary streams and back. A history entry owns a list of named
 * headers; each header carries detail rows of old and new values and may hold a nested header
 * list. The header list finds or creates headers by case-insensitive name and can search the whole
 * tree for any detail row. XML output is built bottom-up: each item returns its own string, which
 * its list pastes raw under a list element, while entry details are embedded as escaped text and
 * reparsed on load. Binary output shares one SerializationWriter or SerializationReader, and each
 * type writes its fields in a fixed order that its loader must read back identically;
 * CalledFromParent tells a nested call that an enclosing object still owns the stream. Two
 * comparers order line items and line item masters by their Number.
 */
using System;
using System.Xml;
using System.IO;
using System.Text;
using System.Globalization;
using System.Data.SqlClient;
using System.Collections;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// List of named detail headers for one history entry, matched by header text regardless of
    /// case; each header may hold detail rows and a child list of this same type, so the headers
    /// form a tree.
    /// </summary>
    public class HistoryEntryDetailHeaderList : WELLERIABinarySerializationList<HistoryEntryDetailHeader>
    {
        private const int SerializationVersion = 1;
        private const int m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Finds the header named Header (case-insensitive) or appends a new one, then appends a
        /// new detail row to it and returns that row. Rows are never merged: two calls with the
        /// same Name under "Price" give one header with two rows, and a later call with "price"
        /// reuses that same header. Only this level is searched; headers nested in child lists are
        /// not found here.
        /// </summary>
        public HistoryEntryDetail AddHistoryEntryDetail(string Header, HistoryDetailHandling HistoryDetailHandling,
                                                 string Name, string OldValue, string NewValue)
        {
            HistoryEntryDetailHeader oHistoryEntryDetailHeader = null;

            oHistoryEntryDetailHeader = this[Header];

            if (oHistoryEntryDetailHeader == null)
                oHistoryEntryDetailHeader = this.AddHeader(Header);

            HistoryEntryDetail oHed = new HistoryEntryDetail();
            oHed.HistoryDetailHandling = HistoryDetailHandling;
            oHed.Name = Name;
            oHed.NewValue = NewValue;
            oHed.OldValue = OldValue;
            oHistoryEntryDetailHeader.HistoryEntryDetailList.Add(oHed);

            return oHed;
        }

        #region Index
        /// <summary>
        /// Case-insensitive lookup by header text. The getter returns the first match in list
        /// order, or null when none matches. The setter overwrites every matching slot and does
        /// nothing when none matches, so it never adds. Once the list has items, name and every
        /// header's Header text must not be null.
        /// </summary>
        public HistoryEntryDetailHeader this[string name]
        {
            get
            {
                foreach (HistoryEntryDetailHeader header in this)
                {
                    if (header.Header.ToUpper() == name.ToUpper())
                        return header;
                }
                return null;
            }
            set
            {
                for (int j = 0; j < this.Count; j++)
                {
                    if (this[j].Header.ToUpper() == name.ToUpper())
                    {
                        // this[j] is the inherited integer indexer, not the string one, so this
                        // replaces the slot in place.
                        this[j] = value;
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// Appends unconditionally, even when a header with the same name already exists; to reuse
        /// a header, look it up through the string indexer first, as AddHistoryEntryDetail does.
        /// </summary>
        public HistoryEntryDetailHeader AddHeader(string Name)
        {
            HistoryEntryDetailHeader BusName = new HistoryEntryDetailHeader();
            BusName.Header = Name;
            base.Add(BusName);
            return BusName;
        }

        /// <summary>
        /// Depth-first search that returns true as soon as any header at any nesting level owns at
        /// least one detail row. It returns false for an empty list or for a tree whose headers
        /// have no rows. A header with rows ends the search before its children are visited, since
        /// the answer is already known.
        /// </summary>
        public bool HasDetailRecords()
        {
            bool ret = false;
            foreach (HistoryEntryDetailHeader header in this)
            {
                if (header.HistoryEntryDetailList.Count > 0)
                {
                    ret = true;
                    break;
                }
                // ret is still false here, because a true value breaks out above; this header's
                // children are searched before moving on to the next sibling.
                if (ret == false)
                {
                    ret = CheckChildren(header.HistoryEntryDetailHeaderList);
                    if (ret == true)
                        break;
                }
            }
            return ret;
        }

        /// <summary>
        /// Applies the same test as HasDetailRecords to one child list and recurses downward, so
        /// the depth reached equals the depth of the header tree. The list passed in must not be
        /// null.
        /// </summary>
        private bool CheckChildren(HistoryEntryDetailHeaderList list)
        {
            bool ret = false;
            foreach (HistoryEntryDetailHeader header in list)
            {
                if (header.HistoryEntryDetailList.Count > 0)
                {
                    ret = true;
                    break;
                }
                if (ret == false)
                {
                    ret = CheckChildren(header.HistoryEntryDetailHeaderList);
                    if (ret == true)
                        break;
                }
            }
            return ret;
        }

        /// <summary>
        /// Orders the headers with HistoryEntryDetailHeaderComparer, then asks every header to sort
        /// its own contents; the ordering rules themselves live in those types.
        /// </summary>
        public void Sort()
        {
            base.Sort(new HistoryEntryDetailHeaderComparer());
            foreach (HistoryEntryDetailHeader item in this)
                item.Sort();
        }

        #region Serialization Methods
        /// <summary>
        /// Each header renders itself to a string that is pasted unescaped between the
        /// HistoryEntryHeaderDetails tags, so that string must be a well-formed fragment. An empty
        /// list yields just the empty root element.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder objXMLBuilder = new StringBuilder();
            XmlWriter objXMLWriter = XmlWriter.Create(objXMLBuilder, XmlSettingHelper.GetSettings());
            objXMLWriter.WriteStartElement("HistoryEntryHeaderDetails");

            foreach (HistoryEntryDetailHeader headDetailHeader in this)
            {
                objXMLWriter.WriteRaw(headDetailHeader.GetSerialization());
            }

            objXMLWriter.WriteEndElement();

            // Flush and Close push the writer's buffered output into the StringBuilder; reading
            // the builder before this point can miss text.
            objXMLWriter.Flush();
            objXMLWriter.Close();

            return objXMLBuilder.ToString();
        }

        /// <summary>
        /// Parses a whole document and turns every child of its root into a header, in document
        /// order. Items are appended to what the list already holds, so loading into a filled list
        /// keeps the old entries. The root element's name is not checked.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument objXMLDOC = new XmlDocument();
            objXMLDOC.LoadXml(sXML);
            foreach (XmlNode childNode in objXMLDOC.DocumentElement.ChildNodes)
            {
                HistoryEntryDetailHeader objHed = new HistoryEntryDetailHeader();
                objHed.LoadSerialization(childNode);
                this.Add(objHed);
            }
        }
        #endregion Serialization Methods

        #region Overrides
        /// <summary>
        /// Version number and element type reported to the base list for its binary handling.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(HistoryEntryDetailHeader); }
        }
        #endregion Overrides

    }

    /// <summary>
    /// Flat list of detail rows. Its XML form mirrors the header list: a HistoryEntryDetails root
    /// with each row's own string pasted raw inside.
    /// </summary>
    public class HistoryEntryDetailList : WELLERIABinarySerializationList<HistoryEntryDetail>
    {
        private const int SerializationVersion = 1;
        private const short m_iBinarySerializeVersion = 1;

        #region Serialization Methods

        public string GetSerialization()
        {
            StringBuilder objXMLBuilder = new StringBuilder();
            XmlWriter objXMLWriter = XmlWriter.Create(objXMLBuilder, XmlSettingHelper.GetSettings());
            objXMLWriter.WriteStartElement("HistoryEntryDetails");

            foreach (HistoryEntryDetail headDetail in this)
            {
                objXMLWriter.WriteRaw(headDetail.GetSerialization());
            }

            objXMLWriter.WriteEndElement();

            objXMLWriter.Flush();
            objXMLWriter.Close();

            return objXMLBuilder.ToString();
        }

        /// <summary>
        /// Appends one detail row per child of the root; rows already in the list stay.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument objXMLDOC = new XmlDocument();
            objXMLDOC.LoadXml(sXML);
            foreach (XmlNode childNode in objXMLDOC.DocumentElement.ChildNodes)
            {
                HistoryEntryDetail objHed = new HistoryEntryDetail();
                objHed.LoadSerialization(childNode);
                this.Add(objHed);
            }
        }
        #endregion Serialization Methods

        #region Overrides
        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(HistoryEntryDetail); }
        }

        #endregion Overrides

    }

    /// <summary>
    /// List of history entries that are either plain quote entries or line-item entries. The kind
    /// is recorded once for the whole list, in both the XML and the binary form.
    /// </summary>
    public class HistoryEntryList : WELLERIABinarySerializationList<HistoryEntry>
    {
        /// <summary>
        /// Kind markers, with 1 for quote entries and 2 for line-item entries. They are written as
        /// attribute T in XML and as an integer after the count in binary.
        /// </summary>
        private const int m_iQuote = 1;
        private const int m_iLineItem = 2;

        private const int m_iBinarySerializeVersion = 1;
        private const int SerializationVersion = 1;

        #region Serialization Methods

        public string GetSerialization()
        {
            StringBuilder objXMLBuilder = new StringBuilder();
            XmlWriter objXMLWriter = XmlWriter.Create(objXMLBuilder, XmlSettingHelper.GetSettings());
            objXMLWriter.WriteStartElement("HistoryEntryList");
            // An empty list writes no T attribute, which the loader reads as quote entries.
            if (this.Count > 0)
            {
                // Only the first entry decides the marker. Example: if this[0] is a
                // HistoryEntryLineItem, the root gets T="2" and, on load, every child is built as
                // a HistoryEntryLineItem, including any that were written as plain HistoryEntry
                // objects.
                if (this[0] is HistoryEntryLineItem)
                    objXMLWriter.WriteAttributeString("T", m_iLineItem.ToString());
                else
                    objXMLWriter.WriteAttributeString("T", m_iQuote.ToString());
            }

            foreach (HistoryEntry objHE in this)
            {
                objXMLWriter.WriteRaw(objHE.GetSerialization());
            }

            objXMLWriter.WriteEndElement();

            objXMLWriter.Flush();
            objXMLWriter.Close();

            return objXMLBuilder.ToString();
        }

        /// <summary>
        /// Chooses the entry type once from the root's T attribute, then builds one entry per child
        /// of the root and appends it to the list.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument objXMLDOC = new XmlDocument();
            objXMLDOC.LoadXml(sXML);
            XmlNode root = objXMLDOC.DocumentElement;

            bool bLineItem = false;

            // Line-item mode is chosen only when T equals 2; any other number, or no attributes at
            // all, gives plain entries. When the root has any attribute, T must be present and
            // numeric, or reading it throws.
            if (root.Attributes.Count > 0 &&
                Convert.ToInt32(root.Attributes["T"].Value) == m_iLineItem)
                bLineItem = true;

            foreach (XmlNode childNode in root.ChildNodes)
            {
                if (bLineItem)
                {
                    HistoryEntryLineItem objHE = new HistoryEntryLineItem();
                    objHE.LoadSerialization(childNode);
                    this.Add(objHE);
                }
                else
                {
                    HistoryEntry objHE = new HistoryEntry();
                    objHE.LoadSerialization(childNode);
                    this.Add(objHE);
                }
            }
        }
        #endregion Serialization Methods

        #region Overrides
        protected override short BinarySerializeVersion
        {
            get { return 1; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(HistoryEntry); }
        }

        /// <summary>
        /// Binary layout is the version (Int16), then the count, then the kind marker only when the
        /// count is above zero, then each entry in order. LoadBinarySerialization expects exactly
        /// this sequence.
        /// </summary>
        protected sealed override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(this.BinarySerializeVersion);
            writer.WriteOptimized(this.Count);

            if (this.Count > 0)
            {
                if (this[0] is HistoryEntryLineItem)
                    writer.WriteOptimized(m_iLineItem);
                else
                    writer.WriteOptimized(m_iQuote);
            }

            foreach (HistoryEntry item in this)
            {
                // Every entry writes into this same writer, so the whole list forms one continuous
                // stream.
                item.GetBinarySerialization(writer);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Mirrors the writer. It checks the version first and throws on any difference, then reads
        /// the count and, for a non-empty list, the kind marker, then reads that many entries. With
        /// a count of zero no marker is read, which matches the writer, since it wrote none.
        /// </summary>
        protected sealed override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != this.BinarySerializeVersion)
                throw new Exception("Version mismatch - verify that client & server have same DLL versions");

            bool bLineItem = false;
            int count = reader.ReadOptimizedInt32();

            if (count > 0)
            {
                if (reader.ReadOptimizedInt32() == m_iLineItem)
                    bLineItem = true;
            }

            for (int i = 0; i < count; i++)
            {
                if (bLineItem)
                {
                    HistoryEntryLineItem item = new HistoryEntryLineItem();
                    item.LoadBinarySerialization(reader);
                    this.Add(item);
                }
                else
                {
                    HistoryEntry item = new HistoryEntry();
                    item.LoadBinarySerialization(reader);
                    this.Add(item);
                }
            }

            // Only the outermost call closes the reader; when a parent passed the reader in, the
            // parent still has fields of its own to read after this list.
            if (CalledFromParent == false)
                reader.Close();
        }
        #endregion Overrides
    }

    /// <summary>
    /// History entry for one line item. It adds the line item's id, its old and new master and
    /// minor numbers, a link to a quote history entry and a LineItemHistoryType to the fields
    /// inherited from HistoryEntry.
    /// </summary>
    public class HistoryEntryLineItem : HistoryEntry
    {
        private const int SerializationVersion = 1;
        Guid gLineItemID;
        int iNewMasterNumber;
        int iNewMinorNumber;
        int iOldMasterNumber;
        int iOldMinorNumber;
        Guid gQuoteHistoryID;

        /// <summary>
        /// The parameterless constructor, which both loaders of HistoryEntryList use, starts with
        /// LineItem. XML loading keeps that value when the LineItemHistoryType element is absent,
        /// while binary loading always overwrites it.
        /// </summary>
        public HistoryEntryLineItem()
            : this(LineItemHistoryTypes.LineItem)
        {
        }

        public HistoryEntryLineItem(LineItemHistoryTypes type)
        {
            LineItemHistoryType = type;
        }

        public Guid LineItemID
        {
            get { return this.gLineItemID; }
            set { this.gLineItemID = value; }
        }

        public int NewMasterNumber
        {
            get { return this.iNewMasterNumber; }
            set { this.iNewMasterNumber = value; }
        }

        public int NewMinorNumber
        {
            get { return this.iNewMinorNumber; }
            set { this.iNewMinorNumber = value; }
        }

        public int OldMasterNumber
        {
            get { return this.iOldMasterNumber; }
            set { this.iOldMasterNumber = value; }
        }

        public int OldMinorNumber
        {
            get { return this.iOldMinorNumber; }
            set { this.iOldMinorNumber = value; }
        }

        public Guid QuoteHistoryID
        {
            get { return this.gQuoteHistoryID; }
            set { this.gQuoteHistoryID = value; }
        }

        public LineItemHistoryTypes LineItemHistoryType { get; set; }

        #region Serialization Methods
        /// <summary>
        /// Writes the inherited entry fields and the line-item fields as child elements of a
        /// HistoryEntry element. The NewDateFormat attribute tells LoadSerialization that entrydate
        /// uses the fixed invariant pattern below rather than a culture-dependent form.
        /// </summary>
        public override string GetSerialization()
        {
            StringBuilder objXMLBuilder = new StringBuilder();

            XmlWriter objXMLWriter = XmlWriter.Create(objXMLBuilder, XmlSettingHelper.GetSettings());

            #region Write XML Data

            objXMLWriter.WriteStartElement("HistoryEntry");

            objXMLWriter.WriteAttributeString("NewDateFormat", true.ToString());

            System.IFormatProvider m_xCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            objXMLWriter.WriteStartElement("id");
            objXMLWriter.WriteString(this.gID.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("quoteid");
            objXMLWriter.WriteString(this.gQuoteID.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("lineitemid");
            objXMLWriter.WriteString(this.gLineItemID.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("machineid");
            objXMLWriter.WriteString(this.gMachineID.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("username");
            objXMLWriter.WriteString(this.sUserName);
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("entrydate");
            // The fixed invariant pattern keeps the text independent of the machine's culture.
            // Fractional seconds are not written, so an entry date loaded back is cut to the whole
            // second.
            objXMLWriter.WriteString(this.dtEntryDate.ToString("yyyy-MM-dd HH:mm:ss", m_xCultureInfo));
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("historyaction");
            // The enum is stored by its number, so renumbering HistoryAction members changes how
            // stored entries read back.
            objXMLWriter.WriteString(Convert.ToInt32(this.eHistoryAction).ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("oldmasternumber");
            objXMLWriter.WriteString(this.iOldMasterNumber.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("oldminornumber");
            objXMLWriter.WriteString(this.iOldMinorNumber.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("newmasternumber");
            objXMLWriter.WriteString(this.iNewMasterNumber.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("newminornumber");
            objXMLWriter.WriteString(this.iNewMinorNumber.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("quotehistoryid");
            objXMLWriter.WriteString(this.gQuoteHistoryID.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("LineItemHistoryType");
            objXMLWriter.WriteString(Convert.ToInt32(LineItemHistoryType).ToString());
            objXMLWriter.WriteEndElement();

            // The detail headers are serialized to their own XML string and written as text, so
            // their markup is escaped inside details. LoadSerialization takes the element's
            // InnerText, which undoes the escaping, and parses it as a separate document.
            objXMLWriter.WriteStartElement("details");
            objXMLWriter.WriteString(alHistoryEntryDetailHeaderList.GetSerialization());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("note");
            objXMLWriter.WriteString(this.Note);
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteEndElement();

            #endregion Write XML Data

            objXMLWriter.Flush();
            objXMLWriter.Close();

            return objXMLBuilder.ToString();
        }

        /// <summary>
        /// Rebuilds the entry from an element written by GetSerialization. The elements from id
        /// through quotehistoryid must all exist, because their InnerText is read without a null
        /// check. LineItemHistoryType, details and note are optional and leave the current values
        /// in place when missing.
        /// </summary>
        public override void LoadSerialization(XmlNode node)
        {
            // Default Culture
            System.IFormatProvider m_xCultureInfo = System.Globalization.CultureInfo.InvariantCulture;
            XmlNode childNode;
            bool newDateFormat = false;

            // A CultureInfo attribute, when present, sets the culture used for entrydate, and its
            // second argument lets user overrides of that culture apply. For NewDateFormat only
            // the attribute's presence matters, not its value.
            if ((node.Attributes) != null)
            {
                childNode = node.Attributes.GetNamedItem("CultureInfo");
                if (childNode != null)
                {
                    m_xCultureInfo = new System.Globalization.CultureInfo(childNode.Value, true);
                }

                childNode = node.Attributes.GetNamedItem("NewDateFormat");
                if (childNode != null) 
                {
                    newDateFormat = true;
                }
            }

            childNode = node.SelectSingleNode("id");
            this.gID = new Guid(childNode.InnerText);

            childNode = node.SelectSingleNode("quoteid");
            this.gQuoteID = new Guid(childNode.InnerText);

            childNode = node.SelectSingleNode("lineitemid");
            this.gLineItemID = new Guid(childNode.InnerText);

            childNode = node.SelectSingleNode("machineid");
            this.gMachineID = new Guid(childNode.InnerText);

            childNode = node.SelectSingleNode("username");
            this.sUserName = childNode.InnerText;

            childNode = node.SelectSingleNode("entrydate");
            // With NewDateFormat the text must match yyyy-MM-dd HH:mm:ss exactly, or ParseExact
            // throws; without it, DateTime.Parse accepts any form the chosen culture understands.
            if (newDateFormat)
            {
                this.dtEntryDate = DateTime.ParseExact(childNode.InnerText, "yyyy-MM-dd HH:mm:ss", m_xCultureInfo);
            }
            else 
            {
                this.dtEntryDate = DateTime.Parse(childNode.InnerText, m_xCultureInfo);
            }

            childNode = node.SelectSingleNode("historyaction");
            // The cast does not check the number, so an undefined value becomes an unnamed
            // HistoryAction rather than an error.
            this.eHistoryAction = (HistoryAction)Int32.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("oldmasternumber");
            this.iOldMasterNumber = int.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("oldminornumber");
            this.iOldMinorNumber = int.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("newmasternumber");
            this.iNewMasterNumber = int.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("newminornumber");
            this.iNewMinorNumber = int.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("quotehistoryid");
            this.gQuoteHistoryID = new Guid(childNode.InnerText);

            childNode = node.SelectSingleNode("LineItemHistoryType");
            if (childNode != null)
                this.LineItemHistoryType = (LineItemHistoryTypes)Int32.Parse(childNode.InnerText);

            childNode = node.SelectSingleNode("details");
            // Detail headers are appended to the inherited list, so loading into an entry that
            // already has headers adds to them.
            if (childNode != null)
                this.alHistoryEntryDetailHeaderList.LoadSerialization(childNode.InnerText);

            childNode = node.SelectSingleNode("note");
            if (childNode != null)
                this.Note = childNode.InnerText;
        }
        #endregion Serialization Methods

        /// <summary>
        /// Writes the HistoryEntry part first into the same writer as a nested call (true), then
        /// appends the line-item fields. This order is the order LoadBinarySerialization reads.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            base.GetBinarySerialization(writer, true);

            writer.Write(this.gLineItemID);
            writer.WriteOptimized(this.NewMasterNumber);
            writer.WriteOptimized(this.NewMinorNumber);
            writer.WriteOptimized(this.OldMasterNumber);
            writer.WriteOptimized(this.OldMinorNumber);
            writer.Write(this.gQuoteHistoryID);
            // The enum is narrowed to Int16 to match ReadOptimizedInt16 on load; Convert.ToInt16
            // throws OverflowException for a value outside the Int16 range.
            writer.WriteOptimized(Convert.ToInt16(this.LineItemHistoryType));

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads the base fields through the shared reader, then the line-item fields in the order
        /// they were written; changing the order on either side shifts every later field.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            base.LoadBinarySerialization(reader, true);

            this.gLineItemID = reader.ReadGuid();
            this.NewMasterNumber = reader.ReadOptimizedInt32();
            this.NewMinorNumber = reader.ReadOptimizedInt32();
            this.OldMasterNumber = reader.ReadOptimizedInt32();
            this.OldMinorNumber = reader.ReadOptimizedInt32();
            this.QuoteHistoryID = reader.ReadGuid();

            this.LineItemHistoryType = (LineItemHistoryTypes)reader.ReadOptimizedInt16();

            if (CalledFromParent == false)
                reader.Close();

        }
    }

    /// <summary>
    /// List of quote relationship records with its own versioned binary format and an XML writer.
    /// Enumeration casts each element to QuoteRelationShip, so elements of any other type throw.
    /// </summary>
    public class QuoteRelationShipList :
        ZALDETIAArrayList3,
        IWTSBinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Builds a new list holding a CloneMe copy of each record, in the same order;
        /// QuoteRelationShip.CloneMe decides what each copy shares with its source.
        /// </summary>
        public QuoteRelationShipList CloneMe()
        {
            QuoteRelationShipList list = new QuoteRelationShipList();
            foreach (QuoteRelationShip item in this)
            {
                list.Add(item.CloneMe());
            }
            return list;
        }

        #region Implementation of IWTSBinarySerialization

        /// <summary>
        /// The byte-array overloads create their own writer or reader and pass CalledFromParent
        /// false. The overloads that take a writer or reader pass true, because they share a stream
        /// with an enclosing object.
        /// </summary>
        public byte[] GetBinarySerialization()
        {
            SerializationWriter writer = new SerializationWriter();
            return GetBinarySerialization(writer, false);
        }

        public byte[] GetBinarySerialization(SerializationWriter writer)
        {
            return GetBinarySerialization(writer, true);
        }

        public void LoadBinarySerialization(byte[] data)
        {
            LoadBinarySerialization(new SerializationReader(data), false);
        }

        public void LoadBinarySerialization(SerializationReader reader)
        {
            LoadBinarySerialization(reader, true);
        }

        /// <summary>
        /// Binary layout is the version (Int16), then the record count, then each record's own
        /// binary form in list order.
        /// </summary>
        public byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(this.Count);

            foreach (QuoteRelationShip value in this)
            {
                // A null slot throws, because the count written above already includes it and
                // skipping it would leave the stream one record short.
                if (value != null)
                    value.GetBinarySerialization(writer);
                else
                    throw new Exception("objects in this collection must inherit from IWTSBinarySerialization");
            }
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Checks the version, then reads the count and that many records, appending each to the
        /// list without clearing it first.
        /// </summary>
        public void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            int Counter = reader.ReadOptimizedInt32();

            for (int i = 0; i < Counter; i++)
            {
                QuoteRelationShip qr = new QuoteRelationShip();
                qr.LoadBinarySerialization(reader);
                this.Add(qr);
            }


            if (CalledFromParent == false)
                reader.Close();
        }


        #endregion

        /// <summary>
        /// Each record's XML string is pasted unescaped under a QuoteRelationShipList root; an
        /// empty list gives only the root element.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder objXMLBuilder = new StringBuilder();
            XmlWriter objXMLWriter = XmlWriter.Create(objXMLBuilder, XmlSettingHelper.GetSettings());
            objXMLWriter.WriteStartElement("QuoteRelationShipList");

            foreach (QuoteRelationShip item in this)
            {
                objXMLWriter.WriteRaw(item.GetSerialization());
            }

            objXMLWriter.WriteEndElement();

            objXMLWriter.Flush();
            objXMLWriter.Close();

            string ret = objXMLBuilder.ToString();
            return ret;
        }        
    }

    /// <summary>
    /// One link from a parent quote to a child quote. It holds both quote ids and numbers, a
    /// comment, the child's name, type and status, its discounts and its price totals, and
    /// serializes to binary and to a quote XML element.
    /// </summary>
    public class QuoteRelationShip :
        MarshalByRefObject,
        IWTSBinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        private Guid gParentID;
        private Guid gChildID;
        private string sParentQuoteNumber;
        private string sChildQuoteNumber;
        private string sComment;

        public Guid ParentID
        {
            get
            {
                return gParentID;
            }
            set
            {
                gParentID = value;
            }
        }

        public Guid ChildID
        {
            get
            {
                return gChildID;
            }
            set
            {
                gChildID = value;
            }
        }

        public string ParentQuoteNumber
        {
            get
            {
                return sParentQuoteNumber;
            }
            set
            {
                sParentQuoteNumber = value;
            }
        }

        public string ChildQuoteNumber
        {
            get
            {
                return sChildQuoteNumber;
            }
            set
            {
                sChildQuoteNumber = value;
            }
        }

        public string ChildQuoteName { get; set; }

        public string Comment
        {
            get
            {
                return sComment;
            }
            set
            {
                sComment = value;
            }
        }

        public ChildQuoteTypes ChildType { get; set; }

        /// <summary>
        /// Contains the Discount and Margin Info created/passed in screens.
        /// </summary>
        public QuoteDiscountList Discounts { get; set; }

        /// <summary>
        /// In case of packages/bundle used in calculating the extended price with respect to quantity.
        /// </summary>
        public Int32 NumberOfPackages { get; set; }

        /// <summary>
        /// Total Calculated Extended Cost from Internal Type Quotes considering all Discounts
        /// </summary>
        public Decimal TotalCustomerPrice { get; set; }

        /// <summary>
        /// Current Child Quote Status 
        /// </summary>
        public QuoteStatus Status { get; set; }

        /// <summary>
        /// Total Sum of all the Discounts Added.
        /// </summary>
        public Decimal TotalCustomerDiscountAmount { get; set; }

        /// <summary>
        /// Gets the Sort Order Position of Child Quote.
        /// </summary>
        public Int32 SortOrderPosition { get; set; }

        /// <summary>
        /// Status to flag Integration issues i.e Missing customer price list group mapping, etc.
        /// </summary>
        public String IntegrationStatus { get; set; }

        /// <summary>
        /// Total List Price.
        /// </summary>
        public Decimal TotalCustomerListPrice { get; set; }

        /// <summary>
        /// Total SubTotal Price.
        /// </summary>
        public Decimal TotalCustomerSubTotal { get; set; }

        /// <summary>
        /// Starts with ChildType None and an empty discount list, so both serializers can use
        /// Discounts straight after construction.
        /// </summary>
        public QuoteRelationShip()
            : base()
        {
            ChildType = ChildQuoteTypes.None;
            this.Discounts = new QuoteDiscountList();
        }

        /// <summary>
        /// Copies every property into a new instance. Discounts is assigned by reference, so the
        /// copy and the source share one discount list, and a change through either shows in both;
        /// the remaining members are values or strings.
        /// </summary>
        public QuoteRelationShip CloneMe()
        {
            QuoteRelationShip qrs = new QuoteRelationShip();
            qrs.ChildID = this.ChildID;
            qrs.ChildQuoteNumber = this.ChildQuoteNumber;
            qrs.Comment = this.Comment;
            qrs.ParentID = this.ParentID;
            qrs.ParentQuoteNumber = this.ParentQuoteNumber;
            qrs.ChildQuoteName = this.ChildQuoteName;
            qrs.ChildType = this.ChildType;
            qrs.Discounts = this.Discounts;
            qrs.NumberOfPackages = this.NumberOfPackages;
            qrs.TotalCustomerPrice = this.TotalCustomerPrice;
            qrs.Status = this.Status;
            qrs.TotalCustomerDiscountAmount = this.TotalCustomerDiscountAmount;
            qrs.SortOrderPosition = this.SortOrderPosition;
            qrs.IntegrationStatus = this.IntegrationStatus;
            qrs.TotalCustomerListPrice = this.TotalCustomerListPrice;
            qrs.TotalCustomerSubTotal = this.TotalCustomerSubTotal;
            return qrs;
        }

        #region Implementation of IWTSBinarySerialization

        public byte[] GetBinarySerialization()
        {
            SerializationWriter writer = new SerializationWriter();
            return GetBinarySerialization(writer, false);
        }

        public byte[] GetBinarySerialization(SerializationWriter writer)
        {
            return GetBinarySerialization(writer, true);
        }

        public void LoadBinarySerialization(byte[] data)
        {
            LoadBinarySerialization(new SerializationReader(data), false);
        }

        public void LoadBinarySerialization(SerializationReader reader)
        {
            LoadBinarySerialization(reader, true);
        }

        /// <summary>
        /// Fixed binary order: version, ChildID, ChildQuoteNumber, Comment, ParentID,
        /// ParentQuoteNumber, ChildType, ChildQuoteName, the discount list, NumberOfPackages,
        /// TotalCustomerPrice, Status, then the remaining totals. LoadBinarySerialization reads
        /// them back in the same order with matching types, so any change must be made on both
        /// sides.
        /// </summary>
        public byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.ChildID);
            writer.Write(this.ChildQuoteNumber);
            writer.Write(this.Comment);
            writer.Write(this.ParentID);
            writer.Write(this.ParentQuoteNumber);
            // Enums are stored here by member name, not by number. Renaming a ChildQuoteTypes
            // member makes older streams fail in Enum.Parse, while renumbering does not.
            writer.WriteOptimized(this.ChildType.ToString());
            writer.Write(this.ChildQuoteName);
            // Called without a null check, so Discounts must be set. The constructor sets it, but
            // a later assignment of null would make this call throw.
            this.Discounts.GetBinarySerialization(writer);
            writer.Write(this.NumberOfPackages);
            writer.Write(this.TotalCustomerPrice);
            // Written with WriteOptimized because it is read back with ReadOptimizedString; both
            // sides must stay compatible for the stream to stay aligned.
            writer.WriteOptimized(this.Status.ToString());
            writer.Write(this.TotalCustomerDiscountAmount);
            writer.Write(this.SortOrderPosition);
            writer.Write(this.IntegrationStatus);
            writer.Write(this.TotalCustomerListPrice);
            writer.Write(this.TotalCustomerSubTotal);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads the fields in write order. The discount list is loaded into the instance already
        /// held in Discounts, which the constructor creates empty.
        /// </summary>
        public void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            this.ChildID = reader.ReadGuid();
            this.ChildQuoteNumber = reader.ReadString();
            this.Comment = reader.ReadString();
            this.ParentID = reader.ReadGuid();
            this.ParentQuoteNumber = reader.ReadString();
            // Enum.Parse throws ArgumentException when the stored name is not a member of
            // ChildQuoteTypes.
            this.ChildType = (ChildQuoteTypes)Enum.Parse(typeof(ChildQuoteTypes), reader.ReadOptimizedString());
            this.ChildQuoteName = reader.ReadString();
            this.Discounts.LoadBinarySerialization(reader);
            this.NumberOfPackages = reader.ReadInt32();
            this.TotalCustomerPrice = reader.ReadDecimal();
            this.Status = (QuoteStatus)Enum.Parse(typeof(QuoteStatus), reader.ReadOptimizedString());
            this.TotalCustomerDiscountAmount = reader.ReadDecimal();
            this.SortOrderPosition = reader.ReadInt32();
            this.IntegrationStatus = reader.ReadString();
            this.TotalCustomerListPrice = reader.ReadDecimal();
            this.TotalCustomerSubTotal = reader.ReadDecimal();

            if (CalledFromParent == false)
                reader.Close();
        }

        #endregion

        #region    Serialization Methods

        /// <summary>
        /// Writes one quote element with a child element per field. When set, the discount list
        /// writes into the same writer, so its elements are nested inside quote between
        /// ChildQuoteName and NumberOfPackages.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder objXMLBuilder = new StringBuilder();
            XmlWriter objXMLWriter = XmlWriter.Create(objXMLBuilder, XmlSettingHelper.GetSettings());

            // Decimals are written with the invariant culture, so the text uses a dot separator on
            // every machine, and LoadSerialization parses them back with the same culture.
            // Example: a TotalCustomerPrice of 1234.5 is written as 1234.5 even where the local
            // culture uses a comma.
            System.IFormatProvider m_xCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            objXMLWriter.WriteStartElement("quote");
            objXMLWriter.WriteStartElement("parentid");
            objXMLWriter.WriteString(this.gParentID.ToString());
            objXMLWriter.WriteEndElement();
            objXMLWriter.WriteStartElement("childid");
            objXMLWriter.WriteString(this.gChildID.ToString());
            objXMLWriter.WriteEndElement();
            objXMLWriter.WriteStartElement("comment");
            objXMLWriter.WriteString(this.sComment);
            objXMLWriter.WriteEndElement();
            objXMLWriter.WriteStartElement("parentquotenumber");
            objXMLWriter.WriteString(this.sParentQuoteNumber);
            objXMLWriter.WriteEndElement();
            objXMLWriter.WriteStartElement("childquotenumber");
            objXMLWriter.WriteString(this.sChildQuoteNumber);
            objXMLWriter.WriteEndElement();
            objXMLWriter.WriteStartElement("childtype");
            objXMLWriter.WriteString(this.ChildType.ToString());
            objXMLWriter.WriteEndElement();
            objXMLWriter.WriteStartElement("ChildQuoteName");
            objXMLWriter.WriteString(this.ChildQuoteName);
            objXMLWriter.WriteEndElement();
            if (this.Discounts != null)
            {
                this.Discounts.GetSerialization(objXMLWriter);
            }

            objXMLWriter.WriteStartElement("NumberOfPackages");
            objXMLWriter.WriteString(NumberOfPackages.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("TotalCustomerPrice");
            objXMLWriter.WriteString(TotalCustomerPrice.ToString(m_xCultureInfo));
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("Status");
            objXMLWriter.WriteString(Status.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("TotalCustomerDiscountAmount");
            objXMLWriter.WriteString(TotalCustomerDiscountAmount.ToString(m_xCultureInfo));
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("SortOrderPosition");
            objXMLWriter.WriteString(SortOrderPosition.ToString());
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("IntegrationStatus");
            objXMLWriter.WriteString(IntegrationStatus);
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("TotalCustomerListPrice");
            objXMLWriter.WriteString(TotalCustomerListPrice.ToString(m_xCultureInfo));
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteStartElement("TotalCustomerSubTotal");
            objXMLWriter.WriteString(TotalCustomerSubTotal.ToString(m_xCultureInfo));
            objXMLWriter.WriteEndElement();

            objXMLWriter.WriteEndElement();

            objXMLWriter.Flush();
            objXMLWriter.Close();

            return objXMLBuilder.ToString();
        }

        /// <summary>
        /// Parses the quote element. parentid, childid, comment, parentquotenumber and
        /// childquotenumber must exist. The remaining elements are optional, and a missing one
        /// leaves its property as it was.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument objXMLDOC = new XmlDocument();
            objXMLDOC.LoadXml(sXML);
            XmlElement root = objXMLDOC.DocumentElement;

            XmlNode objXMLNode;

            System.IFormatProvider m_xCultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            objXMLNode = root.SelectSingleNode("parentid");

            this.ParentID = new Guid(objXMLNode.InnerText);

            objXMLNode = root.SelectSingleNode("childid");

            this.ChildID = new Guid(objXMLNode.InnerText);

            objXMLNode = root.SelectSingleNode("comment");

            this.Comment = objXMLNode.InnerText;

            objXMLNode = root.SelectSingleNode("parentquotenumber");

            this.ParentQuoteNumber = objXMLNode.InnerText;

            objXMLNode = root.SelectSingleNode("childquotenumber");

            this.ChildQuoteNumber = objXMLNode.InnerText;

            objXMLNode = root.SelectSingleNode("childtype");
            if (objXMLNode != null)
                this.ChildType = (ChildQuoteTypes)Enum.Parse(typeof(ChildQuoteTypes), objXMLNode.InnerText);

            objXMLNode = root.SelectSingleNode("ChildQuoteName");
            if (objXMLNode != null)
                this.ChildQuoteName = objXMLNode.InnerText;


            // Discounts is replaced by a new list that reads from the whole quote document passed
            // in, not from a sub-element, so the discount list's own loader must find its elements
            // within that document.
            this.Discounts = new QuoteDiscountList();
            this.Discounts.LoadSerialization(sXML);

            objXMLNode = root.SelectSingleNode("NumberOfPackages");
            // Integers are converted with Convert.ToInt32 under the current culture, unlike the
            // decimals, which use the invariant culture.
            if (objXMLNode != null)
                NumberOfPackages = Convert.ToInt32(objXMLNode.InnerText);

            objXMLNode = root.SelectSingleNode("TotalCustomerPrice");
            if (objXMLNode != null)
                TotalCustomerPrice = Convert.ToDecimal(objXMLNode.InnerText, m_xCultureInfo);

            objXMLNode = root.SelectSingleNode("Status");
            if (objXMLNode != null)
                Status = (QuoteStatus)Enum.Parse(typeof(QuoteStatus), objXMLNode.InnerText);

            objXMLNode = root.SelectSingleNode("TotalCustomerDiscountAmount");
            if (objXMLNode != null)
                TotalCustomerDiscountAmount = Convert.ToDecimal(objXMLNode.InnerText, m_xCultureInfo);

            objXMLNode = root.SelectSingleNode("SortOrderPosition");
            if (objXMLNode != null)
                SortOrderPosition = Convert.ToInt32(objXMLNode.InnerText);

            objXMLNode = root.SelectSingleNode("IntegrationStatus");
            if (objXMLNode != null)
                IntegrationStatus = objXMLNode.InnerText.ToString();

            objXMLNode = root.SelectSingleNode("TotalCustomerListPrice");
            if (objXMLNode != null)
                TotalCustomerListPrice = Convert.ToDecimal(objXMLNode.InnerText, m_xCultureInfo);


            objXMLNode = root.SelectSingleNode("TotalCustomerSubTotal");
            if (objXMLNode != null)
                TotalCustomerSubTotal = Convert.ToDecimal(objXMLNode.InnerText, m_xCultureInfo);
        }

        /// <summary>
        /// Returns the value of the attribute at zero-based position Count on node.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }
        #endregion Serialization Methods
    }

    /// <summary>
    /// Orders clsLineItem objects ascending by Number for non-generic sorting. If either argument
    /// is not a clsLineItem, including null, the pair counts as equal.
    /// </summary>
    public class LineItemComparer : System.Collections.IComparer
    {
        #region IComparer Members

        public int Compare(object obj1, object obj2)
        {
            if (!(obj1 is clsLineItem) || !(obj2 is clsLineItem))
                return 0;

            clsLineItem item1 = (clsLineItem)obj1;
            clsLineItem item2 = (clsLineItem)obj2;

            // Example: Numbers 3 and 5 give -1, 5 and 5 give 0, and 5 and 3 give 1.
            if (item1.Number < item2.Number)
                return -1;

            if (item1.Number == item2.Number)
                return 0;

            return (1);
        }

        #endregion
    }

    /// <summary>
    /// Orders clsLineItemMaster objects ascending by Number in the same way; an argument of any
    /// other type, or null, makes the pair compare equal.
    /// </summary>
    public class LineItemMasterComparer : System.Collections.IComparer
    {
        #region IComparer Members

        public int Compare(object obj1, object obj2)
        {
            if (!(obj1 is clsLineItemMaster) || !(obj2 is clsLineItemMaster))
                return 0;

            clsLineItemMaster item1 = (clsLineItemMaster)obj1;
            clsLineItemMaster item2 = (clsLineItemMaster)obj2;

            if (item1.Number < item2.Number)
                return -1;

            if (item1.Number == item2.Number)
                return 0;

            return (1);
        }

        #endregion
    }
}
