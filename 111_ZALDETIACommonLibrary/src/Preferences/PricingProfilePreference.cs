/*
 * Holds one pricing preference: an optional percentage and an optional amount tied to a preference
 * discount code. It round-trips through XML text and through a versioned binary stream. Its main
 * work is turning those values into customer price items. Each Generate method either appends a
 * new auto-applied CustomerPriceItem to the caller's list or, when the list already holds an item
 * for the same brand, section and price type, adds one more DiscountCode to that item.
 * PricingProfilePreferences drives these calls for each preference in a section and then for
 * defaults, using the returned flags to decide which defaults still apply.
 */
using System;
using System.Linq;
using System.Text;
using System.Xml;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.CommonLibrary.Preferences
{
    public class PricingProfilePreference : ZALDETIA.CommonLibrary.WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in the binary form and compared on load, where any other stored value
        /// makes LoadBinarySerialization throw; change it whenever the binary field order below
        /// changes.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        #region Constructors
        /// <summary>
        /// Both IDs start empty and both numbers null, which GetSerialization treats as absent and
        /// writes no element for.
        /// </summary>
        public PricingProfilePreference()
        {
            this.SectionDiscountCodeID = Guid.Empty;
            this.PreferenceDiscountCodeID = Guid.Empty;
            this.Percentage = null;
            this.Amount = null;
        }
        #endregion

        #region Public Properties
        public Guid SectionDiscountCodeID { get; set; }
        public Guid PreferenceDiscountCodeID { get; set; }
        public string PreferenceCodeBackendName { get; set; }
        /// <summary>
        /// Null means no percentage rule; otherwise the generator turns the value into 1 - value
        /// for a discount, or 1 + value for a markup.
        /// </summary>
        public double? Percentage { get; set; }
        /// <summary>
        /// Null means no amount rule; otherwise the generator passes the value through unchanged as
        /// the discount code's Percent.
        /// </summary>
        public double? Amount { get; set; }

        // View only properties
        public string DiscountCodeDisplayName { get; set; }
        #endregion

        #region Public Methods
        /// <summary>
        /// Copies every property, except that with cloneProfile false SectionDiscountCodeID stays
        /// Guid.Empty, so the copy carries no section ID and its XML omits that element.
        /// </summary>
        public PricingProfilePreference Clone(bool cloneProfile)
        {
            PricingProfilePreference preference = new PricingProfilePreference();

            if (cloneProfile)
                preference.SectionDiscountCodeID = this.SectionDiscountCodeID;

            preference.PreferenceDiscountCodeID = this.PreferenceDiscountCodeID;
            preference.PreferenceCodeBackendName = this.PreferenceCodeBackendName;
            preference.DiscountCodeDisplayName = this.DiscountCodeDisplayName;
            preference.Percentage = this.Percentage;
            preference.Amount = this.Amount;

            return preference;
        }

        // Serialization Methods
        public string GetSerialization()
        {
            StringBuilder xmlSB = new StringBuilder();
            // The using block disposes the writer, so all output reaches the StringBuilder before
            // ToString runs.
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(xmlSB, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
            }
            return xmlSB.ToString();
        }
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("PricingProfilePreference");

            // Each element is written only when it holds a value. Empty Guids, null or empty
            // strings and null numbers are skipped, and LoadSerialization leaves a property
            // unchanged when its element is missing.
            if (this.SectionDiscountCodeID != System.Guid.Empty)
            {
                myXmlTextWriter.WriteStartElement("SectionDiscountCodeID");
                myXmlTextWriter.WriteString(this.SectionDiscountCodeID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (this.PreferenceDiscountCodeID != System.Guid.Empty)
            {
                myXmlTextWriter.WriteStartElement("PreferenceDiscountCodeID");
                myXmlTextWriter.WriteString(this.PreferenceDiscountCodeID.ToString());
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(this.PreferenceCodeBackendName))
            {
                myXmlTextWriter.WriteStartElement("PreferenceCodeBackendName");
                myXmlTextWriter.WriteString(this.PreferenceCodeBackendName);
                myXmlTextWriter.WriteEndElement();
            }

            if (this.Percentage.HasValue)
            {
                myXmlTextWriter.WriteStartElement("Percentage");
                // "R" with the invariant culture gives text that parses back to the same double on
                // any machine culture; for example, 0.15 is written as "0.15", never "0,15".
                myXmlTextWriter.WriteString(this.Percentage.Value.ToString("R", System.Globalization.CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }

            if (this.Amount.HasValue)
            {
                myXmlTextWriter.WriteStartElement("Amount");
                myXmlTextWriter.WriteString(this.Amount.Value.ToString("R", System.Globalization.CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();
            }

            if (!string.IsNullOrEmpty(this.DiscountCodeDisplayName))
            {
                myXmlTextWriter.WriteStartElement("DiscountCodeDisplayName");
                myXmlTextWriter.WriteString(this.DiscountCodeDisplayName);
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }
        public void LoadSerialization(string serialization)
        {
            // Null or empty text returns without touching the object, so its current values are
            // kept.
            if (string.IsNullOrEmpty(serialization))
                return;

            XmlDocument xmldoc = new XmlDocument();
            xmldoc.LoadXml(serialization);

            this.LoadSerialization(xmldoc.DocumentElement);
        }
        public void LoadSerialization(XmlNode node)
        {
            // Only element children are read, each matched by name; unknown elements are ignored,
            // and element order does not matter.
            foreach (XmlNode Node in node.ChildNodes)
            {
                if (Node.NodeType == XmlNodeType.Element)
                {
                    switch (Node.Name)
                    {
                        case "SectionDiscountCodeID":
                            // new Guid throws FormatException on text that is not a valid GUID,
                            // which stops the load part way with earlier fields already set.
                            this.SectionDiscountCodeID = new Guid(Node.InnerText);
                            break;

                        case "PreferenceDiscountCodeID":
                            this.PreferenceDiscountCodeID = new Guid(Node.InnerText);
                            break;

                        case "PreferenceCodeBackendName":
                            this.PreferenceCodeBackendName = Node.InnerText;
                            break;

                        case "Percentage":
                            double percentValue;
                            // Unparseable text sets Percentage to null rather than throwing, so
                            // the percentage generator then returns false.
                            this.Percentage = (double.TryParse(Node.InnerText, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, out percentValue)) ? (double?)percentValue : null;
                            break;

                        case "Amount":
                            double amountValue;
                            this.Amount = (double.TryParse(Node.InnerText, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, out amountValue)) ? (double?)amountValue : null;
                            break;

                        case "DiscountCodeDisplayName":
                            this.DiscountCodeDisplayName = Node.InnerText;
                            break;
                    }
                }
            }
        }

        // Binary Serialization Methods
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // Field order must match LoadBinarySerialization exactly. DiscountCodeDisplayName is
            // not written, so it does not survive a binary round trip.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(this.SectionDiscountCodeID);
            writer.WriteOptimized(this.PreferenceDiscountCodeID);
            writer.Write(this.PreferenceCodeBackendName);
            writer.WriteNullable(this.Percentage);
            writer.WriteNullable(this.Amount);

            return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // The version is read before any field, so a different layout is rejected instead of
            // misread.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw (new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage()));
            }

            this.SectionDiscountCodeID = reader.ReadOptimizedGuid();
            this.PreferenceDiscountCodeID = reader.ReadOptimizedGuid();
            this.PreferenceCodeBackendName = reader.ReadString();
            this.Percentage = reader.ReadNullableDouble();
            this.Amount = reader.ReadNullableDouble();

            // A parent that reads several objects from one reader passes true, so the reader stays
            // open for the fields that follow this one.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

        #region Internal Methods
        /// <summary>
        /// Returns true only when Percentage has a value, whether a new item was created or a code
        /// was added to an existing one; the collection uses this result to skip same-named
        /// defaults.
        /// </summary>
        internal bool GenerateCustomerPriceItemForPercentage(
            MarkupTypes markupType,
            DateTime startDate,
            DateTime endDate,
            int brandID,
            string sectionCodeBackendName,
            CustomerPriceItemList listToFill)
        {
            bool result = false;

            CustomerPriceItem.Types customerPriceItemType;
            // MarkupTypes.Discount selects the customer-list-price item type, and every other
            // markup type selects the dealer-price markup type.
            if (markupType == MarkupTypes.Discount)
                customerPriceItemType = CustomerPriceItem.Types.DiscountCustomerListPriceToCreateCustomerPrice;
            else
                customerPriceItemType = CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerPrice;

            if (this.Percentage.HasValue)
            {
                // Turns the percentage into a multiplier. For example, Percentage 0.15 gives 1 -
                // 0.15 = 0.85 for a discount and 1 + 0.15 = 1.15 for a markup.
                double percentageValue = 1;
                if (markupType == MarkupTypes.Discount)
                    percentageValue -= this.Percentage.Value;
                else
                    percentageValue += this.Percentage.Value;

                // Looks for an item with this brand and section that already carries the
                // Percentage flag, so several preferences in one section share one item that holds
                // several discount codes.
                CustomerPriceItem customerPriceItem = PricingProfilePreference.FindExistingCustomerPriceItem(
                    listToFill, 
                    brandID,
                    CustomerPriceItem.Types.Percentage,
                    sectionCodeBackendName);

                if (customerPriceItem == null)
                {
                    listToFill.Add(
                        PricingProfilePreference.CreateCustomerPriceItem(
                            customerPriceItemType, 
                            CustomerPriceItem.Types.Percentage,
                            percentageValue,
                            startDate,
                            endDate,
                            brandID,
                            sectionCodeBackendName,
                            this.PreferenceCodeBackendName));
                }
                else
                    customerPriceItem.DiscountCodes.Add(
                        PricingProfilePreference.CreateDiscountCodeFromPreference(
                            percentageValue,
                            brandID,
                            this.PreferenceCodeBackendName));

                result = true;
            }

            return result;
        }

        /// <summary>
        /// Works like the percentage version, but it matches and creates items with the Amount flag
        /// and passes the amount as is; for example, Amount 5 becomes a discount code with Percent
        /// 5.
        /// </summary>
        internal bool GenerateCustomerPriceItemForAmount(
            MarkupTypes markupType,
            DateTime startDate,
            DateTime endDate,
            int brandID,
            string sectionCodeBackendName,
            CustomerPriceItemList listToFill)
        {
            bool result = false;

            CustomerPriceItem.Types customerPriceItemType;
            if (markupType == MarkupTypes.Discount)
                customerPriceItemType = CustomerPriceItem.Types.DiscountCustomerListPriceToCreateCustomerPrice;
            else
                customerPriceItemType = CustomerPriceItem.Types.MarkupDealerPriceToCreateCustomerPrice;

            if (this.Amount.HasValue)
            {
                CustomerPriceItem customerPriceItem = PricingProfilePreference.FindExistingCustomerPriceItem(
                    listToFill,
                    brandID,
                    CustomerPriceItem.Types.Amount,
                    sectionCodeBackendName);

                if (customerPriceItem == null)
                {
                    listToFill.Add(
                        PricingProfilePreference.CreateCustomerPriceItem(
                            customerPriceItemType, 
                            CustomerPriceItem.Types.Amount,
                            this.Amount.Value,
                            startDate,
                            endDate,
                            brandID,
                            sectionCodeBackendName,
                            this.PreferenceCodeBackendName));
                }
                else
                    customerPriceItem.DiscountCodes.Add(
                        PricingProfilePreference.CreateDiscountCodeFromPreference(
                            this.Amount.Value,
                            brandID,
                            this.PreferenceCodeBackendName));

                result = true;
            }

            return result;
        }
        #endregion

        #region Private Methods
        #region Helpers
        /// <summary>
        /// Returns the first item, in list order, with the same brand, an equal section code
        /// (ordinal string equality, where null matches null) and a Type containing every bit of
        /// priceType; an empty list gives null.
        /// </summary>
        private static CustomerPriceItem FindExistingCustomerPriceItem(
            CustomerPriceItemList currentPriceItemList,
            int brandID,
            CustomerPriceItem.Types priceType,
            string sectionCodeBackendName)
        {
            foreach(CustomerPriceItem priceItem in currentPriceItemList)
            {
                if (priceItem.BrandID == brandID &&
                    priceItem.ProfileSeriesCode == sectionCodeBackendName && 
                    (priceItem.Type & priceType) == priceType)
                        return priceItem;
            }
            return null;
        }
        /// <summary>
        /// Builds the item's Type by OR-ing the markup type with the price type, so
        /// FindExistingCustomerPriceItem can later match it by its price-type bits. The item starts
        /// with exactly one discount code and with AutoApply set.
        /// </summary>
        private static CustomerPriceItem CreateCustomerPriceItem(
            CustomerPriceItem.Types markupType,
            CustomerPriceItem.Types priceType,
            double preferenceValue,
            DateTime startDate,
            DateTime endDate,
            int brandID,
            string sectionCodeBackendName,
            string preferenceCodeBackendName)
        {
            CustomerPriceItem customerPriceItem = new CustomerPriceItem { Type = markupType };
            customerPriceItem.Type |= priceType;
            customerPriceItem.StartDate = startDate;
            customerPriceItem.EndDate = endDate;
            customerPriceItem.BrandID = brandID;
            customerPriceItem.ProfileSeriesCode = sectionCodeBackendName;
            customerPriceItem.AutoApply = true; 

            customerPriceItem.DiscountCodes.Add(
                PricingProfilePreference.CreateDiscountCodeFromPreference(
                    preferenceValue,
                    brandID,
                    preferenceCodeBackendName));

            return customerPriceItem;
        }
        private static DiscountCode CreateDiscountCodeFromPreference(
            double preferenceValue,
            int brandID,
            string preferenceCodeBackendName)
        {
            return new DiscountCode
            {
                Percent = preferenceValue,
                Name = preferenceCodeBackendName,
                BrandID = brandID,
                AutoGenerated = DiscountCode.AutoGeneratedTypes.ProfileCategory
            };
        }
        #endregion
        #endregion
    }
}
