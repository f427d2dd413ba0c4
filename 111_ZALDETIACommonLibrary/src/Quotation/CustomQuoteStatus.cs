namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Numbering starts at 1, so a value of 0 is not a defined status.
    /// </summary>
    public enum CustomQuoteStatus : int
    {
        Draft = 1,
        PendingCustomerAcceptance,
        DraftCustomerRejected,
        OfferExpired,
        Canceled,
        Closed,    // Called 'Complete' in the UI
        Entered,
        Booked,
        AwaitingFulfillment,
        None = 0,
        NoStatus = None
    }
}
