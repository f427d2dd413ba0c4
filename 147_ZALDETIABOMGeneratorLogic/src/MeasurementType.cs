/*
 * Lists Metric (1) and Imperial (2); no member has the default value 0.
 */
namespace ZALDETIA.BOMGenerator.Logic
{
    public enum MeasurementType
    {
        Metric = 1,
        Imperial = 2
    }
}
