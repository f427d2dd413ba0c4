/*
 * How an assessment's window set mismatches: none, missing, or different.
 */
namespace WeltaRia.BusinessLogic
{
    public enum AssessmentWindowSetMismatchType {
        None,
        NoWindowSet,
        DifferentWindowSet
    }
}
