/*
 * Holds the customer and dealer totals of a quote's total panel as strings, so a handler can
 * replace the displayed freight, tax, discounts, subtotal and total. Customer values add labour,
 * while dealer values add handling, miscellaneous and two tax amounts. The constructor sets none
 * of them, so each starts null until filled.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class TotalPanelPriceDisplayOverrideParameters : BaseQuoteProgrammingPointParams
	{
		#region Properties

		public string CustomerTotalFreight { get; set; }
		public string CustomerTotalLabor { get; set; }
		public string CustomerTotalTax { get; set; }
		public string CustomerSubTotalPrice { get; set; }
		public string CustomerQuoteDiscounts { get; set; }
		public string CustomerTotalPrice { get; set; }

		public string DealerTotalFreight { get; set; }
		public string DealerTotalHandling { get; set; }
		public string DealerTotalMisc { get; set; }
		public string DealerTotalTax1 { get; set; }
		public string DealerTotalTax2 { get; set; }
		public string DealerQuoteDiscounts { get; set; }
		public string DealerSubTotalPrice { get; set; }
		public string DealerTotalPrice { get; set; }

		#endregion

		public TotalPanelPriceDisplayOverrideParameters(clsApplicationObject appObject, clsQuotation quote)
			: base(appObject, quote)
		{
			
		}
	}
}
