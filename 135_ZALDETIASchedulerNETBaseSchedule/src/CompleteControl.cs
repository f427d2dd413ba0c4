// CompleteControl: the Completed tab (missing from the first commit; written from its caller, the main control, which
// uses it as it uses the All tab): the All tab's list and toolbar on the completed assemblies.
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class CompleteControl : AllControl
    {
        public CompleteControl()
        {
            m_eCurrentStatus = AssemblyStatus.Complete;
            Name = "CompleteControl";
        }
    }
}
