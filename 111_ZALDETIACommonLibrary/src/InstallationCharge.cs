/*
 * Holds one installation charge: an ID, name, category and license, plus two matching sets of
 * pricing settings, one for the customer and one for the dealer, and separate material and labor
 * range lists. Each set has a charge type, material and labor pricing modes with price, percent
 * and quantity flags, a quantity type and amount, a markup flag and a tax selection. Values come
 * in from the constructor defaults, from a quotation override charge, or from an XML or binary
 * load. They go out to a copy, an XML string or a binary stream, and each loader reads back what
 * its matching writer produced. Two helper methods turn the customer or dealer pricing mode into a
 * length, area or no dimension.
 */
using System;
using System.Text;
using System.Xml;
using System.Globalization;
using System.IO;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Converts to and from XML through the public GetSerialization and LoadSerialization methods,
	/// which find elements by name. It converts to and from bytes through the protected overrides,
	/// which depend on a fixed field order that the writer and reader must share.
	/// </summary>
	public class InstallationCharge : WELLERIABinarySerialization
	{
		/// <summary>
		/// Written first in every binary stream, and LoadBinarySerialization throws when a stream
		/// starts with any other value. Any change to the binary field layout therefore goes
		/// together with a change to this number.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;
		/// <summary>
		/// Backing field for ChargeID; LoadSerialization parses into this field directly with
		/// TryParse instead of going through the setter.
		/// </summary>
		private int m_iChargeID;
		private string m_sChargeName;
		private SQLEditTypes m_oSQLEditType;

		public int ChargeID
		{
			get { return m_iChargeID; }
			set { m_iChargeID = value; }
		}

		public string ChargeName
		{
			get { return m_sChargeName; }
			set { m_sChargeName = value; }
		}

        /// <summary>
        /// Set by UpdateOverrideValue from the override charge; neither the XML nor the binary
        /// serializer writes it.
        /// </summary>
        public string OriginalCategoryName { get; set; }

		public SQLEditTypes SQLEditType
		{
			get { return m_oSQLEditType; }
			set { m_oSQLEditType = value; }
		}

        public int CategoryID { get; set; }

        /// <summary>
        /// The customer settings start here. Each one has a dealer twin below with the same type,
        /// and the two sets are copied, loaded and saved side by side in the same order.
        /// </summary>
        public InstallationChargeTypes CustomerChargeType { get; set; }
        
        public InstallationMaterialTypes CustomerMaterialType { get; set; }
        
        public decimal CustomerMaterialPrice { get; set; }

        public decimal CustomerMaterialPercent { get; set; }

        public bool CustomerMaterialUsesChargeQty { get; set; }

        public InstallationLaborTypes CustomerLaborType { get; set; }
        
        public decimal CustomerLaborPrice { get; set; }
        
        public decimal CustomerLaborPercent { get; set; }
        
        public bool CustomerLaborUsesChargeQty { get; set; }
        
        public InstallationQuantityTypes CustomerQuantityType { get; set; }
        
        /// <summary>
        /// Defaults to one in the constructor, while the price and percent settings default to
        /// zero.
        /// </summary>
        public decimal CustomerChargeQuantity { get; set; }
        
        public bool CustomerApplyMarkupsDiscounts { get; set; }
        
        public InstallationTaxSelections CustomerTaxSelection { get; set; }

        /// <summary>
        /// The constructor does not assign this, so a new charge holds the enum's zero value until
        /// a copy or load sets it.
        /// </summary>
        public InstallationChargeTypes DealerChargeType { get; set; }
        
        public InstallationMaterialTypes DealerMaterialType { get; set; }
        
        public decimal DealerMaterialPrice { get; set; }

        public decimal DealerMaterialPercent { get; set; }

        public bool DealerMaterialUsesChargeQty { get; set; }

        public InstallationLaborTypes DealerLaborType { get; set; }
        
        public decimal DealerLaborPrice { get; set; }
        
        public decimal DealerLaborPercent { get; set; }
        
        public bool DealerLaborUsesChargeQty { get; set; }
        
        public InstallationQuantityTypes DealerQuantityType { get; set; }
        
        public decimal DealerChargeQuantity { get; set; }
        
        public bool DealerApplyMarkupsDiscounts { get; set; }
        
        public InstallationTaxSelections DealerTaxSelection { get; set; }

        /// <summary>
        /// Both lists are created empty by the constructor. Clone, both serializers and both
        /// loaders call into them without null checks, so neither property may be set to null.
        /// </summary>
        public InstallationRangeList MaterialRanges { get; set; }
        public InstallationRangeList LaborRanges { get; set; }

        /// <summary>
        /// Boolean indicating whether or not this charge can be invoiced.
        /// </summary>
        public bool Invoiceable { get; set; }

        /// <summary>
        /// boolean indicating if the charge needs integration
        /// </summary>
        public bool NeedsIntegration { get; set; }

        /// <summary>
        /// license id
        /// </summary>
        public int LicenseID { get; set; }

        /// <summary>
        /// default constructor
        /// </summary>
		public InstallationCharge()
		{
			// Zero ID, empty name and SQLEditTypes.none are exactly the values GetSerialization
			// treats as unset and leaves out of the XML.
			ChargeID = 0;
			ChargeName = string.Empty;
			SQLEditType = SQLEditTypes.none;

			// These lists exist before any load, so LoadSerialization and LoadBinarySerialization
			// fill these same instances instead of creating new ones.
			MaterialRanges = new InstallationRangeList();
			LaborRanges = new InstallationRangeList();
			
            CustomerChargeType = InstallationChargeTypes.Labor;
            CustomerMaterialType = InstallationMaterialTypes.FixedPrice;
            CustomerMaterialPrice = decimal.Zero;
            CustomerMaterialPercent = decimal.Zero;
            CustomerMaterialUsesChargeQty = false;
            CustomerLaborType = InstallationLaborTypes.FixedPrice;
            CustomerLaborPrice = decimal.Zero;
            CustomerLaborPercent = decimal.Zero;
            CustomerLaborUsesChargeQty = false;
            CustomerQuantityType = InstallationQuantityTypes.Static;
            // A quantity of one with zero prices means a freshly built charge prices to nothing
            // until real settings arrive.
            CustomerChargeQuantity = decimal.One;
            CustomerApplyMarkupsDiscounts = false;
            CustomerTaxSelection = InstallationTaxSelections.Tax1AndTax2;


            DealerMaterialType = InstallationMaterialTypes.FixedPrice;
            DealerMaterialPrice = decimal.Zero;
            DealerMaterialPercent = decimal.Zero;
            DealerMaterialUsesChargeQty = false;
            DealerLaborType = InstallationLaborTypes.FixedPrice;
            DealerLaborPrice = decimal.Zero;
            DealerLaborPercent = decimal.Zero;
            DealerLaborUsesChargeQty = false;
            DealerQuantityType = InstallationQuantityTypes.Static;
            DealerChargeQuantity = decimal.One;
            DealerApplyMarkupsDiscounts = false;
            DealerTaxSelection = InstallationTaxSelections.Tax1AndTax2;

			// New charges are invoiceable unless an override or a caller turns this off.
			Invoiceable = true;
            LicenseID = 0;
		}

        /// <summary>
        /// Deep clone the installation charge
        /// </summary>
        /// <returns></returns>
		public InstallationCharge Clone()
		{
			// Scalar settings are copied as values. The range lists go through
			// InstallationRangeList.Clone instead of having this charge's list references assigned
			// to the copy.
			return new InstallationCharge
			{
				ChargeID = ChargeID,
				ChargeName = ChargeName,
				SQLEditType = SQLEditType,
                CategoryID = CategoryID,
				MaterialRanges = MaterialRanges.Clone(),
				LaborRanges = LaborRanges.Clone(),

                CustomerChargeType = CustomerChargeType,
                CustomerMaterialType = CustomerMaterialType,
                CustomerMaterialPrice = CustomerMaterialPrice,
                CustomerMaterialPercent = CustomerMaterialPercent,
                CustomerMaterialUsesChargeQty = CustomerMaterialUsesChargeQty,
                CustomerLaborType = CustomerLaborType,
                CustomerLaborPrice = CustomerLaborPrice,
                CustomerLaborPercent = CustomerLaborPercent,
                CustomerLaborUsesChargeQty = CustomerLaborUsesChargeQty,
                CustomerQuantityType = CustomerQuantityType,
                CustomerChargeQuantity = CustomerChargeQuantity,
                CustomerApplyMarkupsDiscounts = CustomerApplyMarkupsDiscounts,
                CustomerTaxSelection = CustomerTaxSelection,

                DealerChargeType = DealerChargeType,
                DealerMaterialType = DealerMaterialType,
                DealerMaterialPrice = DealerMaterialPrice,
                DealerMaterialPercent = DealerMaterialPercent,
                DealerMaterialUsesChargeQty = DealerMaterialUsesChargeQty,
                DealerLaborType = DealerLaborType,
                DealerLaborPrice = DealerLaborPrice,
                DealerLaborPercent = DealerLaborPercent,
                DealerLaborUsesChargeQty = DealerLaborUsesChargeQty,
                DealerQuantityType = DealerQuantityType,
                DealerChargeQuantity = DealerChargeQuantity,
                DealerApplyMarkupsDiscounts = DealerApplyMarkupsDiscounts,
                DealerTaxSelection = DealerTaxSelection,

				Invoiceable = Invoiceable,
                NeedsIntegration = NeedsIntegration,
                LicenseID = LicenseID
			};
		}

        /// <summary>
        /// Updates the values of the install charge with those defined by the override charge
        /// </summary>
        /// <param name="overrideCharge">Override charge.</param>
		public void UpdateOverrideValue(Quotation.Charge overrideCharge)
		{
			// Copies the name and the customer and dealer settings from the override. ChargeID,
			// SQLEditType, CategoryID, LicenseID and both range lists keep their current values. A
			// null overrideCharge throws NullReferenceException on this first read, before
			// anything is changed.
			ChargeName = overrideCharge.ChargeName;
            OriginalCategoryName = overrideCharge.OriginalCategoryName;

            CustomerChargeType = overrideCharge.CustomerChargeType;
            CustomerMaterialType = overrideCharge.CustomerMaterialType;
            CustomerMaterialPrice = overrideCharge.CustomerMaterialPrice;
            CustomerMaterialPercent = overrideCharge.CustomerMaterialPercent;
            CustomerMaterialUsesChargeQty = overrideCharge.CustomerMaterialUsesChargeQty;
            CustomerLaborType = overrideCharge.CustomerLaborType;
            CustomerLaborPrice = overrideCharge.CustomerLaborPrice;
            CustomerLaborPercent = overrideCharge.CustomerLaborPercent;
            CustomerLaborUsesChargeQty = overrideCharge.CustomerLaborUsesChargeQty;
            CustomerQuantityType = overrideCharge.CustomerQuantityType;
            CustomerChargeQuantity = overrideCharge.CustomerChargeQuantity;
            // The override calls the customer markup flag ApplyMarkups, and its value lands in
            // CustomerApplyMarkupsDiscounts.
            CustomerApplyMarkupsDiscounts = overrideCharge.ApplyMarkups;
            CustomerTaxSelection = overrideCharge.CustomerTaxSelection;

            DealerChargeType = overrideCharge.DealerChargeType;
            DealerMaterialType = overrideCharge.DealerMaterialType;
            DealerMaterialPrice = overrideCharge.DealerMaterialPrice;
            DealerMaterialPercent = overrideCharge.DealerMaterialPercent;
            DealerMaterialUsesChargeQty = overrideCharge.DealerMaterialUsesChargeQty;
            DealerLaborType = overrideCharge.DealerLaborType;
            DealerLaborPrice = overrideCharge.DealerLaborPrice;
            DealerLaborPercent = overrideCharge.DealerLaborPercent;
            DealerLaborUsesChargeQty = overrideCharge.DealerLaborUsesChargeQty;
            DealerQuantityType = overrideCharge.DealerQuantityType;
            DealerChargeQuantity = overrideCharge.DealerChargeQuantity;
            // The dealer markup flag comes from the differently named ApplyDealerMarkups on the
            // override.
            DealerApplyMarkupsDiscounts = overrideCharge.ApplyDealerMarkups;
            DealerTaxSelection = overrideCharge.DealerTaxSelection;

			// Invoiceable and NeedsIntegration are also taken from the override, so the override
			// can turn invoicing on or off for this charge.
			Invoiceable = overrideCharge.Invoiceable;
            NeedsIntegration = overrideCharge.NeedsIntegration;
		}

        /// <summary>
        /// The flag picks the customer or the dealer material mode. UOMLengthPrice maps to Length,
        /// UOMSquarePrice maps to Area, and any other mode leaves None. For example,
        /// useCustomerPrice false with DealerMaterialType UOMSquarePrice returns Area, while a
        /// FixedPrice dealer mode returns None.
        /// </summary>
        public InstallationDimensionType GetMaterialDimensionType(bool useCustomerPrice)
        {
            InstallationDimensionType type = InstallationDimensionType.None;

            if (useCustomerPrice)
            {
                switch (CustomerMaterialType)
                {
                    case InstallationMaterialTypes.UOMLengthPrice:
                        type = InstallationDimensionType.Length;
                        break;
                    case InstallationMaterialTypes.UOMSquarePrice:
                        type = InstallationDimensionType.Area;
                        break;
                }
            }
            else
            {
                switch (DealerMaterialType)
                {
                    case InstallationMaterialTypes.UOMLengthPrice:
                        type = InstallationDimensionType.Length;
                        break;
                    case InstallationMaterialTypes.UOMSquarePrice:
                        type = InstallationDimensionType.Area;
                        break;
                }
            }

            return type;
        }

        /// <summary>
        /// Works like GetMaterialDimensionType but reads the labor modes. For example,
        /// useCustomerPrice true with CustomerLaborType UOMLengthPrice returns Length, and the
        /// default FixedPrice returns None.
        /// </summary>
        public InstallationDimensionType GetLaborDimensionType(bool useCustomerPrice)
        {
            InstallationDimensionType type = InstallationDimensionType.None;

            if (useCustomerPrice)
            {
                switch (CustomerLaborType)
                {
                    case InstallationLaborTypes.UOMLengthPrice:
                        type = InstallationDimensionType.Length;
                        break;
                    case InstallationLaborTypes.UOMSquarePrice:
                        type = InstallationDimensionType.Area;
                        break;
                }
            }
            else
            {
                switch (DealerLaborType)
                {
                    case InstallationLaborTypes.UOMLengthPrice:
                        type = InstallationDimensionType.Length;
                        break;
                    case InstallationLaborTypes.UOMSquarePrice:
                        type = InstallationDimensionType.Area;
                        break;
                }
            }

            return type;
        }

        #region Serialization

        /// <summary>
        /// Returns a serialized version of this InstallationCharge object
        /// </summary>
        /// <returns>string</returns>
        public virtual string GetSerialization()
        {
            // The writer sends its text into this builder, which is read only after the writer has
            // been flushed and closed.
            StringBuilder sb = new StringBuilder();

            // The writer settings come from XmlSettingHelper and are shared with the list
            // serializer, so a charge's XML can be embedded raw into the list's XML.
            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("InstallationCharge");

            // Decimals are formatted with the invariant culture, so 12.5 is always written as
            // "12.5" whatever the current thread culture is. The default in LoadSerialization
            // expects this format.
            IFormatProvider nfo = CultureInfo.InvariantCulture;

            // Only the first three elements are conditional, and each is written only when it
            // differs from its constructor default. On load a missing element leaves the existing
            // value, so a default survives the round trip unchanged.
            if (ChargeID > 0)
            {
                xw.WriteStartElement("ChargeID");
                xw.WriteString(this.ChargeID.ToString());
                xw.WriteEndElement();
            }

            if (ChargeName != string.Empty)
            {
                xw.WriteStartElement("ChargeName");
                xw.WriteString(this.ChargeName);
                xw.WriteEndElement();
            }

            if (SQLEditType != SQLEditTypes.none)
            {
                xw.WriteStartElement("SQLEditType");
                xw.WriteString(((int)this.SQLEditType).ToString());
                xw.WriteEndElement();
            }

            // CategoryID and every field after it are always written, even when the value is zero
            // or false.
            xw.WriteStartElement("CategoryID");
            xw.WriteString(this.CategoryID.ToString());
            xw.WriteEndElement();

            // Each range list writes its own XML, which is inserted unescaped inside a wrapper
            // element. LoadSerialization later hands the wrapper's InnerXml back to the same list
            // type.
            xw.WriteStartElement("MaterialRanges");
            xw.WriteRaw(MaterialRanges.GetSerialization());
            xw.WriteEndElement();

            xw.WriteStartElement("LaborRanges");
            xw.WriteRaw(LaborRanges.GetSerialization());
            xw.WriteEndElement();

            // Enums are stored as their integer values, not their names, so renumbering an enum
            // member changes what stored XML and binary data mean.
            xw.WriteStartElement("CustomerChargeType");
            xw.WriteString(((int)CustomerChargeType).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerMaterialType");
            xw.WriteString(((int)CustomerMaterialType).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerMaterialPrice");
            xw.WriteString(CustomerMaterialPrice.ToString(nfo));
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerMaterialPercent");
            xw.WriteString(CustomerMaterialPercent.ToString(nfo));
            xw.WriteEndElement();

            // Booleans are written with bool.ToString, which gives True or False, and
            // Convert.ToBoolean reads either form back.
            xw.WriteStartElement("CustomerMaterialUsesChargeQty");
            xw.WriteString(CustomerMaterialUsesChargeQty.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerLaborType");
            xw.WriteString(((int)CustomerLaborType).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerLaborPrice");
            xw.WriteString(CustomerLaborPrice.ToString(nfo));
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerLaborPercent");
            xw.WriteString(CustomerLaborPercent.ToString(nfo));
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerLaborUsesChargeQty");
            xw.WriteString(CustomerLaborUsesChargeQty.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerQuantityType");
            xw.WriteString(((int)CustomerQuantityType).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerChargeQuantity");
            xw.WriteString(CustomerChargeQuantity.ToString(nfo));
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerApplyMarkupsDiscounts");
            xw.WriteString(CustomerApplyMarkupsDiscounts.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("CustomerTaxSelection");
            xw.WriteString(((int)CustomerTaxSelection).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("DealerChargeType");
            xw.WriteString(((int)DealerChargeType).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("DealerMaterialType");
            xw.WriteString(((int)DealerMaterialType).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("DealerMaterialPrice");
            xw.WriteString(DealerMaterialPrice.ToString(nfo));
            xw.WriteEndElement();

            xw.WriteStartElement("DealerMaterialPercent");
            xw.WriteString(DealerMaterialPercent.ToString(nfo));
            xw.WriteEndElement();

            xw.WriteStartElement("DealerMaterialUsesChargeQty");
            xw.WriteString(DealerMaterialUsesChargeQty.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("DealerLaborType");
            xw.WriteString(((int)DealerLaborType).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("DealerLaborPrice");
            xw.WriteString(DealerLaborPrice.ToString(nfo));
            xw.WriteEndElement();

            xw.WriteStartElement("DealerLaborPercent");
            xw.WriteString(DealerLaborPercent.ToString(nfo));
            xw.WriteEndElement();

            xw.WriteStartElement("DealerLaborUsesChargeQty");
            xw.WriteString(DealerLaborUsesChargeQty.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("DealerQuantityType");
            xw.WriteString(((int)DealerQuantityType).ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("DealerChargeQuantity");
            xw.WriteString(DealerChargeQuantity.ToString(nfo));
            xw.WriteEndElement();

            xw.WriteStartElement("DealerApplyMarkupsDiscounts");
            xw.WriteString(DealerApplyMarkupsDiscounts.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("DealerTaxSelection");
            xw.WriteString(((int)DealerTaxSelection).ToString());
            xw.WriteEndElement();

            // Produces the same start, text and end sequence as the longer form used for the other
            // elements.
            xw.WriteElementString("LicenseID", LicenseID.ToString());
            
            xw.WriteEndElement();
            // Flushing pushes any buffered output into the StringBuilder; without it the returned
            // string could be missing its end.
            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Sets the properties of this InstallationCharge using the serialized version of an object
        /// Used by deserialization
        /// </summary>
        /// <param name="serialization">the serialized string</param>
        public virtual void LoadSerialization(string serialization)
        {
            // Parses the whole string first, so malformed XML throws here before any property
            // changes. Fields are then read from the root element through the XmlNode overload.
            XmlDocument xDOM = new XmlDocument();
            xDOM.LoadXml(serialization);
            
            LoadSerialization(xDOM.DocumentElement);
        }

        /// <summary>
        /// Sets the properties of this InstallationCharge using the serialized version of an object
        /// Used by deserialization
        /// </summary>
        /// <param name="node">the serialized node</param>
        public virtual void LoadSerialization(XmlNode node)
        {
            // Decimals are parsed with the invariant culture by default, which matches
            // GetSerialization. A CultureInfo attribute on the node switches decimal parsing, and
            // only decimal parsing, to the named culture. GetSerialization never writes that
            // attribute.
            IFormatProvider nfo = CultureInfo.InvariantCulture;

            if (node.Attributes != null)
            {
                XmlNode aNode = node.Attributes.GetNamedItem("CultureInfo");
                if (aNode != null)
                {
                    // An unknown culture name makes this constructor throw, and the load stops
                    // before any field is read.
                    nfo = new CultureInfo(aNode.Value, true);
                }
            }

            // Every element is optional. A missing one leaves the property as it was, so on a
            // newly built charge the constructor default stays in place.
            XmlNode iNode = node.SelectSingleNode("ChargeID");
            if (iNode != null)
            {
                // Only ChargeID is parsed leniently: TryParse writes straight into the backing
                // field and sets it to zero when the text cannot be parsed. The numeric and
                // boolean fields below throw FormatException on bad text, which can leave the
                // charge partly loaded.
                Int32.TryParse(iNode.InnerText, out m_iChargeID);
            }

            iNode = node.SelectSingleNode("ChargeName");
            if (iNode != null)
            {
                this.ChargeName = iNode.InnerText;
            }

            iNode = node.SelectSingleNode("SQLEditType");
            if (iNode != null)
            {
                // The cast accepts any integer, so a number with no matching enum member loads
                // without error.
                this.SQLEditType = (SQLEditTypes)Int32.Parse(iNode.InnerText);
            }

            iNode = node.SelectSingleNode("CategoryID");
            if (iNode != null)
            {
                this.CategoryID = Convert.ToInt32(iNode.InnerText);
            }

            iNode = node.SelectSingleNode("MaterialRanges");
            if (iNode != null)
            {
                // The ranges are loaded into the lists the constructor created. The input is the
                // wrapper's content, exactly as the list's own GetSerialization wrote it.
                MaterialRanges.LoadSerialization(iNode.InnerXml);
            }

            iNode = node.SelectSingleNode("LaborRanges");
            if (iNode != null)
            {
                LaborRanges.LoadSerialization(iNode.InnerXml);
            }

            iNode = node.SelectSingleNode("CustomerChargeType");
            if (iNode != null)
            {
                this.CustomerChargeType = (InstallationChargeTypes)Int32.Parse(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("CustomerMaterialType");
            if (iNode != null)
            {
                this.CustomerMaterialType = (InstallationMaterialTypes)Convert.ToInt32(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("CustomerMaterialPrice");
            if (iNode != null)
            {
                // Decimals use the invariant culture or the culture chosen from the node's
                // attribute; integers and booleans ignore that choice.
                this.CustomerMaterialPrice = Convert.ToDecimal(iNode.InnerText, nfo);
            }
            iNode = node.SelectSingleNode("CustomerMaterialPercent");
            if (iNode != null)
            {
                this.CustomerMaterialPercent = Convert.ToDecimal(iNode.InnerText, nfo);
            }            
            iNode = node.SelectSingleNode("CustomerMaterialUsesChargeQty");
            if (iNode != null)
            {
                this.CustomerMaterialUsesChargeQty = Convert.ToBoolean(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("CustomerLaborType");
            if (iNode != null)
            {
                this.CustomerLaborType = (InstallationLaborTypes)Convert.ToInt32(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("CustomerLaborPrice");
            if (iNode != null)
            {
                this.CustomerLaborPrice = Convert.ToDecimal(iNode.InnerText, nfo);
            }
            iNode = node.SelectSingleNode("CustomerLaborPercent");
            if (iNode != null)
            {
                this.CustomerLaborPercent = Convert.ToDecimal(iNode.InnerText, nfo);
            }
            iNode = node.SelectSingleNode("CustomerLaborUsesChargeQty");
            if (iNode != null)
            {
                this.CustomerLaborUsesChargeQty = Convert.ToBoolean(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("CustomerQuantityType");
            if (iNode != null)
            {
                this.CustomerQuantityType = (InstallationQuantityTypes)Convert.ToInt32(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("CustomerChargeQuantity");
            if (iNode != null)
            {
                this.CustomerChargeQuantity = Convert.ToDecimal(iNode.InnerText, nfo);
            }
            iNode = node.SelectSingleNode("CustomerApplyMarkupsDiscounts");
            if (iNode != null)
            {
                this.CustomerApplyMarkupsDiscounts = Convert.ToBoolean(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("CustomerTaxSelection");
            if (iNode != null)
            {
                this.CustomerTaxSelection = (InstallationTaxSelections)Convert.ToInt32(iNode.InnerText);
            }
           
            iNode = node.SelectSingleNode("DealerChargeType");
            if (iNode != null)
            {
                this.DealerChargeType = (InstallationChargeTypes)Int32.Parse(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("DealerMaterialType");
            if (iNode != null)
            {
                this.DealerMaterialType = (InstallationMaterialTypes)Convert.ToInt32(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("DealerMaterialPrice");
            if (iNode != null)
            {
                this.DealerMaterialPrice = Convert.ToDecimal(iNode.InnerText, nfo);
            }
            iNode = node.SelectSingleNode("DealerMaterialPercent");
            if (iNode != null)
            {
                this.DealerMaterialPercent = Convert.ToDecimal(iNode.InnerText, nfo);
            }
            iNode = node.SelectSingleNode("DealerMaterialUsesChargeQty");
            if (iNode != null)
            {
                this.DealerMaterialUsesChargeQty = Convert.ToBoolean(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("DealerLaborType");
            if (iNode != null)
            {
                this.DealerLaborType = (InstallationLaborTypes)Convert.ToInt32(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("DealerLaborPrice");
            if (iNode != null)
            {
                this.DealerLaborPrice = Convert.ToDecimal(iNode.InnerText, nfo);
            }
            iNode = node.SelectSingleNode("DealerLaborPercent");
            if (iNode != null)
            {
                this.DealerLaborPercent = Convert.ToDecimal(iNode.InnerText, nfo);
            }
            iNode = node.SelectSingleNode("DealerLaborUsesChargeQty");
            if (iNode != null)
            {
                this.DealerLaborUsesChargeQty = Convert.ToBoolean(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("DealerQuantityType");
            if (iNode != null)
            {
                this.DealerQuantityType = (InstallationQuantityTypes)Convert.ToInt32(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("DealerChargeQuantity");
            if (iNode != null)
            {
                this.DealerChargeQuantity = Convert.ToDecimal(iNode.InnerText, nfo);
            }
            iNode = node.SelectSingleNode("DealerApplyMarkupsDiscounts");
            if (iNode != null)
            {
                this.DealerApplyMarkupsDiscounts = Convert.ToBoolean(iNode.InnerText);
            }
            iNode = node.SelectSingleNode("DealerTaxSelection");
            if (iNode != null)
            {
                this.DealerTaxSelection = (InstallationTaxSelections)Convert.ToInt32(iNode.InnerText);
            }
            
            // LicenseID is read last, just as it is written last, although for XML the order does
            // not matter because elements are found by name.
            iNode = node.SelectSingleNode("LicenseID");
            if (iNode != null)
            {
                this.LicenseID = Convert.ToInt32(iNode.InnerText);
            }
        }

        /// <summary>
        /// Return the object serialized into an array of bytes
        /// </summary>
        /// <param name="CalledFromParent">if true, the SerializationWriter will be returned, otherwise the data will be returned</param>
        /// <returns>the byte array (if called from parent this returns null)</returns>
        protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            //Write the binary serialization version
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // After the version, the fields go out in a fixed order that LoadBinarySerialization
            // reads back one for one. Adding, dropping or reordering a write here without the
            // matching read there shifts every later value.
            writer.WriteOptimized(ChargeID);
            writer.Write(ChargeName);
            writer.WriteOptimized((int)SQLEditType);
            writer.WriteOptimized(CategoryID);
            // Each range list is serialized to its own byte array and embedded whole; the reader
            // takes it back with ReadByteArray and passes it to the list's loader.
            writer.Write(MaterialRanges.GetBinarySerialization());
            writer.Write(LaborRanges.GetBinarySerialization());
            writer.WriteOptimized((int)CustomerChargeType);
            writer.WriteOptimized((int)CustomerMaterialType);
            // Decimals use the optimized writer, paired with ReadOptimizedDecimal. Booleans use
            // plain Write, paired with ReadBoolean, and enums go through int with WriteOptimized.
            writer.WriteOptimized(CustomerMaterialPrice);
            writer.WriteOptimized(CustomerMaterialPercent);
            writer.Write(CustomerMaterialUsesChargeQty);
            writer.WriteOptimized((int)CustomerLaborType);
            writer.WriteOptimized(CustomerLaborPrice);
            writer.WriteOptimized(CustomerLaborPercent);
            writer.Write(CustomerLaborUsesChargeQty);
            writer.WriteOptimized((int)CustomerQuantityType);
            writer.WriteOptimized(CustomerChargeQuantity);
            writer.Write(CustomerApplyMarkupsDiscounts);
            writer.WriteOptimized((int)CustomerTaxSelection);

            writer.WriteOptimized((int)DealerChargeType);
            writer.WriteOptimized((int)DealerMaterialType);
            writer.WriteOptimized(DealerMaterialPrice);
            writer.WriteOptimized(DealerMaterialPercent);
            writer.Write(DealerMaterialUsesChargeQty);
            writer.WriteOptimized((int)DealerLaborType);
            writer.WriteOptimized(DealerLaborPrice);
            writer.WriteOptimized(DealerLaborPercent);
            writer.Write(DealerLaborUsesChargeQty);
            writer.WriteOptimized((int)DealerQuantityType);
            writer.WriteOptimized(DealerChargeQuantity);
            writer.Write(DealerApplyMarkupsDiscounts);
            writer.WriteOptimized((int)DealerTaxSelection);

            // LicenseID is the final value in the stream; the reader reads it last, just before it
            // may close.
            writer.WriteOptimized(LicenseID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loads this object's properties from the output of GetBinarySerialization().
        /// </summary>
        /// <param name="reader">The serialized bytes of this object</param>
        protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            // The stream must begin with the same version number this class writes. Any other
            // value stops the load with an exception before any property is assigned.
            short Version = reader.ReadOptimizedInt16();
            if (Version != m_iBinarySerializeVersion)
                throw new System.Exception(SerializationReader.GetVersionMismatchMessage());

            // These reads mirror GetBinarySerialization line for line, using the same reader
            // method type for each field.
            ChargeID = reader.ReadOptimizedInt32();
            ChargeName = reader.ReadString();
            SQLEditType = (SQLEditTypes)reader.ReadOptimizedInt32();
            CategoryID = reader.ReadOptimizedInt32();
            // The nested byte arrays go to the loaders of the range lists that already exist, in
            // the same material-then-labor order they were written.
            MaterialRanges.LoadBinarySerialization(reader.ReadByteArray());
            LaborRanges.LoadBinarySerialization(reader.ReadByteArray());
            CustomerChargeType = (InstallationChargeTypes)reader.ReadOptimizedInt32();
            CustomerMaterialType = (InstallationMaterialTypes)reader.ReadOptimizedInt32();
            CustomerMaterialPrice = reader.ReadOptimizedDecimal();
            CustomerMaterialPercent = reader.ReadOptimizedDecimal();
            CustomerMaterialUsesChargeQty = reader.ReadBoolean();
            CustomerLaborType = (InstallationLaborTypes)reader.ReadOptimizedInt32();
            CustomerLaborPrice = reader.ReadOptimizedDecimal();
            CustomerLaborPercent = reader.ReadOptimizedDecimal();
            CustomerLaborUsesChargeQty = reader.ReadBoolean();
            CustomerQuantityType = (InstallationQuantityTypes)reader.ReadOptimizedInt32();
            CustomerChargeQuantity = reader.ReadOptimizedDecimal();
            CustomerApplyMarkupsDiscounts = reader.ReadBoolean();
            CustomerTaxSelection = (InstallationTaxSelections)reader.ReadOptimizedInt32();

            DealerChargeType = (InstallationChargeTypes)reader.ReadOptimizedInt32();
            DealerMaterialType = (InstallationMaterialTypes)reader.ReadOptimizedInt32();
            DealerMaterialPrice = reader.ReadOptimizedDecimal();
            DealerMaterialPercent = reader.ReadOptimizedDecimal();
            DealerMaterialUsesChargeQty = reader.ReadBoolean();
            DealerLaborType = (InstallationLaborTypes)reader.ReadOptimizedInt32();
            DealerLaborPrice = reader.ReadOptimizedDecimal();
            DealerLaborPercent = reader.ReadOptimizedDecimal();
            DealerLaborUsesChargeQty = reader.ReadBoolean();
            DealerQuantityType = (InstallationQuantityTypes)reader.ReadOptimizedInt32();
            DealerChargeQuantity = reader.ReadOptimizedDecimal();
            DealerApplyMarkupsDiscounts = reader.ReadBoolean();
            DealerTaxSelection = (InstallationTaxSelections)reader.ReadOptimizedInt32();

            LicenseID = reader.ReadOptimizedInt32();

            // Close the reader if this object is the parent.
            if (!CalledFromParent) reader.Close();
        }
        #endregion
	}
}
