/*
 * Ways to group purchase orders, each with display text. WorkOrderSpecific shows as "Work Order",
 * and NotSet is the zero default.
 */
using System.ComponentModel;

namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum PurchaseOrderGroupingMethod
	{
		[Description("Not Set")]
		NotSet,
		[Description("Work Order Group")]
		WorkOrderGroup,
		[Description("Line Item")]
		LineItem,
		[Description("Line Item Master")]
		LineItemMaster,
		[Description("Sales Order")]
		SalesOrder,
		[Description("Part Number")]
		PartNumber,
		[Description("Part Sequence Number")]
		PartSequenceNumber,
		[Description("Work Order")]
		WorkOrderSpecific,
		[Description("Assembly Sequence Number")]
		AssemblySequenceNumber
	}
}
