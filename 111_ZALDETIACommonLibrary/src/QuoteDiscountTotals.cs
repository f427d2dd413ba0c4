/*
 * Holds quote-level customer and dealer discount totals, plus per-item totals keyed by Guid and a
 * separate list of install charge totals. It can write and read itself as XML or in the binary
 * format of its base dictionary, and it can be reset or deep-copied. The XML writer skips entries
 * whose HasValue() is false, but Clone keeps every entry, so the two can yield different sets of
 * items.
 */
using System;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteDiscountTotals : 
        WELLERIABinarySerializationDictionary<Guid, QuoteDiscountItemLevelTotal>
    {
        /// <summary>
        /// Version number reported to the base binary serializer through BinarySerializeVersion.
        /// </summary>
        private const int m_iBinarySerializeVersion = 1;

        #region properties
            public decimal TotalCustomerDiscount { get; set; }
            public decimal TotalDealerDiscount { get; set; }
            public decimal TotalCustomerDiscountWithCharges { get; set; }
            public decimal TotalDealerDiscountWithCharges { get; set; }
            //should only be true in calcs that have all data populated
            public bool CalculatedValues  { get; set; }
            /// <summary>
            /// The constructor creates this list, and ResetFieldsForCopy, both serializers and
            /// Clone all use it without a null check.
            /// </summary>
            public QuoteDiscountInstallChargeTotalList InstallCharges {get;set;}

            #endregion

        #region constructor
        public QuoteDiscountTotals()
        {
            TotalCustomerDiscount = 0;
            TotalDealerDiscount = 0;
            TotalCustomerDiscountWithCharges = 0;
            TotalDealerDiscountWithCharges = 0;
            CalculatedValues = false;
            InstallCharges = new QuoteDiscountInstallChargeTotalList();
        }
        #endregion

        #region methods
        /// <summary>
        /// Returns the object to the state the constructor gives it, but keeps the same
        /// InstallCharges instance and empties it rather than replacing it.
        /// </summary>
        public void ResetFieldsForCopy()
        {
            Clear();
            CalculatedValues = false;
            InstallCharges.Clear();
            TotalCustomerDiscount = 0;
            TotalDealerDiscount = 0;
            TotalCustomerDiscountWithCharges = 0;
            TotalDealerDiscountWithCharges = 0;
            
        }
        #region serialization
        /// <summary>
        /// Writes a QuoteDiscountTotals element holding the four totals, then the item totals, then
        /// the install charge totals. Decimals use the invariant culture so the output parses the
        /// same on any machine, and the CalculatedValues flag is written as 0 or 1.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("QuoteDiscountTotals");
            IFormatProvider provider = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("TotalCustomerDiscount");
            myXmlTextWriter.WriteString(TotalCustomerDiscount.ToString(provider));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("TotalDealerDiscount");
            myXmlTextWriter.WriteString(TotalDealerDiscount.ToString(provider));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("TotalCustomerDiscountWithCharges");
            myXmlTextWriter.WriteString(TotalCustomerDiscountWithCharges.ToString(provider));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("TotalDealerDiscountWithCharges");
            myXmlTextWriter.WriteString(TotalDealerDiscountWithCharges.ToString(provider));
            myXmlTextWriter.WriteEndElement();
            
            myXmlTextWriter.WriteStartElement("CalculatedValues");
            myXmlTextWriter.WriteString(Convert.ToInt32(this.CalculatedValues).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("QuoteDiscountItemLevelTotals");
            // Entries whose HasValue() is false are left out, so reading this XML back gives fewer
            // entries than were written.
            foreach (var item in this.Values)
            {
                if (item.HasValue())
                {
                    item.GetSerialization(myXmlTextWriter);
                }
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("QuoteDiscountInstallChargeTotals");
            foreach (var item in this.InstallCharges.Values)
            {
                if (item.HasValue())
                {
                    item.GetSerialization(myXmlTextWriter);
                }
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();


        }
        /// <summary>
        /// Expects a QuoteDiscountTotals child under the given node, not that element itself. Child
        /// elements are matched by name in any order, and unknown names are ignored. Nothing is
        /// cleared first, so loaded entries are added to whatever the object already holds.
        /// </summary>
        public void LoadSerialization(XmlNode Parentnode)
        {
            IFormatProvider provider = CultureInfo.InvariantCulture;

            String sNodeText;
            foreach (var mynode in Parentnode.SelectSingleNode("QuoteDiscountTotals").ChildNodes)
            {
                if (((XmlNode)mynode).NodeType == XmlNodeType.Element)
                {

                    sNodeText = ((XmlNode)mynode).InnerText;
                    switch (((XmlNode)mynode).Name)
                    {
                        case "QuoteDiscountItemLevelTotals":
                            // Each child element becomes a new item total, keyed by the ItemID it
                            // reads for itself.
                            foreach (XmlNode item in ((XmlNode)mynode).ChildNodes)
                            {
                                QuoteDiscountItemLevelTotal newItem = new QuoteDiscountItemLevelTotal();
                                newItem.LoadSerialization(item);
                                this.Add(newItem.ItemID,newItem);
                            }
                            break;
                        case "QuoteDiscountInstallChargeTotals":
                            foreach (XmlNode item in ((XmlNode)mynode).ChildNodes)
                            {
                                QuoteDiscountInstallChargeTotal newItem = new QuoteDiscountInstallChargeTotal();
                                newItem.LoadSerialization(item);
                                this.InstallCharges.Add(newItem.ItemID,newItem);
                            }
                            break;
                        case "TotalCustomerDiscount":
                            TotalCustomerDiscount = decimal.Parse(sNodeText, CultureInfo.InvariantCulture);
                            break;
                        case "TotalDealerDiscount":
                            TotalDealerDiscount = decimal.Parse(sNodeText, CultureInfo.InvariantCulture);
                            break;
                        case "TotalCustomerDiscountWithCharges":
                            TotalCustomerDiscountWithCharges = decimal.Parse(sNodeText, CultureInfo.InvariantCulture);
                            break;
                        case "TotalDealerDiscountWithCharges":
                            TotalDealerDiscountWithCharges = decimal.Parse(sNodeText, CultureInfo.InvariantCulture);
                            break;
                        case "CalculatedValues":
                            // Reads the 0 or 1 written above; any non-zero integer gives true.
                            CalculatedValues = Convert.ToBoolean(int.Parse(sNodeText));
                            break;
                    }
                }

            }

        }
        /// <summary>
        /// Parses the string and passes its root element to the node overload. The root must
        /// therefore wrap a QuoteDiscountTotals element, as in
        /// &lt;Root&gt;&lt;QuoteDiscountTotals&gt;…&lt;/QuoteDiscountTotals&gt;&lt;/Root&gt;.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            var myxDoc = new XmlDocument();
            myxDoc.LoadXml(sXML);
            var ParentNode = myxDoc.DocumentElement;
            this.LoadSerialization(ParentNode);
        }
        #endregion

        #region binary serialization

        protected override short BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        /// <summary>
        /// Reports the entry type of the dictionary to the base class.
        /// </summary>
        protected override Type ChildObjectType
        {
            get
            {
                return typeof(QuoteDiscountItemLevelTotal);
            }
        }

        /// <summary>
        /// Writes the base dictionary entries first, then the four totals, the flag and the install
        /// charges. This order (customer, customer with charges, dealer, dealer with charges)
        /// differs from the XML order and must match LoadBinarySerialization exactly.
        /// </summary>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer,
                                                         bool CalledFromParent)
        {
            base.GetBinarySerialization(writer, true);
            writer.Write(TotalCustomerDiscount);
            writer.Write(TotalCustomerDiscountWithCharges);
            writer.Write(TotalDealerDiscount);
            writer.Write(TotalDealerDiscountWithCharges);
            writer.Write(CalculatedValues);
            this.InstallCharges.GetBinarySerialization(writer);
            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads fields in exactly the order GetBinarySerialization wrote them; any change to one
        /// order must be made in both methods.
        /// </summary>
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader,
                                                        bool CalledFromParent)
        {
            base.LoadBinarySerialization(reader, true);
            TotalCustomerDiscount = reader.ReadDecimal();
            TotalCustomerDiscountWithCharges = reader.ReadDecimal();
            TotalDealerDiscount = reader.ReadDecimal();
            TotalDealerDiscountWithCharges = reader.ReadDecimal();
            CalculatedValues = reader.ReadBoolean();
            this.InstallCharges.LoadBinarySerialization(reader);

            // The reader is closed only at the outermost call, so a parent object can keep reading
            // after this one.
            if (!CalledFromParent)
                reader.Close();

        }
        #endregion
        /// <summary>
        /// Copies the totals and the flag, and clones each item and install charge total through
        /// its own Clone. Unlike the XML writer, it keeps entries that have no value.
        /// </summary>
        public QuoteDiscountTotals Clone()
        {
           QuoteDiscountTotals oClone = new QuoteDiscountTotals();
           oClone.TotalCustomerDiscount = this.TotalCustomerDiscount;
           oClone.TotalCustomerDiscountWithCharges = this.TotalCustomerDiscountWithCharges;
           oClone.TotalDealerDiscount = this.TotalDealerDiscount;
           oClone.TotalDealerDiscountWithCharges = this.TotalDealerDiscountWithCharges;
           oClone.CalculatedValues = this.CalculatedValues;

            //clone line/charge  totals
           foreach (var item in this.Values)
           {
               oClone.Add(item.ItemID, item.Clone());
           }

           //clone install charge totals
           foreach (var item in this.InstallCharges.Values)
           {
               oClone.InstallCharges.Add(item.ItemID, item.Clone());
           }

           return oClone;

        }
        #endregion

    }
}
