/*
 * Custom quote statuses. Draft starts at 1 and the run ends at AwaitingFulfillment (9). None is
 * declared later as 0, with NoStatus as its alias, so the default value is None. Appended statuses
 * take 10 through 18.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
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
        NoStatus = None,
        // Members the business logic names (appended).
        ApprovedOrder = 10,
        AwaitingApproval = 11,
        AwaitingDeposit = 12,
        Locked = 13,
        OrderHold = 14,
        PendingApproval = 15,
        SendToJDE = 16,
        Signed = 17,
        Unsigned = 18
    }
}
