// AssessmentFormFinishStatus: 009 Form1.ProjectControlEvents sets it when the assessment form closes, 078
// MasterControlQoute reads it. SaveAndClose and JustClose are what 009 names Finished (the quote is saved) and
// Canceled (the quote is redisplayed, left dirty).
namespace ZALDETIA.CommonLibrary
{
    public enum AssessmentFormFinishStatus
    {
        NotStarted,
        Canceled,
        Finished,
        SaveAndClose = Finished,
        JustClose = Canceled
    }
}
