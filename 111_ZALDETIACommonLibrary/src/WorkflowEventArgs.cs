// WorkflowEventArgs, used by the WorkflowEventHandler delegate (Events.cs); 219's WorkflowHelper reads the quote's
// workflow and task it is about, and answers whether the task (and engineering) completed.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowEventArgs : EventArgs
    {
        public QuoteWFInfo QuoteInfo { get; set; }
        public QuoteTask QuoteTask { get; set; }
        /// <summary>Raised from an open quote (which saves the workflow itself) rather than from the workflow queue.</summary>
        public bool FromQuote { get; set; }
        public bool TaskCompleted { get; set; }
        public bool EngineeringCompleted { get; set; }
    }
}
