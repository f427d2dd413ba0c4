using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    //************************* Serialization Specification ************************
    ///   VERSION   DESCRIPTION
    ///   2         Added the PricingType member variable (CSR81830). (15/20/2015)
    ///   1         Initial version
    ///           
    /// UserPricingPreferencesInputParams class provides a way to serialize and load
    /// data retrieved from database.
    /// </summary>
    public class UserPricingPreferencesInputParams
    {
        /// <summary>
        /// Class name for Serialization routines
        /// </summary>
        public const string SerializationName = "UserPricingPreferencesInputParams";

        /// <summary>
        /// Serialization version number
        /// </summary>
        public const int SerializationVersion = 2;

        #region Properties

        /// <summary>
        /// UserID of the current user
        /// </summary>
        public Guid UserID { get; set; }

        /// <summary>
        /// Margin Amount of Quote
        /// </summary>
        public float MarginAmount { get; set; }

        /// <summary>
        /// Margin Percent of Quote
        /// </summary>
        public float MarginPercent { get; set; }

        /// <summary>
        /// Tax1 Rate of Quote
        /// </summary>
        public double Tax1 { get; set; }

        /// <summary>
        /// Tax2 Rate of Quote
        /// </summary>
        public double Tax2 { get; set; }

        /// <summary>
        /// Freight Percent of Quote
        /// </summary>
        public float FreightPercent { get; set; }

        /// <summary>
        /// Freight Amount of Quote
        /// </summary>
        public float FreightAmount { get; set; }

        /// <summary>
        /// Labor Amount of Quote
        /// </summary>
        public float LaborAmount { get; set; }

        /// <summary>
        /// Labor Percent of Quote
        /// </summary>
        public float LaborPercent { get; set; }

        /// <summary>
        /// Is Freight Taxable of Quote
        /// </summary>
        public bool FreightTaxable { get; set; }

        /// <summary>
        /// Is Labor Taxable of Quote
        /// </summary>
        public bool LaborTaxable { get; set; }

        /// <summary>
        /// CPCW Margin Amount of the Quote
        /// </summary>
        public float CPCMarginAmount { get; set; }

        /// <summary>
        /// CPCW Margin Percentage of the Quote
        /// </summary>
        public float CPCMarginPercent { get; set; }

        /// <summary>
        /// The pricing type (standard, CPCW, or Margin) from the Quote.
        /// </summary>
        public Quotation.MarkupTypes PricingType { get; set; }

        /// <summary>
        /// se for disclaimer
        /// </summary>
        public string Disclaimer { get; set; }

        #endregion

        /// <summary>
        /// Class constructor
        /// </summary>
        public UserPricingPreferencesInputParams()
        { }

        /// <summary>
        /// Constructor to initialize class with properties
        /// </summary>
        /// <param name="marginAmount"></param>
        public UserPricingPreferencesInputParams(Guid userID, float marginAmount, float marginPercent,
            double tax1, double tax2, float freightPercent, float freightAmount,
            float laborAmount, float laborPercent, bool freightTaxable, bool laborTaxable,
            float cpcMarginAmount, float cpcMarginPercent, Quotation.MarkupTypes pricingType, string disclaimer)
        {
            UserID = userID;
            MarginAmount = marginAmount;
            MarginPercent = marginPercent;
            Tax1 = tax1;
            Tax2 = tax2;
            FreightPercent = freightPercent;
            FreightAmount = freightAmount;
            LaborAmount = laborAmount;
            LaborPercent = laborPercent;
            FreightTaxable = freightTaxable;
            LaborTaxable = laborTaxable;
            CPCMarginAmount = cpcMarginAmount;
            CPCMarginPercent = cpcMarginPercent;
            PricingType = pricingType;
            Disclaimer = disclaimer;
        }

        #region Serialization

        /// <summary>
        /// This method serializes this object in XML format.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();

            StringBuilder sb = new StringBuilder();
            using (System.Xml.XmlWriter myXmlWriter = System.Xml.XmlWriter.Create(sb, settings))
            {
                NumberFormatInfo numberFormat = CultureInfo.InvariantCulture.NumberFormat;
                myXmlWriter.WriteStartElement(SerializationName);
                //set the root element 
                myXmlWriter.WriteAttributeString("version", UserPricingPreferencesInputParams.SerializationVersion.ToString());

                myXmlWriter.WriteStartElement("UserID");
                myXmlWriter.WriteString(this.UserID.ToString());
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("MarginAmount");
                // Floats and doubles are written with the invariant culture so the loader's
                // invariant parse reads the same decimal separator on any machine.
                myXmlWriter.WriteString(this.MarginAmount.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("MarginPercent");
                myXmlWriter.WriteString(this.MarginPercent.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("Tax1");
                myXmlWriter.WriteString(this.Tax1.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("Tax2");
                myXmlWriter.WriteString(this.Tax2.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("FreightPercent");
                myXmlWriter.WriteString(this.FreightPercent.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("FreightAmount");
                myXmlWriter.WriteString(this.FreightAmount.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("LaborAmount");
                myXmlWriter.WriteString(this.LaborAmount.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("LaborPercent");
                myXmlWriter.WriteString(this.LaborPercent.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("FreightTaxable");
                // bool.ToString gives "True" or "False", which bool.Parse accepts without regard
                // to case.
                myXmlWriter.WriteString(this.FreightTaxable.ToString());
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("LaborTaxable");
                myXmlWriter.WriteString(this.LaborTaxable.ToString());
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("CPCMarginAmount");
                myXmlWriter.WriteString(this.CPCMarginAmount.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("CPCMarginPercent");
                myXmlWriter.WriteString(this.CPCMarginPercent.ToString(CultureInfo.InvariantCulture));
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteStartElement("PricingType");
                // The enum is sent as its integer value, so the numeric values of MarkupTypes must
                // stay stable between client and server.
                myXmlWriter.WriteString(Convert.ToInt32(this.PricingType).ToString());
                myXmlWriter.WriteEndElement();

                // Disclaimer
                myXmlWriter.WriteStartElement("Disclaimer");
                // WriteString escapes markup characters in the disclaimer.
                myXmlWriter.WriteString(this.Disclaimer);
                myXmlWriter.WriteEndElement();

                myXmlWriter.WriteEndElement();

                myXmlWriter.Flush();
            }

            return sb.ToString();
        }


        /// <summary>
        /// This method deserializes this object (it only contains primitive members).
        /// </summary>
        /// <param name="xml"></param>
        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// This method deserializes this object from an XML node
        /// (it only contains primitive members).
        /// </summary>
        /// <param name="rootNode">
        /// The node to deserialize from.
        /// </param>
        /// <remarks>
        /// Use this method when you want to deserialize only this object from the
        /// XML.  If other information is in the same XML as this object's
        /// serialization and you wish to deserialize that other information too,
        /// then use the LoadSerialization(string xml) method because it handles
        /// deserializing the other info.
        /// </remarks>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            NumberFormatInfo numberFormat = CultureInfo.InvariantCulture.NumberFormat;

            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                if (childNode.NodeType != XmlNodeType.Element)
                    continue;
                switch (childNode.Name)
                {
                    case "UserID":
                        this.UserID = new Guid(childNode.InnerText);
                        break;
                    case "MarginAmount":
                        // InnerXml is used rather than InnerText; the numeric fields hold no
                        // escaped characters, so both give the same text.
                        this.MarginAmount = float.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "MarginPercent":
                        this.MarginPercent = float.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "Tax1":
                        this.Tax1 = double.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "Tax2":
                        this.Tax2 = double.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "FreightPercent":
                        this.FreightPercent = float.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "FreightAmount":
                        this.FreightAmount = float.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "LaborAmount":
                        this.LaborAmount = float.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "LaborPercent":
                        this.LaborPercent = float.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "FreightTaxable":
                        // Unlike the TryParse fields elsewhere, Parse throws on malformed text and
                        // stops the load partway, leaving earlier fields already set.
                        this.FreightTaxable = bool.Parse(childNode.InnerXml);
                        break;
                    case "LaborTaxable":
                        this.LaborTaxable = bool.Parse(childNode.InnerXml);
                        break;
                    case "CPCMarginAmount":
                        this.CPCMarginAmount = float.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "CPCMarginPercent":
                        this.CPCMarginPercent = float.Parse(childNode.InnerXml, numberFormat);
                        break;
                    case "PricingType":
                        // The cast performs no range check, so an integer with no matching
                        // MarkupTypes member is stored as is.
                        this.PricingType = (Quotation.MarkupTypes)Int32.Parse(childNode.InnerXml);
                        break;
                    case "Disclaimer":
                        // InnerText unescapes entities such as &amp;, so a disclaimer
                        // containing markup characters comes back exactly as written.
                        this.Disclaimer = childNode.InnerText;
                        break;
                }
            }
        }
        #endregion Serialization
    }
}
