/*
 * Five report filter choices; None is 0, the default value.
 */
namespace ZALDETIA.CommonLibrary.Scheduling
{
    public enum ReportFilter
    {
        None,
        FortyTopIG,
        FortyBottomIG,
        FortyFixed,
        DoubleHung,
    }
}
