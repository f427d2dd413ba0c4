// BaseCampDealerIntegrationStrayInfoInput/Output: missing from the first commit; written from their callers (072's
// GetBaseCampDealerIntegrationStrayInfo; 216 reads the names and tax values of the output).
using System;

namespace WeltaRia.WebCommon
{
    public class BaseCampDealerIntegrationStrayInfoInput
    {
        public Guid QuoteID { get; set; }

        public string GetSerialization()
        {
            return XmlPropertySerialization.GetSerialization(this);
        }
    }

    public class BaseCampDealerIntegrationStrayInfoOutput
    {
        public string ClientName { get; set; }
        public string CurrencyName { get; set; }
        public string UserName { get; set; }
        public string TaxCodeName { get; set; }
        public double TaxCodeSurtaxRate { get; set; }
        public double TaxCodeSurtaxLimit { get; set; }
        public string ShippingBranchName { get; set; }
        public bool UseCustomerListPriceCodes { get; set; }

        public void LoadSerialization(string xml)
        {
            XmlPropertySerialization.LoadInto(xml, this);
        }
    }
}
