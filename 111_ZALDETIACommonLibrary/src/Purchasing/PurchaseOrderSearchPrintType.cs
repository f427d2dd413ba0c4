/*
 * Whether a purchase order search prints combined (0) or individually (1).
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum PurchaseOrderSearchPrintType : int
	{
		Combined,
		Individual
	}
}
