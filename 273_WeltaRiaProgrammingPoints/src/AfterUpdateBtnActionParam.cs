/*
 * Carries a list of line item master IDs and two keep-custom-pricing flags, along with the quote
 * and application object.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class AfterUpdateBtnActionParam : BaseQuoteProgrammingPointParams
	{
		public List<Guid> LineItemMasterIDs { get; set; }
		public bool KeepCustomerCustomPricing { get; set; }
		public bool KeepDealerCustomPricing { get; set; }

		/// <summary>
		/// The dealer flag comes before the customer flag in the parameter list, so swapping two
		/// arguments compiles and silently swaps the settings.
		/// </summary>
		public AfterUpdateBtnActionParam(clsApplicationObject appObject, clsQuotation quote, List<Guid> aLineItemMasterIDs, bool aKeepDealerCustomPricing, bool aKeepCustomerCustomPricing) : base(appObject, quote)
		{
			LineItemMasterIDs = aLineItemMasterIDs;
			KeepCustomerCustomPricing = aKeepCustomerCustomPricing;
			KeepDealerCustomPricing = aKeepDealerCustomPricing;
		}
	}
}
