/*
 * Holds one company's address, contact and markup settings, plus a list of its discounts, and
 * converts the whole object to and from two formats. The XML form in GetSerialization and
 * LoadSerialization puts text fields in "Value" attributes and numbers in element text, and embeds
 * the discount list's own XML. The binary pair writes the same properties in a fixed order through
 * the shared writer and reader, and the load side must read them back in exactly that order. Edit
 * the write and the read together in both formats, or round trips will lose or shift fields.
 */
using System;
using System.Text;
using System.Xml;
using SerializationReader = WeltaRia.WebCommon.SerializationReader;
using SerializationWriter = WeltaRia.WebCommon.SerializationWriter;
using CultureInfo = System.Globalization.CultureInfo;

namespace WeltaRia.WebCommon
{
    /// <summary>
    /// The base class calls GetBinarySerialization and LoadBinarySerialization, which this type
    /// overrides. The XML methods are separate public members that callers invoke directly.
    /// </summary>
    public class TwoStepCompanyData : WELLERIAWebServicesCommonBinarySerialization
    {
        #region Enums
        #endregion
        #region Constants and Fields
        /// <summary>
        /// This value is written as the "Version" attribute of the XML root. LoadSerialization
        /// finds each element by name and never reads this attribute, so it has no effect on
        /// loading.
        /// </summary>
        const int SerializationVersion = 1;

        /// <summary>
        /// This value is written first in the binary form. LoadBinarySerialization throws unless
        /// the stored value equals this constant, so changing the binary field layout means
        /// changing this value, and data written under the old value can then no longer be read.
        /// </summary>
        const short m_iBinarySerializeVersion = 1;

        private Guid m_CompanyID;
        private Guid m_ClientID;
        private String m_CompanyName;
        private String m_CompanyAddress1;
        private String m_CompanyAddress2;
        private String m_CompanyAddress3;
        private String m_CompanyCity;
        private String m_CompanyState;
        private String m_CompanyFax;
        private String m_CompanyPhone;
        private String m_CompanyZip;
        private string m_CompanyCountry;
        private String m_CompanyEmail;
        private String m_CompanyIntegrationID;
        private int m_OrderAckType;

        /// <summary>
        /// The six markup decimals start at 0 because the constructor does not set them. Only XML
        /// elements that parse successfully overwrite them.
        /// </summary>
        private decimal m_dPresetMarkupAmount;
        private decimal m_dPresetMarkupPercentage;
        private decimal m_dMinMarkupAmount;
        private decimal m_dMinMarkupPercentage;
        private decimal m_dMaxMarkupAmount;
        private decimal m_dMaxMarkupPercentage;
        /// <summary>
        /// This is the only markup field given an explicit start value. MarkupPriceType keeps its
        /// enum's zero value.
        /// </summary>
        private TwoStepCompanyMarkupTypes m_eMarkupType = TwoStepCompanyMarkupTypes.Neither;
        private TwoStepCompanyMarkupPriceTypes m_eMarkupPriceType;
        /// <summary>
        /// The list is created here so that GetSerialization can call Discounts.GetSerialization on
        /// a new object. The setter can replace the list; whatever list it holds is the one that
        /// gets written and loaded into.
        /// </summary>
        private TwoStepCompanyDiscountList m_lDiscounts = new TwoStepCompanyDiscountList();

        #endregion
        #region Constructors
        /// <summary>
        /// Every string field starts as empty text rather than null. GetSerialization can then read
        /// CompanyCountry.Length, and it writes empty Value attributes for fields that were never
        /// set.
        /// </summary>
        public TwoStepCompanyData()
        {
            m_CompanyID = Guid.Empty;
            m_ClientID = Guid.Empty;
            m_CompanyName = "";
            m_CompanyAddress1 = "";
            m_CompanyAddress2 = "";
            m_CompanyAddress3 = "";
            m_CompanyCity = "";
            m_CompanyState = "";
            m_CompanyFax = "";
            m_CompanyPhone = "";
            m_CompanyZip = "";
            m_CompanyCountry = string.Empty;
            m_CompanyEmail = "";
            m_CompanyIntegrationID = "";
            this.CompanyIntegrationID2 = "";
            m_OrderAckType = 0;
        }

