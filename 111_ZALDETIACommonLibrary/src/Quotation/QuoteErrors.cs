/*
 * Kinds of quote error, with None (0) as the default.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum QuoteErrors : int
	{
		None,
		Unspecified,
		Integration,
		Pricing,
        PKError,
		NotLoaded,
	}
}
