// WorkflowGroupList: missing from the first commit; written from its callers (IDataAccess.GetAllWorkflowGroups, 106, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowGroupList : List<WorkflowGroup>
    {
    }
}
