using System;
using System.Data;
using System.Data.SqlClient;
using System.Xml;
using System.Collections.Generic;
using System.Text;
using WeltaRia.WebCommon;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// This class represents all of the warrant information about
    /// the given quote.  It links to the Quote class via the QuoteID
    /// column.  Usually warranty information is only needed when
    /// there is an actual claim being filed against a quote.
    /// </summary>
    public class QuoteWarrantyInfo : WELLERIABinarySerialization
    {
        #region Private Member Variables
        /// <summary>
        /// binary serialization version number
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private int m_iID;
        private string m_sOriginalOrderID = "";
        private int m_iVintageMonth;
        private int m_iVintageYear;
        private bool m_bReorder;
        private List<QuoteWarrantyLineItem> m_lLineItems;
        #endregion

        #region Public Properties
        /// <summary>
        /// Unique Identifier in the table, this is auto
        /// generated
        /// </summary>
        public int ID
        {
            get
            {
                return m_iID;
            }
            set
            {
                m_iID = value;
            }
        }
        /// <summary>
        /// Holds the incoming order number from the last order
        /// </summary>
        public string OriginalOrderID
        {
            get
            {
                return m_sOriginalOrderID;
            }
            set
            {
                m_sOriginalOrderID = value;
            }
        }
        /// <summary>
        /// The month that the original quote was placed
        /// </summary>
        public int VintageMonth
        {
            get
            {
                return m_iVintageMonth;
            }
            set
            {
                m_iVintageMonth = value;
            }
        }
        /// <summary>
        /// The year that the quote was placed
        /// </summary>
        public int VintageYear
        {
            get
            {
                return m_iVintageYear;
            }
            set
            {
                m_iVintageYear = value;
            }
        }
        /// <summary>
        /// This is a checkbox which determines if the
        /// claim is being submitted due to a reorder situation.
        /// </summary>
        public bool ReOrder
        {
            get
            {
                return m_bReorder;
            }
            set
            {
                m_bReorder = value;
            }
        }
        /// <summary>
        /// The LineItem collection.
        /// </summary>
        public List<QuoteWarrantyLineItem> LineItems
        {
            get
            {
                return m_lLineItems;
            }
            set
            {
                m_lLineItems = value;
            }
        }
        /// <summary>
        /// Returns whether any data in this structure has not been initialized.
        /// </summary>
        public bool ContainsData
        {
            get
            {
                // Reorder is not tested, so an object whose only change is ReOrder still reports
                // no data.
                return !((m_sOriginalOrderID == "") && (m_iVintageMonth == 0) && (m_iVintageYear == 0) && (m_lLineItems.Count == 0));
            }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// The constructor, which instantiates the LineItems collection.
        /// </summary>
        public QuoteWarrantyInfo()
        {
            m_lLineItems = new List<QuoteWarrantyLineItem>();
        }
        #endregion

        #region Serialization
        /// <summary>
        /// This returns the XML serialization of this warranty info
        /// object.  Data which is default value, will not be serialized.
        /// </summary>
        public string GetSerialization()
        {
            // Only fields that differ from a fresh instance are written, so LoadSerialization must
            // treat a missing element as the default value.
            StringBuilder sXML = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sXML, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("WarrantyInfo");
            QuoteWarrantyInfo DefaultObject = new QuoteWarrantyInfo();

            if (DefaultObject.OriginalOrderID != OriginalOrderID)
            {
                writer.WriteStartElement("OriginalOrderNumber");
                writer.WriteAttributeString("Value", OriginalOrderID);
                writer.WriteEndElement();
            }
            if (DefaultObject.VintageMonth != VintageMonth)
            {
                writer.WriteStartElement("VintageMonth");
                writer.WriteAttributeString("Value", VintageMonth.ToString());
                writer.WriteEndElement();
            }
            if (DefaultObject.VintageYear != VintageYear)
            {
                writer.WriteStartElement("VintageYear");
                writer.WriteAttributeString("Value", VintageYear.ToString());
                writer.WriteEndElement();
            }
            if (DefaultObject.ReOrder != ReOrder)
            {
                writer.WriteStartElement("Reorder");
                // The flag is written as 1, and LoadSerialization treats only "1" as true.
                writer.WriteAttributeString("Value", Convert.ToInt32(ReOrder).ToString());
                writer.WriteEndElement();
            }

            if (LineItems.Count > 0)
            {
                QuoteWarrantyLineItem DefaultLineItemObject = new QuoteWarrantyLineItem();
                writer.WriteStartElement("LineItems");
                foreach (QuoteWarrantyLineItem lineItem in LineItems)
                {
                    writer.WriteStartElement("LineItem");

                    if (DefaultLineItemObject.LineNumber != lineItem.LineNumber)
                    {
                        // LineNumber is stored under LineNumberMajor and ItemNumber under
                        // LineNumberMinor; these names must match LoadSerialization and the table
                        // columns.
                        writer.WriteStartElement("LineNumberMajor"); writer.WriteAttributeString("Value", lineItem.LineNumber.ToString()); writer.WriteEndElement();
                    }
                    if (DefaultLineItemObject.ItemNumber != lineItem.ItemNumber)
                    {
                        writer.WriteStartElement("LineNumberMinor"); writer.WriteAttributeString("Value", lineItem.ItemNumber.ToString()); writer.WriteEndElement();
                    }
                    if (DefaultLineItemObject.Description != lineItem.Description)
                    {
                        // Series and Category1 are not written here, so they do not survive an XML
                        // round trip.
                        writer.WriteStartElement("Description"); writer.WriteAttributeString("Value", lineItem.Description); writer.WriteEndElement();
                    }
                    writer.WriteEndElement(); //LineItem
                }
                writer.WriteEndElement();//LineItems
            }
            writer.WriteEndElement(); //WarrantyInfo
            writer.Flush();
            writer.Close();
            return sXML.ToString();
        }
        /// <summary>
        /// Loads the serialization string into the class structure
        /// </summary>
        /// <param name="Serialization">XML serialization of the object, this is the same
        /// string that is returned from the GetSerialization func.</param>
        /// <returns>True if successful, otherwise false.</returns>
        public bool LoadSerialization(string Serialization)
        {
            XmlDocument SerializedDom = new XmlDocument();
            XmlNode DataRowNode;
            // Malformed XML makes LoadXml throw instead of returning false; the method never
            // returns false.
            SerializedDom.LoadXml(Serialization);
            XmlElement parent = SerializedDom.DocumentElement;

            DataRowNode = parent.SelectSingleNode("OriginalOrderNumber");
            if (DataRowNode != null)
            {
                // GetAttrValue returns null for a node with no attributes, which would set
                // OriginalOrderID to null.
                OriginalOrderID = GetAttrValue(DataRowNode, 0);
            }
            DataRowNode = parent.SelectSingleNode("VintageMonth");
            if (DataRowNode != null)
            {
                string v = GetAttrValue(DataRowNode, 0);
                // A node without attributes gives null here, and v.Length then throws.
                if (v.Length > 0)
                {
                    VintageMonth = int.Parse(v);
                }
            }
            DataRowNode = parent.SelectSingleNode("VintageYear");
            if (DataRowNode != null)
            {
                string v = GetAttrValue(DataRowNode, 0);
                if (v.Length > 0)
                {
                    VintageYear = int.Parse(v);
                }
            }
            DataRowNode = parent.SelectSingleNode("Reorder");
            if (DataRowNode != null)
            {
                string v = GetAttrValue(DataRowNode, 0);
                if (v.Length > 0)
                {
                    ReOrder = (v == "1");
                }
            }
            DataRowNode = parent.SelectSingleNode("LineItems");
            if (DataRowNode != null)
            {
                // Line items are appended to the existing list, so loading into an object that
                // already holds items adds to them.
                foreach (XmlNode child in DataRowNode.ChildNodes)
                {
                    QuoteWarrantyLineItem li = new QuoteWarrantyLineItem();
                    XmlNode LIRowNode;
                    LIRowNode = child.SelectSingleNode("LineNumberMajor");
                    if (LIRowNode != null)
                    {
                        string v = GetAttrValue(LIRowNode, 0);
                        if (v.Length > 0)
                        {
                            li.LineNumber = int.Parse(v);
                        }
                    }
                    LIRowNode = child.SelectSingleNode("LineNumberMinor");
                    if (LIRowNode != null)
                    {
                        string v = GetAttrValue(LIRowNode, 0);
                        if (v.Length > 0)
                        {
                            li.ItemNumber = int.Parse(v);
                        }
                    }
                    LIRowNode = child.SelectSingleNode("Description");
                    if (LIRowNode != null)
                    {
                        li.Description = GetAttrValue(LIRowNode, 0);
                    }
                    this.LineItems.Add(li);
                }
            }
            return true;
        }
        /// <summary>
        /// Parses the XmlNode's Value section and returns it as a string.
        /// </summary>
        /// <param name="node">The node to parse.</param>
        /// <param name="Count">Counter for what attribute in the list to grab.</param>
        private string GetAttrValue(XmlNode node, int Count)
        {
            XmlNamedNodeMap named = node.Attributes;

            if (named.Count > 0)
            {
                // Attributes are picked by position, so the value must be the node's first
                // attribute; the name is not checked.
                return named.Item(Count).Value;
            }
            else
            {
                return null;
            }
        }
        #endregion

        #region DAL Methods
        /// <summary>
        /// Command string.
        /// </summary>
        /// <param name="ForSpecificQuote">Is this command string for a SP where you are requesting
        /// the WarrantyInfo for a specific quote?</param>
        /// <returns>A string containing the SQL command.</returns>
        public static string CommandString(bool ForSpecificQuote)
        {
            string CommandString = "";

            CommandString = "Select ID, QuoteID, OriginalOrderNumber, OriginalVintageMonth, OriginalVintageYear, Reorder";
            if (ForSpecificQuote)
            {
                CommandString = CommandString + " from QuoteWarrantyInfo where QuoteID = @QuoteID";
            }
            else
            {
                // The always-false filter returns no rows, only the column layout, e.g. for
                // building an empty table to insert into.
                CommandString = CommandString + " from QuoteWarrantyInfo where 1=0 ";
            }
            return CommandString;
        }
        /// <summary>
        /// Fills the datarow passed in by reference with the data in this class.
        /// </summary>
        /// <param name="WarrantyDataRow">The datarow to fill.</param>
        public void FillWarrantyInfoRow(ref DataRow WarrantyDataRow)
        {
            WarrantyDataRow["OriginalOrderNumber"] = OriginalOrderID;
            WarrantyDataRow["OriginalVintageMonth"] = VintageMonth;
            WarrantyDataRow["OriginalVintageYear"] = VintageYear;
            // The bool is stored as 0 or 1.
            WarrantyDataRow["Reorder"] = Convert.ToInt32(ReOrder);
        }
        /// <summary>
        /// Takes a reference to a sqldatareader and loads all its fields into the class variables.
        /// </summary>
        /// <param name="myReader">SqlDataReader.</param>
        public void LoadWarrantyInfo(SqlDataReader myReader)
        {
            if (myReader["ID"] != DBNull.Value)
            {
                // The value goes through string parsing, so a non-integer column value throws.
                ID = int.Parse(myReader["ID"].ToString());
            }
            if (myReader["OriginalOrderNumber"] != DBNull.Value)
            {
                // The text is trimmed, so padding from fixed-width columns is not kept.
                OriginalOrderID = myReader["OriginalOrderNumber"].ToString().Trim();
            }
            if (myReader["OriginalVintageMonth"] != DBNull.Value)
            {
                VintageMonth = int.Parse(myReader["OriginalVintageMonth"].ToString());
            }
            if (myReader["OriginalVintageYear"] != DBNull.Value)
            {
                VintageYear = int.Parse(myReader["OriginalVintageYear"].ToString());
            }
            if (myReader["Reorder"] != DBNull.Value)
            {

                ReOrder = Convert.ToBoolean(myReader["Reorder"]);

            }
        }
        #endregion

        #region Binary serialization methods
        /// <summary>
        /// Create and return a new byte array representing the serialization of this object's properties and values.
        /// </summary>
        /// <param name="writer">Output to write serialization data to</param>
        /// <param name="CalledFromParent">If true, do not flush or close the writer; otherwise do so.</param>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //always write a version first so that code can handle multiple versions
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // Fields must be read back in exactly this order and with the same encodings; any
            // change needs a new version number.
            writer.Write(ID);
            // The line items are nested as their own byte array with its own version and count.
            writer.Write(QuoteWarrantyLineItem.GetBinarySerialization(LineItems));
            writer.Write(OriginalOrderID);
            writer.Write(ReOrder);
            writer.WriteOptimized(VintageMonth);
            writer.WriteOptimized(VintageYear);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Take the input byte array and load it into the properties and values of this object.
        /// </summary>
        /// <param name="reader">Input byte serialization to load from</param>
        /// <param name="CalledFromParent">If true, do not close the reader after reading; otherwise do so.</param>
        /// <exception cref="Exception">The serialization structure does not match what is expected by the current assembly.</exception>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                // Only the exact version is accepted; there is no path for older data.
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            ID = reader.ReadInt32();
            // Reads the nested byte array written by QuoteWarrantyLineItem.GetBinarySerialization.
            LineItems = QuoteWarrantyLineItem.LoadBinarySerialization(reader.ReadByteArray());
            OriginalOrderID = reader.ReadString();
            ReOrder = reader.ReadBoolean();
            VintageMonth = reader.ReadOptimizedInt32();
            VintageYear = reader.ReadOptimizedInt32();

            // The reader is closed only at the top level, so a parent can go on reading after this
            // object.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
        #endregion
    }

    /// <summary>
    /// This class represents all of the warrant Line Item information
    /// about the given quote LineItem.  It links to the QuoteWarrantyInfo class via the 
    /// QuoteLineItemInfoID column.  Usually warranty line item information is only 
    /// needed when there is an actual claim being filed against a quote line item.
    /// </summary>
    public class QuoteWarrantyLineItem : WELLERIABinarySerialization
    {
        #region Private Member Variables
        /// <summary>
        /// binary serialization version number
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        int m_iID;
        int m_iLineNumber;
        int m_iItemNumber;
        string m_sDescription = "";
        string m_sSeries = "";
        string m_sCategory1 = "";
        #endregion

        #region Public Properties
        /// <summary>
        /// Unique ID field.
        /// </summary>
        public int ID
        {
            get
            {
                return m_iID;
            }
            set
            {
                m_iID = value;
            }
        }
        /// <summary>
        /// Stored and serialized as LineNumberMajor.
        /// </summary>
        public int LineNumber
        {
            get
            {
                return m_iLineNumber;
            }
            set
            {
                m_iLineNumber = value;
            }
        }
        /// <summary>
        /// Stored and serialized as LineNumberMinor.
        /// </summary>
        public int ItemNumber
        {
            get
            {
                return m_iItemNumber;
            }
            set
            {
                m_iItemNumber = value;
            }
        }
        /// <summary>
        /// A brief description of what this line item consists of.
        /// </summary>
        public string Description
        {
            get
            {
                return m_sDescription;
            }
            set
            {
                m_sDescription = value;
            }
        }
        public string Series
        {
            get
            {
                return m_sSeries;
            }
            set
            {
                m_sSeries = value;
            }
        }
        public string Category1
        {
            get
            {
                return m_sCategory1;
            }
            set
            {
                m_sCategory1 = value;
            }
        }
        #endregion

        #region DAL methods
        /// <summary>
        /// Returns a command string.
        /// </summary>
        /// <param name="ForSpecificQuoteWarrantyInfo">Is this command string for a SP where you are retreiving
        /// all line items for a specific Quote Warranty Info?</param>
        public static string CommandString(bool ForSpecificQuoteWarrantyInfo)
        {
            string CommandString = "";

            // Series and Category1 are not selected, so database loads leave them at their
            // defaults.
            CommandString = "Select ID, QuoteWarrantyInfoID, LineNumberMajor, LineNumberMinor, Description";
            if (ForSpecificQuoteWarrantyInfo)
            {
                CommandString = CommandString + " from QuoteWarrantyInfoLineItems where QuoteWarrantyInfoID = @QuoteWarrantyInfoID";
            }
            else
            {
                CommandString = CommandString + " from QuoteWarrantyInfoLineItems where 1=0 ";
            }
            return CommandString;
        }
        /// <summary>
        /// Fills the datarow sent in by reference with the data in this class.
        /// </summary>
        /// <param name="WarrantyDataRow">The datarow to fill.</param>
        public void FillWarrantyInfoLineItemRow(ref DataRow WarrantyDataRow)
        {
            WarrantyDataRow["LineNumberMajor"] = LineNumber;
            WarrantyDataRow["LineNumberMinor"] = ItemNumber;
            WarrantyDataRow["Description"] = Description;
        }
        /// <summary>
        /// Takes a reference to a populated sqldatareader and sets its values to the class variables.
        /// </summary>
        /// <param name="myReader">SqlDataReader to pull data from.</param>
        public void LoadWarrantyInfoLineItem(SqlDataReader myReader)
        {
            if (myReader["ID"] != DBNull.Value)
            {
                ID = int.Parse(myReader["ID"].ToString());
            }
            if (myReader["LineNumberMajor"] != DBNull.Value)
            {
                LineNumber = int.Parse(myReader["LineNumberMajor"].ToString());
            }
            if (myReader["LineNumberMinor"] != DBNull.Value)
            {
                ItemNumber = int.Parse(myReader["LineNumberMinor"].ToString());
            }
            if (myReader["Description"] != DBNull.Value)
            {
                Description = myReader["Description"].ToString().Trim();
            }
        }

        #endregion

        /// <summary>
        /// Override method for hashcode since the equals method is being overwritten.
        /// </summary>
        /// <returns>The hash of ID.</returns>
        public override int GetHashCode()
        {
            // Equality compares ID alone, so the hash is taken from ID too.
            return ID.GetHashCode();
        }

        /// <summary>
        /// Determine if two instances contain the same data.
        /// </summary>
        /// <param name="obj">Object</param>
        /// <returns>True if the objects contain the same key field values.</returns>
        public override bool Equals(object obj)
        {
            if (!(obj is QuoteWarrantyLineItem))
            {
                return false;
            }
            else
            {
                // Only ID is compared; two unsaved items, both with ID 0, count as equal.
                return (((QuoteWarrantyLineItem)obj).ID == this.ID);
            }
        }
        #region Binary serialization methods
        /// <summary>
        /// Create and return a new byte array representing the serialization of this object's properties and values.
        /// </summary>
        /// <param name="writer">Output to write serialization data to</param>
        /// <param name="CalledFromParent">If true, do not flush or close the writer; otherwise do so.</param>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //always write a version first so that code can handle multiple versions
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // The order is Category1, Description, ID, ItemNumber, LineNumber, Series, and
            // LoadBinarySerialization must read it in the same order.
            writer.Write(Category1);
            writer.Write(Description);
            writer.Write(ID);
            writer.Write(ItemNumber);
            writer.Write(LineNumber);
            writer.Write(Series);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Take the input byte array and load it into the properties and values of this object.
        /// </summary>
        /// <param name="reader">Input byte serialization to load from</param>
        /// <param name="CalledFromParent">If true, do not close the reader after reading; otherwise do so.</param>
        /// <exception cref="Exception">The serialization structure does not match what is expected by the current assembly.</exception>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            Category1 = reader.ReadString();
            Description = reader.ReadString();
            ID = reader.ReadInt32();
            ItemNumber = reader.ReadInt32();
            LineNumber = reader.ReadInt32();
            Series = reader.ReadString();

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// Create and return a byte array representing the serialization of the input collection.
        /// </summary>
        /// <param name="data">Input data to serialize.</param>
        /// <returns>Byte array of serialized data.</returns>
        public static byte[] GetBinarySerialization(List<QuoteWarrantyLineItem> data)
        {
            //wrap this call up in a serialization writer in case we ever want to change the serialization format

            SerializationWriter writer = new SerializationWriter();

            //always write a version first so that code can handle multiple versions
            writer.WriteOptimized(1);
            // The count is written before the items so the reader can size its list and know how
            // many to read.
            writer.WriteOptimized(data.Count);
            foreach (QuoteWarrantyLineItem obj in data)
            {
                // A null entry throws, and bytes already written are discarded with the writer.
                if (obj != null)
                {
                    ((IWTSBinarySerialization)obj).GetBinarySerialization(writer);
                }
                else
                {
                    throw new Exception("objects in this collection must inherit from IWTSBinarySerialization");
                }
            }
            return SerializationWriter.ReturnData(writer, false);
        }

        /// <summary>
        /// Read a byte array of serialized data and return a collection of object(s).
        /// </summary>
        /// <param name="data">Input data to load into collection.</param>
        /// <returns>Byte array of serialized data.</returns>
        /// <exception cref="Exception">Data is not in expected format.</exception>
        public static List<QuoteWarrantyLineItem> LoadBinarySerialization(byte[] data)
        {
            //wrap this call up in a serialization reader in case we ever want to change the serialization format

            SerializationReader reader = new SerializationReader(data);

            // The list version is checked against the item constant; both are written as 1 today,
            // so changing one without the other breaks reading.
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            int iCount = reader.ReadOptimizedInt32();
            List<QuoteWarrantyLineItem> list = new List<QuoteWarrantyLineItem>(iCount);

            for (int i = 0; i < iCount; i++)
            {
                QuoteWarrantyLineItem obj = new QuoteWarrantyLineItem();
                // Each item shares this reader with CalledFromParent false, so the base class
                // decides whether the reader gets closed after each item.
                obj.LoadBinarySerialization(reader);
                list.Add(obj);
            }
            reader.Close();
            return list;
        }
        #endregion
    }

    /// <summary>
    /// List of QuoteWarrantyLineItemInfo with XML serialization; binary handling comes from the
    /// base class, using the version and child type given below.
    /// </summary>
    public class QuoteWarrantyLineItemInfoList : WELLERIABinarySerializationList<QuoteWarrantyLineItemInfo>
    {
        /// <summary>
        /// binary serialization version number
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Get the xml serialization of all the items in this registry.
        /// </summary>
        /// <returns>Serialized string.</returns>
        public string GetSerialization()
        {
            CultureInfo Culture = CultureInfo.InvariantCulture;
            StringBuilder sXML = new StringBuilder();
            XmlWriter Writer = XmlWriter.Create(sXML, XmlSettingHelper.GetSettings());
            Writer.WriteStartElement("QuoteWarrantyLineItemInfoList");

            foreach (QuoteWarrantyLineItemInfo oQWLI in this)
            {
                // Each item's XML is written raw, so its text must be a well-formed fragment; it
                // goes in unescaped.
                Writer.WriteRaw(oQWLI.GetSerialization());
            }
            Writer.WriteEndElement();
            Writer.Flush();
            Writer.Close();
            return sXML.ToString();
        }
        /// <summary>
        /// Load this object's fields with data from the input serialization node.
        /// </summary>
        /// <param name="sXML">Serialization</param>
        public void LoadSerialization(string sXML)
        {
            CultureInfo Culture = CultureInfo.InvariantCulture;
            XmlDocument LOGMasterXML = new XmlDocument();
            LOGMasterXML.LoadXml(sXML);
            // Every child node of the root, including any whitespace or comment node, becomes an
            // item.
            foreach (XmlNode RootNode in LOGMasterXML.DocumentElement.ChildNodes)
            {
                QuoteWarrantyLineItemInfo oQWLI = new QuoteWarrantyLineItemInfo();
                oQWLI.LoadSerialization(RootNode);
                this.Add(oQWLI);
            }
        }

        #region Binary serialization methods
        /// <summary>
        /// Return the serialization version for the list (not item) type.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }
        /// <summary>
        /// Return the object Type of the child items.
        /// </summary>
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(QuoteWarrantyLineItemInfo);
            }
        }
        #endregion
    }

    /// <summary>
    /// Warranty data for one quote line item. Its XML form stores values as element text, not Value
    /// attributes.
    /// </summary>
    public class QuoteWarrantyLineItemInfo : WELLERIABinarySerialization
    {
        /// <summary>
        /// binary serialization version number
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public int LineNumber { get; set; }

        public Guid LineItemID { get; set; }
        public int LIMItemID { get; set; }

        public int LIMLineNumber { get; set; }

        public string Description { get; set; }

        public string Series { get; set; }

        public string Category1 { get; set; }

        public string ExtraField7 { get; set; }

        public string ExtraField8 { get; set; }

        public Guid LineItemMasterID { get; set; }

        public bool ReorderFlag { get; set; }

        /// <summary>
        /// Get the xml serialization of this class.
        /// </summary>
        /// <returns>Serialized string.</returns>
        public string GetSerialization()
        {
            QuoteWarrantyLineItemInfo DefaultObject = new QuoteWarrantyLineItemInfo();
            StringBuilder sXML = new StringBuilder();
            XmlWriter Writer = XmlWriter.Create(sXML, XmlSettingHelper.GetSettings());
            IFormatProvider Format = CultureInfo.InvariantCulture;
            Writer.WriteStartElement("QuoteWarrantyLineItemInfo");

            if (DefaultObject.LineNumber != this.LineNumber)
            {
                Writer.WriteStartElement("LineNumber");
                Writer.WriteString(this.LineNumber.ToString());
                Writer.WriteEndElement();
            }
            if (DefaultObject.LineItemID != this.LineItemID)
            {
                Writer.WriteStartElement("LineItemID");
                Writer.WriteString(this.LineItemID.ToString());
                Writer.WriteEndElement();
            }
            if (DefaultObject.LIMItemID != this.LIMItemID)
            {
                Writer.WriteStartElement("LIMItemID");
                Writer.WriteString(this.LIMItemID.ToString());
                Writer.WriteEndElement();
            }
            if (DefaultObject.LIMLineNumber != this.LIMLineNumber)
            {
                Writer.WriteStartElement("LIMLineNumber");
                Writer.WriteString(this.LIMLineNumber.ToString());
                Writer.WriteEndElement();
            }
            // string.Equals is used because these strings are null by default; a null value is not
            // written, and ToString on it is never reached.
            if (!string.Equals(DefaultObject.Description, this.Description))
            {
                Writer.WriteStartElement("Description");
                Writer.WriteString(this.Description.ToString());
                Writer.WriteEndElement();
            }
            if (!string.Equals(DefaultObject.Series, this.Series))
            {
                Writer.WriteStartElement("Series");
                Writer.WriteString(this.Series.ToString());
                Writer.WriteEndElement();
            }
            if (!string.Equals(DefaultObject.Category1, this.Category1))
            {
                Writer.WriteStartElement("Category1");
                Writer.WriteString(this.Category1.ToString());
                Writer.WriteEndElement();
            }
            if (!string.Equals(DefaultObject.ExtraField7, this.ExtraField7))
            {
                // ExtraField7 is stored under the element ExtraField6 and ExtraField8 under
                // ExtraField7; LoadSerialization uses the same mapping, so both must change
                // together.
                Writer.WriteStartElement("ExtraField6");
                Writer.WriteString(this.ExtraField7.ToString());
                Writer.WriteEndElement();
            }
            if (!string.Equals(DefaultObject.ExtraField8, this.ExtraField8))
            {
                Writer.WriteStartElement("ExtraField7");
                Writer.WriteString(this.ExtraField8.ToString());
                Writer.WriteEndElement();
            }
            if (DefaultObject.LineItemMasterID != this.LineItemMasterID)
            {
                Writer.WriteElementString("LineItemMasterID", this.LineItemMasterID.ToString());
            }
            if (DefaultObject.ReorderFlag != this.ReorderFlag)
            {
                // Written with invariant culture as True or False, which Convert.ToBoolean reads
                // back.
                Writer.WriteElementString("ReorderFlag", ReorderFlag.ToString(Format));
            }
            Writer.WriteEndElement();
            Writer.Flush();
            Writer.Close();
            return sXML.ToString();
        }

        /// <summary>
        /// Loads the serialization string into the class structure
        /// </summary>
        /// <param name="serialization">XML serialization of the object, this is the same
        /// string that is returned from the GetSerialization func.</param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads the serialization string into the class structure
        /// </summary>
        /// <param name="node">XML node of the serialization of the object, this is the same
        /// string that is returned from the GetSerialization func.</param>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider Format = CultureInfo.InvariantCulture;
            // Unknown element names are ignored, and missing ones leave their defaults.
            foreach (XmlNode RootNode in node.ChildNodes)
            {
                switch (RootNode.Name)
                {
                    case "LineNumber":
                        this.LineNumber = Convert.ToInt32(RootNode.InnerText);
                        break;
                    case "LineItemID":
                        // Text that is not a GUID throws FormatException.
                        this.LineItemID = new Guid(RootNode.InnerText);
                        break;
                    case "LIMItemID":
                        this.LIMItemID = Convert.ToInt32(RootNode.InnerText);
                        break;
                    case "LIMLineNumber":
                        this.LIMLineNumber = Convert.ToInt32(RootNode.InnerText);
                        break;
                    case "Description":
                        this.Description = RootNode.InnerText;
                        break;
                    case "Series":
                        this.Series = RootNode.InnerText;
                        break;
                    case "Category1":
                        this.Category1 = RootNode.InnerText;
                        break;
                    case "ExtraField6":
                        this.ExtraField7 = RootNode.InnerText;
                        break;
                    case "ExtraField7":
                        this.ExtraField8 = RootNode.InnerText;
                        break;
                    case "LineItemMasterID":
                        this.LineItemMasterID = new Guid(RootNode.InnerText);
                        break;
                    case "ReorderFlag":
                        this.ReorderFlag = Convert.ToBoolean(RootNode.InnerText, Format);
                        break;
                }
            }
        }

        #region Binary serialization methods
        /// <summary>
        /// Create and return a new byte array representing the serialization of this object's properties and values.
        /// </summary>
        /// <param name="writer">Output to write serialization data to</param>
        /// <param name="CalledFromParent">If true, do not flush or close the writer; otherwise do so.</param>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //always write a version first so that code can handle multiple versions
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // The order and the optimized or plain encoding of each field must match
            // LoadBinarySerialization; Category1 and the extra fields use optimized string forms,
            // Description and Series plain ones.
            writer.WriteOptimized(LineNumber);
            writer.Write(LineItemID);
            writer.WriteOptimized(LIMItemID);
            writer.WriteOptimized(LIMLineNumber);
            writer.Write(Description);
            writer.Write(Series);
            writer.WriteOptimized(Category1);
            writer.WriteOptimized(ExtraField7);
            writer.WriteOptimized(ExtraField8);
            writer.Write(LineItemMasterID);
            writer.Write(ReorderFlag);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Take the input byte array and load it into the properties and values of this object.
        /// </summary>
        /// <param name="reader">Input byte serialization to load from</param>
        /// <param name="CalledFromParent">If true, do not close the reader after reading; otherwise do so.</param>
        /// <exception cref="Exception">The serialization structure does not match what is expected by the current assembly.</exception>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            LineNumber = reader.ReadOptimizedInt32();
            LineItemID = reader.ReadGuid();
            LIMItemID = reader.ReadOptimizedInt32();
            LIMLineNumber = reader.ReadOptimizedInt32();
            Description = reader.ReadString();
            Series = reader.ReadString();
            // Must use the optimized read to match WriteOptimized in GetBinarySerialization.
            Category1 = reader.ReadOptimizedString();
            ExtraField7 = reader.ReadOptimizedString();
            ExtraField8 = reader.ReadOptimizedString();
            LineItemMasterID = reader.ReadGuid();
            ReorderFlag = reader.ReadBoolean();

            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
        #endregion
    }
}
