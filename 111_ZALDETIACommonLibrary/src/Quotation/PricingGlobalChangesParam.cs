/*
 * Carries the settings of a pricing change applied across a quote. These are the price changes
 * themselves, the markup type, flags choosing which charges and overridden prices are touched, and
 * the IDs of the line items and setup charges concerned. It converts to and from an XML element
 * named PricingGlobalChanges, with the price changes embedded by their own serializer and each ID
 * list under its own wrapper element. LineItemsForMaster, defined alongside, pairs a master ID
 * with line item IDs and has no serialization of its own.
 */
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class PricingGlobalChangesParam
    {
        /// <summary>
        /// Starts with empty lists and markup type Neither, so a default instance serializes
        /// without nulls and loading can append to the lists.
        /// </summary>
        public PricingGlobalChangesParam()
        {
            PriceChanges = new PriceChanges();
            LineItemIDs = new List<Guid>();
            SetupChargeIDs = new List<Guid>();
            QuoteMarkupType = MarkupTypes.Neither;
        }

        public PriceChanges PriceChanges { get; set; }

        public MarkupTypes QuoteMarkupType { get; set; }

        public bool ApplyDiscountsEvenThoughOverriddenDealerPrice { get; set; }

        public bool ApplyToCustomerInstallationCharges { get; set; }

        public bool ApplyToDealerInstallationCharges { get; set; }

        public List<Guid> LineItemIDs { get; set; }

        public List<Guid> SetupChargeIDs { get; set; }

        public bool FromDealerPoint { get; set; }

        public string GetSerialization()
        {
            var sb = new StringBuilder();
            var writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            var culture = CultureInfo.InvariantCulture;
            writer.WriteStartElement("PricingGlobalChanges");
            writer.WriteRaw(PriceChanges.GetSerialization());
            writer.WriteElementString("QuoteMarkupType", QuoteMarkupType.ToString());
            // Invariant culture keeps the booleans as True or False on any machine, which
            // bool.TryParse reads back.
            writer.WriteElementString("ApplyDiscountsEvenThoughOverriddenDealerPrice", ApplyDiscountsEvenThoughOverriddenDealerPrice.ToString(culture));
            writer.WriteElementString("ApplyToCustomerInstallationCharges", ApplyToCustomerInstallationCharges.ToString(culture));
            writer.WriteElementString("ApplyToDealerInstallationCharges", ApplyToDealerInstallationCharges.ToString(culture));
            writer.WriteElementString("FromDealerPoint", FromDealerPoint.ToString(culture));

            writer.WriteStartElement("LineItemIDs");
            foreach (var id in LineItemIDs)
            {
                // Guid.ToString() writes the hyphenated form that new Guid parses on load.
                writer.WriteElementString("LineItemID", id.ToString());
            }

            writer.WriteEndElement();
            writer.WriteStartElement("SetupChargeIDs");
            foreach (var id in SetupChargeIDs)
            {
                writer.WriteElementString("SetupChargeID", id.ToString());
            }

            writer.WriteEndElement();

            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Every element is optional, and a missing one leaves the current value untouched.
        /// PriceChanges is replaced by a new instance only when its element is present.
        /// </summary>
        public void LoadSerialization(XmlNode root)
        {
            var culture = CultureInfo.InvariantCulture;
            var blnValue = false;
            XmlNode oNode = null;

            oNode = root.SelectSingleNode("PriceChanges");
            if (oNode != null)
            {
                PriceChanges = new PriceChanges();
                PriceChanges.LoadSerialization(oNode);
            }

            oNode = root.SelectSingleNode("QuoteMarkupType");
            if (oNode != null)
            {
                // Enum.Parse needs a defined MarkupTypes name, as written by GetSerialization, and
                // throws on anything else; matching is case-sensitive.
                QuoteMarkupType = (MarkupTypes)Enum.Parse(typeof(MarkupTypes), oNode.InnerText);
            }

            oNode = root.SelectSingleNode("ApplyDiscountsEvenThoughOverriddenDealerPrice");
            if (oNode != null)
            {
                blnValue = false;
                // Text that bool.TryParse cannot read sets the flag to false rather than throwing.
                bool.TryParse(oNode.InnerText, out blnValue);
                ApplyDiscountsEvenThoughOverriddenDealerPrice = blnValue;
            }

            oNode = root.SelectSingleNode("ApplyToCustomerInstallationCharges");
            if (oNode != null)
            {
                blnValue = false;
                bool.TryParse(oNode.InnerText, out blnValue);
                ApplyToCustomerInstallationCharges = blnValue;
            }

            oNode = root.SelectSingleNode("ApplyToDealerInstallationCharges");
            if (oNode != null)
            {
                blnValue = false;
                bool.TryParse(oNode.InnerText, out blnValue);
                ApplyToDealerInstallationCharges = blnValue;
            }

            oNode = root.SelectSingleNode("FromDealerPoint");
            if (oNode != null)
            {
                blnValue = false;
                bool.TryParse(oNode.InnerText, out blnValue);
                FromDealerPoint = blnValue;
            }   

            oNode = root.SelectSingleNode("LineItemIDs");
            if (oNode != null)
            {
                // IDs are appended to the existing list, so loading into an object that already
                // holds IDs keeps them; text that new Guid cannot parse throws FormatException.
                foreach (XmlNode oItem in oNode.ChildNodes)
                {
                    LineItemIDs.Add(new Guid(oItem.InnerText));
                }
            }

            oNode = root.SelectSingleNode("SetupChargeIDs");
            if (oNode != null)
            {
                foreach (XmlNode oItem in oNode.ChildNodes)
                {
                    SetupChargeIDs.Add(new Guid(oItem.InnerText));
                }
            }
        }

        public void LoadSerialization(string serializedData)
        {
            var xdoDoc = new XmlDocument();
            xdoDoc.LoadXml(serializedData);
            LoadSerialization(xdoDoc.DocumentElement);
        }
    }

    public class LineItemsForMaster
    {
        public Guid LineItemMasterID { get; set; }

        /// <summary>
        /// No constructor initializes this list, so it is null until assigned.
        /// </summary>
        public List<Guid> LineItemIDs { get; set; }
    }
}
