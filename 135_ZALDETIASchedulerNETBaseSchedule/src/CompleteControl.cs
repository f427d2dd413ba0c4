// CompleteControl: the Completed tab (used by the main control as it uses the All tab): the All tab's list and toolbar
// on the completed assemblies.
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
