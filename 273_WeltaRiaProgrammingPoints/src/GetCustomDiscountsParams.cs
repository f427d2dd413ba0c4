/*
 * Gives discount handlers the quote, the user, an existing discount list and an effective date. It
 * also defines a result type with its own discount list, which starts null. All input values stay
 * settable after construction.
 */
using System;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;

namespace WeltaRia.ProgrammingPoints
{
	public class GetCustomDiscountsParameters : BaseQuoteProgrammingPointParams
	{
		/// <summary>
		/// The quote comes before the application object here, the reverse of the base call.
		/// </summary>
		public GetCustomDiscountsParameters(clsQuotation quote, clsApplicationObject appObject, clsUser user, DiscountInfoList discounts, DateTime effectiveDate)
			: base(appObject, quote) 
		{
			this.Discounts = discounts;
			this.User = user;
			this.EffectiveDate = effectiveDate;
		}

		public DiscountInfoList Discounts { get; set; }
		public clsUser User { get; set; }
		public DateTime EffectiveDate { get; set; }
	}

	public class GetCustomDiscountsResults
	{
		public DiscountInfoList Discounts { get; set; }
	}
}
