// StandardQuote: the dealer integration framework's quote, declared nowhere in the checkout; written from its callers
// (055 ARemoteDataAccessSQL.LoadIntegrationQuoteInfo, 121 RemoteDataAccessSQL.DeleteClientSupport/.IntegrationLineItems, 216). Its XML form (GetSerialization,
// the standard quote XML that 216 writes) is that of its public properties.
namespace ZALDETIA.DealerIntegration.Framework
{
    /// <summary>
    /// Every list-typed property starts as an empty list, so code that fills a quote can call Add
    /// on QuoteCustomFields, AdditionalFields, LineItemMasters and QuotePayments without a null
    /// check. Guid properties that are never set stay Guid.Empty, and DateTime properties that are
    /// never set stay DateTime.MinValue.
    /// </summary>
    public class StandardQuote
    {
        public string ApplicationName { get; set; }
        public int ProjectID { get; set; }
        /// <summary>
        /// QuoteCustomFields and AdditionalFields are two separate lists of the same type, and
        /// nothing in this class copies fields from one to the other.
        /// </summary>
        public AdditionalFieldList QuoteCustomFields { get; set; } = new AdditionalFieldList();
        public double TotalSalesTax { get; set; }
        public double TotalFreightCharges { get; set; }
        public double DealerGrandTotal { get; set; }
        public double CustomerGrandTotal { get; set; }
        public double TotalListPrice { get; set; }
        public AdditionalFieldList AdditionalFields { get; set; } = new AdditionalFieldList();
        public System.Guid ClientID { get; set; }
        public string ClientIntegrationID { get; set; }
        public string ClientName { get; set; }
        public string ContactXML { get; set; }
        public System.DateTime CreationDate { get; set; }
        public string CurrencyName { get; set; }
        public string DealerPONumber { get; set; }
        public string IntegrationID { get; set; }
        public System.DateTime LastServerUpdate { get; set; }
        public StandardLineItemMasterList LineItemMasters { get; set; } = new StandardLineItemMasterList();
        public System.DateTime OrderDate { get; set; }
        public string PONumber { get; set; }
        public string PayTermsCode { get; set; }
        public string ProjectName { get; set; }
        public string ProjectOwnerXML { get; set; }
        public string QuoteHeaderXML { get; set; }
        public System.Guid QuoteID { get; set; }
        public string QuoteName { get; set; }
        public string QuoteNumber { get; set; }
        public StandardQuotePaymentList QuotePayments { get; set; } = new StandardQuotePaymentList();
        public System.DateTime RequestDate { get; set; }
        public string SalesRepCode { get; set; }
        public System.DateTime ShipDate { get; set; }
        public string ShippingBranch { get; set; }
        public string ShippingMethod { get; set; }
        public string ShippingZone { get; set; }
        public int Status { get; set; }
        public string TaxCode { get; set; }
        public System.Guid UserID { get; set; }
        public string UserName { get; set; }

        /// <summary>
        /// Serializes this object with XmlSerializer, which writes the public read/write
        /// properties, into an XmlWriter over a StringWriter and returns the text. A string
        /// property left null is not written as an element.
        /// </summary>
        public string GetSerialization()
        {
            // No declaration: a StringWriter's would name UTF-16, which the file 216 writes is not.
            System.IO.StringWriter writer = new System.IO.StringWriter();
            // Indent puts each element on its own line, so the returned text runs over many lines
            // rather than one.
            using (System.Xml.XmlWriter xml = System.Xml.XmlWriter.Create(writer, new System.Xml.XmlWriterSettings { Indent = true, OmitXmlDeclaration = true }))
                new System.Xml.Serialization.XmlSerializer(typeof(StandardQuote)).Serialize(xml, this);
            // Read only after the using block has disposed the XmlWriter, which flushes it into
            // the StringWriter. If ToString were called inside the block, the text could come back
            // cut short.
            return writer.ToString();
        }
    }
}
