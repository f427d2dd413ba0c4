// PayTerms: a payment term a client can be given (121 reads them from the PayTerms table); QuoteSaveContainer
// (ClientInformationPassedToConfigurator for DiscountInfo) writes and reads it inside its own XML and binary forms.
using System;
using System.Globalization;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Both the XML and the binary forms carry only PayTermsID, PayTermsCode, Terms and Abbrev, so
    /// the discount, day, notes and flag properties come back at their defaults after either round
    /// trip.
    /// </summary>
    public class PayTerms : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in the binary form and checked first on load, where any other value
        /// throws, so data written with a different version cannot be read.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public Guid PayTermsID { get; set; }
        public string PayTermsCode { get; set; }
        public string Terms { get; set; }
        public string Abbrev { get; set; }
        public float DiscountPct { get; set; }
        public int DiscountDay { get; set; }
        public int InvoiceDay { get; set; }
        public string Notes { get; set; }
        public bool AlwaysVisible { get; set; }
        /// <summary>Whether the term came with a client association (a ClientID) and so its client's own text.</summary>
        public bool IsClientAssociated { get; set; }
        public string PayTermsCustom { get; set; }

        public string GetSerialization()
        {
            var sb = new System.Text.StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("PayTerms");
            writer.WriteElementString("PayTermsID", PayTermsID.ToString());
            // Null strings are written as empty elements, so after LoadSerialization they come
            // back as empty strings rather than null.
            writer.WriteElementString("PayTermsCode", PayTermsCode ?? string.Empty);
            writer.WriteElementString("Terms", Terms ?? string.Empty);
            writer.WriteElementString("Abbrev", Abbrev ?? string.Empty);
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Reads direct child elements only; a missing element leaves that property unchanged, and
        /// PayTermsID text that is not a GUID makes the Guid constructor throw.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode child;
            child = node.SelectSingleNode("PayTermsID");
            if (child != null) PayTermsID = new Guid(child.InnerText);
            child = node.SelectSingleNode("PayTermsCode");
            if (child != null) PayTermsCode = child.InnerText;
            child = node.SelectSingleNode("Terms");
            if (child != null) Terms = child.InnerText;
            child = node.SelectSingleNode("Abbrev");
            if (child != null) Abbrev = child.InnerText;
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The write order here must match the read order in LoadBinarySerialization field for
            // field.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(PayTermsID);
            writer.WriteOptimized(PayTermsCode);
            writer.WriteOptimized(Terms);
            writer.WriteOptimized(Abbrev);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            PayTermsID = reader.ReadGuid();
            PayTermsCode = reader.ReadOptimizedString();
            Terms = reader.ReadOptimizedString();
            Abbrev = reader.ReadOptimizedString();
            // The reader is closed only on a standalone load; when a parent loads this item, the
            // reader stays open for what follows.
            if (!CalledFromParent) reader.Close();
        }
    }
}
