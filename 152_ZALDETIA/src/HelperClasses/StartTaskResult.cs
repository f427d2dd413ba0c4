// StartTaskResult, QuoteTaskStatusResult, used by WorkflowHelperShared and 078's workflow controls: the outcome of
// completing a workflow task, with the message to show.
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.HelperClasses
{
    public class StartTaskResult
    {
        public StartTaskResult(bool success, string message)
        {
            Success = success;
            Message = message;
        }

        public bool Success { get; private set; }
        public string Message { get; private set; }
    }

    public class QuoteTaskStatusResult
    {
        public QuoteTaskStatusResult(QuoteTaskStatuses status, string message)
        {
            Status = status;
            Message = message;
        }

        public QuoteTaskStatuses Status { get; private set; }
        public string Message { get; private set; }
    }
}
