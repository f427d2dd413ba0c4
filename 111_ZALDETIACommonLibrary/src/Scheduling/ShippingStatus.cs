/*
 * Three scheduling enums: shipping status, include or exclude search mode, and ship-date filter
 * kind; each defaults to its first member, value 0.
 */
namespace ZALDETIA.CommonLibrary.Scheduling
{
    public enum ShippingStatus
    {
        NotInProduction,
        InProduction,
        ShippedNotInvoiced,
        Invoiced,
        Canceled,
    }

    public enum BasicSearchTypes
    {
        All,
        Include,
        Exclude,
    }

    public enum ShipDateSearchTypes
    {
        AnyDate, 
        Today,
        After,
        Before,
        DateRange
    }
}
