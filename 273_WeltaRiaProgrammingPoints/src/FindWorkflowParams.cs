/*
 * Passes the quote and application object to the base and adds a workflow info object. The object
 * stays settable after construction, so handlers can replace it.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	public class FindWorkflowParams : BaseQuoteProgrammingPointParams
	{
		public QuoteWFInfo QuoteWorkflow { get; set; }

		public FindWorkflowParams(clsApplicationObject appObject, clsQuotation quote, QuoteWFInfo quoteWorkflow)
			: base(appObject, quote)
		{
			this.QuoteWorkflow = quoteWorkflow;
		}
	}
}
