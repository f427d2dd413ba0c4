// The inventory manager's application object (used by the part converter here, and by 135's schedule controls, which
// are handed one): the scheduler configuration it was set up with, and the business logic the host hands in.
using ZALDETIA.SchedulerNET;

namespace ZALDETIA.InventoryManager
{
    public class ApplicationObject
    {
        public SchedulerConfiguration AppConfig { get; private set; }

        public IBusinessLogic BusinessLogic { get; set; }

        public void Initialize(SchedulerConfiguration config)
        {
            AppConfig = config;
        }
    }
}