        /// <summary>
        /// Anything that turns the object into text, such as string formatting or a list display,
        /// shows the company name.
        /// </summary>
        public override string ToString()
        {
            return m_CompanyName;
        }
        #endregion

        #region Properties
        public Guid CompanyID
        {
            get
            {
                return m_CompanyID;
            }
            set
            {
                m_CompanyID = value;
            }
        }
        public string CompanyIntegrationID
        {
            get
            {
                return m_CompanyIntegrationID;
            }
            set
            {
                m_CompanyIntegrationID = value;
            }
        }

        /// <summary>
        /// This is written in both formats, but the XML loader treats it as optional and keeps the
        /// empty start value when the element is absent.
        /// </summary>
        public string CompanyIntegrationID2 { get; set; }
        /// <summary>The company's sales rep (214 formNewClient lists a company without one under its parent's); not serialized.</summary>
        public Guid SalesRepID { get; set; }
        public Guid ClientID
        {
            get
            {
                return m_ClientID;
            }
            set
            {
                m_ClientID = value;
            }
        }

        public String CompanyName
        {
            get
            {
                return m_CompanyName;
            }
            set
            {
                m_CompanyName = value;
            }
        }

        public String CompanyAddress1
        {
            get
            {
                return m_CompanyAddress1;
            }
            set
            {
                m_CompanyAddress1 = value;
            }
        }

        public String CompanyAddress2
        {
            get
            {
                return m_CompanyAddress2;
            }
            set
            {
                m_CompanyAddress2 = value;
            }
        }

        public String CompanyAddress3
        {
            get
            {
                return m_CompanyAddress3;
            }
            set
            {
                m_CompanyAddress3 = value;
            }
        }

        public String CompanyCity
        {
            get
            {
                return m_CompanyCity;
            }
            set
            {
                m_CompanyCity = value;
            }
        }

        public String CompanyState
        {
            get
            {
                return m_CompanyState;
            }
            set
            {
                m_CompanyState = value;
            }
        }

        public String CompanyFax
        {
            get
            {
                return m_CompanyFax;
            }
            set
            {
                m_CompanyFax = value;
            }
        }

        public String CompanyPhone
        {
            get
            {
                return m_CompanyPhone;
            }
            set
            {
                m_CompanyPhone = value;
            }
        }

        public String CompanyZip
        {
            get
            {
                return m_CompanyZip;
            }
            set
            {
                m_CompanyZip = value;
            }
        }

        public string CompanyCountry
        {
            get
            {
                return m_CompanyCountry;
            }
            set
            {
                m_CompanyCountry = value;
            }
        }

        public String CompanyEmail
        {
            get
            {
                return m_CompanyEmail;
            }
            set
            {
                m_CompanyEmail = value;
            }
        }

        /// <summary>
        /// In XML this is written as attribute text and read back with int.Parse. A value that is
        /// present but not numeric therefore throws instead of being skipped.
        /// </summary>
        public Int32 OrderAckType
        {
            get
            {
                return m_OrderAckType;
            }
            set
            {
                m_OrderAckType = value;
            }
        }

        public decimal PresetMarkupAmount
        {
            get
            {
                return m_dPresetMarkupAmount;
            }
            set
            {
                m_dPresetMarkupAmount = value;
            }
        }

        public decimal PresetMarkupPercentage
        {
            get
            {
                return m_dPresetMarkupPercentage;
            }
            set
            {
                m_dPresetMarkupPercentage = value;
            }
        }

        public decimal MinMarkupPercentage
        {
            get
            {
                return m_dMinMarkupPercentage;
            }
            set
            {
                m_dMinMarkupPercentage = value;
            }
        }

