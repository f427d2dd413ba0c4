using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Passed after order validation; both update flags start false, so no extra update runs unless
	/// custom code asks.
	/// </summary>
	public class AfterOrderQuoteValidationParams : BaseQuoteProgrammingPointParams
	{
		public AfterOrderQuoteValidationParams(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote) 
		{
			this.PKUpdated = false;
			// UpdateLeadTimesPrompt stays null unless custom code supplies its own text.
			this.UpdateLeadTimes = false;			
		}

		/// <summary>
		/// This will specify if the quote will be updated by the price key PKUpdated = true, pkUpdated = false, or by
		/// executing UpdatePricing updatePricing = true, updatePricing = false.
		/// </summary>
		public bool PKUpdated { get; set; }

		/// <summary>
		/// This will determine if the quote's lead times will be updated based on the quote type.
		/// </summary>
		public bool UpdateLeadTimes { get; set; }

		/// <summary>
		/// This is a customized string prompt that will be displayed when the 
		/// quote's lead times are updated.
		/// </summary>
		public string UpdateLeadTimesPrompt { get; set; }
	}
}
