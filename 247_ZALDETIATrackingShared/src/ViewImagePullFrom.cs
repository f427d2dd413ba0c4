/*
 * Five values, numbered 0 to 4 in declaration order since none is assigned.
 */
namespace ZALDETIA.TrackingShared
{
	public enum ViewImagePullFrom
	{
		LineItem,
		LineItemMaster,
		LineItemElseLineItemMaster,
		WorkOrderOnly,
		Both,
	}
}