        public decimal MinMarkupAmount
        {
            get
            {
                return m_dMinMarkupAmount;
            }
            set
            {
                m_dMinMarkupAmount = value;
            }
        }

        public decimal MaxMarkupPercentage
        {
            get
            {
                return m_dMaxMarkupPercentage;
            }
            set
            {
                m_dMaxMarkupPercentage = value;
            }
        }

        public decimal MaxMarkupAmount
        {
            get
            {
                return m_dMaxMarkupAmount;
            }
            set
            {
                m_dMaxMarkupAmount = value;
            }
        }

        public TwoStepCompanyMarkupTypes MarkupType
        {
            get
            {
                return m_eMarkupType;
            }
            set
            {
                m_eMarkupType = value;
            }
        }

        public TwoStepCompanyMarkupPriceTypes MarkupPriceType
        {
            get
            {
                return m_eMarkupPriceType;
            }
            set
            {
                m_eMarkupPriceType = value;
            }
        }        public TwoStepCompanyDiscountList Discounts
        {

            get
            {
                return m_lDiscounts;
            }
            set
            {
                m_lDiscounts = value;
            }
        }

        /// <summary>
        /// Null means no value. In XML, null becomes an empty element. In binary, a false flag is
        /// written with no value after it.
        /// </summary>
        public decimal? TwoStepMarkupAmt { get; set; }
        public decimal? TwoStepMarkupPct { get; set; }
        /// <summary>
        /// IsDefault and IsAssociated are written by neither serialization method, so they come
        /// back false after any round trip.
        /// </summary>
        public bool IsDefault { get; set; }
        public bool IsAssociated { get; set; }
        /// <summary>
        /// These flags are carried in both formats. In XML they appear as "True" or "False" Value
        /// attributes.
        /// </summary>
        public bool WasDeleted { get; set; }
        public bool WasAltered { get; set; }

        #endregion

        #region Methods
        /// <summary>
        /// Builds the XML text for this company. The root is TwoStepCompany, with one child element
        /// per property and the discount list nested inside. The declaration is omitted so the
        /// result can be embedded raw in a parent document.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder SBXMLString = new StringBuilder();
            XmlWriterSettings info = new XmlWriterSettings() { Indent = true, OmitXmlDeclaration = true };
            // The writer buffers into the StringBuilder, so the builder holds the complete text
            // only after Flush and Close at the end.
            XmlWriter objElement = XmlWriter.Create(SBXMLString, info);

            objElement.WriteStartElement("TwoStepCompany");
            objElement.WriteAttributeString("Version", SerializationVersion.ToString());

            #region Write company data

            // Identifiers and strings are stored in a single "Value" attribute. LoadSerialization
            // depends on that attribute being the first one on the element.
            objElement.WriteStartElement("companyid");
            objElement.WriteAttributeString("Value", CompanyID.ToString());
            objElement.WriteEndElement();

            objElement.WriteStartElement("clientid");
            objElement.WriteAttributeString("Value", ClientID.ToString());
            objElement.WriteEndElement();

            objElement.WriteStartElement("companyname");
            objElement.WriteAttributeString("Value", CompanyName);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companyaddress1");
            objElement.WriteAttributeString("Value", CompanyAddress1);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companyaddress2");
            objElement.WriteAttributeString("Value", CompanyAddress2);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companyaddress3");
            objElement.WriteAttributeString("Value", CompanyAddress3);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companycity");
            objElement.WriteAttributeString("Value", CompanyCity);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companystate");
            objElement.WriteAttributeString("Value", CompanyState);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companyzip");
            objElement.WriteAttributeString("Value", CompanyZip);
            objElement.WriteEndElement();

