/*
 * Pairs display text with a list of ScheduledStatus values. Both constructors create a non-null
 * empty list, and ToString returns DisplayText.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
    public class StatusFilter
    {
        public string DisplayText;
        public List<ScheduledStatus> Status;

        public StatusFilter() { DisplayText = ""; Status = new List<ScheduledStatus>(); }
        /// <summary>
        /// The text is stored as given, so a null argument makes ToString return null.
        /// </summary>
        public StatusFilter(string Text) { DisplayText = Text; Status = new List<ScheduledStatus>(); }
        public override string ToString()
        {
            return DisplayText;
        }
    }
}
