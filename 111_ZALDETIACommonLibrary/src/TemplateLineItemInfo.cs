/*
 * Carries the data of one template line item (identifiers, line number, quantity, description, an
 * optional link to a quote line item, a contract adjustment flag and a retention percentage) and
 * moves it between objects, XML text and a binary stream. Clone copies every property into a new
 * instance. GetSerialization leaves out optional values still at their unset value, and
 * LoadSerialization sets only properties whose elements are present, so omitted values keep what
 * the target object holds. The binary overrides write a version number and then every property in
 * a fixed order that the reader mirrors exactly.
 */
using System;
using System.IO;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class TemplateLineItemInfo : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in every binary stream; LoadBinarySerialization rejects any stream whose
        /// leading version differs from this value.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public Guid TemplateLineItemMasterID { get; set; }

        public Guid TemplateLineItemID { get; set; }

        public string LineNumber { get; set; }

        public float Quantity { get; set; }

        public string Description { get; set; }

        public Guid QuoteLineItemMasterID { get; set; }

        /// <summary>
        /// A value of -1 means no quote line item is linked; negative values are not written to
        /// XML.
        /// </summary>
        public int QuoteLineItemIndex { get; set; }

        public bool ContractAdjustment { get; set; }

        public float RetentionPct { get; set; }

        public Guid TemplateQuoteID { get; set; }

        /// <summary>
        /// Default constructor
        /// </summary>
        public TemplateLineItemInfo()
            : base()
        {
            // Guid.Empty and -1 are the unset values that GetSerialization tests for, so a new
            // instance writes neither QuoteLineItemMasterID nor QuoteLineItemIndex.
            this.QuoteLineItemMasterID = System.Guid.Empty;
            this.QuoteLineItemIndex = -1;
        }

        public override string ToString()
        {
            // E.g. LineNumber "3" and Description "Pump" give "3: Pump"; a null part becomes empty
            // text in the concatenation.
            return LineNumber + ": " + Description;
        }

        /// <summary>
        /// Copies all ten properties one by one; each is a value type or an immutable string, so
        /// later changes to the copy do not reach this instance.
        /// </summary>
        public TemplateLineItemInfo Clone()
        {
            TemplateLineItemInfo loInfo = new TemplateLineItemInfo();
            loInfo.TemplateLineItemMasterID = this.TemplateLineItemMasterID;
            loInfo.TemplateLineItemID = this.TemplateLineItemID;
            loInfo.QuoteLineItemIndex = this.QuoteLineItemIndex;
            loInfo.QuoteLineItemMasterID = this.QuoteLineItemMasterID;
            loInfo.LineNumber = this.LineNumber;
            loInfo.Quantity = this.Quantity;
            loInfo.Description = this.Description;
            loInfo.ContractAdjustment = this.ContractAdjustment;
            loInfo.RetentionPct = this.RetentionPct;
            loInfo.TemplateQuoteID = this.TemplateQuoteID;
            return loInfo;
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter xwXMLWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            // Invariant culture keeps the decimal point a '.', so a Quantity of 2.5 is written as
            // "2.5" whatever the current culture is.
            System.IFormatProvider iFormatProvider = System.Globalization.CultureInfo.InvariantCulture;

            //Root class
            xwXMLWriter.WriteStartElement("TemplateLineItemInfo");

            // The two ID elements, LineNumber and TemplateQuoteID are written unconditionally; the
            // elements in between are optional.
            xwXMLWriter.WriteStartElement("TemplateLineItemMasterID");
            xwXMLWriter.WriteString(this.TemplateLineItemMasterID.ToString());
            xwXMLWriter.WriteEndElement();

            xwXMLWriter.WriteStartElement("TemplateLineItemID");
            xwXMLWriter.WriteString(this.TemplateLineItemID.ToString());
            xwXMLWriter.WriteEndElement();

            xwXMLWriter.WriteStartElement("LineNumber");
            xwXMLWriter.WriteString(this.LineNumber);
            xwXMLWriter.WriteEndElement();

            // Zero is omitted; reading back into a new instance restores it because an absent
            // element leaves the default 0.0 in place.
            if (this.Quantity != 0.0)
            {
                xwXMLWriter.WriteStartElement("Quantity");
                xwXMLWriter.WriteString(this.Quantity.ToString(iFormatProvider));
                xwXMLWriter.WriteEndElement();
            }

            if (!String.IsNullOrEmpty(this.Description))
            {
                xwXMLWriter.WriteStartElement("Description");
                xwXMLWriter.WriteString(this.Description);
                xwXMLWriter.WriteEndElement();
            }

            // Omitted while still Guid.Empty, the constructor default.
            if (!Guid.Empty.Equals(this.QuoteLineItemMasterID))
            {
                xwXMLWriter.WriteStartElement("QuoteLineItemMasterID");
                xwXMLWriter.WriteString(this.QuoteLineItemMasterID.ToString());
                xwXMLWriter.WriteEndElement();
            }

            if (this.QuoteLineItemIndex >= 0)
            {
                xwXMLWriter.WriteStartElement("QuoteLineItemIndex");
                xwXMLWriter.WriteString(this.QuoteLineItemIndex.ToString());
                xwXMLWriter.WriteEndElement();
            }

            // Only true is written, as "True" from bool.ToString, which bool.TryParse reads back;
            // false is left out.
            if (this.ContractAdjustment == true)
            {
                xwXMLWriter.WriteStartElement("ContractAdjustment");
                xwXMLWriter.WriteString(this.ContractAdjustment.ToString());
                xwXMLWriter.WriteEndElement();
            }
            // Only positive percentages are written; zero or a negative value leaves the element
            // out.
            if (this.RetentionPct > 0.0)
            {
                xwXMLWriter.WriteStartElement("RetentionPct");
                xwXMLWriter.WriteString(this.RetentionPct.ToString(iFormatProvider));
                xwXMLWriter.WriteEndElement();
            }

            xwXMLWriter.WriteStartElement("TemplateQuoteID");
            xwXMLWriter.WriteString(this.TemplateQuoteID.ToString());
            xwXMLWriter.WriteEndElement();

            xwXMLWriter.WriteEndElement();
            // Flushing and closing push all buffered output, including the closing root tag, into
            // the StringBuilder before it is read.
            xwXMLWriter.Flush();
            xwXMLWriter.Close();
            return sb.ToString();
        }

        #region Serialization

        /// <summary>
        /// Parses the whole string as an XML document and reads properties from its root element;
        /// malformed XML throws from LoadXml.
        /// </summary>
        public void LoadSerialization(System.String serialization)
        {
            System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
            xmlDocument.LoadXml(serialization);
            LoadSerialization(xmlDocument.DocumentElement);
        }

        /// <summary>
        /// Each property is set only when its child element exists, so missing elements keep the
        /// object's current values. Guid elements go through the Guid constructor, which throws on
        /// malformed text, while the numbers and the flag use TryParse and keep the old value when
        /// the text does not parse.
        /// </summary>
        public void LoadSerialization(System.Xml.XmlNode node)
        {
            // Load our properties.
            System.Xml.XmlNode subNode;
            System.IFormatProvider iFormatProvider = System.Globalization.CultureInfo.InvariantCulture;

            subNode = node.SelectSingleNode("TemplateLineItemMasterID");
            if (subNode != null)
            {
                this.TemplateLineItemMasterID = new Guid(subNode.InnerText);
            }
            subNode = node.SelectSingleNode("TemplateLineItemID");
            if (subNode != null)
            {
                this.TemplateLineItemID = new Guid(subNode.InnerText);
            }
            subNode = node.SelectSingleNode("LineNumber");
            if (subNode != null)
            {
                this.LineNumber = subNode.InnerText;
            }
            subNode = node.SelectSingleNode("Quantity");
            Single lfValue;
            // Float style with invariant culture matches the format GetSerialization writes, e.g.
            // "2.5".
            if (subNode != null && Single.TryParse(subNode.InnerText, System.Globalization.NumberStyles.Float, iFormatProvider, out lfValue))
            {
                this.Quantity = lfValue;
            }
            subNode = node.SelectSingleNode("Description");
            if (subNode != null)
            {
                this.Description = subNode.InnerText;
            }
            subNode = node.SelectSingleNode("QuoteLineItemMasterID");
            if (subNode != null)
            {
                this.QuoteLineItemMasterID = new Guid(subNode.InnerText);
            }
            subNode = node.SelectSingleNode("QuoteLineItemIndex");
            Int32 liIndex;
            if (subNode != null && Int32.TryParse(subNode.InnerText, out liIndex))
            {
                this.QuoteLineItemIndex = liIndex;
            }
            subNode = node.SelectSingleNode("ContractAdjustment");
            bool lbVal;
            if (subNode != null && bool.TryParse(subNode.InnerText, out lbVal))
            {
                this.ContractAdjustment = lbVal;
            }
            subNode = node.SelectSingleNode("RetentionPct");
            Single lfPct;
            if (subNode != null && Single.TryParse(subNode.InnerText, System.Globalization.NumberStyles.Float, iFormatProvider, out lfPct))
            {
                this.RetentionPct = lfPct;
            }
            subNode = node.SelectSingleNode("TemplateQuoteID");
            if (subNode != null)
            {
                this.TemplateQuoteID = new Guid(subNode.InnerText);
            }
        }

        /// <summary>
        /// Writes the version and then the ten properties in a fixed order; LoadBinarySerialization
        /// reads them back in the same order with matching calls (WriteOptimized with
        /// ReadOptimized*, Write with ReadSingle, ReadInt32 or ReadBoolean), so adding, removing or
        /// reordering a field on one side breaks the other.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(TemplateLineItemInfo.m_iBinarySerializeVersion);

            writer.WriteOptimized(this.TemplateLineItemMasterID);
            writer.WriteOptimized(this.TemplateLineItemID);
            writer.WriteOptimized(this.LineNumber);
            writer.Write(this.Quantity);
            writer.WriteOptimized(this.Description);
            writer.WriteOptimized(this.QuoteLineItemMasterID);
            writer.Write(this.QuoteLineItemIndex);
            writer.Write(this.ContractAdjustment); 
            writer.Write(this.RetentionPct);
            writer.WriteOptimized(this.TemplateQuoteID);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A version other than 1 stops loading with an exception before any property is
            // changed.
            if (reader.ReadOptimizedInt16() != TemplateLineItemInfo.m_iBinarySerializeVersion)
                throw (new System.Exception(SerializationReader.GetVersionMismatchMessage()));

            this.TemplateLineItemMasterID = reader.ReadOptimizedGuid();
            this.TemplateLineItemID = reader.ReadOptimizedGuid();
            this.LineNumber = reader.ReadOptimizedString();
            this.Quantity = reader.ReadSingle();
            this.Description = reader.ReadOptimizedString();
            this.QuoteLineItemMasterID = reader.ReadOptimizedGuid();
            this.QuoteLineItemIndex = reader.ReadInt32();
            this.ContractAdjustment = reader.ReadBoolean();
            this.RetentionPct = reader.ReadSingle();
            this.TemplateQuoteID = reader.ReadOptimizedGuid();

            // The reader is closed only when this object was loaded on its own; with
            // CalledFromParent true it stays open for the caller.
            if (CalledFromParent == false)
                reader.Close();
        }

        #endregion

    }
}
