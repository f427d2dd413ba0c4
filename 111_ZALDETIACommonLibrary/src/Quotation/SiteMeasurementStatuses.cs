/*
 * Site measurement progress: none, pending, in progress or complete.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum SiteMeasurementStatuses
    {
        None,
        Pending,
        InProgress,
        Complete
    }
}
