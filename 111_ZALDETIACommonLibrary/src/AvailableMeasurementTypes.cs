// The measurement systems a user may choose from; All is -1.
namespace ZALDETIA.CommonLibrary
{
    public enum AvailableMeasurementTypes
    {
        All = -1,
        None = 0,
        Metric
    }
}
