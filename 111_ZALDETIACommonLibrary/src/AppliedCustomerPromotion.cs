using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This is used to hold a record of a promotion that was applied to a quote.
    /// The AppliedCustomerPromotionList is used to serialize these objects.
    /// </summary>
    public class AppliedCustomerPromotion
    {
        private int m_iID;
        private string m_sDescription;
        private DateTime m_dtStartDate;
        private DateTime m_dtEndDate;
        private double m_dSavings;
        private Dictionary<int, string> m_TranslatedDescriptions;

        /// <summary>
        /// The promotion ID.  Used to get the Promotion object.
        /// </summary>
        public int PromotionID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        /// <summary>
        /// The Description for the Promotion.  This will use the TranslatedDescriptions
        /// if they exist to return the appropriate value based on the current LCID 
        /// (or the parent LCID).
        /// </summary>
        public string Description
        {
            get
            {
                // Lookup order is the exact culture LCID, then the parent culture's LCID, then the
                // default description.
                string localizedDescription = m_sDescription;
                if (m_TranslatedDescriptions != null)
                {
                    int lcid = System.Threading.Thread.CurrentThread.CurrentCulture.LCID;
                    int parentLCID = System.Threading.Thread.CurrentThread.CurrentCulture.Parent.LCID;
                    if (m_TranslatedDescriptions.ContainsKey(lcid))
                    {
                        localizedDescription = m_TranslatedDescriptions[lcid];
                    }
                    else if (m_TranslatedDescriptions.ContainsKey(parentLCID))
                    {
                        localizedDescription = m_TranslatedDescriptions[parentLCID];
                    }
                }
                return localizedDescription;
            }
        }

        /// <summary>
        /// The DefaultDescription exists so that we don't need to repeat code in the 
        /// Description property and this property.
        /// </summary>
        public string DefaultDescription
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }

        /// <summary>
        /// The StartDate of the Promotion
        /// </summary>
        public DateTime StartDate
        {
            get { return m_dtStartDate; }
            set { m_dtStartDate = value; }
        }

        /// <summary>
        /// The EndDate of the Promotion
        /// </summary>
        public DateTime EndDate
        {
            get { return m_dtEndDate; }
            set { m_dtEndDate = value; }
        }

        /// <summary>
        /// The amount (per unit) of savings from the Promotion
        /// </summary>
        public double Savings
        {
            get
            {
                return m_dSavings;
            }
            set
            {
                // With rounding on, 2.345 is stored as 2.35 and -2.345 as -2.35, because the
                // midpoint rounds away from zero.
                if(Quotation.clsQuotation.RoundPricesBeforeStoring)
                {
                    m_dSavings = Math.Round(value, 2, MidpointRounding.AwayFromZero);
                }
                else
                {
                    m_dSavings = value;
                }
            }
        }

        /// <summary>
        /// A dictionary of translated descriptions where the key is the LCID and the 
        /// value is the description.
        /// </summary>
        public Dictionary<int, string> TranslatedDescriptions
        {
            get { return m_TranslatedDescriptions; }
            set { m_TranslatedDescriptions = value; }
        }

        /// <summary>
        /// Tiered Promotion flag
        /// </summary>
        public bool IsTieredPromotion {get;set;}

        /// <summary>
        /// string extra data required for tiered promotion to calculate discounts.
        /// </summary>
        public string ExtraDataString {get;set;}

        /// <summary>
        /// Double extra data required for tiered promotion to calculate discounts.
        /// </summary>
        public double ExtraDataDouble {get;set;}

        /// <summary>
        /// TieredDiscountTypes
        /// </summary>
        public CustomerPriceItem.TieredDiscountTypes TieredDiscountType{ get; set; }

        /// <summary>
        /// Tiered Discount Value
        /// </summary>
        public double TieredDiscountValue {get;set;}

        /// <summary>
        /// Create a copy of this object.  Note that this will only shallow copy the 
        /// TranslatedDescriptions if they exist.
        /// </summary>
        /// <returns>A copy of this object.</returns>
        public AppliedCustomerPromotion Copy()
        {
            // MemberwiseClone shares the TranslatedDescriptions dictionary, so adding a
            // translation to the copy also adds it to the original.
            return (AppliedCustomerPromotion)this.MemberwiseClone();
        }

        /// <summary>
        /// Serialize this AppliedCustomerPromotion object as XML.
        /// </summary>
        /// <returns>A string of the serialization of this AppliedCustomerPromotion</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();

            XmlWriter textWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            textWriter.WriteStartElement("appliedcustomerpromotion");

            textWriter.WriteStartElement("promotionID");
            textWriter.WriteString(this.PromotionID.ToString());
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("description");
            textWriter.WriteString(this.DefaultDescription);
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("startdate");
            // Dates and savings are written with the invariant culture so LoadSerialization can
            // parse them the same way under any current culture.
            textWriter.WriteString(this.StartDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("enddate");
            textWriter.WriteString(this.EndDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("savings");
            textWriter.WriteString(this.Savings.ToString(System.Globalization.CultureInfo.InvariantCulture));
            textWriter.WriteEndElement();

            // A null or empty dictionary writes no element at all; loading then gives an empty
            // dictionary, not null.
            if (this.TranslatedDescriptions != null && this.TranslatedDescriptions.Count > 0)
            {
                textWriter.WriteStartElement("translateddescriptions");
                foreach (int lcid in this.TranslatedDescriptions.Keys)
                {
                    textWriter.WriteStartElement("translateddescription");
                    textWriter.WriteStartElement("lcid");
                    textWriter.WriteString(lcid.ToString());
                    textWriter.WriteEndElement();
                    textWriter.WriteStartElement("description");
                    textWriter.WriteString(this.TranslatedDescriptions[lcid]);
                    textWriter.WriteEndElement();
                    textWriter.WriteEndElement();
                }
                textWriter.WriteEndElement();
            }

            textWriter.WriteStartElement("IsTieredPromotion");
            textWriter.WriteString(this.IsTieredPromotion.ToString());
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("ExtraDataString");
            textWriter.WriteString(this.ExtraDataString);
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("ExtraDataDouble");
            // This value and TieredDiscountValue use the invariant culture, like savings.
            textWriter.WriteString(this.ExtraDataDouble.ToString(System.Globalization.CultureInfo.InvariantCulture));
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("TieredDiscountType");
            // The enum is stored as its integer value, so reordering or renumbering
            // TieredDiscountTypes changes what stored data means.
            textWriter.WriteString(((int)this.TieredDiscountType).ToString());
            textWriter.WriteEndElement();

            textWriter.WriteStartElement("TieredDiscountValue");
            textWriter.WriteString(this.TieredDiscountValue.ToString(System.Globalization.CultureInfo.InvariantCulture));
            textWriter.WriteEndElement();

            textWriter.WriteEndElement();
            textWriter.Flush();
            textWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// A method to extract a serialized object from an XmlNode.
        /// </summary>
        /// <param name="rootNode">The node to search for child AppliedCustomerPromotion nodes.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            // Missing elements leave the existing property values as they are; only the
            // translations are always replaced.
            System.IFormatProvider myProvider = System.Globalization.CultureInfo.InvariantCulture;
            // Get nodes
            XmlNode promotionIDNode = rootNode.SelectSingleNode("promotionID");
            XmlNode descriptionNode = rootNode.SelectSingleNode("description");
            XmlNode startDateNode = rootNode.SelectSingleNode("startdate");
            XmlNode endDateNode = rootNode.SelectSingleNode("enddate");
            XmlNode savingsNode = rootNode.SelectSingleNode("savings");
            XmlNode translatedDescriptionsNode = rootNode.SelectSingleNode("translateddescriptions");

            // Set values from nodes for serialized object
            if (promotionIDNode != null)
            {
                this.PromotionID = System.Convert.ToInt32(promotionIDNode.InnerText);
            }

            if (descriptionNode != null)
            {
                this.DefaultDescription = descriptionNode.InnerText;
            }

            if (startDateNode != null)
            {
                this.StartDate = DateTime.Parse(startDateNode.InnerText, myProvider);
            }

            if (endDateNode != null)
            {
                this.EndDate = DateTime.Parse(endDateNode.InnerText, myProvider);
            }

            if (savingsNode != null)
            {
                // This goes through the Savings setter, so the loaded value is rounded again if
                // rounding is on.
                this.Savings = double.Parse(savingsNode.InnerText, myProvider);
            }

            TranslatedDescriptions = new Dictionary<int, string>();
            if (translatedDescriptionsNode != null)
            {
                XmlNodeList translatedDescriptionNodes = translatedDescriptionsNode.SelectNodes("translateddescription");
                if (translatedDescriptionNodes != null && translatedDescriptionNodes.Count > 0)
                {
                    int lcid = -1;
                    foreach (XmlNode translateddesNode in translatedDescriptionNodes)
                    {
                        XmlNode lcidNode = translateddesNode.SelectSingleNode("lcid");
                        XmlNode descriptionNode2 = translateddesNode.SelectSingleNode("description");
                        // Entries with a missing or non-integer lcid, or no description, are
                        // skipped; a repeated lcid makes Add throw.
                        if (lcidNode != null && int.TryParse(lcidNode.InnerText, out lcid) && descriptionNode2 != null)
                        {
                            TranslatedDescriptions.Add(lcid, descriptionNode2.InnerText);
                        }
                    }
                }
            }

            XmlNode isTieredNode = rootNode.SelectSingleNode("IsTieredPromotion");
            if (isTieredNode != null)
            {
                this.IsTieredPromotion = Boolean.Parse(isTieredNode.InnerText);
            }

            XmlNode ExtraDataStringNode = rootNode.SelectSingleNode("ExtraDataString");
            if (ExtraDataStringNode != null)
            {
                this.ExtraDataString = ExtraDataStringNode.InnerText;
            }

            XmlNode ExtraDataDoubleNode = rootNode.SelectSingleNode("ExtraDataDouble");
            if (ExtraDataDoubleNode != null)
            {
                // Parsed with the invariant culture to match how it was written. Text written
                // before under a comma-decimal culture has its comma read as the decimal point.
                this.ExtraDataDouble = Double.Parse(ExtraDataDoubleNode.InnerText.Replace(',', '.'), myProvider);
            }

            XmlNode discountTypeNode = rootNode.SelectSingleNode("TieredDiscountType");
            if (discountTypeNode != null)
            {
                this.TieredDiscountType = (CustomerPriceItem.TieredDiscountTypes) System.Convert.ToInt32(discountTypeNode.InnerText);
            }

            XmlNode discountValueNode = rootNode.SelectSingleNode("TieredDiscountValue");
            if (discountValueNode != null)
            {
                this.TieredDiscountValue = Double.Parse(discountValueNode.InnerText.Replace(',', '.'), myProvider);
            }
        }
    }
}
