/*
 * Carries one work order's ID, line-item ID, order and completed dates, and split flag as
 * auto-properties.
 */
using System;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class WorkOrderForStartDateRecalculation
    {
        public int WorkOrderID { get; set; }
        public Guid LineItemID { get; set; }
        public DateTime OrderDate { get; set; }
        public DateTime CompletedDate { get; set; }
        public bool SplitFlag { get; set; }
    }
}
