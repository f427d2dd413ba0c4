/*
 * Describes one discount on a quote: an ID and name, a price level and value type, a decimal
 * value, two flags for including charges, and four calculated totals. The XML writer emits only
 * ID, Name, the two flags, PriceLevel, ValueType and Value, and the XML loader maps those element
 * names back. The binary pair stores the same fields, packing the two flags into a
 * FENMEROBitContainerCollection. None of the three paths, nor Clone, carries the Calculated
 * values, so they are zero on any loaded or cloned object.
 */
using System;
using System.Xml;
using WeltaRia.WebCommon;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class QuoteDiscount : WELLERIABinarySerialization
    {
        #region internal properties
        /// <summary>
        /// Written first in the binary stream and compared on load; a different value stops the
        /// load with an exception.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;
        #endregion

        public int ID { get; set; }
        public string Name { get; set; }
        public QuoteDiscountPriceLevel PriceLevel { get; set; }
        public decimal Value { get; set; }
        public decimal CalculatedPercentageFromFixedValue { get; set; }
        public decimal CalculatedDiscountTotal { get; set; }
        public decimal CalculatedDiscountTotalWithCharges { get; set; }
        public decimal CalculatedTotalPrice { get; set; }
        public QuoteDiscountValueType ValueType { get; set; }
        public bool IncludeCharges { get; set; }
        public bool IncludeSetupCharges { get; set; }

        /// <summary>
        /// Gets the XML serialization of this QuoteDiscount
        /// </summary>
        /// <param name="myXmlTextWriter"></param>
        /// <param name="forHistory">Builds the serialization for a History entry.</param>
        public void GetSerialization(XmlWriter myXmlTextWriter, bool forHistory)
        {
            // Writes into the caller's writer instead of returning a string, so the element lands
            // in place inside a larger document; the caller opens, flushes and closes the writer.
            myXmlTextWriter.WriteStartElement("quotediscount");
            IFormatProvider myCIintl_en = System.Globalization.CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("ID");
            myXmlTextWriter.WriteString(this.ID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            // WriteString treats a null Name as empty, leaving an empty element that loads back as
            // an empty string.
            myXmlTextWriter.WriteString(Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("IncludeCharges");
            // bool.ToString gives "True" or "False", which Boolean.Parse in the loader accepts.
            myXmlTextWriter.WriteString(IncludeCharges.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("IncludeSetupCharges");
            myXmlTextWriter.WriteString(IncludeSetupCharges.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PriceLevel");
            // With forHistory the enum is written by member name for display; otherwise it is
            // written as its integer in invariant culture. The loader parses with Int32.Parse, so
            // only the forHistory false form loads back, and a member name would throw
            // FormatException.
            if (forHistory)
                myXmlTextWriter.WriteString(PriceLevel.ToString());
            else
                myXmlTextWriter.WriteString(Convert.ToInt32(PriceLevel).ToString(myCIintl_en));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ValueType");
            if (forHistory)
                myXmlTextWriter.WriteString(ValueType.ToString());
            else
                myXmlTextWriter.WriteString(Convert.ToInt32(ValueType).ToString(myCIintl_en));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Value");
            // The custom format keeps every significant decimal digit, drops trailing zeros and
            // uses no group separators, so 12.50m becomes "12.5" and 100m becomes "100"; invariant
            // culture keeps the point as the decimal separator.
            myXmlTextWriter.WriteString(Value.ToString("0.################################", myCIintl_en));
            myXmlTextWriter.WriteEndElement();


            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Loads the serialization of a QuoteDiscount
        /// </summary>
        /// <param name="serialization">Input string will be the "quotediscount" element.</param>
        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument myNewXlmDoc = new XmlDocument();
            myNewXlmDoc.LoadXml(serialization);
            XmlNode myNode = myNewXlmDoc.DocumentElement;
            LoadSerialization(myNode);
        }

        /// <summary>
        /// Loads the serialization of a QuoteDiscount
        /// </summary>
        /// <param name="node"></param>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider myCIintl_en = System.Globalization.CultureInfo.InvariantCulture;

            // Walks the children and picks fields by element name, so their order does not matter,
            // unknown elements are ignored and a missing element leaves its property unchanged.
            // Non-element nodes such as comments are skipped.
            foreach (XmlNode myNode in node.ChildNodes)
            {
                if (myNode.NodeType == XmlNodeType.Element)
                {
                    string sValue = myNode.InnerText;
                    switch (myNode.Name)
                    {
                        case "ID":
                            ID = Int32.Parse(sValue);
                            break;
                        case "Name":
                            Name = sValue;
                            break;
                        case "IncludeCharges":
                            IncludeCharges = Boolean.Parse(sValue);
                            break;
                        case "IncludeSetupCharges":
                            IncludeSetupCharges = Boolean.Parse(sValue);
                            break;
                        case "PriceLevel":
                            // Any integer is accepted and cast, even one that matches no enum
                            // member.
                            PriceLevel = (QuoteDiscountPriceLevel)Int32.Parse(sValue, myCIintl_en);
                            break;
                        case "ValueType":
                            ValueType = (QuoteDiscountValueType)Int32.Parse(sValue, myCIintl_en);
                            break;
                        case "Value":
                            // Parsing with invariant culture matches the writer's format, so
                            // "12.5" reads as 12.5 whatever the machine's regional settings.
                            Value = decimal.Parse(sValue, myCIintl_en);
                            break;
                    }
                }
            }
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // Binary order is version, ID, Name, PriceLevel, Value, ValueType, then the flag
            // collection; LoadBinarySerialization must read the same order with matching widths,
            // such as the enums as optimized 16-bit values.
            writer.Write(ID);
            writer.Write(Name);
            writer.WriteOptimized(Convert.ToInt16(PriceLevel));
            writer.Write(Value);
            writer.WriteOptimized(Convert.ToInt16(ValueType));
            GetBinarySerializationBitFlags().GetBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ID = reader.ReadInt32();
            Name = reader.ReadString();
            PriceLevel = (QuoteDiscountPriceLevel)(reader.ReadOptimizedInt16());
            Value = reader.ReadDecimal();
            ValueType = (QuoteDiscountValueType)(reader.ReadOptimizedInt16());
            // The flags are read into a new collection and then copied to the properties by key,
            // mirroring GetBinarySerializationBitFlags.
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();
            flags.LoadBinarySerialization(reader);
            ReadBinarySerializationBitFlags(flags);

            // The reader is closed only when this object started the read; a parent reading a
            // larger stream keeps it open.
            if (!CalledFromParent) reader.Close();
        }

        /// <summary>
        /// Builds the flag collection keyed by the property names; ReadBinarySerializationBitFlags
        /// must look up exactly these two keys.
        /// </summary>
        private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
        {
            return new FENMEROBitContainerCollection
            {
                ["IncludeCharges"] = IncludeCharges, ["IncludeSetupCharges"] = IncludeSetupCharges,
            };
        }

        private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
        {
            IncludeCharges = flags["IncludeCharges"];
            IncludeSetupCharges = flags["IncludeSetupCharges"];
        }

        /// <summary>
        /// Each copied field is a value type or a string, so the new discount shares no mutable
        /// state with this one.
        /// </summary>
        public QuoteDiscount Clone()
        {
            return new QuoteDiscount
            {
                ID = ID,
                IncludeCharges = IncludeCharges,
                IncludeSetupCharges = IncludeSetupCharges,
                Name = Name,
                PriceLevel = PriceLevel,
                Value = Value,
                ValueType = ValueType
            };
        }
    }
}
