/*
 * Byte-backed actions kept in purchase order history, from Created (0) to Error (4).
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum PurchaseOrderHistoryAction : byte
	{
		Created,
		Edited,
		Cancelled,
		Closed,
		Error
	}
}
