/*
 * Holds a customer discount and a dealer discount for one install charge, identified by an integer
 * charge ID and a line-item Guid, and converts the record to and from XML and a versioned binary
 * form. In both formats a zero discount is skipped: XML omits its element, and the binary form
 * clears its flag bit. Loading therefore leaves a skipped field at whatever value it already held,
 * which is zero on a new instance. The binary writer and reader must handle fields in the same
 * order, and both build their flags from CreateFENMEROBitContainerCollection.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using WeltaRia;
using WeltaRia.WebCommon;
using System.Globalization;


namespace ZALDETIA.CommonLibrary
{
    public class QuoteDiscountInstallChargeTotal : WELLERIABinarySerializationWithKey
    {
        #region Construction
        /// <summary>
        /// Every binary record starts with this number, and LoadBinarySerialization throws unless
        /// it reads back exactly this value.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;

        public QuoteDiscountInstallChargeTotal() { }

        public QuoteDiscountInstallChargeTotal(Guid lineItemID, Int32 itemID)
        {
            ItemID = itemID;
            LineItemID = lineItemID;
        }
        #endregion

        #region Props
        public Guid LineItemID { get; set; }
        /// <summary>
        /// Only the constructor and the two load paths can set this, so outside code cannot change
        /// the value that Key returns.
        /// </summary>
        public Int32 ItemID { get; private set; }
        public Decimal CustomerPriceDiscount { get; set; }
        public Decimal DealerPriceDiscount { get; set; }
        #endregion

        #region Methods
        /// <summary>
        /// Returns true when either discount is non-zero. The two IDs play no part, so a record
        /// with both discounts at 0 reports false.
        /// </summary>
        public bool HasValue()
        {

            if (CustomerPriceDiscount != 0.0m)
                return true;

            if (DealerPriceDiscount != 0.0m)
                return true;

            return false;
        }

        /// <summary>
        /// Copies both IDs and both discounts into a new instance. All four are value types, so the
        /// copy shares no state with the original.
        /// </summary>
        public QuoteDiscountInstallChargeTotal Clone()
        {
            QuoteDiscountInstallChargeTotal rec = new QuoteDiscountInstallChargeTotal(LineItemID, ItemID) { CustomerPriceDiscount = CustomerPriceDiscount, DealerPriceDiscount = DealerPriceDiscount };
            return rec;
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("QuoteDiscountInstallChargeTotal");
            // Invariant culture fixes "." as the decimal separator, so 1234.5 is written as
            // "1234.5" on any machine, and LoadSerialization parses it back with the same culture.
            IFormatProvider mycult = CultureInfo.InvariantCulture;

            if (CustomerPriceDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("CustomerPriceDiscount");
                myXmlTextWriter.WriteString(CustomerPriceDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (DealerPriceDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("DealerPriceDiscount");
                myXmlTextWriter.WriteString(DealerPriceDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            // ItemID and LineItemID are always written, even when both discounts are zero.
            myXmlTextWriter.WriteStartElement("ItemID");
            myXmlTextWriter.WriteString(ItemID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineItemID");
            myXmlTextWriter.WriteString(LineItemID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument myDoc = new XmlDocument();
            myDoc.LoadXml(serialization);
            LoadSerialization(myDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider mycult = CultureInfo.InvariantCulture;

            // Elements are matched by name in any order. Non-element nodes and unknown names are
            // skipped, and text that does not parse as a decimal, integer or Guid throws.
            foreach (XmlNode myNode in node.ChildNodes)
            {
                if (myNode.NodeType == XmlNodeType.Element)
                {
                    switch (myNode.Name)
                    {
                        case "CustomerPriceDiscount":
                            CustomerPriceDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "DealerPriceDiscount":
                            DealerPriceDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "ItemID":
                            ItemID = int.Parse(myNode.InnerText);
                            break;
                        case "LineItemID":
                            LineItemID = new Guid(myNode.InnerText);
                            break;
                    }
                }
            }
        }
        #endregion
        #region Binary Serialization Overrided Methods
        /// <summary>
        /// The key is the integer ItemID, boxed as object.
        /// </summary>
        public override Object Key => ItemID;

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The binary layout is the version, the flag bits, ItemID, LineItemID, and then only
            // the discounts whose flag is set. Example: with CustomerPriceDiscount 5.25 and
            // DealerPriceDiscount 0, the flags are true and false, and the record ends with the
            // single decimal 5.25.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            FENMEROBitContainerCollection oBitCtrlCollection = CreateFENMEROBitContainerCollection();
            oBitCtrlCollection["CustomerPriceDiscount"] = CustomerPriceDiscount != 0.0m;
            oBitCtrlCollection["DealerPriceDiscount"] = DealerPriceDiscount != 0.0m;
            oBitCtrlCollection.GetBinarySerialization(writer);

            writer.Write(ItemID);
            writer.Write(LineItemID);
            if (oBitCtrlCollection["CustomerPriceDiscount"])
            {
                writer.Write(CustomerPriceDiscount);
            }
            if (oBitCtrlCollection["DealerPriceDiscount"])
            {
                writer.Write(DealerPriceDiscount);
            }
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The version is read as an optimized Int16 to mirror WriteOptimized. Any other value
            // aborts the load before any field is assigned.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            FENMEROBitContainerCollection oBitCtrlCollection = CreateFENMEROBitContainerCollection();
            oBitCtrlCollection.LoadBinarySerialization(reader);

            // These reads must follow the writer's order exactly, because the stream carries no
            // field names to realign by.
            ItemID = reader.ReadInt32();
            LineItemID = reader.ReadGuid();
            // A cleared flag means nothing was written for this field, so it is not assigned and
            // keeps its current value.
            if (oBitCtrlCollection["CustomerPriceDiscount"])
            {
                CustomerPriceDiscount = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["DealerPriceDiscount"])
            {
                DealerPriceDiscount = reader.ReadDecimal();
            }

            // The reader is closed only on a top-level load. When CalledFromParent is true, it is
            // left open for the caller.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// Both binary methods take their flags from this one list, so names and order match on
        /// both sides. Changing the list changes the binary layout.
        /// </summary>
        private FENMEROBitContainerCollection CreateFENMEROBitContainerCollection()
        {
            List<string> sControlNames = new List<string> { "CustomerPriceDiscount",
                                                            "DealerPriceDiscount"};
            return new FENMEROBitContainerCollection(sControlNames);
        }

        #endregion
    }
}