            // Country is the only string left out when empty. The loader then keeps the
            // constructor's empty value, so both cases load the same.
            if (this.CompanyCountry.Length > 0)
            {
                objElement.WriteStartElement("companycountry");
                objElement.WriteAttributeString("Value", this.CompanyCountry);
                objElement.WriteEndElement();
            }

            objElement.WriteStartElement("companyphone");
            objElement.WriteAttributeString("Value", CompanyPhone);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companyfax");
            objElement.WriteAttributeString("Value", CompanyFax);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companyemail");
            objElement.WriteAttributeString("Value", CompanyEmail);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companyintegrationid");
            objElement.WriteAttributeString("Value", CompanyIntegrationID);
            objElement.WriteEndElement();

            objElement.WriteStartElement("companyintegrationid2");
            objElement.WriteAttributeString("Value", this.CompanyIntegrationID2);
            objElement.WriteEndElement();

            objElement.WriteStartElement("orderacktype");
            objElement.WriteAttributeString("Value", OrderAckType.ToString());
            objElement.WriteEndElement();

            // Using the invariant culture makes 12.5 always appear as "12.5", even where the
            // current culture writes "12,5". LoadSerialization parses with the same culture.
            IFormatProvider invariantCulture = CultureInfo.InvariantCulture;

            // From here on, numbers go in element text rather than in a Value attribute. The
            // loader reads them with InnerText and TryParse.
            objElement.WriteStartElement("presetmarkupamount");
            objElement.WriteString(this.PresetMarkupAmount.ToString(invariantCulture));
            objElement.WriteEndElement();

            objElement.WriteStartElement("presetmarkuppercentage");
            objElement.WriteString(this.PresetMarkupPercentage.ToString(invariantCulture));
            objElement.WriteEndElement();

            objElement.WriteStartElement("minmarkupamount");
            objElement.WriteString(this.MinMarkupAmount.ToString(invariantCulture));
            objElement.WriteEndElement();

            objElement.WriteStartElement("maxmarkupamount");
            objElement.WriteString(this.MaxMarkupAmount.ToString(invariantCulture));
            objElement.WriteEndElement();

            objElement.WriteStartElement("minmarkuppercentage");
            objElement.WriteString(this.MinMarkupPercentage.ToString(invariantCulture));
            objElement.WriteEndElement();

            objElement.WriteStartElement("maxmarkuppercentage");
            objElement.WriteString(this.MaxMarkupPercentage.ToString(invariantCulture));
            objElement.WriteEndElement();

            // Enums are stored as their integer value; for example, a member whose value is 2 is
            // written as "2".
            objElement.WriteStartElement("markuptype");
            objElement.WriteString(Convert.ToInt32(this.MarkupType).ToString());
            objElement.WriteEndElement();

            objElement.WriteStartElement("markuptypeprice");
            objElement.WriteString(Convert.ToInt32(this.MarkupPriceType).ToString());
            objElement.WriteEndElement();

            // WriteRaw inserts the list's XML without escaping it. The outer element it produces,
            // TwoStepCompanyDiscountList, is the name LoadSerialization looks for.
            objElement.WriteRaw(this.Discounts.GetSerialization());

            // The element is always written. When the property is null the element is empty, the
            // loader's TryParse fails on the empty text, and the property stays null.
            objElement.WriteStartElement("twostepmarkupamt");
            if (this.TwoStepMarkupAmt.HasValue)
            {
                objElement.WriteString(this.TwoStepMarkupAmt.Value.ToString(invariantCulture));
            }
            objElement.WriteEndElement();

            objElement.WriteStartElement("twostepmarkuppct");
            if (this.TwoStepMarkupPct.HasValue)
            {
                objElement.WriteString(this.TwoStepMarkupPct.Value.ToString(invariantCulture));
            }
            objElement.WriteEndElement();

            objElement.WriteStartElement("wasdeleted");
            objElement.WriteAttributeString("Value", this.WasDeleted.ToString());
            objElement.WriteEndElement();

