/*
 * Holds a setup charge record with its ID, name, description, list and dealer prices, type, two
 * tax settings and active and deleted flags, and converts it to and from XML and a binary stream.
 * The price setters may round to two decimals, depending on clsQuotation.RoundPricesBeforeStoring.
 * Binary loading goes through those setters, but XML loading writes the fields directly and so
 * skips the rounding. CustomSetupChargeList wraps each item's XML in one root element and rebuilds
 * items from that root's children. Binary reads must follow the exact order of the binary writes.
 */
using System;
using System.Text;
using System.Globalization;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using System.Xml;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
	#region CustomSetupCharge
    public class CustomSetupCharge : WELLERIABinarySerialization
	{
        private const int SerializationVersion = 1;
        /// <summary>
        /// This is written first in the binary stream, and LoadBinarySerialization throws if the
        /// stored value differs from it.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;

        private int m_iID;
        private string m_sName;
        private string m_sDescription;
        private double m_dListPrice;
        private double m_dDealerPrice;
        private CustomSetupChargeType m_iCustomSetupChargeType;
        private bool m_bActive;
        private bool m_bDeleted;
        private TaxCalculationTypes m_eTaxable;
        private TaxCalculationTypes m_eDealerTaxable;

        /// <summary>
        /// These defaults matter for XML loading, because the Taxable and DealerTaxable elements
        /// are optional there: if either is missing, the field keeps Yes from here.
        /// </summary>
        public CustomSetupCharge()
        {
            m_iID = int.MinValue;
            m_sName = String.Empty;
            m_sDescription = String.Empty;
            m_dListPrice = 0;
            m_dDealerPrice = 0;
            m_iCustomSetupChargeType = CustomSetupChargeType.System;
            m_bActive = false;
            m_bDeleted = false;
            m_eTaxable = TaxCalculationTypes.Yes;
            m_eDealerTaxable = TaxCalculationTypes.Yes;
        }

#region PROPERTIES
        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }
        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }
        public double ListPrice
        {
            get { return m_dListPrice; }
            set
            {
                // AwayFromZero rounds a midpoint up in magnitude: 0.125 is stored as 0.13, where
                // the default to-even rounding would give 0.12.
                if (clsQuotation.RoundPricesBeforeStoring)
                {
                    m_dListPrice = Math.Round(value, 2, System.MidpointRounding.AwayFromZero);
                }
                else
                {
                    m_dListPrice = value;
                }
            }
        }
        public double DealerPrice
        {
            get { return m_dDealerPrice; }
            set
            {
                // This follows the same rounding rule as ListPrice, so 0.125 is stored as 0.13
                // when the setting is on.
                if (clsQuotation.RoundPricesBeforeStoring)
                {
                    m_dDealerPrice = Math.Round(value, 2, System.MidpointRounding.AwayFromZero);
                }
                else
                {
                    m_dDealerPrice = value;
                }
            }
        }

        public CustomSetupChargeType CustomSetupChargeType
        {
            get { return m_iCustomSetupChargeType; }
            set { m_iCustomSetupChargeType = value; }
        }

        public bool Active
        {
            get { return m_bActive; }
            set { m_bActive = value; }
        }
        public bool Deleted
        {
            get { return m_bDeleted; }
            set { m_bDeleted = value; }
        }
        public TaxCalculationTypes Taxable
        {
            get { return m_eTaxable; }
            set { m_eTaxable = value; }
        }
        public TaxCalculationTypes DealerTaxable
        {
            get { return m_eDealerTaxable; }
            set { m_eDealerTaxable = value; }
        }

