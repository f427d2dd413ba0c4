using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Passes the quote when the price book effective date is determined, noting whether this
	/// happens in the order workflow.
	/// </summary>
	public class GetPriceBookEffectiveDateParams : BaseQuoteProgrammingPointParams
	{
		/// <summary>
		/// Determines whether we are selecting the shipping date
		/// that we do different things in the event handler
		/// </summary>
		public bool InOrderWorkflow { get; private set; }

		public GetPriceBookEffectiveDateParams(clsApplicationObject appObject, clsQuotation quote, bool orderWorkflow)
			: base(appObject, quote)
		{
			// Fixed at construction because the setter is private, so custom code can read it but
			// not change it.
			this.InOrderWorkflow = orderWorkflow;
		}
	}
}
