/*
 * Purchase order states, from None (0) through PostedReadOnly (6).
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum PurchaseOrderStatus : int
	{
		None,
		Ordered,
		Closed,
		Cancelled,
		PartiallyReceived,
		Unapproved,
        PostedReadOnly
    }
}
