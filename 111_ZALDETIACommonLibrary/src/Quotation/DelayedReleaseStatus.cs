// The delayed release status of a line (missing from the first commit); a new line is released at once.
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum DelayedReleaseStatus
    {
        ImmediateRelease = 0,
        NotDelayedReleaseItem = ImmediateRelease,
    }
}
