// TrackingType, used by 009's main window (which opens the tracking form on a work order or quote number): the search
// options of 109's TrackingSearchControl.SelectTrackingDisplay (0 sales order number, 1 work order number). A quote is
// tracked under its sales order number.
namespace WeltaRia.Tracking
{
    public enum TrackingType
    {
        QuoteNumber = 0,
        WorkorderNumber = 1
    }
}
