// QuoteSearchResult, used by 055 ARemoteDataAccessSQL and 121.
using ZALDETIA.CommonLibrary.Quotation;
namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    /// <summary>
    /// A plain row of quote search results. Its properties hold whatever the caller or the
    /// deserializer puts in them. Until set, strings are null and dates are DateTime.MinValue.
    /// </summary>
    public class QuoteSearchResult
    {
        public string Block { get; set; }
        public ChildQuoteTypes ChildType { get; set; }
        public System.Guid ClientID { get; set; }
        public string ClientIntegrationID { get; set; }
        public string ClientIntegrationID2 { get; set; }
        public string ClientName { get; set; }
        public System.DateTime CreationDate { get; set; }
        public CustomQuoteStatus CustomQuoteStatusValue { get; set; }
        public string CustomerEventNumber { get; set; }
        public string DealerPONumber { get; set; }
        /// <summary>
        /// Starts as an empty list, so a new instance never has null dealer vendors.
        /// </summary>
        public DealerVendorQuoteList DealerVendors { get; set; } = new DealerVendorQuoteList();
        /// <summary>
        /// Also starts empty, so code can add extra column values without checking for null first.
        /// </summary>
        public System.Collections.Generic.List<string> ExtraFields { get; set; } = new System.Collections.Generic.List<string>();
        public System.DateTime FirstOrderDate { get; set; }
        public System.DateTime FollowUpDate { get; set; }
        public string IntegrationID { get; set; }
        public string IntegrationID2 { get; set; }
        public System.DateTime LastServerUpdate { get; set; }
        public string Lot { get; set; }
        public Scheduling.ScheduledStatus ManufacturingStatus { get; set; }
        public string Model { get; set; }
        public string OpportunityID { get; set; }
        public PersonalInfoTag PIT { get; set; }
        public string PONumber { get; set; }
        public string ProjectName { get; set; }
        public System.Guid QuotationID { get; set; }
        public string QuotationName { get; set; }
        public string QuoteNumber { get; set; }
        public string SalesRepCode { get; set; }
        public System.DateTime SiteMeasurementDate { get; set; }
        public QuoteStatus Status { get; set; }
        public string UserName { get; set; }
        public int WorkflowQueueStatus { get; set; }
        /// <summary>
        /// Unlike the other properties, this one and quoteShippingInfo start with a lowercase
        /// letter. Their names stay as they are.
        /// </summary>
        public ClientsStruct clientinfo { get; set; }
        public QuoteShippingInfo quoteShippingInfo { get; set; }
    }
}
