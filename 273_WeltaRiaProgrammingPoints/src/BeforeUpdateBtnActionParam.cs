/*
 * Carries line item master IDs, dealer and customer keep-custom-pricing flags, and an UpdatePK
 * flag, together with the quote and application object.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class BeforeUpdateBtnActionParam : BaseQuoteProgrammingPointParams
	{
		public List<Guid> LineItemMasterIDs { get; set; }
		public bool KeepDealerCustomPricing { get; set; }
		public bool UpdatePK { get; set; }
		public bool KeepCustomerCustomPricing { get; set; }

		/// <summary>
		/// The three flags are positional bools in the order dealer, customer, updatePK, so a
		/// misplaced argument compiles unnoticed.
		/// </summary>
		public BeforeUpdateBtnActionParam(clsApplicationObject appObject, clsQuotation quote, List<Guid> aLineItemMasterIDs, bool aKeepDealerCustomPricing, bool aKeepCustomerCustomPricing, bool updatePK) : base(appObject, quote)
		{
			LineItemMasterIDs = aLineItemMasterIDs;
			KeepCustomerCustomPricing = aKeepCustomerCustomPricing;
			KeepDealerCustomPricing = aKeepDealerCustomPricing;
			UpdatePK = updatePK;
		}
	}
}
