/*
 * Numbers status detail counts, from one detail (0) to four (3).
 */
namespace ZALDETIA.BOMGenerator.Logic
{
    public enum TaskDialogDetail
    {
        OneStatusDetail = 0,
        TwoStatusDetails = 1,
        ThreeStatusDetails = 2,
        FourStatusDetails = 3
    }
}
