/*
 * Models dealer and vendor quote records and the hash codes kept for line items, and turns them
 * into XML and, for several classes, a versioned binary form. Each XML writer builds one element
 * with XmlWriter into a StringBuilder, and each reader parses with XmlDocument and pulls children
 * by name with SelectSingleNode. A required element that is missing makes the read throw; an
 * optional one leaves the property as it was. DealerVendorQuote extends DealerVendorBase and
 * writes the base fields through the same writer or reader before its own, each class putting its
 * own version number first. The hash code constructors copy values from clsLineItemMaster or
 * clsLineItem and give every line item in the tree below a LineItemHashCodes object.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using System.Xml;
using Ionic.Zip;
using Microsoft.VisualBasic.CompilerServices;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Holder that pairs a message text and a dealer or vendor name with a clsQuotation; it has no
    /// logic, and all three fields start null.
    /// </summary>
    public class DealerVendorMessage
    {
        private string m_sMessage;
        private string m_sDealerVendorName;
        private clsQuotation m_oQuote;
        public string Message
        {
            get
            {
                return m_sMessage;
            }
            set
            {
                m_sMessage = value;
            }
        }
        public string DealerVendorName
        {
            get
            {
                return m_sDealerVendorName;
            }
            set
            {
                m_sDealerVendorName = value;
            }
        }
        public clsQuotation Quote
        {
            get
            {
                return m_oQuote;
            }
            set
            {
                m_oQuote = value;
            }
        }
    }
	
    public class DealerVendorMessageList : List<DealerVendorMessage>
    {
    }

    /// <summary>
    /// Identifies one vendor's quote by VendorID and QuoteID and carries that vendor's QuoteStatus;
    /// the XML form and the binary form both hold exactly these three values.
    /// </summary>
    public class DealerVendorBase : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written as the first value of the binary form and checked first on load, so a reader
        /// built with one value rejects data written with another before it reads any field.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private int m_iVendorID;
        private Guid m_gQuoteID;
        private QuoteStatus m_eVendorQuoteStatus;
        
        public int VendorID
        {
            get
            {
                return m_iVendorID;
            }
            set
            {
                m_iVendorID = value;
            }
        }
        public Guid QuoteID
        {
            get
            {
                return m_gQuoteID;
            }
            set
            {
                m_gQuoteID = value;
            }
        }
        public QuoteStatus VendorQuoteStatus
        {
            get
            {
                return m_eVendorQuoteStatus;
            }
            set
            {
                m_eVendorQuoteStatus = value;
            }
        }

        /// <summary>
        /// All three values are value types, so the copy shares nothing with this instance.
        /// DealerVendorQuote hides this method with new, so a call through a DealerVendorBase
        /// reference still returns a plain DealerVendorBase without the quote fields.
        /// </summary>
        public DealerVendorBase Clone()
        {
            var d = new DealerVendorBase();
            d.QuoteID = QuoteID;
            d.VendorID = VendorID;
            d.VendorQuoteStatus = VendorQuoteStatus;
            return d;
        }
        /// <summary>
        /// Produces a DealerVendorBase element holding the three children from WriteBaseElements;
        /// the Guid uses its default 8-4-4-4-12 hex form and the status is written as its enum
        /// name, which is the form LoadSerialization parses.
        /// </summary>
        public string GetSerialization()
        {
            var sb = new StringBuilder();

            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("DealerVendorBase");

            WriteBaseElements(writer);

            writer.WriteEndElement();
            // XmlWriter buffers its output, so the StringBuilder holds the complete element only
            // after Flush; reading sb before this step could return partial text.
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }
        /// <summary>
        /// Writes the elements LoadSerialization(XmlNode) reads back; DealerVendorQuote writes them
        /// the same way.
        /// </summary>
        protected void WriteBaseElements(XmlWriter writer)
        {
            writer.WriteStartElement("QuoteID");
            writer.WriteString(QuoteID.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("VendorID");
            writer.WriteString(VendorID.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("VendorQuoteStatus");
            writer.WriteString(VendorQuoteStatus.ToString());
            writer.WriteEndElement();
        }
        /// <summary>
        /// Reads from whatever the root element is, so the root's name is not checked; any root
        /// that has the expected children loads.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            var doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }
		/// <summary>
		/// QuoteID and VendorID are required: a missing element leaves n null and InnerText throws,
		/// and bad text throws from the Guid constructor or int.Parse. VendorQuoteStatus is
		/// optional and keeps its current value when absent; Enum.Parse is case-sensitive here and
		/// also accepts a numeric string such as "2".
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
            XmlNode n;
            
            n = node.SelectSingleNode("QuoteID");
            QuoteID = new Guid(n.InnerText);
            n = node.SelectSingleNode("VendorID");
            VendorID = int.Parse(n.InnerText);
            n = node.SelectSingleNode("VendorQuoteStatus");

            if (n != null) VendorQuoteStatus = (QuoteStatus)Enum.Parse(typeof(QuoteStatus), n.InnerText);
        }
        /// <summary>
        /// Binary layout is the version, QuoteID, VendorID, then the status as an int, and
        /// LoadBinarySerialization must read in that same order. DealerVendorQuote calls this with
        /// CalledFromParent true so these values go into its own writer right after its version.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(QuoteID);
            writer.WriteOptimized(VendorID);
            writer.WriteOptimized(((int)(VendorQuoteStatus)));

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        /// <summary>
        /// The version check comes first, so a mismatch throws before any property changes. The
        /// reader is closed only on the outermost call; a derived class passes true so it can keep
        /// reading its own fields from the same reader after this returns.
        /// </summary>
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            QuoteID = reader.ReadGuid();
            VendorID = reader.ReadOptimizedInt32();
            // The int is cast straight to QuoteStatus, so a number with no named member is kept as
            // that number.
            VendorQuoteStatus = ((QuoteStatus)(reader.ReadOptimizedInt32()));

            if (!CalledFromParent) ((System.IO.BinaryReader)reader).Close();
        }
    }

    /// <summary>
    /// Adds the quote's XML and its parsed clsQuotation, a line item count, a quote number and an
    /// error text. Only the QuoteXML setter keeps Quote in step with the XML; setting Quote
    /// directly leaves QuoteXML unchanged, and both serializers write QuoteXML.
    /// </summary>
    public class DealerVendorQuote : DealerVendorBase
    {
        /// <summary>
        /// This class's own version, separate from the base's; the binary data holds both, with
        /// this one first.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private string m_sQuoteXML;
        private clsQuotation m_oQuote;
        private int m_iLineItemCount;
        private string m_sQuoteNumber;
        private string m_sErrorMessage;
        
        public string QuoteXML
		{
			get
			{
				return this.m_sQuoteXML;
			}
			// A null or empty value stores the text but leaves any earlier clsQuotation in place,
			// so Quote is not cleared. Non-empty text replaces m_oQuote with a new object before
			// it is parsed, so if parsing throws, the field already holds the new text and the
			// new, partly loaded quote.
			set
			{
				this.m_sQuoteXML = value;
				if (this.m_sQuoteXML != null && this.m_sQuoteXML.Length > 0)
				{
					this.m_oQuote = new clsQuotation();
					this.m_oQuote.LoadSerialization(this.m_sQuoteXML);
				}
			}
		}

        public clsQuotation Quote
		{
			get
			{
				return this.m_oQuote;
			}
			set
			{
				this.m_oQuote = value;
			}
		}
        public int LineItemCount
		{
			get
			{
				return this.m_iLineItemCount;
			}
			set
			{
				this.m_iLineItemCount = value;
			}
		}
        public string QuoteNumber
		{
			get
			{
				return this.m_sQuoteNumber;
			}
			set
			{
				this.m_sQuoteNumber = value;
			}
		}
        public string ErrorMessage
		{
			get
			{
				return this.m_sErrorMessage;
			}
			set
			{
				this.m_sErrorMessage = value;
			}
		}

        /// <summary>
        /// The base values are copied directly. When QuoteXML is empty the setter builds nothing,
        /// so the clone's Quote stays null even if this instance's Quote was assigned directly.
        /// </summary>
        public new DealerVendorQuote Clone()
        {
            var d = new DealerVendorQuote();
            d.QuoteID = QuoteID;
            d.VendorID = VendorID;
            d.VendorQuoteStatus = VendorQuoteStatus;
            d.QuoteNumber = QuoteNumber;
            // Assigning through the setter parses the XML again, so the clone gets its own
            // clsQuotation rather than sharing this one's.
            d.QuoteXML = QuoteXML;
            d.LineItemCount = LineItemCount;
            d.ErrorMessage = ErrorMessage;
            return d;
        }
        /// <summary>
        /// Hides the base method, so a call through a DealerVendorBase reference gives only the
        /// base element. The shared base children come first, then the quote's own fields, all
        /// under a DealerVendorQuote root.
        /// </summary>
        public string GetSerialization()
        {
            var sb = new StringBuilder();

            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("DealerVendorQuote");

            WriteBaseElements(writer);

            // QuoteNumber is written only when it is non-empty, and LoadSerialization treats a
            // missing element as optional. Every other element here except VendorQuoteStatus is
            // required on load.
            if (!string.IsNullOrEmpty(QuoteNumber))
            {
                writer.WriteStartElement("QuoteNumber");
                writer.WriteString(QuoteNumber);
                writer.WriteEndElement();
            }

            writer.WriteStartElement("QuoteXML");
            // CDATA keeps the quote's markup as text rather than nested elements, and loading
            // reads it back through InnerText; a null QuoteXML gives an empty section, which reads
            // back as "" and so leaves the loaded Quote unset.
            writer.WriteCData(QuoteXML);
            writer.WriteEndElement();

            writer.WriteStartElement("LineItemCount");
            writer.WriteString(LineItemCount.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ErrorMessage");
            // A null ErrorMessage produces an element with no text, and it reads back as an empty
            // string rather than null.
            writer.WriteString(ErrorMessage);
            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }
        /// <summary>
        /// The call below resolves to this class's XmlNode overload, so the base fields and the
        /// quote fields are both read.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            var doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }
		/// <summary>
		/// The base fields are read first. QuoteXML, LineItemCount and ErrorMessage are required,
		/// and a missing one throws after the earlier properties have already been set; QuoteNumber
		/// is optional. Assigning QuoteXML through the property also parses it into Quote.
		/// </summary>
		public new void LoadSerialization(XmlNode node)
		{
            XmlNode n;
            
            base.LoadSerialization(node);

            n = node.SelectSingleNode("QuoteNumber");
            if (n != null) QuoteNumber = n.InnerText;
            n = node.SelectSingleNode("QuoteXML");
            QuoteXML = n.InnerText;
            n = node.SelectSingleNode("LineItemCount");
            LineItemCount = int.Parse(n.InnerText);
            n = node.SelectSingleNode("ErrorMessage");
            ErrorMessage = n.InnerText;
        }
        /// <summary>
        /// Layout is this version, then the base block (its version, QuoteID, VendorID, status)
        /// written with true so it shares this writer, then LineItemCount, QuoteXML, QuoteNumber
        /// and ErrorMessage; LoadBinarySerialization reads in exactly this order.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            base.GetBinarySerialization(writer, true);
            writer.WriteOptimized(LineItemCount);
            writer.Write(QuoteXML);
            writer.Write(QuoteNumber);
            writer.Write(ErrorMessage);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }
            base.LoadBinarySerialization(reader, true);
            LineItemCount = reader.ReadOptimizedInt32();
            // Set through the property, so a binary load also rebuilds Quote from the text.
            QuoteXML = reader.ReadString();
            QuoteNumber = reader.ReadString();
            ErrorMessage = reader.ReadString();

            if (!CalledFromParent) ((System.IO.BinaryReader)reader).Close();
        }
    }
	
    /// <summary>
    /// List of vendor quotes with lookups by vendor and quote. Clone copies each item, while
    /// GetQuoteList and GetVendorList return new lists that hold the same item objects, so changes
    /// made through them show up here. The two overrides at the end report the version and item
    /// type to the base list.
    /// </summary>
    public class DealerVendorQuoteList : WELLERIABinarySerializationList<DealerVendorQuote>
    {
        private const short m_iBinarySerializeVersion = 1;

        public new DealerVendorQuoteList Clone()
        {
            var l = new DealerVendorQuoteList();
            foreach (DealerVendorQuote d in this)
            {
                l.Add(d.Clone());
            }
            return l;
        }



        /// <summary>
        /// Returns every entry for the vendor in list order; an unknown vendor gives an empty list,
        /// not null.
        /// </summary>
        public DealerVendorQuoteList GetQuoteList(int VendorID)
        {
            var l = new DealerVendorQuoteList();
            foreach (DealerVendorQuote d in this)
            {
                if (d.VendorID == VendorID)
                {
                    l.Add(d);
                }
            }
            return l;
        }
        /// <summary>
        /// Keeps the first entry for each VendorID and checks against the list being built. For
        /// vendors 5, 7, 5 in that order, the result holds the first 5 entry and the 7 entry.
        /// </summary>
        public DealerVendorQuoteList GetVendorList()
        {
            var l = new DealerVendorQuoteList();
            foreach (DealerVendorQuote d in this)
            {
                if (!l.HasVendor(d.VendorID))
                {
                    l.Add(d);
                }
            }
            return l;
        }
        /// <summary>
        /// Does not check for an existing entry, so adding a vendor twice gives two entries and
        /// GetVendorQuote then finds the first. The new item has null strings, a LineItemCount of 0
        /// and the default status.
        /// </summary>
        public DealerVendorQuote AddVendor(int VendorID, Guid QuoteID)
        {
            var d = new DealerVendorQuote();
            d.VendorID = VendorID;
            d.QuoteID = QuoteID;

            Add(d);

            return d;
        }
        public bool HasVendor(int VendorID)
        {
            var bHasVendor = false;
            foreach (DealerVendorQuote d in this)
            {
                if (d.VendorID == VendorID)
                {
                    bHasVendor = true;
                    break;
                }
            }
            return bHasVendor;
        }
        /// <summary>
        /// Compares QuoteID only; Guid.Empty matches any item whose QuoteID was never set.
        /// </summary>
        public bool HasQuote(Guid QuoteID)
        {
            var bHasQuote = false;
            foreach (DealerVendorQuote d in this)
            {
                if (d.QuoteID == QuoteID)
                {
                    bHasQuote = true;
                    break;
                }
            }
            return bHasQuote;
        }
        /// <summary>
        /// Returns the first entry for the vendor in list order, or null when there is none.
        /// </summary>
        public DealerVendorQuote GetVendorQuote(int VendorID)
        {
            DealerVendorQuote d = null;
            foreach (DealerVendorQuote e in this)
            {
                if (e.VendorID == VendorID)
                {
                    d = e;
                    break;
                }
            }
            return d;
        }

		/// <summary>
		/// Each item's XML is inserted with WriteRaw, so this writer does not check it again. The
		/// items sit in list order under a DealerVendors root, which is the shape LoadSerialization
		/// walks.
		/// </summary>
		public string GetSerialization()
        {
            var sb = new StringBuilder();

            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("DealerVendors");

            foreach (DealerVendorQuote d in this)
            {
                writer.WriteRaw(d.GetSerialization());
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }
        /// <summary>
        /// Treats every child node of the root as one DealerVendorQuote and appends it to the
        /// entries already present; the list is not cleared first.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            var doc = new XmlDocument();
            doc.LoadXml(sXML);

            foreach (XmlNode n in doc.DocumentElement.ChildNodes)
            {
                var d = new DealerVendorQuote();
                d.LoadSerialization(n);
                Add(d);
            }
        }
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        protected override Type ChildObjectType
        {
            get { return typeof(DealerVendorQuote); }
        }
    }
    
    /// <summary>
    /// Pairs a line item master Guid with a list of long chunk IDs; the constructor creates an
    /// empty list, and the setter replaces the list outright.
    /// </summary>
    public class LineItemMasterChunkID
    {
        private Guid m_gLineItemMasterID;
        private List<long> m_alChunks;

        public LineItemMasterChunkID()
        {
            m_alChunks = new List<long>();
        }

        public Guid LineItemMasterID
        {
            get
            {
                return m_gLineItemMasterID;
            }
            set
            {
                m_gLineItemMasterID = value;
            }
        }
        public List<long> Chunks
        {
            get
            {
                return m_alChunks;
            }
            set
            {
                m_alChunks = value;
            }
        }

        /// <summary>
        /// Chunks keep their list order. For chunks 3 and 7 the output is a LineItemMasterID
        /// element followed by a ChunkIDS element holding two ChunkID elements with 3 and 7.
        /// </summary>
        public string GetSerialization()
        {
            var sb = new StringBuilder();

            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("LineItemMasterChunkID");

            writer.WriteStartElement("LineItemMasterID");
            writer.WriteString(LineItemMasterID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("ChunkIDS");
            foreach (long lChunk in m_alChunks)
            {
                writer.WriteStartElement("ChunkID");
                writer.WriteString(lChunk.ToString());
                writer.WriteEndElement();
            }
            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }
        public void LoadSerialization(string serialization)
        {
            var doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }
        /// <summary>
        /// LineItemMasterID is required and ChunkIDS is optional. Each child's text is parsed as a
        /// long without checking the element name. Values are appended to the current list, so
        /// loading twice into one instance repeats every chunk.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode n;
            
            n = node.SelectSingleNode("LineItemMasterID");
            LineItemMasterID = new Guid(n.InnerText);

            n = node.SelectSingleNode("ChunkIDS");
            if (n != null)
            {
                foreach (XmlNode c in n.ChildNodes)
                {
                    m_alChunks.Add(long.Parse(c.InnerText));
                }
            }
        }
    }

    /// <summary>
    /// XML-only list; each item is written as its own element under a LineItemMasterChunkIDList
    /// root.
    /// </summary>
    public class LineItemMasterChunkIDList : List<LineItemMasterChunkID>
    {
        public string GetSerialization()
        {
            var sb = new StringBuilder();

            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("LineItemMasterChunkIDList");

            foreach (LineItemMasterChunkID c in this)
            {
                writer.WriteRaw(c.GetSerialization());
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }
        /// <summary>
        /// Appends one item per child node of the root to any items already present.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            var doc = new XmlDocument();
            doc.LoadXml(sXML);

            foreach (XmlNode n in doc.DocumentElement.ChildNodes)
            {
                var c = new LineItemMasterChunkID();
                c.LoadSerialization(n);
                Add(c);
            }
        }
    }

    public class LineItemIDList : ArrayList { }
	
    /// <summary>
    /// Holds a parent line item Guid, which starts as Guid.Empty, and a non-generic list of child
    /// IDs whose element type the code does not fix.
    /// </summary>
    public class LineItemID
    {
        private Guid m_gParentLineItemID;
        private LineItemIDList m_alChildIDs;

        public LineItemID()
        {
		    m_gParentLineItemID = Guid.Empty;
			m_alChildIDs = new LineItemIDList();
        }
        public Guid ParentLineItemID
        {
            get
            {
                return m_gParentLineItemID;
            }
            set
            {
                m_gParentLineItemID = value;
            }
        }
        public LineItemIDList ChildIDs
        {
            get
            {
                return m_alChildIDs;
            }
            set
            {
                m_alChildIDs = value;
            }
        }
    }

    /// <summary>
    /// Snapshot of the hash strings and check digits of a clsLineItemMaster. HasData is true only
    /// when a parent was given to the constructor or a load set it.
    /// </summary>
    public class LineItemMasterHashCodes : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;
        private string m_sHashCode = null;
        private string m_sUnitConfigurationHashCode = null;
        private int m_iUnitConfigurationHashCodeCheckDigit;
        private bool m_bHasData = false;
        private string m_sUnitDrawingHashCode = null;
        private int m_iUnitDrawingHashCodeCheckDigit = 0;

        public LineItemMasterHashCodes()
        {

        }

        /// <summary>
        /// With a parent, copies its five values and also, as a side effect, gives each direct
        /// child line item a new LineItemHashCodes, which repeats the same step for its own
        /// children, so every item in the tree gets one. A null parent leaves every field at its
        /// default and HasData false.
        /// </summary>
        public LineItemMasterHashCodes(clsLineItemMaster oParent)
        {
            if (oParent != null)
            {
                m_bHasData = true;
                HashCode = oParent.HashCode;
                UnitConfigurationHashCode = oParent.UnitConfigurationHashCode;
                UnitConfigurationHashCodeCheckDigit = oParent.UnitConfigurationHashCheckDigit;
                UnitDrawingHashCode = oParent.UnitDrawingHashCode;
                UnitDrawingHashCodeCheckDigit = oParent.UnitDrawingHashCheckDigit;
                foreach (clsLineItem oChild in oParent.LineItems)
                {
                    oChild.LineItemHashCode = new LineItemHashCodes(oChild);
                }
            }
        }

        public bool HasData
        {
            get { return m_bHasData; }
            set { m_bHasData = value; }
        }
        public string HashCode
        {
            get { return m_sHashCode; }
            set { m_sHashCode = value; }
        }
        public string UnitConfigurationHashCode
        {
            get { return m_sUnitConfigurationHashCode; }
            set { m_sUnitConfigurationHashCode = value; }
        }
        public int UnitConfigurationHashCodeCheckDigit
        {
            get { return m_iUnitConfigurationHashCodeCheckDigit; }
            set { m_iUnitConfigurationHashCodeCheckDigit = value; }
        }
        public string UnitDrawingHashCode
        {
            get { return m_sUnitDrawingHashCode; }
            set { m_sUnitDrawingHashCode = value; }
        }
        public int UnitDrawingHashCodeCheckDigit
        {
            get { return m_iUnitDrawingHashCodeCheckDigit; }
            set { m_iUnitDrawingHashCodeCheckDigit = value; }
        }

        /// <summary>
        /// Passes null so the constructor leaves all line items alone, then copies the values; the
        /// fields are strings, ints and a bool, so the copy shares no mutable state.
        /// </summary>
        public LineItemMasterHashCodes Clone()
        {
            var d = new LineItemMasterHashCodes(null);
            d.HasData = HasData;
            d.HashCode = HashCode;
            d.UnitConfigurationHashCode = UnitConfigurationHashCode;
            d.UnitConfigurationHashCodeCheckDigit = UnitConfigurationHashCodeCheckDigit;
            d.UnitDrawingHashCode = UnitDrawingHashCode;
            d.UnitDrawingHashCodeCheckDigit = UnitDrawingHashCodeCheckDigit;
            return d;
        }
        /// <summary>
        /// UC and UCC hold the unit configuration hash and check digit, and UD and UDC the unit
        /// drawing ones. HasData is written as "True" or "False", which bool.Parse reads back. Null
        /// strings produce empty elements.
        /// </summary>
        public string GetSerialization()
        {
            var sb = new StringBuilder();

            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("LineItemMasterHashCodes");

            writer.WriteStartElement("HashCode");
            writer.WriteString(HashCode);
            writer.WriteEndElement();
            writer.WriteStartElement("HasData");
            writer.WriteString(HasData.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("UC");
            writer.WriteString(UnitConfigurationHashCode);
            writer.WriteEndElement();
            writer.WriteStartElement("UCC");
            writer.WriteString(UnitConfigurationHashCodeCheckDigit.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("UD");
            writer.WriteString(UnitDrawingHashCode);
            writer.WriteEndElement();
            writer.WriteStartElement("UDC");
            writer.WriteString(UnitDrawingHashCodeCheckDigit.ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }
        public void LoadSerialization(string serialization)
        {
            var doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }
        /// <summary>
        /// HashCode is optional and keeps its value when missing; every other element is required
        /// and throws when absent or when its text does not parse. Strings that were null when
        /// written come back as "".
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode n;

            n = node.SelectSingleNode("HashCode");
            if (n != null) HashCode = n.InnerText;
            n = node.SelectSingleNode("HasData");
            HasData = bool.Parse(n.InnerText);
            n = node.SelectSingleNode("UC");
            UnitConfigurationHashCode = n.InnerText;
            n = node.SelectSingleNode("UCC");
            UnitConfigurationHashCodeCheckDigit = int.Parse(n.InnerText);
            n = node.SelectSingleNode("UD");
            UnitDrawingHashCode = n.InnerText;
            n = node.SelectSingleNode("UDC");
            UnitDrawingHashCodeCheckDigit = int.Parse(n.InnerText);
        }
        /// <summary>
        /// Order is the version, HasData, HashCode, UC, UCC, UD, UDC. The check digits use plain
        /// Write rather than WriteOptimized, and the loader matches that with ReadInt32; the two
        /// sides must stay paired.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {

            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(HasData);
            writer.Write(HashCode);
            writer.Write(UnitConfigurationHashCode);
            writer.Write(UnitConfigurationHashCodeCheckDigit);
            writer.Write(UnitDrawingHashCode);
            writer.Write(UnitDrawingHashCodeCheckDigit);
            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            HasData = reader.ReadBoolean();
            HashCode = reader.ReadString();
            UnitConfigurationHashCode = reader.ReadString();
            UnitConfigurationHashCodeCheckDigit = reader.ReadInt32();
            UnitDrawingHashCode = reader.ReadString();
            UnitDrawingHashCodeCheckDigit = reader.ReadInt32();

            if (!CalledFromParent) ((System.IO.BinaryReader)reader).Close();
        }
    }

    /// <summary>
    /// Unit drawing hash and check digit for one line item. There is no parameterless constructor,
    /// so Clone passes null to build an empty instance.
    /// </summary>
    public class LineItemHashCodes : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;
        private bool m_bHasData;
        private string m_sUnitDrawingHashCode = null;
        private int m_iUnitDrawingHashCodeCheckDigit = 0;

        /// <summary>
        /// Does not attach itself to oParent; the caller does that. It only fills each child item's
        /// LineItemHashCode, and each of those does the same one level further down.
        /// </summary>
        public LineItemHashCodes(clsLineItem oParent)
        {
            if (oParent != null)
            {
                m_bHasData = true;
                UnitDrawingHashCode = oParent.UnitDrawingHashCode;
                UnitDrawingHashCodeCheckDigit = oParent.UnitDrawingHashCheckDigit;
                foreach (clsLineItem oChild in oParent.LineItems)
                {
                    oChild.LineItemHashCode = new LineItemHashCodes(oChild);
                }
            }
        }
        public bool HasData
        {
            get { return m_bHasData; }
            set { m_bHasData = value; }
        }
        public string UnitDrawingHashCode
        {
            get { return m_sUnitDrawingHashCode; }
            set { m_sUnitDrawingHashCode = value; }
        }
        public int UnitDrawingHashCodeCheckDigit
        {
            get { return m_iUnitDrawingHashCodeCheckDigit; }
            set { m_iUnitDrawingHashCodeCheckDigit = value; }
        }

        /// <summary>
        /// Null as the parent keeps the constructor from touching any line items before the values
        /// are copied.
        /// </summary>
        public LineItemHashCodes Clone()
        {
            var d = new LineItemHashCodes(null);
            d.HasData = HasData;
            d.UnitDrawingHashCode = UnitDrawingHashCode;
            d.UnitDrawingHashCodeCheckDigit = UnitDrawingHashCodeCheckDigit;
            return d;
        }
        public string GetSerialization()
        {
            var sb = new StringBuilder();

            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("LineItemHashCodes");

            writer.WriteStartElement("HasData");
            writer.WriteString(HasData.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("UD");
            writer.WriteString(UnitDrawingHashCode);
            writer.WriteEndElement();
            writer.WriteStartElement("UDC");
            writer.WriteString(UnitDrawingHashCodeCheckDigit.ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return sb.ToString();
        }
        public void LoadSerialization(string serialization)
        {
            var doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }
        /// <summary>
        /// All three elements are required; a missing one throws and leaves the fields read before
        /// it already set.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode n;

            n = node.SelectSingleNode("HasData");
            HasData = bool.Parse(n.InnerText);
            n = node.SelectSingleNode("UD");
            UnitDrawingHashCode = n.InnerText;
            n = node.SelectSingleNode("UDC");
            UnitDrawingHashCodeCheckDigit = int.Parse(n.InnerText);
        }
        /// <summary>
        /// Order is the version, HasData, the hash string, then the check digit written with plain
        /// Write, matching the ReadInt32 in LoadBinarySerialization.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {

            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(HasData);
            writer.Write(UnitDrawingHashCode);
            writer.Write(UnitDrawingHashCodeCheckDigit);
            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            HasData = reader.ReadBoolean();
            UnitDrawingHashCode = reader.ReadString();
            UnitDrawingHashCodeCheckDigit = reader.ReadInt32();

            if (!CalledFromParent) ((System.IO.BinaryReader)reader).Close();
        }
    }
}
