// BaseCampDealerIntegrationStrayInfoInput/Output, used by 072's GetBaseCampDealerIntegrationStrayInfo; 216 reads the
// names, tax values and client extra fields of the output.
using System;

namespace WeltaRia.WebCommon
{
    /// <summary>
    /// Sent to ask for a quote's details; the quote's ID is its only value.
    /// </summary>
    public class BaseCampDealerIntegrationStrayInfoInput
    {
        public Guid QuoteID { get; set; }

        /// <summary>
        /// The request as XML, built by XmlPropertySerialization from this object's properties.
        /// </summary>
        public string GetSerialization()
        {
            return XmlPropertySerialization.GetSerialization(this);
        }
    }

    /// <summary>
    /// The reply's values, filled from the server's XML by LoadSerialization.
    /// </summary>
    public class BaseCampDealerIntegrationStrayInfoOutput
    {
        public string ClientName { get; set; }
        public string CurrencyName { get; set; }
        public string UserName { get; set; }
        public string TaxCodeName { get; set; }
        public decimal TaxCodeSurtaxRate { get; set; }
        public decimal TaxCodeSurtaxLimit { get; set; }
        public string ShippingBranchName { get; set; }
        public string ShippingMethodName { get; set; }
        public string ShippingZoneName { get; set; }
        public string[] ClientExtraFields { get; set; }
        public bool UseCustomerListPriceCodes { get; set; }

        /// <summary>
        /// Fills this instance in place from the reply's XML rather than returning a new object, so
        /// the caller creates the output first.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            XmlPropertySerialization.LoadInto(xml, this);
        }
    }
}
