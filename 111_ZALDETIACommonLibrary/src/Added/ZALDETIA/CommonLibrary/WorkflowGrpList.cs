// WorkflowGrpList: missing from the first commit; written from its callers (106 and 121 load and save the workflow groups).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowGrpList : List<WorkflowGrp>
    {
    }
}
