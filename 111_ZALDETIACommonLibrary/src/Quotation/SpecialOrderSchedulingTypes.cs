/*
 * How a special order is scheduled: not at all, or manually for a product variance or a custom
 * product.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum SpecialOrderSchedulingTypes
	{
		None,
		ManuallyScheduledProductVariance,
		ManuallyScheduledCustomProduct
	}
}
