/*
 * Numbers each column the Resource Scheduling search window can offer. Every member has an
 * explicit value, so reordering the declarations changes no number.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// The ordered list of available search columns for the Resource Scheduling Search Window
    /// </summary>
    public enum ResourceSchedulingSearchColumn
    {
        QuoteNumber = 0,
        QuoteStatus = 1,
        AppointmentType = 2,
        ClientName = 3,
        ClientIntegrationID = 4,
        AppointmentDates = 5,
        Rush = 6,
        MaxCrew = 7,
        MaxSkill = 8,
        TouchTime = 9,
        HeldItems = 10,
        ScheduledTime = 11,
        CompletedTime = 12,
        ShipDate = 13,
        HasPurchasedParts = 14,
        ShippingZone = 15,
        ShippingBranch = 16,
        ShippingName = 17,
        ShippingAddress1 = 18,
        ShippingCity = 19,
        /// <summary>
        /// No member has the value 20, since the numbering jumps from ShippingCity (19) to
        /// ContactPhone (21). Casting 20 gives an unnamed value, and Enum.IsDefined returns false
        /// for it.
        /// </summary>
        ContactPhone = 21,
        ContactFax = 22,
        ContactCustom3 = 23,
        UserName = 24,
        QuoteNote1 = 25,
        QuoteNote2 = 26,
        QuoteNote3 = 27,
        QuoteNote4 = 28,
        QuoteNote5 = 29,
        QuoteNote6 = 30,
        TimeRemaining = 31,
        CompletedTouchTime = 32,
        ManufacturingStatus = 33,
        ProductWeight = 34,
        DateRequested = 35
    }
}
