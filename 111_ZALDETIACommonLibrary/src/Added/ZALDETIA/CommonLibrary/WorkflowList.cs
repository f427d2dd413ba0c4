// WorkflowList: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowList : List<Workflow>
    {
    }
}