            objElement.WriteStartElement("wasaltered");
            objElement.WriteAttributeString("Value", this.WasAltered.ToString());
            objElement.WriteEndElement();
            #endregion

            // This closes the TwoStepCompany root. Flush and Close must both run before the
            // builder is read.
            objElement.WriteEndElement();
            objElement.Flush();
            objElement.Close();

            return SBXMLString.ToString();
        }

        /// <summary>
        /// Fills this object from XML that GetSerialization produced. Elements are found by name,
        /// so their order does not matter. Elements that are absent or unparseable leave the
        /// current values in place. Discounts found in the XML are added to the existing list
        /// rather than replacing it.
        /// </summary>
        public void LoadSerialization(string serialized)
        {
            XmlDocument objLoadDoc = new XmlDocument();

            objLoadDoc.LoadXml(serialized);
            XmlElement objRootElem = objLoadDoc.DocumentElement;
            // The identifiers, name, address, phone, fax and email elements are read without a
            // null check. If any of them is missing, GetAttrValue dereferences a null node and
            // loading throws.
            XmlNode objNode = objRootElem.SelectSingleNode("companyid");
            // The Guid constructor throws on text that is not a valid GUID.
            CompanyID = new System.Guid(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("clientid");
            ClientID = new System.Guid(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("companyname");
            // The attribute value is already a string, so Convert.ToString returns it unchanged.
            CompanyName = Convert.ToString(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("companyaddress1");
            CompanyAddress1 = Convert.ToString(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("companyaddress2");
            CompanyAddress2 = Convert.ToString(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("companyaddress3");
            CompanyAddress3 = Convert.ToString(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("companycity");
            CompanyCity = Convert.ToString(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("companystate");
            CompanyState = Convert.ToString(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("companyzip");
            CompanyZip = Convert.ToString(GetAttrValue(objNode, 0));

            // The node is assigned and tested in one step because country is written only when
            // non-empty.
            if ((objNode = objRootElem.SelectSingleNode("companycountry")) != null)
            {
                CompanyCountry = Convert.ToString(GetAttrValue(objNode, 0));
            }

            objNode = objRootElem.SelectSingleNode("companyphone");
            CompanyPhone = Convert.ToString(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("companyfax");
            CompanyFax = Convert.ToString(GetAttrValue(objNode, 0));

            objNode = objRootElem.SelectSingleNode("companyemail");
            CompanyEmail = Convert.ToString(GetAttrValue(objNode, 0));

            // Integration ID, order acknowledgement type and the second integration ID are
            // optional. Without them, the current values stay.
            objNode = objRootElem.SelectSingleNode("companyintegrationid");
            if (objNode != null)
            {
                CompanyIntegrationID = Convert.ToString(GetAttrValue(objNode, 0));
            }


            objNode = objRootElem.SelectSingleNode("orderacktype");
            if (objNode != null)
            {
                OrderAckType = int.Parse(GetAttrValue(objNode, 0));
            }

            // New Serialization Format comes here...
            objNode = objRootElem.SelectSingleNode("companyintegrationid2");
            if (objNode != null)
            {
                this.CompanyIntegrationID2 = Convert.ToString(GetAttrValue(objNode, 0));
            }


            IFormatProvider invariantCulture = CultureInfo.InvariantCulture;

            // dValue and iValue are reused for every parse. When TryParse fails, the matching
            // property is not assigned, so its earlier value survives.
            decimal dValue = 0;
            int iValue = 0;
            objNode = objRootElem.SelectSingleNode("presetmarkupamount");
            // NumberStyles.Number accepts a sign, a decimal point and thousands separators but not
            // an exponent. For example, "1,234.50" parses to 1234.50, while "1E3" fails and is
            // skipped.
            if (objNode != null && decimal.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out dValue))
            {
                this.PresetMarkupAmount = dValue;
            }

            objNode = objRootElem.SelectSingleNode("presetmarkuppercentage");
            if (objNode != null && decimal.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out dValue))
            {
                this.PresetMarkupPercentage = dValue;
            }

            objNode = objRootElem.SelectSingleNode("minmarkupamount");
            if (objNode != null && decimal.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out dValue))
            {
                this.MinMarkupAmount = dValue;
            }

            objNode = objRootElem.SelectSingleNode("minmarkuppercentage");
            if (objNode != null && decimal.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out dValue))
            {
                this.MinMarkupPercentage = dValue;
            }

            objNode = objRootElem.SelectSingleNode("maxmarkupamount");
            if (objNode != null && decimal.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out dValue))
            {
                this.MaxMarkupAmount = dValue;
            }

            objNode = objRootElem.SelectSingleNode("maxmarkuppercentage");
            if (objNode != null && decimal.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out dValue))
            {
                this.MaxMarkupPercentage = dValue;
            }

            objNode = objRootElem.SelectSingleNode("markuptype");
            if (objNode != null && int.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out iValue))
            {
                // The cast does not check the integer against the enum, so any number is accepted
                // as a MarkupType.
                this.MarkupType = (TwoStepCompanyMarkupTypes)iValue;
            }

            objNode = objRootElem.SelectSingleNode("markuptypeprice");
            if (objNode != null && int.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out iValue))
            {
                this.MarkupPriceType = (TwoStepCompanyMarkupPriceTypes)iValue;
            }

            // The list's whole element is passed as text and parsed again by
            // TwoStepCompanyDiscountList. Each child it finds is appended to Discounts.
            objNode = objRootElem.SelectSingleNode("TwoStepCompanyDiscountList");
            if (objNode != null)
            {
                this.Discounts.LoadSerialization(objNode.OuterXml);
            }

            // An empty element, which is how null is written, fails TryParse, so TwoStepMarkupAmt
            // stays as it was.
            objNode = objRootElem.SelectSingleNode("twostepmarkupamt");
            if (objNode != null && decimal.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out dValue))
            {
                this.TwoStepMarkupAmt = dValue;
            }

            objNode = objRootElem.SelectSingleNode("twostepmarkuppct");
            if (objNode != null && decimal.TryParse(objNode.InnerText, System.Globalization.NumberStyles.Number, invariantCulture, out dValue))
            {
                this.TwoStepMarkupPct = dValue;
            }

            objNode = objRootElem.SelectSingleNode("wasdeleted");
            if (objNode != null)
            {
                // Convert.ToBoolean accepts "True" and "False" in any letter case and throws on
                // other text.
                WasDeleted = Convert.ToBoolean(GetAttrValue(objNode, 0));
            }

            objNode = objRootElem.SelectSingleNode("wasaltered");
            if (objNode != null)
            {
                WasAltered = Convert.ToBoolean(GetAttrValue(objNode, 0));
            }

        }


