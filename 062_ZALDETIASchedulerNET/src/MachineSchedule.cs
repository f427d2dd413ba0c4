/*
 * Extends the library Machine type with a ViewName string that starts as "Default" and accepts any
 * value, null included.
 */
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    public class MachineSchedule : Machine
    {
        private string m_sViewName = "Default";
        public MachineSchedule()
        {
        }

        public string ViewName
        {
            get { return m_sViewName; }
            set { m_sViewName = value; }
        }
    }
}
