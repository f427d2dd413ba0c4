/*
 * Reasons a line update is skipped, with None as 0. Each other value is a distinct bit from 0x01
 * to 0x20.
 */
namespace WeltaRia.ProgrammingPoints
{
    public enum SkipUpdateLineReason
    {
        None = 0,
        LineIsDealerVendor = 0x00001,
        LinePastLRD = 0x00002,
        LineIsCanceled = 0x00004,
        LineIsLocked = 0x00008,
        /// <summary>
        /// Worked case: LineIsLocked | CustomLogicSkip gives 0x08 | 0x10 = 0x18.
        /// </summary>
        CustomLogicSkip = 0x00010,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        CustomSkipUpdateMessageGiven = 0x20
    }
}
