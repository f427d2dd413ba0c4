/*
 * Context of a credit check: ordering (0) or certifying (1).
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum CreditCheckContext : int
	{
		Order,
		Certify
	}
}
