/*
 * Gives handlers that run before a quote order the quote plus three settable options. All three
 * start off: no tab is chosen and both update flags are false.
 */
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
	public class BeforeQuoteOrderParameters : BaseQuoteProgrammingPointParams
	{
		#region Public Properties		

		/// <summary>
		/// Nullable, so null can mean no tab was picked.
		/// </summary>
		public QuoteTabs? QuoteTab { get; set; }
		public bool RunPriceUpdate { get; set; }
		public bool RunUpdateQuoteHeader { get; set; }

		#endregion

		#region Constructors

		public BeforeQuoteOrderParameters(clsQuotation quote, clsApplicationObject appObject) : base(appObject, quote)
		{
			RunPriceUpdate = false;
			RunUpdateQuoteHeader = false;
			QuoteTab = null;
		}

		#endregion
	}
}