#endregion


        /// <summary>
        /// Builds a CustomSetupCharge element with one child per field. Prices are rounded to four
        /// decimals and written in invariant culture, so 19.99999 becomes "20". Enums are written
        /// as integers and booleans as "True" or "False". No CultureInfo attribute is written, so
        /// LoadSerialization reads this output with invariant culture.
        /// </summary>
        public virtual string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("CustomSetupCharge");
            
                writer.WriteStartElement("ID");
                    writer.WriteString(m_iID.ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Name");
                    writer.WriteString(m_sName);
                writer.WriteEndElement();
                writer.WriteStartElement("Description");
                    writer.WriteString(m_sDescription);
                writer.WriteEndElement();
                writer.WriteStartElement("ListPrice");
                    writer.WriteString(Math.Round(m_dListPrice, 4).ToString(System.Globalization.CultureInfo.InvariantCulture));
                writer.WriteEndElement();
                writer.WriteStartElement("DealerPrice");
                    writer.WriteString(Math.Round(m_dDealerPrice, 4).ToString(System.Globalization.CultureInfo.InvariantCulture));
                writer.WriteEndElement();
                writer.WriteStartElement("CustomSetupChargeType");
                    writer.WriteString(((int)m_iCustomSetupChargeType).ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Active");
                    writer.WriteString(m_bActive.ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Deleted");
                    writer.WriteString(m_bDeleted.ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("Taxable");
                    writer.WriteString(Convert.ToInt32(m_eTaxable).ToString());
                writer.WriteEndElement();
                writer.WriteStartElement("DealerTaxable");
                    writer.WriteString(Convert.ToInt32(m_eDealerTaxable).ToString());
                writer.WriteEndElement();


            writer.WriteEndElement();
            // The writer is flushed and closed before the builder is read, so no buffered output
            // is left out of the returned string.
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Parses the whole string and passes its root element to the node overload, so the string
        /// must hold a CustomSetupCharge element as its root.
        /// </summary>
        public virtual void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }
        public virtual void LoadSerialization(XmlNode node)
        {
            // Prices are parsed with invariant culture unless the node carries a CultureInfo
            // attribute. In that case its value names the culture, and an unknown name makes the
            // CultureInfo constructor throw.
            IFormatProvider CultureProvider = CultureInfo.InvariantCulture;
            XmlNode CultureNode;
            if (node.Attributes != null)
            {
                CultureNode = node.Attributes.GetNamedItem("CultureInfo");
                if (CultureNode != null)
                {
                    CultureProvider = new CultureInfo(CultureNode.Value);
                }
            }

            XmlNode thisNode;

            // ID through Deleted are required: SelectSingleNode returns null for a missing
            // element, and reading InnerText then throws.
            thisNode = node.SelectSingleNode("ID");
            m_iID = Int32.Parse(thisNode.InnerText);

            thisNode = node.SelectSingleNode("Name");
            m_sName = thisNode.InnerText;

            thisNode = node.SelectSingleNode("Description");
            m_sDescription = thisNode.InnerText;

            thisNode = node.SelectSingleNode("ListPrice");
            m_dListPrice = double.Parse(thisNode.InnerText, CultureProvider);

            thisNode = node.SelectSingleNode("DealerPrice");
            m_dDealerPrice = double.Parse(thisNode.InnerText, CultureProvider);

            thisNode = node.SelectSingleNode("CustomSetupChargeType");
            // Enum.ToObject accepts integers that the enum does not define, so an unknown type
            // number loads without error.
            m_iCustomSetupChargeType = (CustomSetupChargeType)Enum.ToObject(typeof(CustomSetupChargeType), Int32.Parse(thisNode.InnerText));

            thisNode = node.SelectSingleNode("Active");
            // Boolean.Parse ignores case, so it reads back the "True" and "False" written by
            // GetSerialization.
            m_bActive = Boolean.Parse(thisNode.InnerText);

            thisNode = node.SelectSingleNode("Deleted");
            m_bDeleted = Boolean.Parse(thisNode.InnerText);

            thisNode = node.SelectSingleNode("Taxable");
            // Taxable and DealerTaxable are optional. A missing element keeps the current value,
            // but non-numeric text makes Convert.ToInt32 throw.
            if (thisNode!=null) m_eTaxable = (TaxCalculationTypes)(Convert.ToInt32(thisNode.InnerText));

            thisNode = node.SelectSingleNode("DealerTaxable");
            if (thisNode!=null) m_eDealerTaxable = (TaxCalculationTypes)(Convert.ToInt32(thisNode.InnerText));       
        }
        
        /// <summary>
        /// Returns Name, which is empty for a new instance and null if Name was set to null.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }

        /// <summary>
        /// Writes the version, then the type, dealer price, dealer taxable, description, ID, list
        /// price, name and taxable, then the Active and Deleted flags. LoadBinarySerialization
        /// reads the fields back by position in this same order, so any change here must be
        /// mirrored there.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(Convert.ToInt32(CustomSetupChargeType));
            writer.Write(DealerPrice);
            writer.WriteOptimized(Convert.ToInt32(DealerTaxable));
            writer.Write(Description);
            writer.Write(ID);
            writer.Write(ListPrice);
            writer.Write(Name);
            writer.WriteOptimized(Convert.ToInt32(Taxable));
            GetBinarySerializationBitFlags().GetBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Fields are assigned through the properties, so both prices go through the rounding rule
        /// again when they are read.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short LocBinarySerializeVersion = reader.ReadOptimizedInt16();
            if (LocBinarySerializeVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            // The cast from an integer does not check the value against the enum, so an undefined
            // type number is kept as it is.
            CustomSetupChargeType = (CustomSetupChargeType)reader.ReadOptimizedInt32();
            DealerPrice = reader.ReadDouble();
            DealerTaxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            Description = reader.ReadString();
            ID = reader.ReadInt32();
            ListPrice = reader.ReadDouble();
            Name = reader.ReadString();
            Taxable = (TaxCalculationTypes)reader.ReadOptimizedInt32();
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();
            flags.LoadBinarySerialization(reader);
            ReadBinarySerializationBitFlags(flags);
            // When a parent drives the read, CalledFromParent is true and the reader stays open
            // for the parent's remaining fields.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Packs the two booleans under the keys "Active" and "Deleted".
        /// ReadBinarySerializationBitFlags must use the same keys.
        /// </summary>
        private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
        {
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();
            flags["Active"] = Active;
            flags["Deleted"] = Deleted;
            return flags;
        }
        private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
        {
            Active = flags["Active"];
            Deleted = flags["Deleted"];
        }
    }
	#endregion

	#region CustomSetupChargeList
    /// <summary>
    /// Holds a collection of CustomSetupCharge items with list-level XML handling. It supplies a
    /// version and the child type to its binary base class.
    /// </summary>
    public class CustomSetupChargeList : WELLERIABinarySerializationList<CustomSetupCharge>
    {
        private const short m_iBinarySerializeVersion = 1;

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("CustomSetupChargeList");

            // WriteRaw inserts each item's XML without escaping it, so each item becomes a child
            // element of the CustomSetupChargeList root.
            foreach (CustomSetupCharge item in this)
            {
                writer.WriteRaw(item.GetSerialization());
            }

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }
        /// <summary>
        /// Each child of the root is parsed as one item and appended. The list is not cleared
        /// first, so loading twice keeps the earlier items and adds the new ones after them.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument XMLDoc = new XmlDocument();
            XMLDoc.LoadXml(sXML);
            foreach (XmlNode XMLNode in XMLDoc.DocumentElement.ChildNodes)
            {
                CustomSetupCharge tmpCustomSetupCharge = new CustomSetupCharge();
                tmpCustomSetupCharge.LoadSerialization(XMLNode);
                this.Add(tmpCustomSetupCharge);
            }
        }
        /// <summary>
        /// Returned to the base list class as its binary version.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        /// <summary>
        /// Tells the base list class which item type it holds.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(CustomSetupCharge); }
        }
    }
	#endregion
}
