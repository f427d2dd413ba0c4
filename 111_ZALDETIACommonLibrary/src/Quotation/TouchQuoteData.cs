/*
 * Holds the quote data captured on a tablet: a quote type, three child collections (line groups,
 * coupon codes, product categories) and optional follow-up, notes and second-measure fields, plus
 * a flat project record. Each quote type has an XML form, where GetSerialization writes nested
 * elements and LoadSerialization switches on element names to read them back. It also has a binary
 * form, where a parent writes its children into the same SerializationWriter in a fixed sequence
 * and reads them back in that same sequence. ResetFieldsForCopy prepares an existing object to be
 * saved as a copy by giving line groups new IDs and zeroing child IDs. Clone builds an independent
 * deep copy that keeps every ID.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
	#region TouchQuoteData
		

	/// <summary>
	/// Quote data captured on the tablet. It has two forms: XML through GetSerialization and
	/// LoadSerialization, and binary through the WELLERIABinarySerialization overrides. The two binary
	/// overrides must write and read the same fields in the same order.
	/// </summary>
	public class TouchQuoteData : WELLERIABinarySerialization
	{
        /// <summary>
        /// Written as the first value of the binary stream and compared on load, so a stream whose
        /// leading version differs from this value makes LoadBinarySerialization throw before any
        /// property is changed.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Starts with empty collections so that HasData, the serializers and the Load methods can
        /// use them without null checks. Notes, YearBuilt and SpecialConsiderations start null.
        /// </summary>
        public TouchQuoteData()
        {
            CouponCodes = new TouchQuoteCouponCodes();
            LineGroups = new TouchQuoteLineGroups();
            ProductCategories = new TouchQuoteProductCategories();
            FollowupDate = null;
        }

        public TabletQuoteType QuoteType { get; set; }

        public TouchQuoteLineGroups LineGroups { get; set; }

        public TouchQuoteCouponCodes CouponCodes { get; set; }

        public TouchQuoteProductCategories ProductCategories { get; set; }

        public DateTime? FollowupDate { get; set; }
        
        public string Notes { get; set; }

        public DateTime? YearBuilt { get; set; }

        public string SpecialConsiderations { get; set; }

        public SecondMeasureStatus SecondMeasureStatus { get; set; }

        public DateTime? SecondMeasureCompleteDate { get; set; }

        #region Methods

        /// <summary>
        /// Delegates to each collection. The line groups return a map from each old group ID to its
        /// newly generated ID, so callers can translate references to the old groups. QuoteType,
        /// Notes, YearBuilt and SpecialConsiderations are kept as they are.
        /// </summary>
        public void ResetFieldsForCopy(out Dictionary<Guid, Guid> newGroupIDs)
        {
            this.LineGroups.ResetFieldsForCopy(out newGroupIDs);
            this.CouponCodes.ResetFieldsForCopy();
            this.ProductCategories.ResetFieldsForCopy();
            FollowupDate = null;
            // The second-measure state starts over for the copy: the status returns to NotStarted
            // and the completion date is cleared.
            SecondMeasureStatus = CommonLibrary.SecondMeasureStatus.NotStarted;
            SecondMeasureCompleteDate = null;
        }

        /// <summary>
        /// Returns true at the first field that holds something. A QuoteType of NonTablet counts as
        /// empty. SecondMeasureStatus and SecondMeasureCompleteDate are not consulted, so an object
        /// where only those are set reports false.
        /// </summary>
        public bool HasData()
        {
            if (QuoteType != TabletQuoteType.NonTablet)
                return true;

            if (this.CouponCodes.HasData())
                return true;

            if (this.LineGroups.HasData())
                return true;

            if (this.ProductCategories.HasData())
                return true;

            if (FollowupDate != null)
                return true;

            if (!string.IsNullOrEmpty(Notes))
                return true;

            if (YearBuilt != null)
                return true;

            if (!string.IsNullOrEmpty(SpecialConsiderations))
                return true;

            return false;
        }

        /// <summary>
        /// Wraps everything in a TouchQuoteData element. forHistory changes only how the two enums
        /// are written: a value whose integer is 2 is written as "2", or as its enum member name
        /// when forHistory is true. LoadSerialization parses only the numeric form.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter, bool forHistory)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteData");
            IFormatProvider format1 = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("QuoteType");
            if (forHistory)
                myXmlTextWriter.WriteString(QuoteType.ToString());
            else
                myXmlTextWriter.WriteString(Convert.ToInt32(QuoteType).ToString(format1));
            myXmlTextWriter.WriteEndElement();

            //LineGroups
            myXmlTextWriter.WriteStartElement("LineGroups");
            // The collection writes its own TouchQuoteLineGroups element inside this LineGroups
            // wrapper, giving LineGroups/TouchQuoteLineGroups/TouchQuoteLineGroup. The
            // collection's loader relies on this nesting by looking for that inner child.
            this.LineGroups.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            //CouponCodes
            myXmlTextWriter.WriteStartElement("CouponCodes");
            this.CouponCodes.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            //ProductCategories
            myXmlTextWriter.WriteStartElement("ProductCategories");
            this.ProductCategories.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();

            // Optional fields are omitted when null or empty. On load, an absent element leaves
            // the property at whatever value it already had.
            if (FollowupDate != null)
            {
                myXmlTextWriter.WriteStartElement("FollowupDate");
                // Uses a fixed invariant-culture pattern at one-second precision, so fractions of
                // a second and the DateTime Kind are not kept. The pattern must match the one
                // passed to ParseExact in LoadSerialization.
                myXmlTextWriter.WriteString(FollowupDate.Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(Notes))
            {
                myXmlTextWriter.WriteStartElement("Notes");
                myXmlTextWriter.WriteString(Notes);
                myXmlTextWriter.WriteEndElement();
            }

            if (YearBuilt != null)
            {
                myXmlTextWriter.WriteStartElement("YearBuilt");
                myXmlTextWriter.WriteString(YearBuilt.Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(SpecialConsiderations))
            {
                myXmlTextWriter.WriteStartElement("SpecialConsiderations");
                myXmlTextWriter.WriteString(SpecialConsiderations);
                myXmlTextWriter.WriteEndElement();
            }

            // SecondMeasureStatus
            myXmlTextWriter.WriteStartElement("SecondMeasureStatus");
            if (forHistory)
                myXmlTextWriter.WriteString(SecondMeasureStatus.ToString());
            else
                myXmlTextWriter.WriteString(Convert.ToInt32(SecondMeasureStatus).ToString(format1));
            myXmlTextWriter.WriteEndElement();

            if (SecondMeasureCompleteDate != null)
            {
                myXmlTextWriter.WriteStartElement("SecondMeasureCompleteDate");
                myXmlTextWriter.WriteString(SecondMeasureCompleteDate.Value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Parses the text into a document and passes its root element to the XmlNode overload.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Looks for a TouchQuoteData child of the given node and walks its children. Text,
        /// whitespace and comment nodes are skipped by the NodeType check, and unknown element
        /// names fall through the switch. Collections are loaded by appending, so items already
        /// present stay.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider format1 = CultureInfo.InvariantCulture;

            foreach (XmlNode cnode in node.SelectSingleNode("TouchQuoteData").ChildNodes)
            {
                if (cnode.NodeType == XmlNodeType.Element)
                {
                    string value = cnode.InnerText;

                    switch (cnode.Name)
                    {
                        case "QuoteType":
                            // Accepts only the numeric form. The enum name written when forHistory
                            // is true makes int.Parse throw FormatException. The cast does not
                            // check that the number is a defined member.
                            QuoteType = (TabletQuoteType)int.Parse(value, format1);
                            break;

                        case "LineGroups":
                            this.LineGroups.LoadSerialization(cnode);
                            break;

                        case "CouponCodes":
                            this.CouponCodes.LoadSerialization(cnode);
                            break;

                        case "ProductCategories":
                            this.ProductCategories.LoadSerialization(cnode);
                            break;

                        case "FollowupDate":
                            // ParseExact throws FormatException unless the text matches the
                            // pattern exactly, seconds included.
                            FollowupDate = DateTime.ParseExact(cnode.InnerText, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                            break;

                        case "Notes":
                            Notes = cnode.InnerText;
                            break;

                        case "YearBuilt":
                            YearBuilt = DateTime.ParseExact(cnode.InnerText, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                            break;

                        case "SpecialConsiderations":
                            SpecialConsiderations = cnode.InnerText;
                            break;

                        case "SecondMeasureStatus":
                            this.SecondMeasureStatus = (SecondMeasureStatus)int.Parse(value, format1);
                            break;

                        case "SecondMeasureCompleteDate":
                            SecondMeasureCompleteDate = DateTime.ParseExact(cnode.InnerText, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                            break;
                    }
                }
            }
        }

        #endregion

        #region WELLERIABinarySerialization

        /// <summary>
        /// Writes a fixed sequence: version, QuoteType, the three collections, FollowupDate, Notes,
        /// YearBuilt, SpecialConsiderations, SecondMeasureStatus and SecondMeasureCompleteDate. A
        /// null date is written as DateTime.MinValue and a null string as an empty string, so every
        /// field always takes up a slot.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // Convert.ToInt16 throws OverflowException for an enum value outside the short range.
            // The loader reads this slot back with ReadOptimizedInt16.
            writer.WriteOptimized(Convert.ToInt16(QuoteType));

            // The collections write into the same writer in this order. LoadBinarySerialization
            // must read them in the same order, or every later field is read from the wrong
            // position.
            this.LineGroups.GetBinarySerialization(writer);
            this.CouponCodes.GetBinarySerialization(writer);
            this.ProductCategories.GetBinarySerialization(writer);

            // DateTime.MinValue marks "no date". A real FollowupDate equal to MinValue is
            // therefore read back as null.
            if (FollowupDate != null)
                writer.WriteOptimized(FollowupDate.Value);
            else
                writer.WriteOptimized(DateTime.MinValue);

            // Null and empty Notes are written the same way, so the stream does not tell them
            // apart.
            if (!string.IsNullOrEmpty(Notes))
                writer.WriteOptimized(Notes);
            else
                writer.WriteOptimized(string.Empty);

            if (YearBuilt != null)
                writer.WriteOptimized(YearBuilt.Value);
            else
                writer.WriteOptimized(DateTime.MinValue);

            if (!string.IsNullOrEmpty(SpecialConsiderations))
                writer.WriteOptimized(SpecialConsiderations);
            else
                writer.WriteOptimized(string.Empty);

            writer.WriteOptimized(Convert.ToInt16(SecondMeasureStatus));

            if (SecondMeasureCompleteDate != null)
                writer.WriteOptimized(SecondMeasureCompleteDate.Value);
            else
                writer.WriteOptimized(DateTime.MinValue);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads the version first and throws on a mismatch before touching any property. It then
        /// reads every slot in exactly the order GetBinarySerialization wrote them.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short pickleVersion = reader.ReadOptimizedInt16();
            if (pickleVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            QuoteType = (TabletQuoteType)reader.ReadOptimizedInt16();

            this.LineGroups.LoadBinarySerialization(reader);
            this.CouponCodes.LoadBinarySerialization(reader);
            this.ProductCategories.LoadBinarySerialization(reader);

            // Turns the MinValue marker back into null. The same conversion is applied to
            // YearBuilt and SecondMeasureCompleteDate below.
            DateTime followup = reader.ReadOptimizedDateTime();
            if (followup != DateTime.MinValue)
                FollowupDate = followup;
            else
                FollowupDate = null;

            this.Notes = reader.ReadOptimizedString();

            DateTime yrbuilt = reader.ReadOptimizedDateTime();
            if (yrbuilt != DateTime.MinValue)
                YearBuilt = yrbuilt;
            else
                YearBuilt = null;

            SpecialConsiderations = reader.ReadOptimizedString();

            // The cast does not check that the short read here is a defined SecondMeasureStatus
            // member.
            SecondMeasureStatus = (SecondMeasureStatus)reader.ReadOptimizedInt16();

            DateTime? SecondMeasurecompleteDate = reader.ReadOptimizedDateTime();
            if (SecondMeasurecompleteDate != DateTime.MinValue)
                SecondMeasureCompleteDate = SecondMeasurecompleteDate;
            else
                SecondMeasureCompleteDate = null;

            // The reader is closed only when CalledFromParent is false. When a parent is driving
            // the read, the reader stays open for the values the parent still has to read.
            if (!CalledFromParent)
                reader.Close();
        }

        #endregion

        /// <summary>
        /// Each collection is rebuilt by cloning its elements, so changing the clone's groups,
        /// codes or categories leaves the original alone. IDs are copied unchanged, unlike in
        /// ResetFieldsForCopy.
        /// </summary>
        public TouchQuoteData Clone()
        {
            TouchQuoteData newObj = new TouchQuoteData();

            newObj.QuoteType = QuoteType;
            newObj.CouponCodes = this.CouponCodes.Clone();
            newObj.LineGroups = this.LineGroups.Clone();
            newObj.ProductCategories = this.ProductCategories.Clone();
            newObj.FollowupDate = FollowupDate;
            newObj.Notes = Notes;
            newObj.YearBuilt = YearBuilt;
            newObj.SpecialConsiderations = SpecialConsiderations;
            newObj.SecondMeasureStatus = SecondMeasureStatus;
            newObj.SecondMeasureCompleteDate = SecondMeasureCompleteDate;

            return newObj;
        }
	}

    /// <summary>
    /// Ordered list of line groups that can be searched by Guid ID. Its binary form is handled by
    /// the base list type using the version and child type given below.
    /// </summary>
    public class TouchQuoteLineGroups : WELLERIABinarySerializationList<TouchQuoteLineGroup>
    {
        private const short m_iBinarySerializeVersion = 1;

        #region Indexers

        /// <summary>
        /// Linear scan in list order. Returns the first group whose ID matches, or null when none
        /// does.
        /// </summary>
        public TouchQuoteLineGroup this[Guid key]
        {
            get
            {
                foreach (TouchQuoteLineGroup detail in this)
                {
                    if (detail.ID == key)
                        return detail;
                }
                return null;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Resets the groups in list order. Example: a group with ID A gets SourceID A and a new ID
        /// B, and the pair A→B is added to the map. Two groups sharing an ID make Dictionary.Add
        /// throw ArgumentException, after the earlier groups have already been reset.
        /// </summary>
        public void ResetFieldsForCopy(out Dictionary<Guid, Guid> alNewIDS)
        {
            alNewIDS = new Dictionary<Guid, Guid>();
            foreach (TouchQuoteLineGroup group in this)
            {
                Guid oldgroupid = group.ID;
                group.ResetFieldsForCopy();
                Guid newgroupid = group.ID;
                alNewIDS.Add(oldgroupid, newgroupid);
            }
        }

        public bool HasData()
        {
            if (Count > 0)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Same scan as the indexer, but reports only whether a match exists.
        /// </summary>
        public bool ContainsID(Guid id)
        {
            foreach (TouchQuoteLineGroup group in this)
            {
                if (group.ID == id)
                    return true;
            }
            return false;
        }

        #endregion

        #region Serialization Methods

        /// <summary>
        /// Writes a TouchQuoteLineGroups element holding one TouchQuoteLineGroup element per group,
        /// in list order.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteLineGroups");
            foreach (TouchQuoteLineGroup group in this)
            {
                group.GetSerialization(myXmlTextWriter, false);
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Takes the parent element (for example the LineGroups wrapper) and looks for its
        /// TouchQuoteLineGroups child. If there is none, nothing is loaded and no error is raised.
        /// Each child node becomes a new group appended after any groups already in the list.
        /// </summary>
        public void LoadSerialization(XmlNode Parentnode)
        {
            XmlNode node = Parentnode.SelectSingleNode("TouchQuoteLineGroups");
            if (node != null)
            {
                foreach (XmlNode cnode in node.ChildNodes)
                {
                    TouchQuoteLineGroup group = new TouchQuoteLineGroup();
                    group.LoadSerialization(cnode);
                    Add(group);
                }
            }
        }

        /// <summary>
        /// Parses the text and passes the root element to the XmlNode overload.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);
            XmlNode doc = xmlDoc.DocumentElement;
            LoadSerialization(doc);
        }

        #endregion

        #region WELLERIABinarySerialization

        /// <summary>
        /// Gives this list's version constant to the base list type for its binary form.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(TouchQuoteLineGroup); }
        }

        #endregion

        /// <summary>
        /// Deep copy: each group is cloned, so the two lists share no group objects.
        /// </summary>
        public TouchQuoteLineGroups Clone()
        {
            TouchQuoteLineGroups newObject = new TouchQuoteLineGroups();

            foreach (TouchQuoteLineGroup c in this)
                newObject.Add(c.Clone());

            return newObject;
        }
    }

    /// <summary>
    /// A line group has its own ID and a SourceID. After ResetFieldsForCopy, SourceID holds the ID
    /// of the group it was copied from.
    /// </summary>
    public class TouchQuoteLineGroup : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public TouchQuoteLineGroup() { }

        public TouchQuoteLineGroup(Guid id, string name, int order, int wbcCategoryID, int? brandID, Guid sourceID)
        {
            this.ID = id;
            this.Name = name;
            this.Order = order;
            this.WBCCategoryID = wbcCategoryID;
            this.SourceID = sourceID;
            this.BrandID = brandID;
        }

        public Guid ID { get; set; }

        public Guid SourceID { get; set;}

        public string Name { get; set; }

        public int Order { get; set; }

        public int WBCCategoryID { get; set; }

        public int? BrandID { get; set; }

        #region Methods

        /// <summary>
        /// The order of these two steps matters: SourceID must capture the current ID before a new
        /// Guid replaces it.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            SourceID = ID;
            ID = Guid.NewGuid();
        }

        #endregion


        #region Serialization Methods

        /// <summary>
        /// ID and SourceID are always written using Guid.ToString's default format. BrandID is
        /// written only when it has a value.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter, bool forHistory)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteLineGroup");
            IFormatProvider format1 = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteString(ID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("SourceID");
            myXmlTextWriter.WriteString(SourceID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Order");
            myXmlTextWriter.WriteString(Order.ToString(format1));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("WBCCategoryID");
            myXmlTextWriter.WriteString(WBCCategoryID.ToString(format1));
            myXmlTextWriter.WriteEndElement();

            if (BrandID != null)
            {
                myXmlTextWriter.WriteStartElement("BrandID");
                myXmlTextWriter.WriteString(BrandID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Expects the TouchQuoteLineGroup element itself, not its parent. A missing BrandID
        /// element leaves BrandID unchanged, which is null for a freshly constructed group. new
        /// Guid and int.Parse throw FormatException on text they cannot read.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider format1 = CultureInfo.InvariantCulture;

            foreach (XmlNode cnode in node.ChildNodes)
            {
                if (cnode.NodeType == XmlNodeType.Element)
                {
                    string value = cnode.InnerText;

                    switch (cnode.Name)
                    {
                        case "ID":
                            ID = new Guid(value);
                            break;

                        case "SourceID":
                            SourceID = new Guid(value);
                            break;

                        case "Name":
                            Name = value;
                            break;

                        case "Order":
                            Order = int.Parse(value, format1);
                            break;

                        case "WBCCategoryID":
                            WBCCategoryID = int.Parse(value, format1);
                            break;

                        case "BrandID":
                            BrandID = int.Parse(value, format1);
                            break;
                    }
                }
            }
        }

        #endregion

        #region WELLERIABinarySerialization

        /// <summary>
        /// Binary order is version, ID, Name, Order, WBCCategoryID, SourceID and BrandID, and
        /// LoadBinarySerialization reads them in that order. A null BrandID is written as -1 so
        /// that the slot is always an int.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ID);
            writer.Write(Name);
            writer.Write(Order);
            writer.Write(WBCCategoryID);
            writer.Write(SourceID);
            writer.Write(BrandID ?? -1);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short pickleVersion = reader.ReadOptimizedInt16();
            if (pickleVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ID = reader.ReadGuid();
            Name = reader.ReadString();
            Order = reader.ReadInt32();
            WBCCategoryID = reader.ReadInt32();
            SourceID = reader.ReadGuid();
            // Reverses the -1 marker: a stored -1 becomes null. A real brand ID of -1 therefore
            // cannot survive a round trip.
            int? brandID = reader.ReadInt32();
            BrandID = brandID == -1 ? null : brandID;

            if (!CalledFromParent)
                reader.Close();
        }

        #endregion

        /// <summary>
        /// Copies ID as well, so a clone and its original share an ID. The indexer and ContainsID
        /// on a list holding both find whichever comes first.
        /// </summary>
        public TouchQuoteLineGroup Clone()
        {
            TouchQuoteLineGroup newObj = new TouchQuoteLineGroup();

            newObj.ID = ID;
            newObj.Name = Name;
            newObj.Order = Order;
            newObj.WBCCategoryID = WBCCategoryID;
            newObj.SourceID = SourceID;
            newObj.BrandID = BrandID;

            return newObj;
        }
    }

    #endregion

    #region TouchQuoteCouponCodes
	/// <summary>
	/// Ordered list of coupon codes. Its binary form is handled by the base list type using the
	/// version and child type it provides.
	/// </summary>
	public class TouchQuoteCouponCodes : WELLERIABinarySerializationList<TouchQuoteCouponCode>
	{
        private const short m_iBinarySerializeVersion = 1;

        #region Methods

        /// <summary>
        /// Zeroes every code's ID and keeps the Code text.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            foreach (TouchQuoteCouponCode code in this)
                code.ResetFieldsForCopy();
        }

        public bool HasData()
        {
            if (Count > 0)
                return true;
            else
                return false;
        }

        #endregion

        #region Serialization Methods

        /// <summary>
        /// Writes a TouchQuoteCouponCodes element inside the caller's wrapper element, with one
        /// TouchQuoteCouponCode element per item.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteCouponCodes");
            foreach (TouchQuoteCouponCode code in this)
            {
                code.GetSerialization(myXmlTextWriter, false);
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Looks for a TouchQuoteCouponCodes child of the given element and appends one new code
        /// per child node. Items already in the list are kept.
        /// </summary>
        public void LoadSerialization(XmlNode Parentnode)
        {
            XmlNode node = Parentnode.SelectSingleNode("TouchQuoteCouponCodes");
            if (node != null)
            {
                foreach (XmlNode cnode in node.ChildNodes)
                {
                    TouchQuoteCouponCode code = new TouchQuoteCouponCode();
                    code.LoadSerialization(cnode);
                    Add(code);
                }
            }
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);
            XmlNode SBWNode = xmlDoc.DocumentElement;
            LoadSerialization(SBWNode);
        }

        #endregion

        #region WELLERIABinarySerialization

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(TouchQuoteCouponCode); }
        }

        #endregion

        /// <summary>
        /// Deep copy: each code is cloned into the new list.
        /// </summary>
        public TouchQuoteCouponCodes Clone()
        {
            TouchQuoteCouponCodes newObject = new TouchQuoteCouponCodes();

            foreach (TouchQuoteCouponCode c in this)
                newObject.Add(c.Clone());

            return newObject;
        }
	}

    /// <summary>
    /// A coupon code is an integer ID and the code text.
    /// </summary>
    public class TouchQuoteCouponCode : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public TouchQuoteCouponCode() { }

        public TouchQuoteCouponCode(int id, string code)
        {
            this.ID = id;
            this.Code = code;
        }
        public int ID { get; set; }

        public string Code { get; set; }

        #region Methods

        public void ResetFieldsForCopy()
        {
            ID = 0;
        }

        #endregion

        #region Serialization Methods

        public void GetSerialization(XmlWriter myXmlTextWriter, bool forHistory)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteCouponCode");
            IFormatProvider format1 = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteString(ID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Code");
            myXmlTextWriter.WriteString(Code);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Expects the TouchQuoteCouponCode element itself. Unknown child elements are ignored, and
        /// int.Parse throws FormatException on text that is not an integer.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider format1 = CultureInfo.InvariantCulture;

            foreach (XmlNode cnode in node.ChildNodes)
            {
                if (cnode.NodeType == XmlNodeType.Element)
                {
                    string value = cnode.InnerText;

                    switch (cnode.Name)
                    {
                        case "ID":
                            ID = int.Parse(value);
                            break;

                        case "Code":
                            Code = value;
                            break;
                    }
                }
            }
        }

        #endregion

        #region WELLERIABinarySerialization

        /// <summary>
        /// Binary order is version, ID, Code, and LoadBinarySerialization reads them in that order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ID);
            writer.Write(Code);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short pickleVersion = reader.ReadOptimizedInt16();
            if (pickleVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ID = reader.ReadInt32();
            Code = reader.ReadString();

            if (!CalledFromParent)
                reader.Close();
        }

        #endregion

        public TouchQuoteCouponCode Clone()
        {
            TouchQuoteCouponCode newObj = new TouchQuoteCouponCode();

            newObj.ID = ID;
            newObj.Code = Code;

            return newObj;
        }
    }
	#endregion

    #region TouchQuoteProductCategories
    /// <summary>
    /// A product category entry is an integer ID and an integer Category value.
    /// </summary>
    public class TouchQuoteProductCategory : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public TouchQuoteProductCategory() { }

        public TouchQuoteProductCategory(int id, int category)
        {
            this.ID = id;
            this.Category = category;
        }
        public int ID { get; set; }

        public int Category { get; set; }

        #region Methods

        /// <summary>
        /// Zeroes the ID and keeps Category.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            ID = 0;
        }

        #endregion

        #region Serialization Methods

        public void GetSerialization(XmlWriter myXmlTextWriter, bool forHistory)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteProductCategory");
            IFormatProvider format1 = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteString(ID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Category");
            myXmlTextWriter.WriteString(Category.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        /// <summary>
        /// Expects the TouchQuoteProductCategory element itself. ID and Category are read by name,
        /// so their order in the XML does not matter.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider format1 = CultureInfo.InvariantCulture;

            foreach (XmlNode cnode in node.ChildNodes)
            {
                if (cnode.NodeType == XmlNodeType.Element)
                {
                    string value = cnode.InnerText;

                    switch (cnode.Name)
                    {
                        case "ID":
                            ID = int.Parse(value);
                            break;

                        case "Category":
                            Category = int.Parse(value);
                            break;
                    }
                }
            }
        }

        #endregion

        #region WELLERIABinarySerialization

        /// <summary>
        /// Binary order is version, ID, Category, and LoadBinarySerialization reads them in that
        /// order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ID);
            writer.Write(Category);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short pickleVersion = reader.ReadOptimizedInt16();
            if (pickleVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ID = reader.ReadInt32();
            Category = reader.ReadInt32();

            if (!CalledFromParent)
                reader.Close();
        }

        #endregion

        public TouchQuoteProductCategory Clone()
        {
            TouchQuoteProductCategory newObj = new TouchQuoteProductCategory();

            newObj.ID = ID;
            newObj.Category = Category;

            return newObj;
        }
    }

    /// <summary>
    /// Ordered list of product category entries. Its binary form is handled by the base list type
    /// using the version and child type below.
    /// </summary>
    public class TouchQuoteProductCategories : WELLERIABinarySerializationList<TouchQuoteProductCategory>
    {
        private const short m_iBinarySerializeVersion = 1;

        #region Methods

        public void ResetFieldsForCopy()
        {
            foreach (TouchQuoteProductCategory cat in this)
                cat.ResetFieldsForCopy();
        }

        public bool HasData()
        {
            if (Count > 0)
                return true;
            else
                return false;
        }

        #endregion

        #region Serialization Methods

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("TouchQuoteProductCategories");
            foreach (TouchQuoteProductCategory cat in this)
            {
                cat.GetSerialization(myXmlTextWriter, false);
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Looks for a TouchQuoteProductCategories child of the given element and appends one new
        /// entry per child node. A missing child leaves the list unchanged.
        /// </summary>
        public void LoadSerialization(XmlNode Parentnode)
        {
            XmlNode node = Parentnode.SelectSingleNode("TouchQuoteProductCategories");
            if (node != null)
            {
                foreach (XmlNode cnode in node.ChildNodes)
                {
                    TouchQuoteProductCategory cat = new TouchQuoteProductCategory();
                    cat.LoadSerialization(cnode);
                    Add(cat);
                }
            }
        }

        public void LoadSerialization(string sXML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);
            XmlNode SBWNode = xmlDoc.DocumentElement;
            LoadSerialization(SBWNode);
        }

        #endregion

        #region WELLERIABinarySerialization

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(TouchQuoteProductCategory); }
        }

        #endregion

        /// <summary>
        /// Deep copy: each entry is cloned into the new list.
        /// </summary>
        public TouchQuoteProductCategories Clone()
        {
            TouchQuoteProductCategories newObject = new TouchQuoteProductCategories();

            foreach (TouchQuoteProductCategory c in this)
                newObject.Add(c.Clone());

            return newObject;
        }
    }
    #endregion

    /// <summary>
    /// Flat record of a project's customer names, address, phones and scheduling fields. Category
    /// is the only member computed from other data.
    /// </summary>
    public class WBCProjectForTQForWindows
    {
        public Guid ProjectID { get; set; }

        public DateTime? AppointmentTime { get; set; }

        public string CustomerName1 { get; set; }

        public string CustomerName2 { get; set; }

        public string Address1 { get; set; }

        public string Address2 { get; set; }

        public string City { get; set; }

        public string State { get; set; }

        public string Zip { get; set; }

        public string ProjectName { get; set; }

        public WBCProductCategoryFlags ProductCategories { get; set; }

        /// <summary>
        /// Lists the set ProductCategories flags by name, separated by semicolons. A flag counts as
        /// set when ANDing it with ProductCategories gives something other than NotSpecified. If no
        /// flag is set, the result is an empty string.
        /// </summary>
        public string Category
        {
            get
            {
                string val = string.Empty;

                // Enum.GetValues returns members sorted by value, so names appear in ascending
                // value order. For example, with two flags set the result is "Lower;Higher", where
                // Lower is the member with the smaller value.
                foreach (WBCProductCategoryFlags flag in Enum.GetValues(typeof(WBCProductCategoryFlags)))
                {
                    if ((flag != WBCProductCategoryFlags.NotSpecified) && ((this.ProductCategories & flag) != WBCProductCategoryFlags.NotSpecified))
                    {
                        // A semicolon is added only before the second and later names, so the
                        // result never starts or ends with one.
                        if (!string.IsNullOrEmpty(val))
                            val += ";";
                        val += flag.ToString();
                    }
                }

                return val;
            }
        }

        public string IntegrationID { get; set; }

        public DateTime? FollowUpDate { get; set; }

        public string WorkPhone1 { get; set; }

        public string WorkPhone2 { get; set; }

        public string MobilePhone1 { get; set; }

        public string MobilePhone2 { get; set; }

        public string HomePhone { get; set; }
    }
}
