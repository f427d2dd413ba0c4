/*
 * Defines input for deciding whether to start an order workflow, with a flag that starts false and
 * a workflow ID that starts null. It also defines a result type for a workflow template that was
 * found.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;

namespace WeltaRia.ProgrammingPoints
{
	public class OrderStartWorkflowParams : BaseQuoteProgrammingPointParams
	{		
		public bool ShouldStartWorkflow { get; set; }

		/// <summary>
		/// Nullable, so null can stand for no ID chosen.
		/// </summary>
		public int? WorkflowID { get; set; }

		public OrderStartWorkflowParams(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
		{
		}
	}

	public class FindWorkflowResults
	{
		public Workflow WorkflowTemplate { get; set; }
		public bool Success { get; set; }		
	}
}
