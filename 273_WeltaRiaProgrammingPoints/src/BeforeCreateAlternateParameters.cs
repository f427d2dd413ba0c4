/*
 * Pairs an input type that forwards a quote and application object to the base with a result type
 * holding two flags that both start false.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	public class BeforeCreateAlternateParameters : BaseQuoteProgrammingPointParams
	{
		/// <summary>
		/// Takes the quote before the application object, the reverse of the base constructor's
		/// order.
		/// </summary>
		public BeforeCreateAlternateParameters(clsQuotation quote, clsApplicationObject appObject)
			: base(appObject, quote)
		{
		}
	}

	public class BeforeCreateAlternateResults
	{
		public bool IsSuccess { get; set; }

		public bool HidePriceOverrideForm { get; set; }
	}
}
