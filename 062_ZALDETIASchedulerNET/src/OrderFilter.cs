using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// One order a packing slip is printed for: a split work order by its work order ID, any other by its line item ID.
    /// Used by 104's packing slips, through BaseDataAccess.GetOrdersWithStatus.
    /// </summary>
    public class OrderFilter
    {
        public bool SplitFlag { get; set; }
        public string ItemID { get; set; }
    }

    public class OrderFilterList : List<OrderFilter>
    {
    }
}