        /// <summary>
        /// Returns the value of the attribute at position Count. Every caller passes 0, which is
        /// the lone Value attribute that GetSerialization writes. A null node or an element with no
        /// attributes throws.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }

        #endregion

        #region Binary Serialization Methods

        /// <summary>
        /// Writes the version and then every property in a fixed order that LoadBinarySerialization
        /// mirrors read for read. The order here (ClientID first, then the address fields) differs
        /// from the XML order, and only this sequence matters for the binary form.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer,
            bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.ClientID);
            writer.Write(this.CompanyAddress1);
            writer.Write(this.CompanyAddress2);
            writer.Write(this.CompanyAddress3);
            writer.Write(this.CompanyCity);
            writer.Write(this.CompanyCountry);
            writer.Write(this.CompanyEmail);
            writer.Write(this.CompanyFax);
            writer.Write(this.CompanyID);
            writer.Write(this.CompanyIntegrationID);
            writer.Write(this.CompanyIntegrationID2);
            writer.Write(this.CompanyName);
            writer.Write(this.CompanyPhone);
            writer.Write(this.CompanyState);
            writer.Write(this.CompanyZip);
            // The reader reads this back with ReadOptimizedInt32. Each WriteOptimized call needs
            // its matching ReadOptimized call in the same position.
            writer.WriteOptimized(this.OrderAckType);

            writer.WriteOptimized(this.PresetMarkupAmount);
            writer.WriteOptimized(this.PresetMarkupPercentage);
            writer.WriteOptimized(this.MinMarkupAmount);
            writer.WriteOptimized(this.MinMarkupPercentage);
            writer.WriteOptimized(this.MaxMarkupAmount);
            writer.WriteOptimized(this.MaxMarkupPercentage);
            writer.WriteOptimized((int)this.MarkupType);
            writer.WriteOptimized((int)this.MarkupPriceType);
            // A nullable decimal is written as a bool flag, followed by the value only when the
            // flag is true. For example, null writes one false, and 5 writes true and then 5.
            if (this.TwoStepMarkupAmt.HasValue) 
            {
                writer.Write(true);
                writer.WriteOptimized(TwoStepMarkupAmt.Value);
            }
            else 
            {
                writer.Write(false);
            }
            if (this.TwoStepMarkupPct.HasValue) 
            {
                writer.Write(true);
                writer.WriteOptimized(TwoStepMarkupPct.Value);
            }
            else 
            {
                writer.Write(false);
            }

            writer.Write(this.WasDeleted);
            writer.Write(this.WasAltered);

            // CalledFromParent is passed through unchanged to ReturnData.
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads the fields back in the order GetBinarySerialization wrote them. If the stored
        /// version does not match, it throws before reading any field.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader,
            bool CalledFromParent)
        {
            int iVersionNumber = reader.ReadOptimizedInt16();

            if (iVersionNumber != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.ClientID = reader.ReadGuid();
            this.CompanyAddress1 = reader.ReadString();
            this.CompanyAddress2 = reader.ReadString();
            this.CompanyAddress3 = reader.ReadString();
            this.CompanyCity = reader.ReadString();
            this.CompanyCountry = reader.ReadString();
            this.CompanyEmail = reader.ReadString();
            this.CompanyFax = reader.ReadString();
            this.CompanyID = reader.ReadGuid();
            this.CompanyIntegrationID = reader.ReadString();
            this.CompanyIntegrationID2 = reader.ReadString();
            this.CompanyName = reader.ReadString();
            this.CompanyPhone = reader.ReadString();
            this.CompanyState = reader.ReadString();
            this.CompanyZip = reader.ReadString();
            this.OrderAckType = (int)reader.ReadOptimizedInt32();

            this.PresetMarkupAmount = reader.ReadOptimizedDecimal();
            this.PresetMarkupPercentage = reader.ReadOptimizedDecimal();
            this.MinMarkupAmount = reader.ReadOptimizedDecimal();
            this.MinMarkupPercentage = reader.ReadOptimizedDecimal();
            this.MaxMarkupAmount = reader.ReadOptimizedDecimal();
            this.MaxMarkupPercentage = reader.ReadOptimizedDecimal();
            this.MarkupType = (TwoStepCompanyMarkupTypes)reader.ReadOptimizedInt32();
            this.MarkupPriceType = (TwoStepCompanyMarkupPriceTypes)reader.ReadOptimizedInt32();
            // A false flag means no value follows. The property is left as it was, which on a new
            // object is null.
            if (reader.ReadBoolean())
            {
                this.TwoStepMarkupAmt = reader.ReadOptimizedDecimal();
            }
            if (reader.ReadBoolean())
            {
                this.TwoStepMarkupPct = reader.ReadOptimizedDecimal();
            }

            WasDeleted = reader.ReadBoolean();
            WasAltered = reader.ReadBoolean();

            // The reader is closed only for a standalone load. When a parent is loading, the
            // reader stays open so the parent can go on reading data stored after this object.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        #endregion
    }
}
