// WorkflowStatusList: missing from the first commit; written from its callers (IDataAccess.LoadWorkflowStatus, 106, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowStatusList : List<WorkflowStatus>
    {
    }
}
