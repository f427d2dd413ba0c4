using System;
using System.Collections.Generic;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Passed when line item pricing changes through a substitution or transfer, carrying raw
	/// values for arithmetic and preformatted strings for display.
	/// </summary>
	public class UpdateLineItemsPricingChangeOverrideParameters : BaseQuoteProgrammingPointParams
	{
		#region Public Properties

		/// <summary>
		/// This is only set for a transfer of a line item.
		/// </summary>
		public clsLineItemMaster OldLineItemMaster { get; set; }

		/// <summary>
		/// This is set for both the substitution and transfers, this is neccesary to maintain the transfer pricing
		/// </summary>
		public clsLineItemMaster NewLineItemMaster { get; set; }

		/// <summary>
		/// A list of ID's of line item masters to remove from the final grouping of item masters
		/// </summary>
		public List<int> RemoveList { get; set; }

		/// <summary>
		/// This is the name of the pricing change that is being changed to display in the CustomPricingChangeForm
		/// </summary>
		public string PricingChangeNameToDisplay { get; set; }

		/// <summary>
		/// This is the actual old value that is being changed, this is a double to allow for price arithmetic
		/// </summary>
		public double OldValue { get; set; }

		/// <summary>
		/// This is the actual new value that is being changed, this is a double to allow for price arithmetic
		/// </summary>
		public double NewValue { get; set; }

		/// <summary>
		/// This is the actual difference that is being changed, this is a double to allow for price arithmetic
		/// </summary>
		public double PriceDifference { get; set; }

		/// <summary>
		/// This is the old value to display, this should have a custom price suffix, and already be formatted
		/// </summary>
		public string OldValueToDisplay { get; set; }

		/// <summary>
		/// This is the new value to display, this should have a custom price suffix, and already be formatted
		/// </summary>
		public string NewValueToDisplay { get; set; }

		/// <summary>
		/// This is the difference to display, this should have a custom price suffix, and already be formatted
		/// </summary>
		public string PriceDifferenceToDisplay { get; set; }

		/// <summary>
		/// Created empty rather than null, so custom code can add entries without first checking
		/// for null.
		/// </summary>
		public Dictionary<Object, double> OldPrices { get; set; } = new Dictionary<Object, double>();

		public Dictionary<Object, double> NewPrices { get; set; } = new Dictionary<Object, double>();

		/// <summary>
		/// Typed as object; custom code must cast it to the host's price type.
		/// </summary>
		public object CurrentPriceType { get; set; }

		/// <summary>
		/// Raw text pieces custom code can use when it builds its own display strings.
		/// </summary>
		public string StringsPriceSuffix { get; set; }

		public string StringsList { get; set; }

		public string StringsTwoStep { get; set; }

		public bool TwoStepUser { get; set; }

		/// <summary>
		/// Represents the VendorID when using ExtendedPricing
		/// </summary>
		public int VendorID { get; set; }
		#endregion

		#region Constructors

		public UpdateLineItemsPricingChangeOverrideParameters(clsApplicationObject appObject,
			clsQuotation quote)
			: base(appObject, quote)
		{
		}

		#endregion
	}
}
