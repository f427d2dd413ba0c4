using System;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Lets custom code choose how a line item's price is shown; the result is read back from
	/// DisplayTypeToReturn.
	/// </summary>
	public class LineItemControlPriceDisplayOverrideParameters : BaseQuoteProgrammingPointParams
	{
		#region Public Properties

		/// <summary>
		/// The type of price that will be displayed
		/// but this will not change if pricing with a modifier being displayed anyway
		/// </summary>
		public LineItemPriceType PriceType { get; set; }

		/// <summary>
		/// The category of price that will be displayed
		/// but this will not change if pricing with a modifier being displayed anyway
		/// </summary>
		public LineItemPriceCategory PriceCategory { get; set; }

		/// <summary>
		/// Determines whether the display is in two step or one step
		/// </summary>
		public bool TwoStep { get; set; }

		/// <summary>
		/// Determines whether the user (Dealer) is in two step or one step
		/// </summary>
		public bool TwoStepUser { get; set; }

		/// <summary>
		/// Determine if the display should show both dealer and customer or just the customer
		/// </summary>
		public bool OnlyDisplayCustomerPrice { get; set; }

		/// <summary>
		/// Should the customer price be hidden
		/// </summary>
		public bool HideCustomerPrice { get; set; }

		/// <summary>
		/// This is the price already rounded and formatted, that is only used when pricing display is with a modifier
		/// </summary>
		public string DefaultPrice { get; set; }

		/// <summary>
		/// This is the lineItemControl control object
		/// This is just in case they want to find something like the PriceType
		/// This is expected to be used for read access only
		/// </summary>
		public Object LineItemPricingObject { get; set; }

		/// <summary>
		/// Return the display type in which to display the prices
		/// </summary>
		public LineItemPricingDisplayType DisplayTypeToReturn { get; set; }

		#endregion

		/// <summary>
		/// Sets only the application object and quote; every display flag starts at its type
		/// default, so false and null until the host assigns them.
		/// </summary>
		public LineItemControlPriceDisplayOverrideParameters(clsApplicationObject appObject,
			clsQuotation quote)
			: base(appObject, quote)
		{
		}
	}
}
