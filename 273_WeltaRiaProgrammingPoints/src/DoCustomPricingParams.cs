/*
 * Gives custom pricing handlers the quote and a list of line item masters. The constructor takes
 * the quote first and the application object last, unlike the base.
 */
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	public class DoCustomPricingParams : BaseQuoteProgrammingPointParams
	{
		#region Public Properties

		public LineItemMasterList LineItemMasters { get; set; }

		#endregion

		#region Constructors

		public DoCustomPricingParams(clsQuotation quote, 
			LineItemMasterList lineItemMasters,
			clsApplicationObject appObject)
			: base(appObject, quote)
		{
			LineItemMasters = lineItemMasters;
		}

		#endregion
	}
}
