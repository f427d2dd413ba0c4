/*
 * Carries five price figures with the quote and application object: total dealer extended price,
 * client markup setup charge, and list, dealer and customer price. Each figure can be read or
 * overwritten through its setter.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class BeforeQuoteClientMarkupSetupChargeUpdateParam : BaseQuoteProgrammingPointParams
	{
		public double TotalDealerExtendedPrice { get; set; }
		public double QuoteClientMarkupSetupCharge { get; set; }
		public double ListPrice { get; set; }

		public double DealerPrice { get; set; }

		public double CustomerPrice { get; set; }

		/// <summary>
		/// All five figures are doubles, so arguments passed in the wrong order still compile and
		/// land in the wrong properties.
		/// </summary>
		public BeforeQuoteClientMarkupSetupChargeUpdateParam(clsQuotation quote, clsApplicationObject appObject, double dTotalDealerExtendedPrice, double dQuoteClientMarkupSetupCharge, double dListPrice, double dDealerPrice, double dCustomerPrice)
			: base(appObject, quote)
		{
			CustomerPrice = dCustomerPrice;
			DealerPrice = dDealerPrice;
			ListPrice = dListPrice;
			QuoteClientMarkupSetupCharge = dQuoteClientMarkupSetupCharge;
			TotalDealerExtendedPrice = dTotalDealerExtendedPrice;
		}

	}
}
