/*
 * Holds the customer and dealer discount amounts for one item, keyed by a Guid ItemID, together
 * with an item quantity and a total-type value, and converts the record to and from XML and a
 * versioned binary form. The ten discounts are optional in both formats: a zero discount writes no
 * XML element and clears its binary flag bit. ItemID, ItemQty and the type are always written.
 * Loading assigns only what it finds, so omitted discounts keep their current values, which are
 * zero on a fresh instance. The binary writer and reader share the flag list from
 * CreateFENMEROBitContainerCollection and must keep the same field order.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using WeltaRia;
using WeltaRia.WebCommon;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteDiscountItemLevelTotal : WELLERIABinarySerializationWithKey
    {
        #region Construction
        /// <summary>
        /// Every binary record starts with this number, and LoadBinarySerialization throws on any
        /// other value.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Leaves ItemID as an empty Guid, ItemQty at zero and the type at enum value 0 until one
        /// of the Load methods runs.
        /// </summary>
        public QuoteDiscountItemLevelTotal() { }

        /// <summary>
        /// Sets the three identifying values, which have private setters and otherwise change only
        /// through the load methods. All ten discounts start at zero.
        /// </summary>
        public QuoteDiscountItemLevelTotal(Guid itemID
                                           , decimal itemQty
                                           , QuoteDiscountItemLevelTotalTypes quoteDiscountItemLevelTotalType)
        {
            ItemID = itemID;
            ItemQty = itemQty;
            QuoteDiscountItemLevelTotalType = quoteDiscountItemLevelTotalType;
        }
        #endregion

        #region Props
        /// <summary>
        /// This value is stored as an Int32 in XML but as an optimized Int16 in the binary form.
        /// </summary>
        public QuoteDiscountItemLevelTotalTypes QuoteDiscountItemLevelTotalType { get; private set; }
        public Guid ItemID { get; private set; }
        public decimal ItemQty { get; private set; }
        /// <summary>
        /// The customer and dealer amounts are independent. This class never derives one from
        /// another; it only stores, tests, copies and serializes them.
        /// </summary>
        public Decimal CustomerPriceDiscount { get; set; }
        public Decimal CustomerPriceDiscountForChargeCalculation { get; set; }
        public Decimal CustomerFreightAmountDiscount { get; set; }
        public Decimal CustomerLaborAmountDiscount { get; set; }

        public Decimal DealerPriceDiscount { get; set; }
        public Decimal DealerPriceDiscountForChargeCalculation { get; set; }
        public Decimal DealerShippingChargeDiscount { get; set; }
        public Decimal DealerHandlingChargeDiscount { get; set; }
        public Decimal DealerMiscChargeDiscount { get; set; }
        public Decimal DealerPackingChargeDiscount { get; set; }

        #endregion

        #region Methods
        /// <summary>
        /// Returns true as soon as any of the ten discounts is non-zero. ItemID, ItemQty and the
        /// type are ignored, so a record with a quantity but no discounts reports false.
        /// </summary>
        public bool HasValue()
        {

            if (CustomerFreightAmountDiscount != 0.0m)
                return true;

            if (CustomerLaborAmountDiscount != 0.0m)
                return true;

            if (CustomerPriceDiscount != 0.0m)
                return true;

            if (CustomerPriceDiscountForChargeCalculation != 0.0m)
                return true;

            if (DealerHandlingChargeDiscount != 0.0m)
                return true;

            if (DealerMiscChargeDiscount != 0.0m)
                return true;

            if (DealerPackingChargeDiscount != 0.0m)
                return true;

            if (DealerPriceDiscount != 0.0m)
                return true;

            if (DealerPriceDiscountForChargeCalculation != 0.0m)
                return true;

            if (DealerShippingChargeDiscount != 0.0m)
                return true;

            return false;
        }

        /// <summary>
        /// Builds a new instance from the three identifying values and copies all ten discounts.
        /// Every field is a value type, so later changes to either copy do not affect the other. A
        /// discount property missing from this initializer would come back as zero in the clone.
        /// </summary>
        public QuoteDiscountItemLevelTotal Clone()
        {
            QuoteDiscountItemLevelTotal rec = new QuoteDiscountItemLevelTotal(ItemID, ItemQty, QuoteDiscountItemLevelTotalType) { CustomerFreightAmountDiscount = CustomerFreightAmountDiscount, CustomerLaborAmountDiscount = CustomerLaborAmountDiscount, CustomerPriceDiscount = CustomerPriceDiscount, CustomerPriceDiscountForChargeCalculation = CustomerPriceDiscountForChargeCalculation, DealerHandlingChargeDiscount = DealerHandlingChargeDiscount, DealerMiscChargeDiscount = DealerMiscChargeDiscount, DealerPackingChargeDiscount = DealerPackingChargeDiscount, DealerPriceDiscount = DealerPriceDiscount, DealerPriceDiscountForChargeCalculation = DealerPriceDiscountForChargeCalculation, DealerShippingChargeDiscount = DealerShippingChargeDiscount };
            return rec;
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("QuoteDiscountItemLevelTotal");
            // Invariant culture fixes "." as the decimal separator, so 0.75 is written as "0.75"
            // on any machine, and the same culture is used when parsing back.
            IFormatProvider mycult = CultureInfo.InvariantCulture;
            // Each discount element appears only when its value is non-zero. An all-zero record
            // produces just ItemID, ItemQty and the type.
            if (CustomerFreightAmountDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("CustomerFreightAmountDiscount");
                myXmlTextWriter.WriteString(CustomerFreightAmountDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (CustomerLaborAmountDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("CustomerLaborAmountDiscount");
                myXmlTextWriter.WriteString(CustomerLaborAmountDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (CustomerPriceDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("CustomerPriceDiscount");
                myXmlTextWriter.WriteString(CustomerPriceDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (CustomerPriceDiscountForChargeCalculation != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("CustomerPriceDiscountForChargeCalculation");
                myXmlTextWriter.WriteString(CustomerPriceDiscountForChargeCalculation.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (DealerHandlingChargeDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("DealerHandlingChargeDiscount");
                myXmlTextWriter.WriteString(DealerHandlingChargeDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (DealerMiscChargeDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("DealerMiscChargeDiscount");
                myXmlTextWriter.WriteString(DealerMiscChargeDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (DealerPackingChargeDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("DealerPackingChargeDiscount");
                myXmlTextWriter.WriteString(DealerPackingChargeDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (DealerPriceDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("DealerPriceDiscount");
                myXmlTextWriter.WriteString(DealerPriceDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (DealerPriceDiscountForChargeCalculation != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("DealerPriceDiscountForChargeCalculation");
                myXmlTextWriter.WriteString(DealerPriceDiscountForChargeCalculation.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            if (DealerShippingChargeDiscount != 0.0m)
            {
                myXmlTextWriter.WriteStartElement("DealerShippingChargeDiscount");
                myXmlTextWriter.WriteString(DealerShippingChargeDiscount.ToString(mycult));
                myXmlTextWriter.WriteEndElement();
            }

            // ItemID uses the Guid's default string form, which the Guid string constructor in
            // LoadSerialization accepts.
            myXmlTextWriter.WriteStartElement("ItemID");
            myXmlTextWriter.WriteString(ItemID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ItemQty");
            // ItemQty is written even when it is zero, using the same invariant culture as the
            // discounts.
            myXmlTextWriter.WriteString(ItemQty.ToString(mycult));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("QuoteDiscountItemLevelTotalType");
            // The enum is stored as its underlying integer, not its name. LoadSerialization casts
            // the parsed integer straight back to the enum type.
            myXmlTextWriter.WriteString(Convert.ToInt32(QuoteDiscountItemLevelTotalType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// LoadXml throws on malformed input. Otherwise the root element's children are read by the
        /// node overload.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument myDoc = new XmlDocument();
            myDoc.LoadXml(serialization);
            LoadSerialization(myDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider mycult = CultureInfo.InvariantCulture;

            // Elements may come in any order and are matched by name. Non-element children and
            // unknown names are skipped. Text that fails to parse as a decimal, Guid or integer
            // throws, and fields read before that point stay assigned.
            foreach (XmlNode myNode in node.ChildNodes)
            {
                if (myNode.NodeType == XmlNodeType.Element)
                {
                    switch (myNode.Name)
                    {
                        case "CustomerFreightAmountDiscount":
                            CustomerFreightAmountDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "CustomerLaborAmountDiscount":
                            CustomerLaborAmountDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "CustomerPriceDiscount":
                            CustomerPriceDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "CustomerPriceDiscountForChargeCalculation":
                            CustomerPriceDiscountForChargeCalculation = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "DealerHandlingChargeDiscount":
                            DealerHandlingChargeDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "DealerMiscChargeDiscount":
                            DealerMiscChargeDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "DealerPackingChargeDiscount":
                            DealerPackingChargeDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "DealerPriceDiscount":
                            DealerPriceDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "DealerPriceDiscountForChargeCalculation":
                            DealerPriceDiscountForChargeCalculation = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "DealerShippingChargeDiscount":
                            DealerShippingChargeDiscount = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "ItemID":
                            ItemID = new Guid(myNode.InnerText);
                            break;
                        case "ItemQty":
                            ItemQty = Decimal.Parse(myNode.InnerText, mycult);
                            break;
                        case "QuoteDiscountItemLevelTotalType":
                            QuoteDiscountItemLevelTotalType = (QuoteDiscountItemLevelTotalTypes)int.Parse(myNode.InnerText);
                            break;
                    }
                }
            }
        }
        #endregion
        #region Binary Serialization Overrided Methods
        /// <summary>
        /// Key exposes the Guid ItemID, boxed as object.
        /// </summary>
        public override Object Key => ItemID;

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The layout is the version, flag bits for the ten discounts, ItemID, ItemQty, the
            // type as an optimized Int16, and then the flagged discounts in list order.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // Each flag records whether its discount is non-zero. Example: if only
            // DealerMiscChargeDiscount is 2.50, one bit is set, and the record ends with ItemID,
            // ItemQty, the type and the single decimal 2.50.
            FENMEROBitContainerCollection oBitCtrlCollection = CreateFENMEROBitContainerCollection();
            oBitCtrlCollection["CustomerFreightAmountDiscount"] = CustomerFreightAmountDiscount != 0.0m;
            oBitCtrlCollection["CustomerLaborAmountDiscount"] = CustomerLaborAmountDiscount != 0.0m;
            oBitCtrlCollection["CustomerPriceDiscount"] = CustomerPriceDiscount != 0.0m;
            oBitCtrlCollection["CustomerPriceDiscountForChargeCalculation"] = CustomerPriceDiscountForChargeCalculation != 0.0m;
            oBitCtrlCollection["DealerHandlingChargeDiscount"] = DealerHandlingChargeDiscount != 0.0m;
            oBitCtrlCollection["DealerMiscChargeDiscount"] = DealerMiscChargeDiscount != 0.0m;
            oBitCtrlCollection["DealerPackingChargeDiscount"] = DealerPackingChargeDiscount != 0.0m;
            oBitCtrlCollection["DealerPriceDiscount"] = DealerPriceDiscount != 0.0m;
            oBitCtrlCollection["DealerPriceDiscountForChargeCalculation"] = DealerPriceDiscountForChargeCalculation != 0.0m;
            oBitCtrlCollection["DealerShippingChargeDiscount"] = DealerShippingChargeDiscount != 0.0m;
            oBitCtrlCollection.GetBinarySerialization(writer);

            writer.Write(ItemID);
            writer.Write(ItemQty);
            // Convert.ToInt16 throws OverflowException when the type's underlying value lies
            // outside the Int16 range.
            writer.WriteOptimized(Convert.ToInt16(QuoteDiscountItemLevelTotalType));
            // These ten blocks must run in the same order as the reads in LoadBinarySerialization.
            // The reader has only the flags to go by, not field names.
            if (oBitCtrlCollection["CustomerFreightAmountDiscount"])
            {
                writer.Write(CustomerFreightAmountDiscount);
            }
            if (oBitCtrlCollection["CustomerLaborAmountDiscount"])
            {
                writer.Write(CustomerLaborAmountDiscount);
            }
            if (oBitCtrlCollection["CustomerPriceDiscount"])
            {
                writer.Write(CustomerPriceDiscount);
            }
            if (oBitCtrlCollection["CustomerPriceDiscountForChargeCalculation"])
            {
                writer.Write(CustomerPriceDiscountForChargeCalculation);
            }
            if (oBitCtrlCollection["DealerHandlingChargeDiscount"])
            {
                writer.Write(DealerHandlingChargeDiscount);
            }
            if (oBitCtrlCollection["DealerMiscChargeDiscount"])
            {
                writer.Write(DealerMiscChargeDiscount);
            }
            if (oBitCtrlCollection["DealerPackingChargeDiscount"])
            {
                writer.Write(DealerPackingChargeDiscount);
            }
            if (oBitCtrlCollection["DealerPriceDiscount"])
            {
                writer.Write(DealerPriceDiscount);
            }
            if (oBitCtrlCollection["DealerPriceDiscountForChargeCalculation"])
            {
                writer.Write(DealerPriceDiscountForChargeCalculation);
            }
            if (oBitCtrlCollection["DealerShippingChargeDiscount"])
            {
                writer.Write(DealerShippingChargeDiscount);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // This mirrors the writer's WriteOptimized version. A mismatch throws before any field
            // is touched.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            // The same name list as the writer maps each loaded flag back to the discount it was
            // set for.
            FENMEROBitContainerCollection oBitCtrlCollection = CreateFENMEROBitContainerCollection();
            oBitCtrlCollection.LoadBinarySerialization(reader);

            // The three fixed values come before any discount, as on the writer side. Reading them
            // in another order would misread every later value.
            ItemID = reader.ReadGuid();
            ItemQty = reader.ReadDecimal();
            QuoteDiscountItemLevelTotalType = (QuoteDiscountItemLevelTotalTypes)reader.ReadOptimizedInt16();
            // A cleared flag means no bytes were written for that discount. The field is not
            // assigned and keeps its current value rather than being reset to zero.
            if (oBitCtrlCollection["CustomerFreightAmountDiscount"])
            {
                CustomerFreightAmountDiscount = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["CustomerLaborAmountDiscount"])
            {
                CustomerLaborAmountDiscount = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["CustomerPriceDiscount"])
            {
                CustomerPriceDiscount = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["CustomerPriceDiscountForChargeCalculation"])
            {
                CustomerPriceDiscountForChargeCalculation = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["DealerHandlingChargeDiscount"])
            {
                DealerHandlingChargeDiscount = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["DealerMiscChargeDiscount"])
            {
                DealerMiscChargeDiscount = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["DealerPackingChargeDiscount"])
            {
                DealerPackingChargeDiscount = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["DealerPriceDiscount"])
            {
                DealerPriceDiscount = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["DealerPriceDiscountForChargeCalculation"])
            {
                DealerPriceDiscountForChargeCalculation = reader.ReadDecimal();
            }
            if (oBitCtrlCollection["DealerShippingChargeDiscount"])
            {
                DealerShippingChargeDiscount = reader.ReadDecimal();
            }

            // A nested load, where CalledFromParent is true, leaves the reader open for the
            // caller. Only a top-level load closes it.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// Both binary methods index their flags with these exact strings, so a name here must
        /// match the indexer keys used there. Inserting, removing or reordering names changes the
        /// binary layout of every record.
        /// </summary>
        private FENMEROBitContainerCollection CreateFENMEROBitContainerCollection()
        {
            List<string> sControlNames = new List<string> { "CustomerFreightAmountDiscount",
                                                            "CustomerLaborAmountDiscount",
                                                            "CustomerPriceDiscount",
                                                            "CustomerPriceDiscountForChargeCalculation",
                                                            "DealerHandlingChargeDiscount",
                                                            "DealerMiscChargeDiscount",
                                                            "DealerPackingChargeDiscount",
                                                            "DealerPriceDiscount",
                                                            "DealerPriceDiscountForChargeCalculation",
                                                            "DealerShippingChargeDiscount"};
            return new FENMEROBitContainerCollection(sControlNames);
        }

        #endregion
    }
}
