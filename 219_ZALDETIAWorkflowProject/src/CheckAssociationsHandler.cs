using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.WorkflowProject
{	
	/// <summary>
	/// Checks single new (not saved to DB) workflow for associations with other workflows.
	/// </summary>
	public delegate bool CheckAssociationsHandler (Workflow oWorkflow, ref List<WorkflowAssociation> conflicts);
}
