// WorkOrderInfo (used by 189's WorkOrderManager): a unit record a line item's work order was split into, as stored
// (BaseDataAccess.GetWorkOrderIDs).
namespace ZALDETIA.SchedulerNET
{
	public class WorkOrderInfo
	{
		public int WorkOrderID { get; set; }
		public string WorkOrderNumber { get; set; }
		public double WorkOrderQty { get; set; }
		public double WorkOrderIndex { get; set; }
	}
}
