// WorkflowQueueQuoteStatus: declared nowhere; written from its callers. The values of clsQuotation.WorkflowQueueQuoteStatus
// (an int, the quote's WorkflowQueueStatus column): 0 while the quote is in no workflow queue; any greater value is queued.
namespace ZALDETIA.HelperClasses
{
    public static class WorkflowQueueQuoteStatus
    {
        public const int NotQueued = 0;
    }
}
