/*
 * Carries the quote plus a settable line item, line item master, display type, display location
 * and two price strings. A handler uses these to change how a price is shown. The constructor sets
 * none of them, so the strings start null and the rest start at their type defaults.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class PricingDisplayControlParameters : BaseQuoteProgrammingPointParams
	{
		#region Properties

		public clsLineItem LineItem { get; set; }
		public clsLineItemMaster LineItemMaster { get; set; }

		public PricingDisplayTypes PricingDisplayType { get; set; }
		public PricingDisplayLocations PricingDisplayLocation { get; set; }

		public string IntendedPriceToDisplay { get; set; }
		public string OveriddenPriceToDisplay { get; set; }

		#endregion

		#region Constructors

		public PricingDisplayControlParameters(clsApplicationObject appObject,
			clsQuotation quote)
			: base(appObject, quote)
		{
		}

		#endregion
	}
}
