/*
 * Names three preference kinds, with None as the zero default.
 */
namespace ZALDETIA.CommonLibrary.PerformanceData
{
	public enum PreferenceTypes
	{
		None,
		Product,
		Pricing,
		PricingProfile
	}
}
