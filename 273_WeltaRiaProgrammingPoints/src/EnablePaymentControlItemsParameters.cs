/*
 * Wraps a quote, the application configuration and a discount-percent-enabled flag; unlike most
 * parameter classes here, it has no base class and no application object.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class EnablePaymentControlItemsParameters
	{
		public EnablePaymentControlItemsParameters(clsQuotation quote, clsApplicationConfiguration appConfig, bool discountPercentEnabled)
		{
			Quote = quote;
			AppConfig = appConfig;
			DiscountPercentEnabled = discountPercentEnabled;
		}
		public clsQuotation Quote { get; set; }

		public clsApplicationConfiguration AppConfig { get; set; }

		public bool DiscountPercentEnabled { get; set; }
	}
}
