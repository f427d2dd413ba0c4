/*
 * Operation kinds numbered from 1, so the default value 0 names no member.
 */
namespace WeltaRia.BusinessLogic.SavedState {
    public enum PerformanceOperationType {
        AnswerQuestion = 1,
        GetStep = 2,
        Finish = 3
    }
}
