/*
 * Holds one product configuration record and converts it to and from two formats. The record
 * covers names, three prices, group and brand IDs, compressed BOM, drawing and unit-configuration
 * bytes, three price-modifier lists, line attributes and context values. GetBinarySerialization
 * and LoadBinarySerialization write and read a versioned binary stream in one fixed field order.
 * WriteSerialization and LoadSerialization write and read XML with one named element per field;
 * the reader finds elements by name, so their order does not matter. The constructor must run
 * first, because both binary paths and the XML price-modifier loads fill lists that already exist
 * rather than creating them.
 */
using System;
using System.Data;
using System.Text;
using System.Linq;
using System.Xml;


using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;
using System.Drawing;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Serializable, with binary layout defined by the two overrides of the base class below;
    /// BackColor, Status, RunTime, ConfiguratorClass and OriginalHashCode appear in neither format,
    /// so they are lost on a round trip.
    /// </summary>
    [Serializable]
    /// <summary>
    /// This class represents an instance of a Product Configuration (PK Test)
    /// </summary>
    public class PKTest : WELLERIABinarySerialization
    {
        /// <summary>
        /// The Name setter stores a string of any length; nothing in this class checks this limit.
        /// </summary>
        public const int MAX_LEN_NAME = 100;

        private int m_iPKTestID = 0;
        private string m_sName = null;
        private double m_fPrice = 0.0;
        private int m_iPKTestGroupID = 0;

        private string m_sPKTestGroupName = null;

        /// <summary>
        /// Holds the unit configuration as compressed bytes; null means none. UnitConfiguration
        /// compresses and decompresses on access, and UnitConfigurationNative exposes the raw
        /// bytes.
        /// </summary>
        private byte[] m_btUnitConfiguration = null;

        private int m_iPKVersion = 0;

        /// <summary>
        /// The constructor creates both lists. The binary loader and the XML loader fill these
        /// instances in place, so they must not be null when either runs.
        /// </summary>
        private PKTestPriceModList m_alPKTestPriceModList = null;
        private PKTestPriceModList m_alPKTestPriceModCustomerList = null;

        private bool m_bSyncPrice = false;
        private string m_sComment = null;
        /// <summary>
        /// Compressed BOM text; null when the BOM is empty or unset.
        /// </summary>
        private byte[] m_btBOM = null;

        /// <summary>
        /// Compressed UTF-8 bytes of the drawing text.
        /// </summary>
        private byte[] m_btDrawing = null;

        private int m_iMaxRunTime = 0;
        private string m_sProductCode = null;

        private double m_fPriceCustomer = 0.0;

        private int m_iPartNumber = 0;

        private bool m_bBOMOverRide = false;

        /// <summary>
        /// XML writes this only when it is above zero. The XML loader parses straight into this
        /// field, so text that does not parse sets it to 0.
        /// </summary>
        private int m_iBrandID = 0;

        public bool EDIImported { get; set; }

        /// <summary>
        /// The binary loader fills the existing instance, while the XML loader replaces it with a
        /// new list.
        /// </summary>
        private NameValue.clsNameValueList m_oLinePKAttributes = null;

        private const Int16 m_iBinarySerializeVersion = 1;

        public string QuoteNumber { get; set; }

        public BusinessSegment BusinessSegment { get; set; }

        public string MarketSegmentID { get; set; }
        public Guid ClientID { get; set; }

        /// <summary>
        /// In XML this is stored as CDATA under the element QASnapshotCData.
        /// </summary>
        public string QASnapshot { get; set; }

        public string Status { get; set; }

        public double RunTime { get; set; }

        public Color BackColor { get; set; }

        // Used to persist the display names for a WxH DisplayPair
        public string WidthDisplayName { get; set; }
        public string HeightDisplayName { get; set; }

        public NomenclaturePKTestResultData NomenclaturePKTestData { get; set; }

        /// <summary>
        /// Null means no baseline session. Binary stores it with a nullable marker, and XML omits
        /// the element when it is null.
        /// </summary>
        public int? BaselineSessionID { get; set; }

        /// <summary>
        /// Stored as its integer value in both formats.
        /// </summary>
        public WebConfiguratorContext ConfiguratorContext { get; set; }

        /// <summary>
        /// Writes version 1 first, then every field in a fixed order that LoadBinarySerialization
        /// reads back field for field. Any added, removed or reordered field must change both
        /// methods together, because the reader has no field names to resync on.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            const Int16 SerializationVersion = 1;
            writer.WriteOptimized(SerializationVersion);

            // The nested lists write into the same writer, so their bytes sit inline between the
            // fields around them.
            m_alPKTestPriceModCustomerList.GetBinarySerialization(writer);
            m_alPKTestPriceModList.GetBinarySerialization(writer);
            writer.Write(m_bBOMOverRide);
            writer.Write(m_bSyncPrice);
            // The raw compressed bytes are written, not the decompressed strings.
            writer.Write(m_btBOM);
            writer.Write(m_btDrawing);
            writer.Write(m_btUnitConfiguration);
            writer.Write(m_fPrice);
            writer.Write(m_fPriceCustomer);
            writer.Write(m_iBrandID);
            writer.Write(m_iMaxRunTime);
            writer.Write(m_iPartNumber);
            writer.Write(m_iPKTestGroupID);
            // The group name sits between the group ID and PKTestID, and the reader expects it
            // there.
            writer.Write(m_sPKTestGroupName);
            writer.Write(m_iPKTestID);
            writer.Write(m_iPKVersion);
            m_oLinePKAttributes.GetBinarySerialization(writer);
            writer.Write(m_sComment);
            writer.Write(m_sName);
            writer.Write(m_sProductCode);
            writer.Write(EDIImported);
            writer.Write(WidthDisplayName);
            writer.Write(HeightDisplayName);
            writer.WriteNullable(this.BaselineSessionID);

            // The enum is written as its Int32 value; the reader casts it back without checking
            // that the value is defined.
            writer.Write( (Int32)this.ConfiguratorContext);

            writer.Write(QASnapshot);
            writer.Write(ClientID);

            // A presence flag comes before the optional object: true followed by its data, or
            // false alone. The reader uses the flag to decide whether to build a BusinessSegment.
            if(this.BusinessSegment != null)
            {
                writer.Write(true);
                this.BusinessSegment.GetBinarySerialization(writer);
            }
            else
            {
                writer.Write(false);
            }

            writer.Write(this.MarketSegmentID);
            writer.Write(this.DealerPrice);


            // DealerDiscounts must be non-null here; the constructor sets it, but the public
            // setter accepts null.
            DealerDiscounts.GetBinarySerialization(writer);

            writer.Write(QuoteNumber);

            // Same presence-flag scheme as BusinessSegment.
            if (this.NomenclaturePKTestData != null)
            {
                writer.Write(true);
                this.NomenclaturePKTestData.GetBinarySerialization(writer);
            }
            else
            {
                writer.Write(false);
            }        

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }


        /// <summary>
        /// Reads the fields in exactly the order GetBinarySerialization wrote them. The version
        /// check runs before any field is assigned, so a stream with another version throws and
        /// leaves this object unchanged.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 SerializationVersion = 1;

            if (reader.ReadOptimizedInt16() != SerializationVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage()); 
            }

            // Fills the lists created by the constructor rather than new instances.
            m_alPKTestPriceModCustomerList.LoadBinarySerialization(reader);
            m_alPKTestPriceModList.LoadBinarySerialization(reader);
            m_bBOMOverRide = reader.ReadBoolean();
            m_bSyncPrice = reader.ReadBoolean();
            m_btBOM = reader.ReadByteArray();
            m_btDrawing = reader.ReadByteArray();
            m_btUnitConfiguration = reader.ReadByteArray();
            m_fPrice = reader.ReadDouble();

            m_fPriceCustomer = reader.ReadDouble();
            m_iBrandID = reader.ReadInt32();
            m_iMaxRunTime = reader.ReadInt32();
            m_iPartNumber = reader.ReadInt32();
            m_iPKTestGroupID = reader.ReadInt32();
            m_sPKTestGroupName = reader.ReadString();
            m_iPKTestID = reader.ReadInt32();
            m_iPKVersion = reader.ReadInt32();
            m_oLinePKAttributes.LoadBinarySerialization(reader);
            m_sComment = reader.ReadString();
            m_sName = reader.ReadString();
            m_sProductCode = reader.ReadString();
            EDIImported = reader.ReadBoolean();
            WidthDisplayName = reader.ReadString();
            HeightDisplayName = reader.ReadString();
            this.BaselineSessionID = reader.ReadNullableInt32();

            this.ConfiguratorContext = (WebConfiguratorContext)reader.ReadInt32();
            
            QASnapshot = reader.ReadString();

            ClientID = reader.ReadGuid();
           
            // When the flag is false, the current BusinessSegment is kept rather than set to null.
            if (reader.ReadBoolean())
            {
                this.BusinessSegment = new BusinessSegment();
                this.BusinessSegment.LoadBinarySerialization(reader);
            }

            this.MarketSegmentID = reader.ReadString();
            this.DealerPrice = reader.ReadDouble();
            DealerDiscounts.LoadBinarySerialization(reader);

            this.QuoteNumber = reader.ReadString();


            // When the flag is false, NomenclaturePKTestData keeps its current value.
            if (reader.ReadBoolean())
            {
                this.NomenclaturePKTestData = new NomenclaturePKTestResultData();
                this.NomenclaturePKTestData.LoadBinarySerialization(reader);
            }


            // A nested load leaves the reader open so the parent can go on reading its own fields;
            // only a top-level load closes it.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// Creates the price-modifier, dealer-discount and attribute lists so that both serializers
        /// can use them without null checks. MarketSegmentID and QuoteNumber start empty rather
        /// than null because WriteSerialization writes both without a null check, and calls
        /// ToString on QuoteNumber. ClientID stays Guid.Empty and BusinessSegment stays null until
        /// set.
        /// </summary>
        public PKTest() : base()
        {
            m_alPKTestPriceModList = new PKTestPriceModList();
            m_alPKTestPriceModCustomerList = new PKTestPriceModList();
            m_oLinePKAttributes = new NameValue.clsNameValueList(); ;
            m_iMaxRunTime = 0;
            EDIImported = false;
            BaselineSessionID = null;
            this.ConfiguratorContext = WebConfiguratorContext.None;

            MarketSegmentID = "";

            DealerDiscounts = new PKTestPriceModList();

            QuoteNumber = string.Empty;
        }

        #region "Properties"

        /// <summary>
        /// This is a flag to mark whether or not the BOM has been manually updated from the 
        /// copied original PK Test
        /// </summary>
        public bool BOMOverRide
        {
            get { return m_bBOMOverRide; }
            set { m_bBOMOverRide = value; }
        }

        public int PKTestID
        {
            get { return m_iPKTestID; }
            set { m_iPKTestID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public double Price
        {
            get { return m_fPrice; }
            set { m_fPrice = value; }
        }

        public double PriceCustomer
        {
            get { return m_fPriceCustomer; }
            set { m_fPriceCustomer = value; }
        }

        public double DealerPrice { get; set; }

        public int PartNumber
        {
            get { return m_iPartNumber; }
            set { m_iPartNumber = value; }
        }

        public int PKTestGroupID
        {
            get { return m_iPKTestGroupID; }
            set { m_iPKTestGroupID = value; }
        }

        public string PKTestGroupName
        {
            get { return m_sPKTestGroupName; }
            set { m_sPKTestGroupName = value; }
        }

        public int PKVersion
        {
            get { return m_iPKVersion; }
            set { m_iPKVersion = value; }
        }

        public bool SyncPrice
        {
            get { return m_bSyncPrice; }
            set { m_bSyncPrice = value; }
        }

        public string Comment
        {
            get { return m_sComment; }
            set { m_sComment = value; }
        }

        public int MaxRunTime
        {
            get { return m_iMaxRunTime; }
            set { m_iMaxRunTime = value; }
        }

        public string ProductCode
        {
            get { return m_sProductCode; }
            set { m_sProductCode = value; }
        }

        #region modifiable attributes
        public NameValue.clsNameValueList LinePKAttributes
        {
            get { return m_oLinePKAttributes; }
            set { m_oLinePKAttributes = value; }
        }
        #endregion
        #region Serialized fields

        /// <summary>
        /// The getter returns null for missing or zero-length bytes, otherwise the decompressed
        /// string. The setter compresses any non-empty value, and stores null for both null and "".
        /// So after setting "" the getter returns null.
        /// </summary>
        public string UnitConfiguration
        {
            get
            {
                if ((m_btUnitConfiguration != null) && (m_btUnitConfiguration.GetLength(0) > 0))
                {
                    return Zip.UnZipData(m_btUnitConfiguration);
                }
                else
                {
                    return null;
                }
            }
            set
            {
                if ((value != null) && (value.Length > 0))
                {
                    m_btUnitConfiguration = Zip.ZipData(value);
                }
                else
                {
                    m_btUnitConfiguration = null;
                }
            }
        }

        /// <summary>
        /// Same compression scheme as UnitConfiguration, over m_btBOM.
        /// </summary>
        public string BOM
        {
            get
            {
                if ((m_btBOM != null) && (m_btBOM.GetLength(0) > 0))
                {
                    return Zip.UnZipData(m_btBOM);
                }
                else
                {
                    return null;
                }
            }
            set
            {
                if ((value != null) && (value.Length > 0))
                {
                    m_btBOM = Zip.ZipData(value);
                }
                else
                {
                    m_btBOM = null;
                }
            }
        }

        /// <summary>
        /// Unlike BOM and UnitConfiguration, this converts the text to UTF-8 bytes before
        /// compressing it and decodes UTF-8 after decompressing.
        /// </summary>
        public string Drawing
        {
            get
            {
                if ((m_btDrawing != null) && (m_btDrawing.GetLength(0) > 0))
                {
                    return System.Text.Encoding.UTF8.GetString(Zip.UnZipDataByte(m_btDrawing));
                }
                else
                {
                    return null;
                }
            }
            set
            {
                if ((value != null) && (value.Length > 0))
                {
                    m_btDrawing = Zip.ZipData(System.Text.Encoding.UTF8.GetBytes(value));
                }
                else
                {
                    m_btDrawing = null;
                }
            }
        }

        /// <summary>
        /// Raw compressed bytes with no conversion; both serializers carry these. Bytes assigned
        /// here are not compressed first, so the BOM getter can only read back data in the form
        /// Zip.ZipData produces.
        /// </summary>
        public byte[] BOMNative
        {
            get { return m_btBOM; }
            set { m_btBOM = value; }
        }

        public byte[] DrawingNative
        {
            get { return m_btDrawing; }
            set { m_btDrawing = value; }
        }

        public byte[] UnitConfigurationNative
        {
            get { return m_btUnitConfiguration; }
            set { m_btUnitConfiguration = value; }
        }

        /// <summary>
        /// Replaceable through the setter, but both serializers call into this list directly, so
        /// assigning null makes them throw.
        /// </summary>
        public PKTestPriceModList PriceMods
        {
            get { return m_alPKTestPriceModList; }
            set { m_alPKTestPriceModList = value; }
        }

        public PKTestPriceModList PriceModsCustomer
        {
            get { return m_alPKTestPriceModCustomerList; }
            set { m_alPKTestPriceModCustomerList = value; }
        }

        public PKTestPriceModList DealerDiscounts { get; set; }

        #endregion

        public int BrandID
        {
            get { return m_iBrandID; }
            set { m_iBrandID = value; }
        }

        #endregion

        public ConfiguratorClasses ConfiguratorClass { get; set; }

        public string OriginalHashCode { get; set; }

        #region Serialization

        /// <summary>
        /// The using block disposes the writer before the builder is read, so all pending output is
        /// flushed into the returned string.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                WriteSerialization(writer);
            }
            return sb.ToString();
        }

        /// <summary>
        /// Writes a PKTest element holding one child per field, with integers and doubles formatted
        /// in the invariant culture. No CultureInfo attribute is written, so LoadSerialization
        /// parses the doubles with the invariant culture. The elements LoadSerialization requires
        /// are always written here; optional ones are left out when their value is null, empty or
        /// zero.
        /// </summary>
        public void WriteSerialization(XmlWriter writer)
        {
            System.IFormatProvider cultureInfo = System.Globalization.CultureInfo.InvariantCulture;

            writer.WriteStartElement("PKTest");

            writer.WriteStartElement("BOMNative");
            // The element is always written, and is empty when there are no bytes; the loader
            // treats blank text as absent.
            if ((BOMNative != null) && (BOMNative.GetLength(0) > 0))
            {
                writer.WriteBase64(BOMNative, 0, BOMNative.GetLength(0));
            }
            writer.WriteEndElement();

            writer.WriteStartElement("Comment");
            // The loader ignores an empty Comment, so an empty value written here does not
            // overwrite the comment of the object being loaded.
            writer.WriteString(Comment);
            writer.WriteEndElement();

            writer.WriteStartElement("DrawingNative");
            if ((DrawingNative != null) && (DrawingNative.GetLength(0) > 0))
            {
                writer.WriteBase64(DrawingNative, 0, DrawingNative.GetLength(0));
            }
            writer.WriteEndElement();

            writer.WriteStartElement("MaxRunTime");
            writer.WriteString(MaxRunTime.ToString(cultureInfo));
            writer.WriteEndElement();

            if (Name != null)
            {
                writer.WriteStartElement("Name");
                writer.WriteString(Name);
                writer.WriteEndElement();
            }

            writer.WriteStartElement("PKTestGroupID");
            writer.WriteString(PKTestGroupID.ToString(cultureInfo));
            writer.WriteEndElement();

            if (PKTestGroupName != null)
            {
                writer.WriteStartElement("PKTestGroupName");
                writer.WriteString(PKTestGroupName);
                writer.WriteEndElement();
            }

            writer.WriteStartElement("PKTestID");
            writer.WriteString(PKTestID.ToString(cultureInfo));
            writer.WriteEndElement();

            writer.WriteStartElement("PKVersion");
            writer.WriteString(PKVersion.ToString(cultureInfo));
            writer.WriteEndElement();

            writer.WriteStartElement("Price");
            writer.WriteString(Price.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("PriceCustomer");
            writer.WriteString(PriceCustomer.ToString(CultureInfo.InvariantCulture));
            writer.WriteEndElement();

            writer.WriteStartElement("PartNumber");
            writer.WriteString(PartNumber.ToString(cultureInfo));
            writer.WriteEndElement();

            writer.WriteStartElement("PriceMods");
            PriceMods.WriteSerialization(writer);
            writer.WriteEndElement();

            writer.WriteStartElement("PriceModsCustomer");
            PriceModsCustomer.WriteSerialization(writer);
            writer.WriteEndElement();

            writer.WriteStartElement("SyncPrice");
            // Booleans are written as "True" or "False", which Boolean.Parse reads back.
            writer.WriteString(SyncPrice.ToString(cultureInfo));
            writer.WriteEndElement();

            writer.WriteStartElement("BOMOverRide");
            writer.WriteString(BOMOverRide.ToString(cultureInfo));
            writer.WriteEndElement();

            if (ProductCode != null)
            {
                writer.WriteStartElement("ProductCode");
                writer.WriteString(ProductCode);
                writer.WriteEndElement();
            }

            // A brand ID of 0 or less is omitted, and the loader then keeps the field's current
            // value.
            if (m_iBrandID > 0)
            {
                writer.WriteStartElement("BrandID");
                writer.WriteString(m_iBrandID.ToString(cultureInfo));
                writer.WriteEndElement();
            }

            if ((LinePKAttributes != null) && (LinePKAttributes.Count > 0))
            {
                writer.WriteStartElement("LinePKAttributes");
                // CDATA keeps the attribute list's own serialized text intact; the loader recovers
                // it from InnerText.
                writer.WriteCData(LinePKAttributes.GetSerialization());
                writer.WriteEndElement();
            }

            writer.WriteStartElement("UnitConfigurationNative");
            if ((UnitConfigurationNative != null) && (UnitConfigurationNative.GetLength(0) > 0))
            {
                writer.WriteBase64(UnitConfigurationNative, 0, UnitConfigurationNative.GetLength(0));
            }
            writer.WriteEndElement();

            writer.WriteStartElement("EDIImported");
            writer.WriteString(EDIImported.ToString(cultureInfo));
            writer.WriteEndElement();

            if (!String.IsNullOrEmpty(WidthDisplayName))
            {
                writer.WriteStartElement("WidthDisplayName");
                writer.WriteString(WidthDisplayName);
                writer.WriteEndElement();
            }

            if (!String.IsNullOrEmpty(HeightDisplayName))
            {
                writer.WriteStartElement("HeightDisplayName");
                writer.WriteString(HeightDisplayName);
                writer.WriteEndElement();
            }

            if (this.NomenclaturePKTestData != null)
            {
                writer.WriteStartElement("NomenclaturePKTestData");
                // WriteRaw inserts the nested XML unescaped, and the loader reads it back through
                // InnerXml.
                writer.WriteRaw(this.NomenclaturePKTestData.GetSerialization());
                writer.WriteEndElement();
            }

            if (BaselineSessionID.HasValue)
            {
                writer.WriteStartElement("BaselineSessionID");
                writer.WriteString(BaselineSessionID.ToString());
                writer.WriteEndElement();
            }

            writer.WriteStartElement("ConfiguratorContext");
            // The enum is written as integer text, for example "0" for a member whose value is 0;
            // Enum.Parse in the loader accepts that form.
            writer.WriteString( ((int) this.ConfiguratorContext).ToString());
            writer.WriteEndElement();
                    

            if (QASnapshot != null)
            {
                // The element name here must match the one LoadSerialization looks up.
                writer.WriteStartElement("QASnapshotCData");
                writer.WriteCData(QASnapshot);
                writer.WriteEndElement();
            }

            writer.WriteStartElement("ClientID");
            writer.WriteString(ClientID.ToString());
            writer.WriteEndElement();

            if (this.BusinessSegment != null)
            {
                writer.WriteStartElement("BusinessSegment");
                writer.WriteRaw(this.BusinessSegment.GetSerialization());
                writer.WriteEndElement();
            }

            writer.WriteStartElement("MarketSegmentID");
            writer.WriteString(this.MarketSegmentID);
            writer.WriteEndElement();

            writer.WriteStartElement("DealerPrice");
            writer.WriteString(this.DealerPrice.ToString(cultureInfo));
            writer.WriteEndElement();

            writer.WriteStartElement("DealerDiscounts");
            DealerDiscounts.WriteSerialization(writer);
            writer.WriteEndElement();

            writer.WriteStartElement("QuoteNumber");
            // QuoteNumber must not be null here; the constructor sets it to an empty string.
            writer.WriteString(QuoteNumber.ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();
        }

        /// <summary>
        /// Parses the text and loads from its root element. LoadXml throws on malformed XML before
        /// any field is assigned.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            var _objPKTestDoc = new XmlDocument();
            _objPKTestDoc.LoadXml(serialization);

            this.LoadSerialization(_objPKTestDoc.DocumentElement);
        }

        /// <summary>
        /// Deserializes the PK Test from an XML node.
        /// </summary>
        /// <param name="node"></param>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            // Only Price, PriceCustomer and DealerPrice use this culture. A CultureInfo attribute
            // on the root replaces the invariant default; for example, with "de-DE" the text
            // "12,5" parses as 12.5.
            IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;

            // Attributes is null for nodes that are not elements, hence the null-conditional
            // access.
            XmlNode loadNode = node.Attributes?.GetNamedItem("CultureInfo");
            if (loadNode != null)
            {
                culture = new System.Globalization.CultureInfo(loadNode.Value, true);
            }

            loadNode = node.SelectSingleNode("BOMNative");
            // Whitespace-only text counts as absent. A missing or blank element leaves BOMNative
            // as it was.
            if (loadNode != null && !string.IsNullOrEmpty(loadNode.InnerText.Trim()))
            {
                var data = Convert.FromBase64String(loadNode.InnerText);
                this.BOMNative = data;
            }

            // An existing nomenclature object is reused and reloaded, not replaced.
            loadNode = node.SelectSingleNode("NomenclaturePKTestData");

            if (loadNode != null && loadNode.InnerText.Trim().Length > 0)
            {
                if (this.NomenclaturePKTestData == null)
                {
                    this.NomenclaturePKTestData = new NomenclaturePKTestResultData();
                }

                this.NomenclaturePKTestData.LoadSerialization(loadNode.InnerXml);
            }


            loadNode = node.SelectSingleNode("Comment");

            if ((loadNode != null) && (!String.IsNullOrEmpty(loadNode.InnerText)))
            {
                this.Comment = loadNode.InnerText;
            }

            loadNode = node.SelectSingleNode("DrawingNative");

            if (loadNode != null && loadNode.InnerText.Trim().Length > 0)
            {
                var data = Convert.FromBase64String(loadNode.InnerText);
                this.DrawingNative = data;
            }

            loadNode = node.SelectSingleNode("ProductCode");

            if (loadNode != null)
            {
                this.ProductCode = loadNode.InnerText;
            }

            // MaxRunTime, PKTestGroupID, PKTestID, PKVersion, Price, PriceMods, SyncPrice and
            // UnitConfigurationNative are read without a null check, so the XML must contain them
            // or the load throws partway through, with the earlier fields already assigned.
            this.MaxRunTime = Int32.Parse(node.SelectSingleNode("MaxRunTime").InnerText);

            loadNode = node.SelectSingleNode("Name");

            if (loadNode != null)
            {
                this.Name = loadNode.InnerText;
            }

            this.PKTestGroupID = Int32.Parse(node.SelectSingleNode("PKTestGroupID").InnerText);

            loadNode = node.SelectSingleNode("PKTestGroupName");

            if (loadNode != null)
            {
                this.PKTestGroupName = loadNode.InnerText;
            }

            this.PKTestID = Int32.Parse(node.SelectSingleNode("PKTestID").InnerText);

            this.PKVersion = Int32.Parse(node.SelectSingleNode("PKVersion").InnerText);

            this.Price = Double.Parse(node.SelectSingleNode("Price").InnerText, culture);
            // The PriceMods element's InnerXml is the list's own PKTestPriceMods element, which
            // the list parses as its root. Parsed items are appended to whatever the list already
            // holds.
            this.PriceMods.LoadSerialization(node.SelectSingleNode("PriceMods").InnerXml);

            this.SyncPrice = Boolean.Parse(node.SelectSingleNode("SyncPrice").InnerText);
            loadNode = node.SelectSingleNode("UnitConfigurationNative");

            // Blank text keeps the current unit configuration bytes.
            if (loadNode.InnerText.Trim().Length > 0)
            {
                var data = Convert.FromBase64String(loadNode.InnerText);
                this.UnitConfigurationNative = data;
            }

            loadNode = node.SelectSingleNode("BOMOverRide");

            if (loadNode != null)
            {
                this.BOMOverRide = Boolean.Parse(loadNode.InnerText);
            }

            loadNode = node.SelectSingleNode("PriceModsCustomer");

            if (loadNode != null)
            {
                this.PriceModsCustomer.LoadSerialization(loadNode.InnerXml);
            }

            loadNode = node.SelectSingleNode("PriceCustomer");

            if (loadNode != null)
            {
                this.PriceCustomer = Double.Parse(loadNode.InnerText, culture);
            }

            loadNode = node.SelectSingleNode("PartNumber");

            if (loadNode != null)
            {
                this.PartNumber = Int32.Parse(loadNode.InnerText);
            }

            loadNode = node.SelectSingleNode("BrandID");

            if (loadNode != null)
            {
                // TryParse writes into the field directly, so text that does not parse sets the
                // brand ID to 0 rather than keeping it.
                int.TryParse(loadNode.InnerText, out m_iBrandID);
            }

            loadNode = node.SelectSingleNode("LinePKAttributes");

            // Replaces the attribute list with a new one built from the CDATA text; an empty
            // element keeps the current list.
            if ((loadNode != null) && (loadNode.InnerText.Length > 0))
            {
                LinePKAttributes = new NameValue.clsNameValueList();
                LinePKAttributes.LoadSerialization(loadNode.InnerText);
            }

            loadNode = node.SelectSingleNode("EDIImported");

            if (loadNode != null)
            {
                EDIImported = Boolean.Parse(loadNode.InnerText);
            }

            loadNode = node.SelectSingleNode("WidthDisplayName");
            if (loadNode != null)
            {
                WidthDisplayName = loadNode.InnerText;
            }

            loadNode = node.SelectSingleNode("HeightDisplayName");
            if (loadNode != null)
            {
                HeightDisplayName = loadNode.InnerText;
            }

            loadNode = node.SelectSingleNode("BaselineSessionID");
            // Text that is not an integer leaves BaselineSessionID unchanged instead of throwing.
            if (loadNode != null && int.TryParse(loadNode.InnerText, out int baselineSessionId))
            {
                BaselineSessionID = Convert.ToInt32(loadNode.InnerText);
            }

            loadNode = node.SelectSingleNode("ConfiguratorContext");
            if (loadNode != null)
            {
                // Enum.Parse accepts both the numeric text written above and member names; text
                // that is neither throws.
                this.ConfiguratorContext = (WebConfiguratorContext)Enum.Parse(typeof(WebConfiguratorContext), loadNode.InnerText);
            }

            loadNode = node.SelectSingleNode("QASnapshotCData");
            if (loadNode != null)
            {
                QASnapshot = loadNode.InnerText;
            }

            loadNode = node.SelectSingleNode("ClientID");
            if (loadNode != null)
            {
                // A malformed GUID string makes this throw.
                this.ClientID = new Guid(loadNode.InnerText);
            }

            loadNode = node.SelectSingleNode("BusinessSegment");
            if (loadNode != null)
            {
                // A new BusinessSegment is built on every load, unlike NomenclaturePKTestData,
                // which is reused.
                this.BusinessSegment = new BusinessSegment();
                this.BusinessSegment.LoadSerialization(loadNode.InnerXml);
            }

            loadNode = node.SelectSingleNode("MarketSegmentID");
            if (loadNode != null)
            {
                this.MarketSegmentID = loadNode.InnerText;
            }

            loadNode = node.SelectSingleNode("DealerPrice");
            if (loadNode != null)
            {
                this.DealerPrice = double.Parse(loadNode.InnerText, culture);
            }

            loadNode = node.SelectSingleNode("DealerDiscounts");
            if (loadNode != null)
            {
                // DealerDiscounts is replaced by a fresh list, whereas PriceMods and
                // PriceModsCustomer get loaded items appended into their existing lists.
                this.DealerDiscounts = new PKTestPriceModList();
                this.DealerDiscounts.LoadSerialization(loadNode.InnerXml);
            }

            loadNode = node.SelectSingleNode("QuoteNumber");
            if (loadNode != null)
            {
                this.QuoteNumber = loadNode.InnerText;
            }
        }

        #endregion
    }
}
