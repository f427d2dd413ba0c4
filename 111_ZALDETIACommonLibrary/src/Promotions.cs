/*
 * Defines promotion records, the links between promotions, clients and discounts, and a record of
 * promotions applied to a quote. Each has a matching list type and can be converted to and from
 * XML text and a versioned binary form. In XML, every field becomes a named child element and is
 * read back by name, so element order does not matter. The binary form is strictly positional:
 * each GetBinarySerialization writes a version number and then its fields in the order that the
 * matching LoadBinarySerialization reads them. Each list with an XML loader builds one new item
 * per child node of the root and appends it. Promotion also answers date questions by comparing
 * its start and stop dates with today's date or with a given instant.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Holds one promotion's ID, its date window, its text fields and three flags. Adding a field
    /// means changing four places together: the XML writer and reader, which match by element name,
    /// and the binary writer and reader, which share a field order and a version check.
    /// </summary>
    public class Promotion : WELLERIABinarySerialization
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Backing fields start at their type defaults, so a new Promotion has ID 0, a null Name
        /// and Description, and DateTime.MinValue dates. With both dates at MinValue, IsActive() is
        /// false because today is never on or before the stop date.
        /// </summary>
        private Int32 m_iPromotionID = default(Int32);
        private string m_sName = default(string);
        private DateTime m_dtStartDate = default(DateTime);
        private DateTime m_dtStopDate = default(DateTime);
        private string m_sDescription = default(string);
        private DateTime m_dtLastUpdated = default(DateTime);

        public Int32 ID
        {
            get { return m_iPromotionID; }
            set { m_iPromotionID = value; }
        }
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }
        public DateTime StartDate
        {
            get { return m_dtStartDate; }
            set { m_dtStartDate = value; }
        }
        public DateTime StopDate
        {
            get { return m_dtStopDate; }
            set { m_dtStopDate = value; }
        }
        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }
        /// <summary>
        /// On XML load this property is assigned only when its element is present, so XML without a
        /// BackendName element leaves the current value in place.
        /// </summary>
        public String BackendName { get; set; }
        /// <summary>
        /// Written to XML as 0 or 1 rather than true or false, and read back through Int32.Parse,
        /// so any non-zero number loads as true.
        /// </summary>
        public Boolean SelectedOnQuoteHeader { get; set; }
        public DateTime LastUpdated
        {
            get { return m_dtLastUpdated; }
            set { m_dtLastUpdated = value; }
        }


        /// <summary>
        /// Compares against today's date at midnight, and both ends are inclusive. A promotion
        /// whose StartDate and StopDate are both midnight of the current day is therefore active
        /// for the whole day.
        /// </summary>
        public Boolean IsActive()
        {
            DateTime tmpToday = DateTime.Now.Date;

            return (m_dtStartDate <= tmpToday && m_dtStopDate >= tmpToday);
        }

        /// <summary>
        /// Unlike the parameterless overload, this one uses the given value with its time of day.
        /// With StopDate at midnight of day D, a check at 15:00 on D returns false, while
        /// IsActive() run during D returns true. Pass dateToCheck.Date to get the day-based answer.
        /// </summary>
        public Boolean IsActive(DateTime dateToCheck)
        {
            DateTime tmpToCheck = dateToCheck;

            return (m_dtStartDate <= tmpToCheck && m_dtStopDate >= tmpToCheck);
        }

        /// <summary>
        /// Carried through XML as 0 or 1 and through binary as a boolean. IsActive and
        /// StartsInFuture do not look at it, so a deleted promotion can still report itself active.
        /// </summary>
        public Boolean Deleted { get; set; }
        /// <summary>
        /// True only when the start is strictly after today's midnight. A promotion starting today
        /// returns false and one starting tomorrow returns true. A promotion past its stop date is
        /// neither active nor in the future.
        /// </summary>
        public Boolean StartsInFuture()
        {
            DateTime tmpToday = DateTime.Now.Date;

            return (m_dtStartDate > tmpToday);
        }

        /// <summary>
        /// Same test against the exact instant passed in. With a date-only StartDate of day D, a
        /// check at 08:00 on the day before D returns true, and a check at midnight of D returns
        /// false.
        /// </summary>
        public Boolean StartsInFuture(DateTime dateToCheck)
        {
            DateTime tmpToCheck = dateToCheck;

            return (m_dtStartDate > tmpToCheck);
        }

        /// <summary>
        /// Returns Name unchanged, which is null until a name is assigned or loaded.
        /// </summary>
        public override string ToString()
        {
            return this.Name;
        }

        #region XML Stuff

        /// <summary>
        /// Writes one Promotion element into a writer the caller owns and neither flushes nor
        /// closes it, so PromotionList can stream many promotions into one document. Reordering
        /// elements here is harmless because LoadSerialization looks each one up by name.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // InvariantCulture keeps the date text independent of the machine's regional settings,
            // so the ParseExact calls in LoadSerialization accept what is written here on any
            // machine.
            IFormatProvider SFormatString = System.Globalization.CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("Promotion");
            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteString(m_iPromotionID.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(m_sName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("StartDate");
            // Only the date part is written, so any time of day in StartDate or StopDate is lost
            // on an XML round trip. The binary form writes the full DateTime.
            myXmlTextWriter.WriteString(m_dtStartDate.ToString("yyyy-MM-dd", SFormatString));
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("StopDate");
            myXmlTextWriter.WriteString(m_dtStopDate.ToString("yyyy-MM-dd", SFormatString));
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Description");
            myXmlTextWriter.WriteString(m_sDescription);
            myXmlTextWriter.WriteEndElement();
            // nameof(BackendName) yields the literal text BackendName, the same name the reader
            // looks up.
            myXmlTextWriter.WriteStartElement(nameof(BackendName));
            myXmlTextWriter.WriteString(this.BackendName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SelectedOnQuoteHeader");
            // Convert.ToInt32 maps false to 0 and true to 1.
            myXmlTextWriter.WriteString(Convert.ToInt32(this.SelectedOnQuoteHeader).ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement(nameof(Deleted));
            myXmlTextWriter.WriteString(Convert.ToInt32(this.Deleted).ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("LastUpdated");
            // Seconds are kept but fractions of a second are dropped, so after an XML round trip
            // LastUpdated can differ from the original by less than one second.
            myXmlTextWriter.WriteString(m_dtLastUpdated.ToString("yyyy-MM-dd HH:mm:ss", SFormatString));
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Produces a standalone XML string from the writer-based overload, using
        /// XmlSettingHelper's settings: indented, with no XML declaration and an automatic
        /// conformance level.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb;
            XmlWriter xtw;


            sb = new StringBuilder();

            xtw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            GetSerialization(xtw);
            xtw.Flush();
            // The writer buffers its output, so it is flushed and closed before the StringBuilder
            // is read; reading earlier could return partial text.
            xtw.Close();

            return sb.ToString();
        }


        /// <summary>
        /// Parses the text into a new XmlDocument and loads from its root element. Malformed text
        /// makes LoadXml throw before any field of this object is touched.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument Doc = new XmlDocument();
            Doc.LoadXml(serialization);
            LoadSerialization(Doc.DocumentElement);
        }

        /// <summary>
        /// Expects Root to be a Promotion element with the values in its children. ID, Name,
        /// StartDate, StopDate, Description and LastUpdated are required: SelectSingleNode returns
        /// null for a missing one, and reading InnerText then throws, leaving the fields already
        /// read overwritten. The last three elements are checked for null and may be absent.
        /// </summary>
        public void LoadSerialization(XmlNode Root)
        {

            IFormatProvider SFormatString = System.Globalization.CultureInfo.InvariantCulture;
            XmlNode currentNode = Root.SelectSingleNode("ID");
            m_iPromotionID = Int32.Parse(currentNode.InnerText);
            currentNode = Root.SelectSingleNode("Name");
            m_sName = currentNode.InnerText;
            currentNode = Root.SelectSingleNode("StartDate");
            // ParseExact needs exactly the yyyy-MM-dd shape that GetSerialization writes: a
            // four-digit year and two-digit month and day joined by hyphens. Any other layout
            // throws a FormatException.
            m_dtStartDate = DateTime.ParseExact(currentNode.InnerText, "yyyy-MM-dd", SFormatString);
            currentNode = Root.SelectSingleNode("StopDate");
            m_dtStopDate = DateTime.ParseExact(currentNode.InnerText, "yyyy-MM-dd", SFormatString);
            currentNode = Root.SelectSingleNode("Description");
            m_sDescription = currentNode.InnerText;
            currentNode = Root.SelectSingleNode("LastUpdated");
            // The format must match the writer's yyyy-MM-dd HH:mm:ss exactly, including the
            // 24-hour clock and the absence of fractions.
            m_dtLastUpdated = DateTime.ParseExact(currentNode.InnerText, "yyyy-MM-dd HH:mm:ss", SFormatString);

            currentNode = Root.SelectSingleNode(nameof(BackendName));
            if (currentNode != null)
            {
                this.BackendName = currentNode.InnerText;
            }

            currentNode = Root.SelectSingleNode("SelectedOnQuoteHeader");
            if (currentNode != null)
            {
                // Parsed as an integer first, so "1" becomes true and "0" becomes false. Text such
                // as "true" makes Int32.Parse throw a FormatException.
                this.SelectedOnQuoteHeader = Convert.ToBoolean(Int32.Parse(currentNode.InnerText));
            }

            currentNode = Root.SelectSingleNode(nameof(Deleted));
            if (currentNode != null)
            {
                this.Deleted = Convert.ToBoolean(Int32.Parse(currentNode.InnerText));
            }

        }

        #endregion

        #region BinarySerialization Version
        /// <summary>
        /// Writes the version first, then each field in a fixed order that LoadBinarySerialization
        /// reads back by position. If a field is added, removed or moved here without the same
        /// change there, every field after it is misread.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent = false)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_iPromotionID);
            writer.Write(m_sName);
            writer.Write(m_dtStartDate);
            writer.Write(m_dtStopDate);
            writer.Write(m_sDescription);
            writer.Write(m_dtLastUpdated);
            writer.Write(this.BackendName);
            writer.Write(this.SelectedOnQuoteHeader);
            writer.Write(this.Deleted);
            // The result comes from SerializationWriter.ReturnData, given the same writer and
            // CalledFromParent flag that this method received.
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads the version before any field and throws on a mismatch, so data written with a
        /// different layout is rejected before this object changes.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent = false)
        {
            Int16 Version = reader.ReadOptimizedInt16();

            if (Version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            // The reads mirror the writes one for one: an optimized Int32 for the ID, then the
            // strings and DateTimes in the same sequence, then the two flags.
            m_iPromotionID = reader.ReadOptimizedInt32();
            m_sName = reader.ReadString();
            m_dtStartDate = reader.ReadDateTime();
            m_dtStopDate = reader.ReadDateTime();
            m_sDescription = reader.ReadString();
            m_dtLastUpdated = reader.ReadDateTime();
            this.BackendName = reader.ReadString();
            this.SelectedOnQuoteHeader = reader.ReadBoolean();
            this.Deleted = reader.ReadBoolean();

            // Only a top-level load closes the reader. When CalledFromParent is true the reader
            // stays open so the caller can keep reading from it.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

    }
    /// <summary>
    /// List of promotions. Its binary handling is configured through BinarySerializeVersion and
    /// ChildObjectType for the base list, and the XML members here write and read a PromotionList
    /// element.
    /// </summary>
    public class PromotionList : WELLERIABinarySerializationList<Promotion>
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;


        #region XML Stuff

        /// <summary>
        /// Writes the PromotionList wrapper and nests each promotion's element through the same
        /// writer, in list order. An empty list yields an empty PromotionList element.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("PromotionList");

            foreach (Promotion objTemp in this)
                objTemp.GetSerialization(myXmlTextWriter);

            myXmlTextWriter.WriteEndElement();
        }

        public string GetSerialization()
        {
            StringBuilder sb;
            XmlWriter xtw;


            sb = new StringBuilder();

            // Uses the same shared settings as Promotion, so nested and standalone output are
            // formatted alike.
            xtw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            GetSerialization(xtw);
            xtw.Flush();
            xtw.Close();

            return sb.ToString();
        }


        /// <summary>
        /// Parses the text and delegates to the node overload with the document's root element.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            LoadSerialization(xDoc.DocumentElement);
        }

        /// <summary>
        /// Turns every child node of RootNode into a new Promotion and appends it. Items already in
        /// the list are kept, so loading into a non-empty list adds to it. Child element names are
        /// not checked, and a bad child throws after the earlier children have been added.
        /// </summary>
        public void LoadSerialization(XmlNode RootNode)
        {
            Promotion tmpPromotion;

            foreach (XmlNode myNode in RootNode.ChildNodes)
            {
                tmpPromotion = new Promotion();
                tmpPromotion.LoadSerialization(myNode);
                Add(tmpPromotion);
            }
        }

        #endregion

        #region BinarySerialization Version

        /// <summary>
        /// Reported to the base list as the list's binary version. It is separate from the per-item
        /// version that each Promotion writes.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        /// <summary>
        /// Reports Promotion as the item type to the base list.
        /// </summary>
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(Promotion);
            }
        }
        #endregion

    }
    /// <summary>
    /// Pairs a client Guid with a promotion ID. Neither value is checked here.
    /// </summary>
    public class PromotionClient : WELLERIABinarySerialization
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;
        private Int32 m_iPromotionID = default(Int32);
        private Guid m_gClientID = default(Guid);

        public Int32 PromotionID
        {
            get { return m_iPromotionID; }
            set { m_iPromotionID = value; }
        }
        public Guid ClientID
        {
            get { return m_gClientID; }
            set { m_gClientID = value; }
        }

        #region XML Stuff

        /// <summary>
        /// Builds its own writer settings, indented with no declaration, and writes the whole
        /// PromotionClient element in one pass. There is no overload that takes a caller's writer,
        /// so PromotionClientList splices this string in with WriteRaw.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb;
            XmlWriter xtw;
            XmlWriterSettings myXmlWriterSettings;


            sb = new StringBuilder();

            myXmlWriterSettings = new XmlWriterSettings();
            myXmlWriterSettings.Indent = true;
            myXmlWriterSettings.OmitXmlDeclaration = true;

            xtw = XmlWriter.Create(sb, myXmlWriterSettings);
            xtw.WriteStartElement("PromotionClient");
            xtw.WriteStartElement("ClientID");
            // Guid.ToString() gives the hyphenated 36-character form, which new Guid(string) in
            // LoadSerialization accepts.
            xtw.WriteString(m_gClientID.ToString());
            xtw.WriteEndElement();
            xtw.WriteStartElement("PromotionID");
            xtw.WriteString(m_iPromotionID.ToString());
            xtw.WriteEndElement();
            xtw.WriteEndElement();
            xtw.Flush();
            xtw.Close();


            return sb.ToString();
        }



        /// <summary>
        /// Loads from the parsed document's root element, which must be a PromotionClient element
        /// for the lookups to find their children.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument Doc = new XmlDocument();
            Doc.LoadXml(serialization);
            LoadSerialization(Doc.DocumentElement);
        }

        /// <summary>
        /// Reads ClientID and PromotionID by element name. A missing element throws when InnerText
        /// is read, and malformed Guid or number text throws a FormatException.
        /// </summary>
        public void LoadSerialization(XmlNode Root)
        {
            IFormatProvider SFormatString = System.Globalization.CultureInfo.InvariantCulture;

            XmlNode currentNode = Root.SelectSingleNode("ClientID");
            m_gClientID = new Guid(currentNode.InnerText);
            currentNode = Root.SelectSingleNode("PromotionID");
            m_iPromotionID = Int32.Parse(currentNode.InnerText);
        }

        #endregion

        #region BinarySerialization Version
        /// <summary>
        /// Binary order is PromotionID then ClientID, the reverse of the XML element order. Only
        /// this order has to match LoadBinarySerialization.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent = false)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_iPromotionID);
            writer.Write(m_gClientID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Rejects a differing version before reading any field, then reads the ID and the Guid in
        /// write order.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent = false)
        {
            Int16 Version = reader.ReadOptimizedInt16();

            if (Version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            m_iPromotionID = reader.ReadOptimizedInt32();
            m_gClientID = reader.ReadGuid();

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

    }
    /// <summary>
    /// List of client links. Unlike PromotionList, its XML writer splices each item's finished
    /// string into the output with WriteRaw.
    /// </summary>
    public class PromotionClientList : WELLERIABinarySerializationList<PromotionClient>
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;


        #region XML Stuff

        public string GetSerialization()
        {
            StringBuilder sb;
            XmlWriter xtw;
            XmlWriterSettings myXmlWriterSettings;


            sb = new StringBuilder();

            myXmlWriterSettings = new XmlWriterSettings();
            myXmlWriterSettings.Indent = true;
            myXmlWriterSettings.OmitXmlDeclaration = true;

            xtw = XmlWriter.Create(sb, myXmlWriterSettings);
            xtw.WriteStartElement("PromotionClientList");
            // WriteRaw inserts each child's text as it is, without escaping or checking. The outer
            // writer's indentation does not reformat it. Each child string lacks a declaration
            // because its own settings omit one.
            foreach (PromotionClient objTemp in this)
                xtw.WriteRaw(objTemp.GetSerialization());

            xtw.WriteEndElement();
            xtw.Flush();
            xtw.Close();

            return sb.ToString();
        }


        /// <summary>
        /// Loads only from the parsed document's root. There is no XmlNode overload, so unlike
        /// PromotionList this list cannot be read from inside a larger document.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            XmlNode RootNode = xDoc.DocumentElement;
            PromotionClient objTemp;

            // Each child node becomes a new PromotionClient appended after any existing items. A
            // failing child throws and leaves the earlier children in the list.
            foreach (XmlNode myNode in RootNode.ChildNodes)
            {
                objTemp = new PromotionClient();
                objTemp.LoadSerialization(myNode);
                Add(objTemp);
            }
        }

        #endregion

        #region BinarySerialization Version

        /// <summary>
        /// Reported to the base list as the list-level binary version.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(PromotionClient);
            }
        }
        #endregion

    }
    /// <summary>
    /// Ties a discount Guid to a promotion ID with a percentage.
    /// </summary>
    public class PromotionDiscount : WELLERIABinarySerialization
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;
        private Int32 m_iPromotionID = default(Int32);
        private Guid m_gDiscountID = default(Guid);
        /// <summary>
        /// Stored as a single-precision float. XML writes and reads it with InvariantCulture, so
        /// 12.5 is always written as "12.5" and never with a comma.
        /// </summary>
        private float m_fDiscountPercentage = default(float);

        public Int32 PromotionID
        {
            get { return m_iPromotionID; }
            set { m_iPromotionID = value; }
        }
        public Guid DiscountID
        {
            get { return m_gDiscountID; }
            set { m_gDiscountID = value; }
        }
        public float DiscountPercentage
        {
            get { return m_fDiscountPercentage; }
            set { m_fDiscountPercentage = value; }
        }

        #region XML Stuff

        /// <summary>
        /// Writes a standalone PromotionDiscount element with DiscountID, PromotionID and
        /// DiscountPercentage, in that order.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb;
            XmlWriter xtw;
            XmlWriterSettings myXmlWriterSettings;
            IFormatProvider SFormatString = System.Globalization.CultureInfo.InvariantCulture;


            sb = new StringBuilder();

            myXmlWriterSettings = new XmlWriterSettings();
            myXmlWriterSettings.Indent = true;
            myXmlWriterSettings.OmitXmlDeclaration = true;

            xtw = XmlWriter.Create(sb, myXmlWriterSettings);
            xtw.WriteStartElement("PromotionDiscount");
            xtw.WriteStartElement("DiscountID");
            xtw.WriteString(m_gDiscountID.ToString());
            xtw.WriteEndElement();
            xtw.WriteStartElement("PromotionID");
            xtw.WriteString(m_iPromotionID.ToString());
            xtw.WriteEndElement();
            xtw.WriteStartElement("DiscountPercentage");
            xtw.WriteString(m_fDiscountPercentage.ToString(SFormatString));
            xtw.WriteEndElement();
            xtw.WriteEndElement();
            xtw.Flush();
            xtw.Close();


            return sb.ToString();
        }



        /// <summary>
        /// Loads from the parsed document's root element through the node overload.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument Doc = new XmlDocument();
            Doc.LoadXml(serialization);
            LoadSerialization(Doc.DocumentElement);
        }

        /// <summary>
        /// All three elements are required. A missing one throws when its InnerText is read, and
        /// the fields read before it stay overwritten.
        /// </summary>
        public void LoadSerialization(XmlNode Root)
        {

            IFormatProvider SFormatString = System.Globalization.CultureInfo.InvariantCulture;
            XmlNode currentNode = Root.SelectSingleNode("DiscountID");
            m_gDiscountID = new Guid(currentNode.InnerText);
            currentNode = Root.SelectSingleNode("PromotionID");
            m_iPromotionID = Int32.Parse(currentNode.InnerText);
            currentNode = Root.SelectSingleNode("DiscountPercentage");
            // float.Parse with InvariantCulture expects a dot as the decimal separator, so text
            // like "12,5" does not come back as 12.5.
            m_fDiscountPercentage = float.Parse(currentNode.InnerText, SFormatString);
        }

        #endregion

        #region BinarySerialization Version
        /// <summary>
        /// Order is version, PromotionID, DiscountID, DiscountPercentage. XML puts DiscountID
        /// first, but only this binary order has to match the reader.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent = false)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_iPromotionID);
            writer.Write(m_gDiscountID);
            writer.Write(m_fDiscountPercentage);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Version check first, then ID, Guid and float read in the order they were written.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent = false)
        {
            Int16 Version = reader.ReadOptimizedInt16();

            if (Version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            m_iPromotionID = reader.ReadOptimizedInt32();
            m_gDiscountID = reader.ReadGuid();
            m_fDiscountPercentage = reader.ReadSingle();
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

    }
    /// <summary>
    /// List of discount links. Like PromotionClientList, it serializes items as strings and splices
    /// them in with WriteRaw.
    /// </summary>
    public class PromotionDiscountList : WELLERIABinarySerializationList<PromotionDiscount>
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;


        #region XML Stuff

        public string GetSerialization()
        {
            StringBuilder sb;
            XmlWriter xtw;
            XmlWriterSettings myXmlWriterSettings;


            sb = new StringBuilder();

            myXmlWriterSettings = new XmlWriterSettings();
            myXmlWriterSettings.Indent = true;
            myXmlWriterSettings.OmitXmlDeclaration = true;

            xtw = XmlWriter.Create(sb, myXmlWriterSettings);
            // The wrapper element is PromotionDiscountList; the loader does not check this name.
            xtw.WriteStartElement("PromotionDiscountList");
            foreach (PromotionDiscount objTemp in this)
                xtw.WriteRaw(objTemp.GetSerialization());

            xtw.WriteEndElement();
            xtw.Flush();
            xtw.Close();

            return sb.ToString();
        }


        /// <summary>
        /// Reads only from a whole document. Each child of the root becomes an appended
        /// PromotionDiscount, and existing items are kept.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            XmlNode RootNode = xDoc.DocumentElement;
            PromotionDiscount objTemp;

            foreach (XmlNode myNode in RootNode.ChildNodes)
            {
                objTemp = new PromotionDiscount();
                objTemp.LoadSerialization(myNode);
                Add(objTemp);
            }
        }

        #endregion

        #region BinarySerialization Version

        /// <summary>
        /// Reported to the base list as the list-level binary version.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(PromotionDiscount);
            }
        }
        #endregion

    }
    /// <summary>
    /// Per-client percentage for one discount within one promotion. It carries the same promotion,
    /// discount and percentage values as PromotionDiscount, plus a client Guid.
    /// </summary>
    public class PromotionClientDiscountOverride : WELLERIABinarySerialization
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;
        /// <summary>
        /// With all four fields at their defaults, a new object has ID 0, two empty Guids and a 0
        /// percentage.
        /// </summary>
        private Int32 m_iPromotionID = default(Int32);
        private Guid m_gClientID = default(Guid);
        private Guid m_gDiscountID = default(Guid);
        private float m_fDiscountPercentage = default(float);

        public Int32 PromotionID
        {
            get { return m_iPromotionID; }
            set { m_iPromotionID = value; }
        }
        public Guid ClientID
        {
            get { return m_gClientID; }
            set { m_gClientID = value; }
        }
        public Guid DiscountID
        {
            get { return m_gDiscountID; }
            set { m_gDiscountID = value; }
        }
        public float DiscountPercentage
        {
            get { return m_fDiscountPercentage; }
            set { m_fDiscountPercentage = value; }
        }

        #region XML Stuff

        public string GetSerialization()
        {
            StringBuilder sb;
            XmlWriter xtw;
            XmlWriterSettings myXmlWriterSettings;
            IFormatProvider SFormatString = System.Globalization.CultureInfo.InvariantCulture;


            sb = new StringBuilder();

            myXmlWriterSettings = new XmlWriterSettings();
            myXmlWriterSettings.Indent = true;
            myXmlWriterSettings.OmitXmlDeclaration = true;

            xtw = XmlWriter.Create(sb, myXmlWriterSettings);
            // XML element order is PromotionID, DiscountID, ClientID, DiscountPercentage; the
            // reader looks each one up by name.
            xtw.WriteStartElement("PromotionClientDiscountOverride");
            xtw.WriteStartElement("PromotionID");
            xtw.WriteString(m_iPromotionID.ToString());
            xtw.WriteEndElement();
            xtw.WriteStartElement("DiscountID");
            xtw.WriteString(m_gDiscountID.ToString());
            xtw.WriteEndElement();
            xtw.WriteStartElement("ClientID");
            xtw.WriteString(m_gClientID.ToString());
            xtw.WriteEndElement();
            xtw.WriteStartElement("DiscountPercentage");
            xtw.WriteString(m_fDiscountPercentage.ToString(SFormatString));
            xtw.WriteEndElement();
            xtw.WriteEndElement();
            xtw.Flush();
            xtw.Close();


            return sb.ToString();
        }



        public void LoadSerialization(string serialization)
        {
            XmlDocument Doc = new XmlDocument();
            Doc.LoadXml(serialization);
            LoadSerialization(Doc.DocumentElement);
        }

        /// <summary>
        /// All four elements are required, and the percentage is parsed with InvariantCulture to
        /// match the writer.
        /// </summary>
        public void LoadSerialization(XmlNode Root)
        {

            IFormatProvider SFormatString = System.Globalization.CultureInfo.InvariantCulture;
            XmlNode currentNode = Root.SelectSingleNode("PromotionID");
            m_iPromotionID = Int32.Parse(currentNode.InnerText);
            currentNode = Root.SelectSingleNode("DiscountID");
            m_gDiscountID = new Guid(currentNode.InnerText);
            currentNode = Root.SelectSingleNode("ClientID");
            m_gClientID = new Guid(currentNode.InnerText);
            currentNode = Root.SelectSingleNode("DiscountPercentage");
            m_fDiscountPercentage = float.Parse(currentNode.InnerText, SFormatString);
        }

        #endregion

        #region BinarySerialization Version
        /// <summary>
        /// Binary order differs from XML: ClientID comes before DiscountID here, and
        /// LoadBinarySerialization reads them in that order. If the two Guids were swapped on one
        /// side only, each would load into the other's field with no error, since both are Guids.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent = false)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_iPromotionID);
            writer.Write(m_gClientID);
            writer.Write(m_gDiscountID);
            writer.Write(m_fDiscountPercentage);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Mirrors the write order: ID, ClientID, DiscountID, then the float percentage.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent = false)
        {
            Int16 Version = reader.ReadOptimizedInt16();

            if (Version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            m_iPromotionID = reader.ReadOptimizedInt32();
            m_gClientID = reader.ReadGuid();
            m_gDiscountID = reader.ReadGuid();
            m_fDiscountPercentage = reader.ReadSingle();
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

    }
    /// <summary>
    /// List of override records, serialized to XML the same way as the other WriteRaw-based lists.
    /// </summary>
    public class PromotionClientDiscountOverrideList : WELLERIABinarySerializationList<PromotionClientDiscountOverride>
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;


        #region XML Stuff

        public string GetSerialization()
        {
            StringBuilder sb;
            XmlWriter xtw;
            XmlWriterSettings myXmlWriterSettings;


            sb = new StringBuilder();

            myXmlWriterSettings = new XmlWriterSettings();
            myXmlWriterSettings.Indent = true;
            myXmlWriterSettings.OmitXmlDeclaration = true;

            xtw = XmlWriter.Create(sb, myXmlWriterSettings);
            // The wrapper is named PromotionClientDiscountOverrideList; each child element comes
            // from its item's own GetSerialization.
            xtw.WriteStartElement("PromotionClientDiscountOverrideList");
            foreach (PromotionClientDiscountOverride objTemp in this)
                xtw.WriteRaw(objTemp.GetSerialization());

            xtw.WriteEndElement();
            xtw.Flush();
            xtw.Close();

            return sb.ToString();
        }


        /// <summary>
        /// Appends one PromotionClientDiscountOverride per child node of the document root and
        /// keeps the existing items.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            XmlNode RootNode = xDoc.DocumentElement;
            PromotionClientDiscountOverride objTemp;

            foreach (XmlNode myNode in RootNode.ChildNodes)
            {
                objTemp = new PromotionClientDiscountOverride();
                objTemp.LoadSerialization(myNode);
                Add(objTemp);
            }
        }

        #endregion

        #region BinarySerialization Version

        /// <summary>
        /// Reported to the base list as the list-level binary version.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(PromotionClientDiscountOverride);
            }
        }
        #endregion

    }

    //This class is used to keep track on the quotes of the Promotions that were applied in them.
    public class AppliedPromotion : WELLERIABinarySerialization
    {
        /// <summary>
        /// Checked by LoadBinarySerialization. Changing it makes data written with the old number
        /// fail to load.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Sets the three counts to 0 explicitly, the same value an Int32 property already has by
        /// default.
        /// </summary>
        public AppliedPromotion()
        {
            this.PromotionID = 0;
            this.QualifyingUnitCount = 0;
            this.AppliedUnitCount = 0;
        }

        public Int32 PromotionID { get; set; }

        /// <summary>
        /// QualifyingUnitCount and AppliedUnitCount are stored as given. Nothing here checks that
        /// either is non-negative or that one bounds the other.
        /// </summary>
        public Int32 QualifyingUnitCount { get; set; }
        public Int32 AppliedUnitCount { get; set; }



        #region XML Stuff

        /// <summary>
        /// Builds its settings inline rather than through XmlSettingHelper, so the conformance
        /// level stays at the default document level. That is enough because exactly one root
        /// element is written.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings myXmlWriterSettings = new XmlWriterSettings();

            myXmlWriterSettings.Indent = true;
            myXmlWriterSettings.OmitXmlDeclaration = true;

            XmlWriter xtw = XmlWriter.Create(sb, myXmlWriterSettings);
            GetSerialization(xtw);
            xtw.Flush();
            xtw.Close();


            return (sb.ToString());
        }

        /// <summary>
        /// Writes into the caller's writer without flushing or closing it, which lets
        /// AppliedPromotionList nest its items in one document.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("AppliedPromotion");
            myXmlTextWriter.WriteStartElement("PromotionID");
            myXmlTextWriter.WriteString(PromotionID.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QualifyingUnitCount");
            myXmlTextWriter.WriteString(QualifyingUnitCount.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("AppliedUnitCount");
            myXmlTextWriter.WriteString(AppliedUnitCount.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Parses the text and loads from its root element. Malformed XML throws before any
        /// property is changed.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument Doc = new XmlDocument();
            Doc.LoadXml(serialization);
            LoadSerialization(Doc.DocumentElement);
        }

        /// <summary>
        /// All three elements are required. A missing one throws when InnerText is read, and each
        /// must be plain integer text for Int32.Parse.
        /// </summary>
        public void LoadSerialization(XmlNode Root)
        {
            IFormatProvider SFormatString = System.Globalization.CultureInfo.InvariantCulture;

            XmlNode currentNode = Root.SelectSingleNode("PromotionID");
            PromotionID = Int32.Parse(currentNode.InnerText);

            currentNode = Root.SelectSingleNode("QualifyingUnitCount");
            QualifyingUnitCount = Int32.Parse(currentNode.InnerText);

            currentNode = Root.SelectSingleNode("AppliedUnitCount");
            AppliedUnitCount = Int32.Parse(currentNode.InnerText);
        }
        #endregion

        #region BinarySerialization Version
        /// <summary>
        /// All three counts use optimized Int32 writes, matching the ReadOptimizedInt32 calls in
        /// LoadBinarySerialization.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent = false)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.PromotionID);
            writer.WriteOptimized(this.QualifyingUnitCount);
            writer.WriteOptimized(this.AppliedUnitCount);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent = false)
        {
            Int16 Version = reader.ReadOptimizedInt16();

            if (Version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            // Read in the order written: PromotionID, QualifyingUnitCount, AppliedUnitCount.
            this.PromotionID = reader.ReadOptimizedInt32();
            this.QualifyingUnitCount = reader.ReadOptimizedInt32();
            this.AppliedUnitCount = reader.ReadOptimizedInt32();

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

        /// <summary>
        /// Copies the three integer properties into a new object, so changing the clone never
        /// affects the original.
        /// </summary>
        public AppliedPromotion Clone()
        {
            return new AppliedPromotion()
            {
                PromotionID = this.PromotionID,
                QualifyingUnitCount = this.QualifyingUnitCount,
                AppliedUnitCount = this.AppliedUnitCount
            };
        }

    }
    /// <summary>
    /// List of AppliedPromotion items. It has XML support through both a shared writer and a
    /// standalone string, plus a helper that extracts the promotion IDs.
    /// </summary>
    public class AppliedPromotionList : WELLERIABinarySerializationList<AppliedPromotion>
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;


        /// <summary>
        /// Gets a list of all the promotionIDs in the list
        /// </summary>
        /// <returns></returns>
        public List<Int32> GetPromotionIDs()
        {
            // IDs come out in list order with duplicates kept. An empty list gives an empty,
            // non-null result.
            List<Int32> promotionIDs = new List<int>();

            foreach (AppliedPromotion appliedPromotion in this)
            {
                promotionIDs.Add(appliedPromotion.PromotionID);
            }

            return promotionIDs;
        }

        #region XML Stuff

        /// <summary>
        /// Standalone form: the same AppliedPromotionList element that the writer overload
        /// produces, indented and with no declaration.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings myXmlWriterSettings = new XmlWriterSettings();

            myXmlWriterSettings.Indent = true;
            myXmlWriterSettings.OmitXmlDeclaration = true;

            XmlWriter xtw = XmlWriter.Create(sb, myXmlWriterSettings);
            GetSerialization(xtw);
            xtw.Flush();
            xtw.Close();


            return (sb.ToString());
        }

        /// <summary>
        /// Nests each item's element through the same writer, so no WriteRaw splicing is needed
        /// here.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("AppliedPromotionList");

            foreach (AppliedPromotion objTemp in this)
            {
                objTemp.GetSerialization(myXmlTextWriter);
            }

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Parses the text and delegates to the node overload with the document's root.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(sXML);
            XmlNode RootNode = xDoc.DocumentElement;
            LoadSerialization(RootNode);
        }

        /// <summary>
        /// Appends one AppliedPromotion per child node of rootNode and leaves existing entries in
        /// place. A failing child throws after the earlier ones have been added.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode myNode in rootNode.ChildNodes)
            {
                AppliedPromotion temp = new AppliedPromotion();
                temp.LoadSerialization(myNode);
                this.Add(temp);
            }
        }
        #endregion


        #region BinarySerialization Version
        /// <summary>
        /// Reported to the base list as the list-level binary version.
        /// </summary>
        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(AppliedPromotion);
            }
        }
        #endregion
    }

    /// <summary>
    /// List whose items are QuoteWithReleasableScreens. It has no XML members and only supplies the
    /// binary version and item type to its base list.
    /// </summary>
    public class QuoteWithReleasableScreensList : WELLERIABinarySerializationList<QuoteWithReleasableScreens>
    {
        // Supporting binary serialization
        private const Int16 m_iBinarySerializeVersion = 1;

        #region BinarySerialization Version

        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get
            {
                return typeof(QuoteWithReleasableScreens);
            }
        }

        #endregion
    }

}
