//BCS-80802:  new enum with the same name but does not conflict with same-named class in library ZALDETIA.CommonLibrary

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// An enum that represents a field that can be selected in the left join
    /// queries of ProjectTreeSummaryControl.xaml.cs.
    /// </summary>
	public enum ProjectTreeFieldType
	{
        /// <summary>
        /// The order here fixes each member's value. Keep it the same if the values are used as
        /// indices.
        /// </summary>
        ClientName,
        ClientNumber,
        ContactName,
        PONumber,
        CreationDate,
        LastModified,
        QuoteErrorType,
        QuoteFlagType,
        QuoteName,
        QuoteNumber,
        LatestRequestedDeliveryDate,
        CustomerRequestedQuoteDate,
        ClientIntegrationID,
        ClientID = 13,
        CloseDate = 14,
        Company = 15,
        IntegrationCode = 16,
        LastRemoteUpdate = 17,
        QuoteOrderedDate = 18,
        // Named by 009 (the project grid).
        BookDate = 19, CustomField1, CustomField2,
	}
}
