/*
 * Session start kinds numbered 1 to 5; the default 0 names none.
 */
namespace WeltaRia.BusinessLogic.SavedState {
    public enum PerformanceSessionInitType {
        NewLine = 1,
        EditLine = 2,
        NewLineFromWindowset = 3,
        FinishAndNew = 4,
        FinishAndCopy = 5
    }
}
