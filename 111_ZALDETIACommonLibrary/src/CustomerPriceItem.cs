/*
 * Holds one customer pricing rule: its validity dates, a flags value that combines a pricing
 * method with a discount form, the discount codes and clients it covers, per-locale descriptions,
 * and a tiered threshold and discount. The rule round-trips through two formats: a versioned
 * binary stream whose read order mirrors its write order, and an XML element written to an
 * XmlWriter and read back from an XmlNode. Tiered pricing starts from a brand total.
 * CalculateThresholdMultiple counts how many whole thresholds that total reaches, the savings
 * methods turn that count into money, and BuildCustomerPriceItemsForLines picks an apportioning
 * method. That method returns copies of this rule keyed by line item master ID, each carrying its
 * own per-unit discount value. Equality for IEqualityComparer use looks only at description and
 * dates.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;

#endregion

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A customer pricing rule.
    /// </summary>
    public class CustomerPriceItem : WELLERIABinarySerialization, IEqualityComparer<CustomerPriceItem>
    {
        /// <summary>
        /// Defaults give an empty rule: no type, no status, both dates set to today at midnight,
        /// empty code, client and translation collections, and automatic application switched on.
        /// Every collection is created here, so the load methods can clear or add to them without a
        /// null check.
        /// </summary>
        public CustomerPriceItem()
        {
            // NOTE:  An ID of -1 is a newly added item. We don't want it to match any legitimate item ID and don't want to depend on any 
            // self-declared GUID-type IDs.
            m_iID = -1;
            m_iBrandID = -1;
            m_sDescription = "";
            m_eType = CustomerPriceItem.Types.None;
            m_dtStartDate = DateTime.Today;
            m_dtEndDate = DateTime.Today;
            m_alDiscountCodes = new DiscountCodeList();
            m_alClients = new ClientsList();
            m_bPromotional = false;
            m_bExclusive = false;
            m_eStatus = CustomerPriceItem.Status.None;
            m_AutoApply = true;
            m_ManuallyApplied = false;
            m_sDescriptionDetails = string.Empty;
            m_TranslatedDescriptions = new Dictionary<int, string>();

            // Tiered settings start as NotSet with zero values, and ProfileSeriesCode starts empty
            // rather than null.
            TieredThresholdType = CustomerPriceItem.TieredThresholdTypes.NotSet;
            TieredThresholdValue = 0;
            TieredDiscountType = CustomerPriceItem.TieredDiscountTypes.NotSet;
            TieredDiscountValue = 0;
            ProfileSeriesCode = string.Empty;
        }

		/// <summary>
		/// copy constructor
		/// </summary>
        /// <param name="sourceItem"></param>
        public CustomerPriceItem(CustomerPriceItem sourceItem)
        {
            // Copies field by field from the source; a null source throws NullReferenceException
            // at the first property read. Unlike Clone, DescriptionDetails is reset to empty and
            // ProfileSeriesCode is never assigned, so it stays null. The apportioning methods
            // build their per-master items through this constructor, so those items carry neither
            // value.
            m_iID = sourceItem.ID;
            m_iBrandID = sourceItem.BrandID;
            m_sDescription = sourceItem.Description;
            m_eType = sourceItem.Type;
            m_dtStartDate = sourceItem.StartDate;
            m_dtEndDate = sourceItem.EndDate;
            // The code and client lists are new list objects built from the source's lists, so
            // adding to or removing from one item's list leaves the other item's list object
            // unchanged.
            m_alDiscountCodes = new DiscountCodeList(sourceItem.DiscountCodes);
            m_alClients = new ClientsList(sourceItem.Clients);
            m_bPromotional = sourceItem.Promotional;
            m_bExclusive = sourceItem.Exclusive;
            m_eStatus = sourceItem.ItemStatus;
            m_AutoApply = sourceItem.AutoApply;
            m_ManuallyApplied = sourceItem.ManuallyApplied;
            m_sDescriptionDetails = string.Empty;
            // A new dictionary holding the source's entries; this throws ArgumentNullException if
            // the source's TranslatedDescriptions was set to null.
            m_TranslatedDescriptions = new Dictionary<int, string>(sourceItem.TranslatedDescriptions);

            TieredThresholdType = sourceItem.TieredThresholdType;
            TieredThresholdValue = sourceItem.TieredThresholdValue;
            TieredDiscountType = sourceItem.TieredDiscountType;
            TieredDiscountValue = sourceItem.TieredDiscountValue;
        }

        /// <summary>
        /// Clone method.
        /// </summary>
        /// <returns></returns>
        public CustomerPriceItem Clone()
        {
            // Starts from the default constructor and then copies every public property across.
            // This includes DescriptionDetails and ProfileSeriesCode, which the copy constructor
            // leaves out.
            CustomerPriceItem priceItem = new CustomerPriceItem();

            priceItem.ID = this.ID;
            priceItem.Description = this.Description;
            priceItem.StartDate = this.StartDate;
            priceItem.EndDate = this.EndDate;
            priceItem.Type = this.Type;
            priceItem.BrandID = this.BrandID;
            priceItem.Promotional = this.Promotional;
            priceItem.Exclusive = this.Exclusive;
            priceItem.ItemStatus = this.ItemStatus;
            priceItem.DescriptionDetails = this.DescriptionDetails;

            // Entries are added one at a time into the dictionary the default constructor created,
            // so the clone never shares the source's dictionary object. Add cannot meet a
            // duplicate here, because the target starts empty and the keys come from one
            // dictionary.
            foreach (int lcid in this.TranslatedDescriptions.Keys)
            {
                priceItem.TranslatedDescriptions.Add(lcid, this.TranslatedDescriptions[lcid]);
            }

            priceItem.AutoApply = this.AutoApply;
            priceItem.ManuallyApplied = this.ManuallyApplied;
            priceItem.ProfileSeriesCode = this.ProfileSeriesCode;

            priceItem.DiscountCodes = new DiscountCodeList(this.DiscountCodes);
            priceItem.Clients = new ClientsList(this.Clients);

            priceItem.TieredThresholdType = this.TieredThresholdType;
            priceItem.TieredThresholdValue = this.TieredThresholdValue;
            priceItem.TieredDiscountType = this.TieredDiscountType;
            priceItem.TieredDiscountValue = this.TieredDiscountValue;

            return priceItem;
        }

        /// <summary>
        /// Chooses what CalculateThresholdMultiple measures against TieredThresholdValue. Quantity
        /// uses the brand total's quantity and ExtendedPrice its customer list price. NotSet
        /// measures zero, which gives a multiple of zero when the divisor is non-zero.
        /// </summary>
        public enum TieredThresholdTypes
        {
            NotSet = 0,
            Quantity = 1,
            ExtendedPrice = 2
        }

        /// <summary>
        /// Selects the tiered computation in BuildCustomerPriceItemsForLines and the savings
        /// methods. AdditionalUnits also widens the threshold divisor in
        /// CalculateThresholdMultiple.
        /// </summary>
        public enum TieredDiscountTypes
        {
            NotSet = 0,
            Amount = 1,
            Multiplier = 2,
            UpgradeItem = 3,
            AdditionalUnits = 4,
            // Named by 087 (the invoice XML creator) (appended).
            SupplementaryDiscount = 5
        }

        /// <summary>
        /// Each member is a distinct bit, so several can be held in one value. The pricing-method
        /// bits 1, 2, 4, 8, 64 and 256 are read by DeterminePricingType, and 1 and 256 also by
        /// IsMarkup. The discount-form bits 16, 32 and 128 are read by DetermineDiscountType.
        /// </summary>
        [Flags]
        public enum Types
        {
            None = 0,
            MarkupDealerPriceToCreateCustomerListPrice = 1,
            DiscountListPriceToCreateCustomerListPrice = 2,
            DiscountListPriceToCreateCustomerPrice = 4,
            DiscountCustomerListPriceToCreateCustomerPrice = 8,
            MarkupDealerPriceToCreateCustomerPrice = 256,

            Percentage = 16,
            Amount = 32,
            CustomerListPricePreCalculated = 64,
            Tiered = 128,
            LineItemMaster_AllManufacturerTier = 512, LineItemMaster_PerManufacturerTier = 1024,
            // Members the business logic names (appended).
            CustomerPromotionTier = 2048,
            // 214's discount code dialog: codes that multiply rather than take an amount.
            PRODUCT_TYPES_MARKUP_CODE = 4096
        }

        /// <summary>
        /// ItemStatus is copied by the copy constructor and Clone, but neither the binary nor the
        /// XML serializer writes it, so a freshly loaded item has None.
        /// </summary>
        public enum Status
        {
            None = 0,
            Deleted = 1
        }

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

        public int BrandID
        {
            get
            {
                return m_iBrandID;
            }
            set
            {
                m_iBrandID = value;
            }
        }

        public DateTime StartDate
        {
            get
            {
                return m_dtStartDate;
            }
            set
            {
                m_dtStartDate = value;
            }
        }

        public DateTime EndDate
        {
            get
            {
                return m_dtEndDate;
            }
            set
            {
                m_dtEndDate = value;
            }
        }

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

        public CustomerPriceItem.Types Type
        {
            get
            {
                return m_eType;
            }
            set
            {
                m_eType = value;
            }
        }

        /// <summary>
        /// The setter replaces the list object itself. A null list makes the serializers and
        /// loaders throw NullReferenceException when they enumerate or clear it.
        /// </summary>
        public ClientsList Clients
        {
            get
            {
                return m_alClients;
            }
            set
            {
                m_alClients = value;
            }
        }

        public DiscountCodeList DiscountCodes
        {
            get
            {
                return m_alDiscountCodes;
            }
            set
            {
                m_alDiscountCodes = value;
            }
        }

        public bool Promotional
        {
            get
            {
                return m_bPromotional;
            }
            set
            {
                m_bPromotional = value;
            }
        }

        public bool Exclusive
        {
            get
            {
                return m_bExclusive;
            }
            set
            {
                m_bExclusive = value;
            }
        }

        public CustomerPriceItem.Status ItemStatus
        {
            get
            {
                return m_eStatus;
            }
            set
            {
                m_eStatus = value;
            }
        }

        public bool AutoApply
        {
            get
            {
                return m_AutoApply;
            }
            set
            {
                m_AutoApply = value;
            }
        }

        public bool ManuallyApplied
        {
            get
            {
                return m_ManuallyApplied;
            }
            set
            {
                m_ManuallyApplied = value;
            }
        }

        public string DescriptionDetails
        {
            get
            {
                return m_sDescriptionDetails;
            }
            set
            {
                m_sDescriptionDetails = value;
            }
        }

        /// <summary>
        /// The four tiered settings are plain auto-properties holding doubles. For AdditionalUnits
        /// the discount value is turned into a unit count with Convert.ToInt32, which rounds half
        /// to even, so 1.5 and 2.5 both become 2.
        /// </summary>
        public double TieredThresholdValue { get; set; }
        public TieredThresholdTypes TieredThresholdType { get; set; }
        public double TieredDiscountValue { get; set; }
        public TieredDiscountTypes TieredDiscountType { get; set; }

        /// <summary>
        /// Keyed by an integer locale identifier, which is written as the LCID attribute in XML.
        /// The setter accepts null: GetBinarySerialization then replaces it with an empty
        /// dictionary, GetSerialization skips the element, and LoadSerialization throws
        /// NullReferenceException if it meets a translation.
        /// </summary>
        public Dictionary<int, string> TranslatedDescriptions
        {
            get
            {
                return m_TranslatedDescriptions;
            }
            set
            {
                m_TranslatedDescriptions = value;
            }
        }

        /// <summary>
        /// Neither the binary nor the XML format stores this value, so a loaded item keeps whatever
        /// value it had before loading.
        /// </summary>
        public string ProfileSeriesCode { get; set; }

        /// <summary>
        /// Reads fields in exactly the order and encoding GetBinarySerialization writes them, so
        /// adding or moving a field means changing both methods together. The leading version must
        /// equal m_iBinarySerializeVersion, or the read stops with an exception before any field is
        /// touched.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.ID = reader.ReadOptimizedInt32();
            this.Description = reader.ReadString();
            this.StartDate = reader.ReadOptimizedDateTime();
            this.EndDate = reader.ReadOptimizedDateTime();
            // Enums travel as their integer values, so an unknown number is cast without error and
            // yields a value that matches no named member.
            this.Type = (Types)reader.ReadOptimizedInt32();
            this.BrandID = reader.ReadOptimizedInt32();
            this.Promotional = reader.ReadBoolean();
            this.Exclusive = reader.ReadBoolean();
            this.DescriptionDetails = reader.ReadString();
            this.TieredThresholdType = (TieredThresholdTypes)reader.ReadOptimizedInt32();
            this.TieredThresholdValue = reader.ReadDouble();
            this.TieredDiscountType = (TieredDiscountTypes)reader.ReadOptimizedInt32();
            this.TieredDiscountValue = reader.ReadDouble();
            this.AutoApply = reader.ReadBoolean();
            this.ManuallyApplied = reader.ReadBoolean();

            // DiscountCodes is not cleared first, so codes already in the list stay and the read
            // codes are appended after them; Clients, by contrast, is cleared before its loop.
            int nDiscountCodeCount = reader.ReadOptimizedInt32();
            for (int nDT = 0; nDT < nDiscountCodeCount; nDT++)
            {
                DiscountCode discountCode = new DiscountCode();
                discountCode.ID = reader.ReadOptimizedGuid();
                discountCode.Name = reader.ReadString();
                discountCode.Description = reader.ReadString();
                discountCode.Percent = reader.ReadDouble();

                this.DiscountCodes.Add(discountCode);
            }

            this.Clients.Clear();
            // CUSTOMER IDS
            int nClientsCount = reader.ReadOptimizedInt32();
            for (int nDT = 0; nDT < nClientsCount; nDT++)
            {
                Clients client = new Clients();
                client.ClientID = reader.ReadOptimizedGuid();
                client.ClientName = reader.ReadString();
                client.IntegrationID = reader.ReadString();
                this.Clients.Add(client);
            }
            // The read dictionary replaces the existing TranslatedDescriptions object rather than
            // being merged into it.
            TranslatedDescriptions = reader.ReadDictionary<int, string>();

            // Don't close reader if called from parent.
            if (!CalledFromParent) reader.Close();
        }


        /// <summary>
        /// Every list is preceded by its count so the reader knows how many entries to read, and
        /// each field's position and encoding must match LoadBinarySerialization.
        /// </summary>
        protected override System.Byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Always write the version
            writer.WriteOptimized((short)m_iBinarySerializeVersion);

            writer.WriteOptimized(this.ID);
            writer.Write(this.Description);
            writer.WriteOptimized(this.StartDate);
            writer.WriteOptimized(this.EndDate);
            writer.WriteOptimized(Convert.ToInt32(this.Type));
            writer.WriteOptimized(this.BrandID);
            writer.Write(this.Promotional);
            writer.Write(this.Exclusive);
            writer.Write(this.DescriptionDetails);
            writer.WriteOptimized(Convert.ToInt32(this.TieredThresholdType));
            writer.Write(this.TieredThresholdValue);
            writer.WriteOptimized(Convert.ToInt32(this.TieredDiscountType));
            writer.Write(this.TieredDiscountValue);
            writer.Write(this.AutoApply);
            writer.Write(this.ManuallyApplied);

            writer.WriteOptimized(this.DiscountCodes.Count);
            foreach (DiscountCode discountCode in this.DiscountCodes)
            {
                writer.WriteOptimized(discountCode.ID);
                writer.Write(discountCode.Name);
                writer.Write(discountCode.Description);
                writer.Write(discountCode.Percent);
            }


            writer.WriteOptimized(this.Clients.Count);
            foreach (Clients client in this.Clients)
            {
                writer.WriteOptimized(client.ClientID);
                writer.Write(client.ClientName);
                writer.Write(client.IntegrationID);
            }

            // A null dictionary is replaced on the item itself before writing, so the writer never
            // receives null. The count written is then zero, and this call changes the item's
            // state as a side effect.
            if (TranslatedDescriptions == null) TranslatedDescriptions = new Dictionary<int, string>();
            writer.Write(TranslatedDescriptions);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Writes a single customerpriceitem element into a StringBuilder-backed XmlWriter with the
        /// shared settings and returns the text. The writer is flushed and closed before the
        /// builder is read, so no buffered output is missing.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();

                return sb.ToString();
            }
        }

        /// <summary>
        /// Writes one customerpriceitem element; the caller owns the writer and any enclosing root.
        /// The child names here are the ones LoadSerialization looks up, so renaming one side alone
        /// makes that value keep its previous state on load.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {


            // <customerpriceitem> AND ITEMS BELONG TO CUSTOMERPRICELIST ROOT NODE
            myXmlTextWriter.WriteStartElement("customerpriceitem");

            // <id>
            myXmlTextWriter.WriteStartElement("id", null);
            myXmlTextWriter.WriteString(ID.ToString());
            myXmlTextWriter.WriteEndElement();
            // </id>

            // <description>
            myXmlTextWriter.WriteStartElement("description", null);
            myXmlTextWriter.WriteString(Description);
            myXmlTextWriter.WriteEndElement();
            // </description>

            // <startdate>
            myXmlTextWriter.WriteStartElement("startdate", null);
            // Dates use the invariant culture to match the invariant parse on load. The invariant
            // general pattern has whole seconds, so sub-second parts are dropped on a round trip.
            myXmlTextWriter.WriteString(StartDate.ToString(CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();
            // </startdate>

            // <enddate>
            myXmlTextWriter.WriteStartElement("enddate", null);
            myXmlTextWriter.WriteString(EndDate.ToString(CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();
            // </enddate>

            // <type>
            myXmlTextWriter.WriteStartElement("type", null);
            // The flags are written as one integer, for example 20 for Percentage (16) plus
            // DiscountListPriceToCreateCustomerPrice (4). Enum.Parse on the load side accepts that
            // numeric string.
            myXmlTextWriter.WriteString(Convert.ToInt32(Type).ToString());
            myXmlTextWriter.WriteEndElement();
            // </type>

            // <brandid>
            myXmlTextWriter.WriteStartElement("brandid", null);
            myXmlTextWriter.WriteString(BrandID.ToString());
            myXmlTextWriter.WriteEndElement();
            // </brandid>

            // <promotional>
            myXmlTextWriter.WriteStartElement("promotional", null);
            // bool.ToString gives True or False, which Boolean.Parse reads back on load; the same
            // holds for the other flag elements.
            myXmlTextWriter.WriteString(Promotional.ToString());
            myXmlTextWriter.WriteEndElement();
            // </promotional>

            // <exclusive>
            myXmlTextWriter.WriteStartElement("exclusive", null);
            myXmlTextWriter.WriteString(Exclusive.ToString());
            myXmlTextWriter.WriteEndElement();
            // </exclusive>

            // <descriptiondetails>
            myXmlTextWriter.WriteStartElement("descriptiondetails", null);
            myXmlTextWriter.WriteString(DescriptionDetails.ToString());
            myXmlTextWriter.WriteEndElement();
            // </descriptiondetails>

            // <thresholdtype>
            myXmlTextWriter.WriteStartElement("thresholdtype", null);
            myXmlTextWriter.WriteString(Convert.ToInt32(TieredThresholdType).ToString());
            myXmlTextWriter.WriteEndElement();
            // </thresholdtype>

            // <thresholdvalue>
            myXmlTextWriter.WriteStartElement("thresholdvalue", null);
            // This number and the discount values are written in invariant form to match the
            // invariant parse in LoadSerialization.
            myXmlTextWriter.WriteString(TieredThresholdValue.ToString(CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();
            // </thresholdvalue>

            // <discounttype>
            myXmlTextWriter.WriteStartElement("discounttype", null);
            myXmlTextWriter.WriteString(Convert.ToInt32(TieredDiscountType).ToString());
            myXmlTextWriter.WriteEndElement();
            // </discounttype>

            // <discountvalue>
            myXmlTextWriter.WriteStartElement("discountvalue", null);
            myXmlTextWriter.WriteString(TieredDiscountValue.ToString(CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();
            // </discountvalue>

            // <autoapply>
            myXmlTextWriter.WriteStartElement("autoapply", null);
            myXmlTextWriter.WriteString(AutoApply.ToString());
            myXmlTextWriter.WriteEndElement();
            // </autoapply>

            // <manuallyapplied>
            myXmlTextWriter.WriteStartElement("manuallyapplied");
            myXmlTextWriter.WriteString(ManuallyApplied.ToString());
            myXmlTextWriter.WriteEndElement();
            // </manuallyapplied>

            // <discountcodelist>
            myXmlTextWriter.WriteStartElement("discountcodelist");

            foreach (DiscountCode discountCode in DiscountCodes)
            {
                myXmlTextWriter.WriteStartElement("discountcode");

                myXmlTextWriter.WriteStartElement("id");
                myXmlTextWriter.WriteString(discountCode.ID.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("name");
                myXmlTextWriter.WriteString(discountCode.Name);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("description");
                myXmlTextWriter.WriteString(discountCode.Description);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("value");
                myXmlTextWriter.WriteString(discountCode.Percent.ToString(CultureInfo.InvariantCulture));
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();
            // </discountcodelist>

            // <clientlist>
            myXmlTextWriter.WriteStartElement("clientlist");

            // Client IDs use the default Guid format, which the Guid constructor on the load side
            // accepts.
            foreach (Clients client in Clients)
            {
                myXmlTextWriter.WriteStartElement("client");

                myXmlTextWriter.WriteStartElement("id");
                myXmlTextWriter.WriteString(client.ClientID.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("name");
                myXmlTextWriter.WriteString(client.ClientName);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("integrationid");
                myXmlTextWriter.WriteString(client.IntegrationID);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();
            // </clientlist>

            // <TranslatedDescriptions>
            if (TranslatedDescriptions != null && TranslatedDescriptions.Count > 0)
            {
                // The element is omitted when there are no translations, and LoadSerialization
                // then leaves the dictionary as it was.
                myXmlTextWriter.WriteStartElement("TranslatedDescriptions");
                foreach (KeyValuePair<int, string> desc in TranslatedDescriptions)
                {
                    myXmlTextWriter.WriteStartElement("TranslatedDescription");

                    // The locale key is the only attribute written. This matters because the load
                    // side reads the first attribute instead of looking the attribute up by name.
                    myXmlTextWriter.WriteAttributeString("LCID", desc.Key.ToString());
                    myXmlTextWriter.WriteString(desc.Value);

                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }
            // </TranslatedDescriptions>

            myXmlTextWriter.WriteEndElement();
            // </customerpriceitem> AND ITEMS BELONG TO CUSTOMERPRICELIST ROOT NODE		
        }

        /// <summary>
        /// Fills this item from a customerpriceitem node. Each child element is optional, and a
        /// missing one leaves the current value in place, but a present one with unparsable text
        /// throws from its Parse call.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            // enUS holds the invariant culture, not a United States culture; it is used for the
            // dates, the tiered values and the code percentages.
            IFormatProvider enUS = CultureInfo.InvariantCulture;

            XmlNode elementNode = rootNode.SelectSingleNode("id");
            if (elementNode != null)
                ID = Int32.Parse(elementNode.InnerText);

            elementNode = rootNode.SelectSingleNode("description");
            if (elementNode != null)
                Description = elementNode.InnerText;

            elementNode = rootNode.SelectSingleNode("startdate");
            if (elementNode != null)
                StartDate = DateTime.Parse(elementNode.InnerText, enUS);

            elementNode = rootNode.SelectSingleNode("enddate");
            if (elementNode != null)
                EndDate = DateTime.Parse(elementNode.InnerText, enUS);

            elementNode = rootNode.SelectSingleNode("description");
            if (elementNode != null)
                Description = elementNode.InnerText;

            elementNode = rootNode.SelectSingleNode("brandid");
            if (elementNode != null)
                BrandID = Int32.Parse(elementNode.InnerText);

            elementNode = rootNode.SelectSingleNode("promotional");
            if (elementNode != null)
                Promotional = Boolean.Parse(elementNode.InnerText);

            elementNode = rootNode.SelectSingleNode("exclusive");
            if (elementNode != null)
                Exclusive = Boolean.Parse(elementNode.InnerText);

            elementNode = rootNode.SelectSingleNode("autoapply");
            if (elementNode != null)
                AutoApply = Boolean.Parse(elementNode.InnerText);

            elementNode = rootNode.SelectSingleNode("manuallyapplied");
            if (elementNode != null)
                ManuallyApplied = Boolean.Parse(elementNode.InnerText);

            elementNode = rootNode.SelectSingleNode("type");
            if (elementNode != null)
                Type = (CustomerPriceItem.Types)Enum.Parse(typeof(CustomerPriceItem.Types), elementNode.InnerText);

            elementNode = rootNode.SelectSingleNode("descriptiondetails");
            if (elementNode != null)
                DescriptionDetails = elementNode.InnerText;

            elementNode = rootNode.SelectSingleNode("thresholdtype");
            if (elementNode != null)
                TieredThresholdType = (TieredThresholdTypes)int.Parse(elementNode.InnerText, enUS);

            elementNode = rootNode.SelectSingleNode("thresholdvalue");
            if (elementNode != null)
                TieredThresholdValue = double.Parse(elementNode.InnerText, enUS);

            elementNode = rootNode.SelectSingleNode("discounttype");
            if (elementNode != null)
                TieredDiscountType = (TieredDiscountTypes)int.Parse(elementNode.InnerText, enUS);

            elementNode = rootNode.SelectSingleNode("discountvalue");
            if (elementNode != null)
                TieredDiscountValue = double.Parse(elementNode.InnerText, enUS);

            // Codes and clients are cleared before their elements are looked for, so when a list
            // element is absent the item ends up with an empty list rather than its old entries.
            DiscountCodes.Clear();
            XmlNode discountCodesNode = rootNode.SelectSingleNode("discountcodelist");
            if (discountCodesNode != null)
            {
                // Every child node is taken as a code, whatever its name. A child missing id,
                // name, description or value leaves that field as the DiscountCode constructor set
                // it.
                foreach (XmlNode discountCodeNode in discountCodesNode.ChildNodes)
                {
                    DiscountCode discountCode = new DiscountCode();

                    elementNode = discountCodeNode.SelectSingleNode("id");
                    if (elementNode != null)
                        discountCode.ID = new Guid(elementNode.InnerText);

                    elementNode = discountCodeNode.SelectSingleNode("name");
                    if (elementNode != null)
                        discountCode.Name = elementNode.InnerText;

                    elementNode = discountCodeNode.SelectSingleNode("description");
                    if (elementNode != null)
                        discountCode.Description = elementNode.InnerText;

                    elementNode = discountCodeNode.SelectSingleNode("value");
                    if (elementNode != null)
                        discountCode.Percent = Convert.ToDouble(elementNode.InnerText, enUS);

                    DiscountCodes.Add(discountCode);
                }
            }

            this.Clients.Clear();
            XmlNode clientsNode = rootNode.SelectSingleNode("clientlist");
            if (clientsNode != null)
            {
                foreach (XmlNode clientNode in clientsNode.ChildNodes)
                {
                    Clients client = new Clients();

                    elementNode = clientNode.SelectSingleNode("id");
                    if (elementNode != null)
                        client.ClientID = new Guid(elementNode.InnerText);

                    elementNode = clientNode.SelectSingleNode("name");
                    if (elementNode != null)
                        client.ClientName = elementNode.InnerText;

                    elementNode = clientNode.SelectSingleNode("integrationid");
                    if (elementNode != null)
                        client.IntegrationID = elementNode.InnerText;

                    this.Clients.Add(client);

                }
            }
            // <TranslatedDescriptions>
            elementNode = rootNode.SelectSingleNode("TranslatedDescriptions");
            // Translations are added to the existing dictionary, which is not cleared first.
            // Dictionary.Add throws ArgumentException when an LCID is already present, whether it
            // comes from earlier state or from a repeated element.
            if (elementNode != null)
            {
                foreach (XmlNode translatedDescNode in elementNode.ChildNodes)
                {
                    // The node-type and name check skips whitespace, comments and any other child
                    // element.
                    if (translatedDescNode.NodeType == XmlNodeType.Element &&
                        translatedDescNode.Name == "TranslatedDescription")
                    {
                        var desc = translatedDescNode.InnerText;
                        int lcid;
                        // The first attribute is taken as the LCID, and an element whose first
                        // attribute is not an integer is skipped.
                        if (int.TryParse(translatedDescNode.Attributes[0].Value, out lcid))
                        {
                            TranslatedDescriptions.Add(lcid, desc);
                        }
                    }
                }
            }
            // </TranslatedDescriptions>
        }

        /// <summary>
        /// Returns one pricing-method flag from a value that may hold several, testing bits in a
        /// fixed priority: 8, 4, 2, 1, 64, then 256. A Type of 12 (4 + 8) yields
        /// DiscountCustomerListPriceToCreateCustomerPrice. A Type of 48 (Percentage plus Amount
        /// only) yields None, because no method bit is set.
        /// </summary>
        public Types DeterminePricingType()
        {
            if ((this.m_eType & Types.DiscountCustomerListPriceToCreateCustomerPrice) ==
                Types.DiscountCustomerListPriceToCreateCustomerPrice)
            {
                return Types.DiscountCustomerListPriceToCreateCustomerPrice;
            }
            else if ((this.m_eType & Types.DiscountListPriceToCreateCustomerPrice) ==
                     Types.DiscountListPriceToCreateCustomerPrice)
            {
                return Types.DiscountListPriceToCreateCustomerPrice;
            }
            else if ((this.m_eType & Types.DiscountListPriceToCreateCustomerListPrice) ==
                Types.DiscountListPriceToCreateCustomerListPrice)
            {
                return Types.DiscountListPriceToCreateCustomerListPrice;
            }
            else if ((this.m_eType & Types.MarkupDealerPriceToCreateCustomerListPrice) ==
                Types.MarkupDealerPriceToCreateCustomerListPrice)
            {
                return Types.MarkupDealerPriceToCreateCustomerListPrice;
            }
            else if ((this.m_eType & Types.CustomerListPricePreCalculated) ==
                Types.CustomerListPricePreCalculated)
            {
                return Types.CustomerListPricePreCalculated;
            }
            else if ((this.m_eType & Types.MarkupDealerPriceToCreateCustomerPrice) ==
                Types.MarkupDealerPriceToCreateCustomerPrice)
            {
                return Types.MarkupDealerPriceToCreateCustomerPrice;
            }
            else
            {
                return Types.None;
            }
        }

        /// <summary>
        /// Returns one discount-form flag, checking Amount before Percentage and Percentage before
        /// Tiered. A Type of 2 + 16 + 128 = 146 yields Percentage; method bits are ignored.
        /// </summary>
        public Types DetermineDiscountType()
        {
            if ((Type & Types.Amount) == Types.Amount)
            {
                return Types.Amount;
            }
            if ((Type & Types.Percentage) == Types.Percentage)
            {
                return Types.Percentage;
            }
            if ((Type & Types.Tiered) == Types.Tiered)
            {
                return Types.Tiered;
            }

            return Types.None;
        }

        /// <summary>
        /// True when either markup bit, 1 or 256, is set: 257 or 256 + 16 = 272 give true, while 2
        /// or 0 give false. It is static, so it can test a raw flags value or the result of
        /// DeterminePricingType.
        /// </summary>
        public static bool IsMarkup(Types pricingType)
        {
            return (pricingType & Types.MarkupDealerPriceToCreateCustomerListPrice) == Types.MarkupDealerPriceToCreateCustomerListPrice
                || (pricingType & Types.MarkupDealerPriceToCreateCustomerPrice) == Types.MarkupDealerPriceToCreateCustomerPrice;
        }

        #region IEqualityComparer - custom compare


        /// <summary>
        /// Two items are equal when Description, StartDate and EndDate all match. ID, type, brand,
        /// codes and clients are ignored, so two different rules with the same text and dates
        /// collapse into one in a set or Distinct that uses this comparer. A null argument throws
        /// NullReferenceException.
        /// </summary>
        public bool Equals(CustomerPriceItem firstPriceItem, CustomerPriceItem secondPriceItem)
        {
            if (firstPriceItem.Description == secondPriceItem.Description &&
                firstPriceItem.StartDate == secondPriceItem.StartDate &&
                firstPriceItem.EndDate == secondPriceItem.EndDate)
                return true;

            return false;
        }

        public int GetHashCode(CustomerPriceItem priceItem)
        {
            // Hashes the concatenation of the same three fields Equals compares, so equal items
            // give equal hashes; a null Description throws NullReferenceException from ToString.
            return (priceItem.Description.ToString() + priceItem.StartDate.ToString() + priceItem.EndDate.ToString()).GetHashCode();
        }

		#endregion

		#region Tiered Pricing

	    /// <summary>
	    /// Counts how many whole thresholds the brand total reaches. For AdditionalUnits the free
	    /// units widen each tier: a threshold of 3 with a discount value of 1 gives a divisor of 4,
	    /// so a brand quantity of 9 gives floor(9 / 4) = 2. A zero divisor yields NaN or infinity,
	    /// and Convert.ToInt32 then throws OverflowException.
	    /// </summary>
	    private int CalculateThresholdMultiple(BrandTotal brandTotal)
	    {
		    double thresholdValue = 0;
		    double thresholdMultiplierValue = TieredThresholdValue;
		    if (TieredDiscountType == TieredDiscountTypes.AdditionalUnits)
			    thresholdMultiplierValue = thresholdMultiplierValue + TieredDiscountValue;

		    if (TieredThresholdType == TieredThresholdTypes.Quantity)
			    thresholdValue = brandTotal.Quantity;
		    else if (TieredThresholdType == TieredThresholdTypes.ExtendedPrice)
			    thresholdValue = brandTotal.CustomerListPrice;

		    int thresholdMultiple = Convert.ToInt32(Math.Floor(thresholdValue / thresholdMultiplierValue));

		    return thresholdMultiple;
	    }

		/// <summary>
		/// For Multiplier, returns the total less the total times TieredDiscountValue, so 200 with
		/// 0.1 gives 200 - 20 = 180. Every other discount type returns 1, not 0.
		/// </summary>
		public double CalculateTieredMultiplierSavings(double customerListPriceTotal)
		{
			double multiplierValue = 1;

			if (TieredDiscountType == TieredDiscountTypes.Multiplier)
			multiplierValue = customerListPriceTotal - (customerListPriceTotal * TieredDiscountValue);

			return multiplierValue;
		}

		/// <summary>
		/// Only Amount produces a value: the per-tier amount times the tier count. With 25 per
		/// tier, an ExtendedPrice threshold of 1000 and a brand list price of 2500, floor(2.5) = 2
		/// tiers give 50. Other types give 0.
		/// </summary>
		public double CalculateTieredAmountSavings(BrandTotal brandTotal)
		{
			double tieredSavingsTotal = 0;

			if (TieredDiscountType == TieredDiscountTypes.Amount)
			{
				int thresholdMultiple = CalculateThresholdMultiple(brandTotal);
				tieredSavingsTotal = TieredDiscountValue * thresholdMultiple;
			}

			return tieredSavingsTotal;
		}

		/// <summary>
		/// Walks every pricing modifier of every line item under the brand's masters and compares
		/// this rule's codes with those Pricing.GetAssociatedDiscountCodes returns for the
		/// modifier. Each exact Name match adds the modifier value less its Percent share, times
		/// the line quantity: ValueD 50, Percent 0.2 and quantity 3 give (50 - 10) * 3 = 120. A
		/// name that matches twice counts twice.
		/// </summary>
		public double CalculateTieredUpgradeItemSavings(int brandID, LineItemMasterList lineItemMasters)
		{
			double upgradeTotal = 0;

			foreach (clsLineItemMaster lineItemMaster in lineItemMasters)
			{
				if (lineItemMaster.BrandID == brandID)
				{
					foreach (clsLineItem lineItem in lineItemMaster.LineItems)
					{
						for (int modifierIndex = 0; modifierIndex < lineItem.PricingModifiers.Count; modifierIndex++)
						{
							var modifier = lineItem.PricingModifiers[modifierIndex];
							DiscountCodeList matchedLineItems1 = Pricing.GetAssociatedDiscountCodes(lineItem.DiscountCodes, modifier);

							foreach (DiscountCode discount in this.DiscountCodes)
							{
								foreach (DiscountCode DISCOUNT1 in matchedLineItems1)
								{
									if (discount.Name == DISCOUNT1.Name)
									{
										upgradeTotal += (modifier.ValueD - (modifier.ValueD * discount.Percent)) * lineItem.Quantity;
									}
								}
							}
						}
					}
				}
			}

			return upgradeTotal;
		}

		/// <summary>
		/// Expands each of the brand's masters into one entry per unit, priced at the sum of its
		/// line items' customer list prices, then sums the cheapest additionalUnits entries.
		/// Masters A (30, quantity 2) and B (50, quantity 1) with 2 units give 30 + 30 = 60, and
		/// with 5 units every entry is taken, giving 110. Zero units returns 0.
		/// </summary>
		public double CalculateTieredAdditionalUnitsSavings(int brandID, BrandTotal brandTotal, LineItemMasterList lineItemMasters)
		{
			double totalExtendedPrice = 0;
			int thresholdUnits = CalculateThresholdMultiple(brandTotal);

			// The number of additional units to deduct from the bracket
			int additionalUnits = Convert.ToInt32(TieredDiscountValue) * thresholdUnits;

			if (additionalUnits > 0)
			{
				ItemPriceList itemPriceList = new ItemPriceList();

				// Create an extended-items pricing array
				foreach (clsLineItemMaster lineItemMaster in lineItemMasters)
				{
					if (lineItemMaster.BrandID == brandID)
					{
						double lineItemMasterCustomerListPriceTotal = 0;

						foreach (clsLineItem lineItem in lineItemMaster.LineItems)
						{
							lineItemMasterCustomerListPriceTotal += lineItem.CustomerListPrice;
						}


						for (int quantityIndex = 1; quantityIndex <= lineItemMaster.Quantity; quantityIndex++)
						{
							itemPriceList.Add(new ItemPrice(lineItemMaster.LineItemMasterID, lineItemMasterCustomerListPriceTotal));
						}
					}
				}

				// OrderBy is a stable sort, so units with equal prices keep their list order when
				// the cheapest are taken.
				List<ItemPrice> sortedList = itemPriceList.OrderBy(o => o.CustomerListPrice).ToList();
				for (int i = 0; i < additionalUnits && i < sortedList.Count; i++)
				{
					totalExtendedPrice += sortedList[i].CustomerListPrice;
				}
			}

			return totalExtendedPrice;
		}

		/// <summary>
		/// Splits the Amount savings across the brand's masters in proportion to each master's
		/// extended list price, giving each master a per-unit value truncated to whole cents, then
		/// hands out the leftover cents. Each master gets a copy of this rule whose
		/// TieredDiscountValue is its per-unit share, and masters of other brands get no entry.
		/// Keys are LineItemMasterID, so a repeated ID makes Add throw.
		/// </summary>
		public CustomerPriceItemDictionary ApportionTieredAmount(int brandID, BrandTotal brandTotal, LineItemMasterList lineItemMasters)
		{
			CustomerPriceItemDictionary customerPriceItemDictionary = new CustomerPriceItemDictionary();
		
			double tieredDiscountTotal = 0;
			double tieredSavingsTotal = CalculateTieredAmountSavings(brandTotal);

			foreach (clsLineItemMaster lineItemMaster in lineItemMasters)
			{
				double lineItemMasterCustomerListPriceTotal = 0;

				if (lineItemMaster.BrandID == brandID)
				{
					foreach (clsLineItem lineItem in lineItemMaster.LineItems)
					{
						lineItemMasterCustomerListPriceTotal += lineItem.CustomerListPrice;
					}

					// Extended price of line item master / brand total * tiered discount = portion of tiered discount times the quantity gets that value (to apply to 1 unit)
					double individualSavings =
						Math.Round(
						Math.Floor(((lineItemMasterCustomerListPriceTotal * lineItemMaster.Quantity) / brandTotal.CustomerListPrice
						* tieredSavingsTotal) / lineItemMaster.Quantity * 100) / 100
						, 2);
					// Example: savings are 50 and the brand list price is 300. Master A, priced
					// 100 with quantity 1, gets floor(1666.6) / 100 = 16.66. Master B, priced 100
					// with quantity 2, gets 200 / 300 * 50 / 2 = 16.66 per unit, or 33.32
					// extended. Together 49.98 is handed out, leaving 0.02 for the loop below.
					tieredDiscountTotal += (individualSavings * lineItemMaster.Quantity);

					CustomerPriceItem customerPriceItem = new CustomerPriceItem(this);
					customerPriceItem.TieredDiscountValue = individualSavings;
					customerPriceItemDictionary.Add(lineItemMaster.LineItemMasterID, customerPriceItem);
				}
			}

			double extendedTieredRemainingValue = Math.Round(tieredSavingsTotal - tieredDiscountTotal, 2);
			double singleDollarAmount = 0.01; // To avoid Math.Round rounding issues and remove values that can process in an infinite loop

			// Holds the masters that already took a cent in the current pass, and is cleared when
			// no remaining master can take one, which starts a new pass.
			List<Guid> failedLineItemMasters = new List<Guid>();

			while (extendedTieredRemainingValue > 0)
			{
				double perItemAmount = double.MaxValue;
				clsLineItemMaster currentItem = null;

				// Each round picks, among masters not yet used this pass, the one with the
				// smallest quantity, since one cent per unit costs 0.01 times the quantity. Ties
				// go to the earliest master in the list, because the comparison is strict.
				foreach (clsLineItemMaster lineItemMaster in lineItemMasters)
				{
					if (lineItemMaster.BrandID == brandID)
					{
						if ((singleDollarAmount * lineItemMaster.Quantity) < perItemAmount && !failedLineItemMasters.Contains(lineItemMaster.LineItemMasterID))
						{
							perItemAmount = Math.Round(singleDollarAmount * lineItemMaster.Quantity, 2);
							currentItem = lineItemMaster;
						}
					}
				}

				// Continuing the example: A costs 0.01, so it takes a cent, becoming 16.67 and
				// leaving 0.01. B would cost 0.02, which is too much, so the pass resets. A then
				// takes another cent, becoming 16.68 and leaving 0. Extended totals are 16.68 +
				// 33.32 = 50.00.
				if ((extendedTieredRemainingValue - perItemAmount) >= 0)
				{
					failedLineItemMasters.Add(currentItem.LineItemMasterID);
					CustomerPriceItem customerPriceItem = customerPriceItemDictionary[currentItem.LineItemMasterID];
					customerPriceItem.TieredDiscountValue = Math.Round(customerPriceItem.TieredDiscountValue + singleDollarAmount, 2);
					extendedTieredRemainingValue = Math.Round(extendedTieredRemainingValue - perItemAmount, 2);
				}
				else if (failedLineItemMasters.Count() == 0) // one is left so at least put it on one
				{
					// Reached when even the cheapest master costs more than what remains at the
					// start of a pass. It still takes a cent, so the remainder goes negative and
					// the loop ends; for example, 0.01 left with every quantity at 2 hands out
					// 0.02. Without this branch, the reset branch would repeat forever.
					failedLineItemMasters.Add(currentItem.LineItemMasterID);
					CustomerPriceItem customerPriceItem = customerPriceItemDictionary[currentItem.LineItemMasterID];
					customerPriceItem.TieredDiscountValue = Math.Round(customerPriceItem.TieredDiscountValue + singleDollarAmount, 2);
					extendedTieredRemainingValue = Math.Round(extendedTieredRemainingValue - perItemAmount, 2);
				}
				else
				{
					// Nothing fits and some masters were already used; clearing the list lets them
					// take a cent again in the next round.
					failedLineItemMasters.Clear();
				}
			}

			return customerPriceItemDictionary;
		}

		/// <summary>
		/// Marks which masters' units are the free ones. Each master's chosen unit prices are
		/// summed and spread over its quantity as a per-unit discount rounded up to the cent. When
		/// the multiple or the discount value gives zero units, the dictionary is returned empty.
		/// </summary>
		public CustomerPriceItemDictionary ApportionTieredAdditionalUnits(int brandID, BrandTotal brandTotal, LineItemMasterList lineItemMasters)
		{
			CustomerPriceItemDictionary customerPriceItemDictionary = new CustomerPriceItemDictionary();			
			Dictionary<Guid, double> extendedTieredTotalPerLineItemMaster = new Dictionary<Guid, double>();

			// This is the number of actual full-priced units that the customer will get
			int thresholdUnits = CalculateThresholdMultiple(brandTotal);

			// The number of additional units to deduct from the bracket
			int additionalUnits = Convert.ToInt32(TieredDiscountValue) * thresholdUnits;

			if (additionalUnits > 0)
			{
				ItemPriceList allBrandItemsByPriceList = new ItemPriceList();
				ItemPriceList itemsWithAdditionalUnitsList = new ItemPriceList();

				// Create an extended-items pricing array
				foreach (clsLineItemMaster lineItemMaster in lineItemMasters)
				{
					if (lineItemMaster.BrandID == brandID)
					{
						double lineItemMasterCustomerListPriceTotal = 0;

						foreach (clsLineItem lineItem in lineItemMaster.LineItems)
						{
							lineItemMasterCustomerListPriceTotal += lineItem.CustomerListPrice;
						}

						// Add so many times per the quantity
						for (int quantityIndex = 1; quantityIndex <= lineItemMaster.Quantity; quantityIndex++)
						{
							allBrandItemsByPriceList.Add(new ItemPrice(lineItemMaster.LineItemMasterID, lineItemMasterCustomerListPriceTotal));
						}
					}

					// An entry is added for every master in the list, whatever its brand, each
					// starting at zero with type AdditionalUnits; only the brand's masters can
					// later get a non-zero value.
					CustomerPriceItem customerPriceItem = new CustomerPriceItem(this);
					customerPriceItem.TieredDiscountType = CustomerPriceItem.TieredDiscountTypes.AdditionalUnits;
					customerPriceItem.TieredDiscountValue = 0;
					customerPriceItemDictionary.Add(lineItemMaster.LineItemMasterID, customerPriceItem);
				}

				// Units are expanded one per quantity, sorted by price, and the cheapest are taken
				// first. If additionalUnits is more than the number of units of the brand, every
				// unit of the brand is taken.
				List<ItemPrice> sortedList = allBrandItemsByPriceList.OrderBy(o => o.CustomerListPrice).ToList();
				for (int i = 0; i < additionalUnits && i < sortedList.Count; i++)
				{
					itemsWithAdditionalUnitsList.Add(sortedList[i]);
				}

				// Create list where key is line item master ID and the value is an extended-pricing accumulation
				foreach (ItemPrice item in itemsWithAdditionalUnitsList)
				{
					// Sums the chosen unit prices per master, so a master with two free units at
					// 30 accumulates 60.
					if (extendedTieredTotalPerLineItemMaster.ContainsKey(item.LineItemMasterID))
					{
						extendedTieredTotalPerLineItemMaster[item.LineItemMasterID] += item.CustomerListPrice;
					}
					else
					{
						extendedTieredTotalPerLineItemMaster.Add(item.LineItemMasterID, item.CustomerListPrice);
					}
				}

				// Go through LineItemMasters and check for tiered totals based on the ID
				foreach (clsLineItemMaster lineItemMaster in lineItemMasters)
				{
					if (lineItemMaster.BrandID == brandID && extendedTieredTotalPerLineItemMaster.ContainsKey(lineItemMaster.LineItemMasterID))
					{
						// Spreads the master's free total over all its units and rounds up to the
						// cent: 60 over quantity 2 is 30.00 per unit, and 20.01 over 2 is 10.005,
						// raised to 10.01. Masters with no chosen unit keep zero.
						double tieredTotalPerUnit = extendedTieredTotalPerLineItemMaster[lineItemMaster.LineItemMasterID];
						double tieredTotalIndividuals = tieredTotalPerUnit / lineItemMaster.Quantity;
						customerPriceItemDictionary[lineItemMaster.LineItemMasterID].TieredDiscountValue = Math.Round(Math.Ceiling(tieredTotalIndividuals * 100) / 100, 2);
					}
				}
			}

			return customerPriceItemDictionary;
		}

		/// <summary>
		/// Dispatches on TieredDiscountType. Amount and AdditionalUnits return their apportioned
		/// per-master items, and Multiplier and UpgradeItem return the empty dictionary created
		/// here. NotSet, SupplementaryDiscount and any other value return null, so callers must
		/// handle both empty and null.
		/// </summary>
		public CustomerPriceItemDictionary BuildCustomerPriceItemsForLines(int brandID, BrandTotal brandTotal, LineItemMasterList lineItemMasters)
		{
			CustomerPriceItemDictionary customerPriceItemDictionary = new CustomerPriceItemDictionary();

			switch (TieredDiscountType)
			{
                case TieredDiscountTypes.Amount:
                    customerPriceItemDictionary = ApportionTieredAmount(brandID, brandTotal, lineItemMasters);
                    break;
                case TieredDiscountTypes.AdditionalUnits:
                    customerPriceItemDictionary = ApportionTieredAdditionalUnits(brandID, brandTotal, lineItemMasters);
                    break;
                case TieredDiscountTypes.Multiplier:
                    break;
                case TieredDiscountTypes.UpgradeItem:
                    break;
                default:
                    customerPriceItemDictionary = null;
                    break;
            }

			return customerPriceItemDictionary;
		}

        #endregion Tiered Pricing

		/// <summary>
		/// Backing fields for the properties above. The code list, client list and translation
		/// dictionary are created by both constructors and can be replaced through their setters.
		/// </summary>
		private int m_iID;
		private string m_sDescription;
		private DateTime m_dtStartDate;
		private DateTime m_dtEndDate;
		private CustomerPriceItem.Types m_eType;
		private int m_iBrandID;
		private bool m_bPromotional;
		private bool m_bExclusive;
        private CustomerPriceItem.Status m_eStatus;
        private DiscountCodeList m_alDiscountCodes;
		private ClientsList m_alClients;
        private Dictionary<int, string> m_TranslatedDescriptions;
        private bool m_AutoApply;
        private bool m_ManuallyApplied;

        /// <summary>
        /// Written as the first value of every binary stream and compared on read; a stream
        /// carrying any other number is rejected with the version-mismatch exception.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private string m_sDescriptionDetails;
	} 
}
