/*
 * Stages of a product group: quote, order, ship, then NotApplicable (3).
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum ProductGroupStages
	{
		Quote,
		Order,
		Ship,
		// Named by 009 (WeltaRia.ClientApplication).
		NotApplicable
	}
}
