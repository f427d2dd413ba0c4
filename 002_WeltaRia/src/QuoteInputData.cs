/*
 * Carries the parameters for one dealer vendor call and turns them into XML and back. The
 * constructor sets the action and marks NewQuantity as unset with NaN. GetSerialization always
 * writes QuoteID, Action and DealerCopyLastUpdated. It writes the optional values only when they
 * differ from their "unset" value (empty Guid, zero, None, NaN, null or empty). LoadSerialization
 * reads the same element names. Nested objects are embedded as raw XML and handed back to their
 * own LoadSerialization.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using System.Globalization;

namespace WeltaRia
{
    /// <summary>
    /// holds the input to be sent to a dealer vendor before it does it's work
    /// </summary>
    public class QuoteInputData : RunFunctionBaseClass
    {
        private Guid m_gQuoteID;

        /// <summary>
        /// for dealer manager use only.  the last time the modified date of the dealer copy in the database was when
        /// the dealer copy needed editing by the dealer vendor
        /// </summary>
        private DateTime m_dtDealerCopyLastUpdated;

        /// <summary>
        /// the line item master being edited on in the dealer vendor
        /// </summary>
        private Guid m_gLineItemMasterID;

        private LineEditRequestType m_eLineEditRequest;

        private int m_iPONumber;

        /// <summary>
        /// A vendor ID in relationship to line item
        /// </summary>
        private int m_iVendorID;

        /// <summary>
        /// A parameterless instance has Action Unknown and a NaN NewQuantity.
        /// </summary>
        public QuoteInputData()
            : this(RunFunctionAction.Unknown)
        {

        }

        /// <summary>
        /// Starts as an empty preferences object. It is therefore written by GetSerialization
        /// unless it is set to null, and loading fills this existing object.
        /// </summary>
        private QuotingPreferences m_oPricingPreferences = new QuotingPreferences();

        /// <summary>
        /// NaN is the "no new quantity" marker, which keeps NewQuantity out of the XML.
        /// </summary>
        public QuoteInputData(RunFunctionAction action)
        {
            Action = action;
            NewQuantity = float.NaN;
        }

        public Guid QuoteID
        {
            get
            {
                return m_gQuoteID;
            }
            set
            {
                m_gQuoteID = value;
            }
        }

        public DateTime DealerCopyLastUpdated
        {
            get
            {
                return m_dtDealerCopyLastUpdated;
            }
            set
            {
                m_dtDealerCopyLastUpdated = value;
            }
        }

        public Guid LineItemMasterID
        {
            get
            {
                return m_gLineItemMasterID;
            }
            set
            {
                m_gLineItemMasterID = value;
            }
        }
        public Guid LineItemID { get; set; }

        public LineEditRequestType LineEditRequest
        {
            get
            {
                return m_eLineEditRequest;
            }
            set
            {
                m_eLineEditRequest = value;
            }
        }

        public int PONumber
        {
            get
            {
                return m_iPONumber;
            }
            set
            {
                m_iPONumber = value;
            }
        }

        public int VendorID
        {
            get
            {
                return m_iVendorID;
            }
            set
            {
                m_iVendorID = value;
            }
        }

        public QuoteCopyOptions QuoteCopyOptions { get; set; }

        public Guid OriginQuoteID { get; set; }

        /// <summary>
        /// NaN means not set; any other value, including 0, is serialized.
        /// </summary>
        public float NewQuantity { get; set; }

        public List<Guid> TemplatesToCopy { get; set; }

        public TemplateLineItemInfoList TemplateQuantityChanges { get; set; }

        public string ProjectName { get; set; }

        public string QuoteName { get; set; }

        public QuotingPreferences PricingPreferences
        {
            get { return m_oPricingPreferences; }
            set { m_oPricingPreferences = value; }
        }

        /// <summary>
        /// Use when updating a header field in LQ this will keep the original quote record owner in
        /// LQ instead of changing who owns the record to LQ's current job/dealer selection
        /// </summary>
        public QuoteHeaderFieldTypes? ModifiedQuoteHeaderFieldType { get; set; }

        /// <summary>
        /// Use when updating a header field in LQ this will keep the original quote record owner in
        /// LQ instead of changing who owns the record to LQ's current job/dealer selection
        /// </summary>
        public ModifiedQuoteHeaderField ModifiedQuoteHeaderField { get; set; }

        /// <summary>
        /// Use when applying or reapplying pricing parameters to a quote, or when applying a discount
        /// </summary>
        public PricingGlobalChangesParam PricingGlobalChanges { get; set; }
        /// <summary>
        /// Global flag always set to False (default), except when InputData.Action = RunFunctionAction.EditQuote where this is a valid condition and if true will force DV
        /// to keep the quote on it's oiriginal parent, but will include all custom pricing data
        /// </summary>
        public bool KeepCustomPricingOnlyForLIM { get; set; }

        #region Serialization

        /// <summary>
        /// Serializes the input data to an XML string that can be stored in an XML file or sent as a SOAP message.
        /// </summary>
        /// <returns>an XML string</returns>
        public string GetSerialization()
        {
            StringBuilder objStringBuilder = new StringBuilder();
            // The writer fills objStringBuilder, and the string is read from it only after Flush
            // and Close.
            XmlWriter xmlWriter = XmlWriter.Create(objStringBuilder, XmlSettingHelper.GetSettings());

            // This root element name matches the one the base class writes.
            xmlWriter.WriteStartElement("QuoteInputData");
            IFormatProvider culture = CultureInfo.InvariantCulture;

            xmlWriter.WriteStartElement("QuoteID");
            xmlWriter.WriteString(QuoteID.ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("Action");
            xmlWriter.WriteString(Convert.ToInt32(Action).ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("DealerCopyLastUpdated");
            // Written with the invariant culture and whole seconds only, so fractions of a second
            // and the DateTime kind are lost on a round trip.
            xmlWriter.WriteString(this.DealerCopyLastUpdated.ToString("yyyy-MM-dd HH:mm:ss", culture));
            xmlWriter.WriteEndElement();

            // Optional elements are skipped at their defaults, and the loader leaves the matching
            // values alone when an element is missing.
            if (m_gLineItemMasterID != Guid.Empty)
            {
                xmlWriter.WriteStartElement("LineItemMasterID");
                xmlWriter.WriteString(m_gLineItemMasterID.ToString());
                xmlWriter.WriteEndElement();
            }

            if (LineItemID != Guid.Empty)
            {
                xmlWriter.WriteStartElement("LineItemID");
                xmlWriter.WriteString(LineItemID.ToString());
                xmlWriter.WriteEndElement();
            }

            if (m_eLineEditRequest != LineEditRequestType.None)
            {
                xmlWriter.WriteStartElement("LineEditRequest");
                xmlWriter.WriteString(Convert.ToInt32(LineEditRequest).ToString());
                xmlWriter.WriteEndElement();
            }

            if (m_iPONumber != 0)
            {
                xmlWriter.WriteStartElement("PONumber");
                xmlWriter.WriteString(this.PONumber.ToString());
                xmlWriter.WriteEndElement();
            }

            if (m_iVendorID != 0)
            {
                xmlWriter.WriteStartElement("VendorID");
                xmlWriter.WriteString(this.VendorID.ToString());
                xmlWriter.WriteEndElement();
            }

            // Copy options with no data are left out, just as null options are.
            if (this.QuoteCopyOptions != null && this.QuoteCopyOptions.HasData())
            {
                xmlWriter.WriteStartElement("QuoteCopyOptions");
                // WriteRaw inserts the nested XML unescaped, so the nested serialization must
                // already be well-formed XML.
                xmlWriter.WriteRaw(this.QuoteCopyOptions.GetSerialization());
                xmlWriter.WriteEndElement();
            }

            if (this.OriginQuoteID != Guid.Empty)
            {
                xmlWriter.WriteStartElement("OriginQuoteID");
                xmlWriter.WriteString(OriginQuoteID.ToString());
                xmlWriter.WriteEndElement();
            }

            // Example: 2.5 is written as "2.5" in every culture, because the invariant culture is
            // used here and when loading.
            if (!float.IsNaN(this.NewQuantity))
            {
                xmlWriter.WriteStartElement("NewQuantity");
                xmlWriter.WriteString(this.NewQuantity.ToString(culture));
                xmlWriter.WriteEndElement();
            }

            if (this.TemplatesToCopy != null && this.TemplatesToCopy.Count > 0)
            {
                xmlWriter.WriteStartElement("TemplatesToCopy");
                foreach (Guid quoteID in TemplatesToCopy)
                {
                    xmlWriter.WriteStartElement("QuoteID");
                    xmlWriter.WriteString(quoteID.ToString());
                    xmlWriter.WriteEndElement();
                }
                xmlWriter.WriteEndElement();
            }

            if (this.TemplateQuantityChanges != null && this.TemplateQuantityChanges.Count > 0)
            {
                xmlWriter.WriteStartElement("TemplateQuantityChanges");
                xmlWriter.WriteRaw(TemplateQuantityChanges.GetSerialization());
                xmlWriter.WriteEndElement();
            }

            if (this.ProjectName != null)
            {
                xmlWriter.WriteStartElement("ProjectName");
                xmlWriter.WriteString(ProjectName);
                xmlWriter.WriteEndElement();
            }

            if (this.QuoteName != null)
            {
                xmlWriter.WriteStartElement("QuoteName");
                xmlWriter.WriteString(QuoteName);
                xmlWriter.WriteEndElement();
            }

            // Because the field starts non-null, this element is normally present.
            if (this.PricingPreferences != null)
            {
                xmlWriter.WriteStartElement("PricingPreferences");
                xmlWriter.WriteRaw(this.PricingPreferences.GetSerialization());
                xmlWriter.WriteEndElement();
            }

            if (this.ModifiedQuoteHeaderFieldType != null)
            {
                // The nullable enum is written as its number. A value of null leaves the element
                // out.
                xmlWriter.WriteElementString("ModifiedQuoteHeaderFieldType", Convert.ToInt32(this.ModifiedQuoteHeaderFieldType).ToString(culture));
            }

            if (this.ModifiedQuoteHeaderField != null)
            {
                xmlWriter.WriteStartElement("ModifiedQuoteHeaderField");
                xmlWriter.WriteRaw(this.ModifiedQuoteHeaderField.GetSerialization());
                xmlWriter.WriteEndElement();
            }

            // Written without a wrapper element. The loader looks for a child named
            // PricingGlobalChanges, so it finds the data only if that nested XML's root element
            // has that name.
            if (this.PricingGlobalChanges != null)
            {
                xmlWriter.WriteRaw(this.PricingGlobalChanges.GetSerialization());
            }

            // Only true is written, and bool.ToString gives "True". A false value leaves the
            // element out.
            if (this.KeepCustomPricingOnlyForLIM)
            {
                xmlWriter.WriteElementString("KeepCustomPricingOnlyForLIM", this.KeepCustomPricingOnlyForLIM.ToString());
            }
            xmlWriter.WriteEndElement();

            xmlWriter.Flush();
            xmlWriter.Close();

            return objStringBuilder.ToString();
        }

        /// <summary>
        /// Takes an XML string and loads it into the input data object.
        /// </summary>
        /// <param name="serialization">an XML string</param>
        public void LoadSerialization(string serialization)
        {
            // LoadXml throws on malformed XML. The root element is then handed to the node
            // overload.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(serialization);

            LoadSerialization(xmlDoc.DocumentElement);
        }

      

        /// <summary>
        /// Takes an xml node and loads it into the input data object.
        /// </summary>
        /// <param name="node">an xml node</param>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode currentNode;
            IFormatProvider culture = CultureInfo.InvariantCulture;

            // QuoteID and DealerCopyLastUpdated are read without a null check, so the XML must
            // contain both. Later optional elements overwrite a value only when present, so
            // loading into a used object keeps its earlier values.
            currentNode = node.SelectSingleNode("QuoteID");
            QuoteID = new Guid(currentNode.InnerText);

            currentNode = node.SelectSingleNode("Action");
            // A missing Action element or one that is not a number falls back to Unknown instead
            // of throwing.
            try
            {
                Action = (RunFunctionAction)int.Parse(currentNode.InnerText);
            }
            catch
            {
                Action = RunFunctionAction.Unknown;
            }

            currentNode = node.SelectSingleNode("DealerCopyLastUpdated");
            // The text must match "yyyy-MM-dd HH:mm:ss" exactly, or ParseExact throws.
            DealerCopyLastUpdated = DateTime.ParseExact(currentNode.InnerText, "yyyy-MM-dd HH:mm:ss", culture);

            currentNode = node.SelectSingleNode("LineItemMasterID");
            if (currentNode != null)
            {
                m_gLineItemMasterID = new Guid(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("LineItemID");
            if (currentNode != null)
            {
                LineItemID = new Guid(currentNode.InnerText);
            }

            currentNode = node.SelectSingleNode("LineEditRequest");
            if (currentNode != null)
            {
                // Unlike Action, a bad number here throws.
                m_eLineEditRequest = (LineEditRequestType)(Convert.ToInt32(currentNode.InnerText));
            }

            currentNode = node.SelectSingleNode("PONumber");
            // TryParse writes straight into the field, so text that does not parse sets it to 0
            // and raises no error.
            if (currentNode != null)
                int.TryParse(currentNode.InnerText, out m_iPONumber);

            currentNode = node.SelectSingleNode("VendorID");
            if (currentNode != null)
                int.TryParse(currentNode.InnerText, out m_iVendorID);

            currentNode = node.SelectSingleNode("QuoteCopyOptions");
            if (currentNode != null)
            {
                QuoteCopyOptions = new QuoteCopyOptions();
                // The wrapper's inner XML is handed to a new options object.
                QuoteCopyOptions.LoadSerialization(currentNode.InnerXml);
            }

            currentNode = node.SelectSingleNode("OriginQuoteID");
            if (currentNode != null)
                this.OriginQuoteID = new Guid(currentNode.InnerText);

            currentNode = node.SelectSingleNode("NewQuantity");
            if (currentNode != null)
            {
                // Parsed with the invariant culture to match how the value was written.
                NewQuantity = Convert.ToSingle(currentNode.InnerText, culture);
            }

            currentNode = node.SelectSingleNode("TemplatesToCopy");
            if (currentNode != null)
            {
                TemplatesToCopy = new List<Guid>();
                // Every child's text is read as a Guid, whatever the child's name, so the children
                // must all be Guids.
                foreach (XmlNode templateNode in currentNode.ChildNodes)
                {
                    Guid quoteID = new Guid(templateNode.InnerText);
                    TemplatesToCopy.Add(quoteID);
                }
            }

            currentNode = node.SelectSingleNode("TemplateQuantityChanges");
            if (currentNode != null)
            {
                TemplateQuantityChanges = new TemplateLineItemInfoList();
                TemplateQuantityChanges.LoadSerialization(currentNode.InnerXml);
            }

            currentNode = node.SelectSingleNode("ProjectName");
            if (currentNode != null)
                this.ProjectName = currentNode.InnerText;

            currentNode = node.SelectSingleNode("QuoteName");
            if (currentNode != null)
                this.QuoteName = currentNode.InnerText;

            currentNode = node.SelectSingleNode("PricingPreferences");
            // Loads into the existing preferences object rather than a new one. It would fail if
            // PricingPreferences had been set to null.
            if (currentNode != null)
                this.PricingPreferences.LoadSerialization(currentNode.InnerXml);

            currentNode = node.SelectSingleNode("ModifiedQuoteHeaderFieldType");
            // The stored number is cast back to the enum without checking that it is defined.
            if (currentNode != null)
                this.ModifiedQuoteHeaderFieldType = (QuoteHeaderFieldTypes)Convert.ToInt32(currentNode.InnerText);

            currentNode = node.SelectSingleNode("ModifiedQuoteHeaderField");
            if (currentNode != null)
            {
                this.ModifiedQuoteHeaderField = new ModifiedQuoteHeaderField();
                this.ModifiedQuoteHeaderField.LoadSerialization(currentNode.InnerXml);
            }

            // Unlike the other nested values, the node itself is passed on rather than its inner
            // XML.
            currentNode = node.SelectSingleNode("PricingGlobalChanges");
            if (currentNode != null)
            {
                this.PricingGlobalChanges = new PricingGlobalChangesParam();
                this.PricingGlobalChanges.LoadSerialization(currentNode);
            }

            // Either element name is accepted, and KeepCustomPriceOnlyForLIM wins when both are
            // present. Convert.ToBoolean accepts "True" or "False" in any letter case.
            currentNode = node.SelectSingleNode("KeepCustomPriceOnlyForLIM") ?? node.SelectSingleNode("KeepCustomPricingOnlyForLIM");
            if (currentNode != null)
                this.KeepCustomPricingOnlyForLIM = Convert.ToBoolean(currentNode.InnerText);

        }
        #endregion

    }
}
