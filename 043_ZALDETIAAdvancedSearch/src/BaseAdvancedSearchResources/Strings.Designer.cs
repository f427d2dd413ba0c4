// The search's string resources, by the names its callers use; values in Strings.resx.
namespace ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources
{
    internal class Strings
    {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;

        internal static global::System.Resources.ResourceManager ResourceManager =>
            resourceMan ?? (resourceMan = new global::System.Resources.ResourceManager("ZALDETIA.AdvancedSearch.BaseAdvancedSearchResources.Strings", typeof(Strings).Assembly));

        internal static global::System.Globalization.CultureInfo Culture { get => resourceCulture; set => resourceCulture = value; }

        internal static string AnErrorOccuredDuringYourSearchPleaseTryAgain => ResourceManager.GetString("AnErrorOccuredDuringYourSearchPleaseTryAgain", resourceCulture);
        internal static string CRMLeadNumber => ResourceManager.GetString("CRMLeadNumber", resourceCulture);
        internal static string Client => ResourceManager.GetString("Client", resourceCulture);
        internal static string ClientIntegrationID => ResourceManager.GetString("ClientIntegrationID", resourceCulture);
        internal static string ClientIntegrationID2 => ResourceManager.GetString("ClientIntegrationID2", resourceCulture);
        internal static string Company => ResourceManager.GetString("Company", resourceCulture);
        internal static string ConsultantName => ResourceManager.GetString("ConsultantName", resourceCulture);
        internal static string Contact => ResourceManager.GetString("Contact", resourceCulture);
        internal static string CreationDate => ResourceManager.GetString("CreationDate", resourceCulture);
        internal static string CustomerName => ResourceManager.GetString("CustomerName", resourceCulture);
        internal static string DealerPONumber => ResourceManager.GetString("DealerPONumber", resourceCulture);
        internal static string DealerQuoteNumber => ResourceManager.GetString("DealerQuoteNumber", resourceCulture);
        internal static string Description => ResourceManager.GetString("Description", resourceCulture);
        internal static string DescriptionComp => ResourceManager.GetString("DescriptionComp", resourceCulture);
        internal static string DisplayName => ResourceManager.GetString("DisplayName", resourceCulture);
        internal static string FollowupDate => ResourceManager.GetString("FollowupDate", resourceCulture);
        internal static string IntegrationNotes => ResourceManager.GetString("IntegrationNotes", resourceCulture);
        internal static string IntegrationSpecialConsiderations => ResourceManager.GetString("IntegrationSpecialConsiderations", resourceCulture);
        internal static string JobAddress => ResourceManager.GetString("JobAddress", resourceCulture);
        internal static string JobAddress2 => ResourceManager.GetString("JobAddress2", resourceCulture);
        internal static string JobBusinessPhone => ResourceManager.GetString("JobBusinessPhone", resourceCulture);
        internal static string JobBusinessPhone2 => ResourceManager.GetString("JobBusinessPhone2", resourceCulture);
        internal static string JobCity => ResourceManager.GetString("JobCity", resourceCulture);
        internal static string JobEmail => ResourceManager.GetString("JobEmail", resourceCulture);
        internal static string JobFax => ResourceManager.GetString("JobFax", resourceCulture);
        internal static string JobMobilePhone => ResourceManager.GetString("JobMobilePhone", resourceCulture);
        internal static string JobMobilePhone2 => ResourceManager.GetString("JobMobilePhone2", resourceCulture);
        internal static string JobName => ResourceManager.GetString("JobName", resourceCulture);
        internal static string JobName2 => ResourceManager.GetString("JobName2", resourceCulture);
        internal static string JobPhone => ResourceManager.GetString("JobPhone", resourceCulture);
        internal static string JobState => ResourceManager.GetString("JobState", resourceCulture);
        internal static string JobZip => ResourceManager.GetString("JobZip", resourceCulture);
        internal static string LIMNumber => ResourceManager.GetString("LIMNumber", resourceCulture);
        internal static string LINumber => ResourceManager.GetString("LINumber", resourceCulture);
        internal static string LastModifiedDate => ResourceManager.GetString("LastModifiedDate", resourceCulture);
        internal static string LineNumber => ResourceManager.GetString("LineNumber", resourceCulture);
        internal static string OrderDate => ResourceManager.GetString("OrderDate", resourceCulture);
        internal static string PONumber => ResourceManager.GetString("PONumber", resourceCulture);
        internal static string ProductCategory => ResourceManager.GetString("ProductCategory", resourceCulture);
        internal static string ProductCode => ResourceManager.GetString("ProductCode", resourceCulture);
        internal static string ProjectName => ResourceManager.GetString("ProjectName", resourceCulture);
        internal static string QuoteAddress => ResourceManager.GetString("QuoteAddress", resourceCulture);
        internal static string QuoteBillingAddress1 => ResourceManager.GetString("QuoteBillingAddress1", resourceCulture);
        internal static string QuoteBillingAddress2 => ResourceManager.GetString("QuoteBillingAddress2", resourceCulture);
        internal static string QuoteBillingAddress3 => ResourceManager.GetString("QuoteBillingAddress3", resourceCulture);
        internal static string QuoteBillingCity => ResourceManager.GetString("QuoteBillingCity", resourceCulture);
        internal static string QuoteBillingCountry => ResourceManager.GetString("QuoteBillingCountry", resourceCulture);
        internal static string QuoteBillingCounty => ResourceManager.GetString("QuoteBillingCounty", resourceCulture);
        internal static string QuoteBillingCustomField1 => ResourceManager.GetString("QuoteBillingCustomField1", resourceCulture);
        internal static string QuoteBillingCustomField2 => ResourceManager.GetString("QuoteBillingCustomField2", resourceCulture);
        internal static string QuoteBillingCustomField3 => ResourceManager.GetString("QuoteBillingCustomField3", resourceCulture);
        internal static string QuoteBillingEmail => ResourceManager.GetString("QuoteBillingEmail", resourceCulture);
        internal static string QuoteBillingFax => ResourceManager.GetString("QuoteBillingFax", resourceCulture);
        internal static string QuoteBillingMobilePhone => ResourceManager.GetString("QuoteBillingMobilePhone", resourceCulture);
        internal static string QuoteBillingName => ResourceManager.GetString("QuoteBillingName", resourceCulture);
        internal static string QuoteBillingPhone => ResourceManager.GetString("QuoteBillingPhone", resourceCulture);
        internal static string QuoteBillingState => ResourceManager.GetString("QuoteBillingState", resourceCulture);
        internal static string QuoteBillingZip => ResourceManager.GetString("QuoteBillingZip", resourceCulture);
        internal static string QuoteName => ResourceManager.GetString("QuoteName", resourceCulture);
        internal static string QuoteNumber => ResourceManager.GetString("QuoteNumber", resourceCulture);
        internal static string QuoteShippingAddress => ResourceManager.GetString("QuoteShippingAddress", resourceCulture);
        internal static string QuoteShippingAddress1 => ResourceManager.GetString("QuoteShippingAddress1", resourceCulture);
        internal static string QuoteShippingAddress2 => ResourceManager.GetString("QuoteShippingAddress2", resourceCulture);
        internal static string QuoteShippingAddress3 => ResourceManager.GetString("QuoteShippingAddress3", resourceCulture);
        internal static string QuoteShippingCity => ResourceManager.GetString("QuoteShippingCity", resourceCulture);
        internal static string QuoteShippingCountry => ResourceManager.GetString("QuoteShippingCountry", resourceCulture);
        internal static string QuoteShippingCounty => ResourceManager.GetString("QuoteShippingCounty", resourceCulture);
        internal static string QuoteShippingCustomField1 => ResourceManager.GetString("QuoteShippingCustomField1", resourceCulture);
        internal static string QuoteShippingCustomField2 => ResourceManager.GetString("QuoteShippingCustomField2", resourceCulture);
        internal static string QuoteShippingCustomField3 => ResourceManager.GetString("QuoteShippingCustomField3", resourceCulture);
        internal static string QuoteShippingEmail => ResourceManager.GetString("QuoteShippingEmail", resourceCulture);
        internal static string QuoteShippingFax => ResourceManager.GetString("QuoteShippingFax", resourceCulture);
        internal static string QuoteShippingLot => ResourceManager.GetString("QuoteShippingLot", resourceCulture);
        internal static string QuoteShippingMobilePhone => ResourceManager.GetString("QuoteShippingMobilePhone", resourceCulture);
        internal static string QuoteShippingName => ResourceManager.GetString("QuoteShippingName", resourceCulture);
        internal static string QuoteShippingPhone => ResourceManager.GetString("QuoteShippingPhone", resourceCulture);
        internal static string QuoteShippingState => ResourceManager.GetString("QuoteShippingState", resourceCulture);
        internal static string QuoteShippingZip => ResourceManager.GetString("QuoteShippingZip", resourceCulture);
        internal static string QuoteStatus => ResourceManager.GetString("QuoteStatus", resourceCulture);
        internal static string QuoteType => ResourceManager.GetString("QuoteType", resourceCulture);
        internal static string Room => ResourceManager.GetString("Room", resourceCulture);
        internal static string SearchError => ResourceManager.GetString("SearchError", resourceCulture);
        internal static string ShipDate => ResourceManager.GetString("ShipDate", resourceCulture);
        internal static string SiteMeasurementDate => ResourceManager.GetString("SiteMeasurementDate", resourceCulture);
        internal static string SpecialOrder => ResourceManager.GetString("SpecialOrder", resourceCulture);
        internal static string Status => ResourceManager.GetString("Status", resourceCulture);
        internal static string TQProject => ResourceManager.GetString("TQProject", resourceCulture);
        internal static string TabletQuoteType => ResourceManager.GetString("TabletQuoteType", resourceCulture);
        internal static string ThisSearchReturnedTooManyResultsPleaseNarrowYourSearchCriteriaAndTryAgain => ResourceManager.GetString("ThisSearchReturnedTooManyResultsPleaseNarrowYourSearchCriteriaAndTryAgain", resourceCulture);
        internal static string TooManyResults => ResourceManager.GetString("TooManyResults", resourceCulture);
        internal static string UserName => ResourceManager.GetString("UserName", resourceCulture);
        internal static string VendorName => ResourceManager.GetString("VendorName", resourceCulture);
        internal static string VendorQuoteNumber => ResourceManager.GetString("VendorQuoteNumber", resourceCulture);
        internal static string Vendors => ResourceManager.GetString("Vendors", resourceCulture);
        internal static string YearBuilt => ResourceManager.GetString("YearBuilt", resourceCulture);
    }
}
