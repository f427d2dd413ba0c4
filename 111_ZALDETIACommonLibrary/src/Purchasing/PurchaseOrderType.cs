/*
 * Purchase order kinds; Special is an alias equal to SpecialOrder (2).
 */
namespace ZALDETIA.CommonLibrary.Purchasing
{
	public enum PurchaseOrderType
	{
		Any,
		Stock,
		SpecialOrder,
		Mixed,
		Special = SpecialOrder
	}
}
