// The delayed release status of a line; a new line is released at once.
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum DelayedReleaseStatus
    {
        ImmediateRelease = 0,
        NotDelayedReleaseItem = ImmediateRelease,
    }
}
