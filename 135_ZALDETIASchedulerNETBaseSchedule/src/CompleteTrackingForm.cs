// CompleteTrackingForm as the schedules open it (used by the main control's and the list's View Tracking): 026's
// tracking window, opened with the scheduler's objects and showing a work order (1) or an assembly sequence (2).
using System.Drawing;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class CompleteTrackingForm : WeltaRia.Tracking.CompleteTrackingForm
    {
        /// <summary>What SelectTrackingDisplay searches for.</summary>
        public static class TrackingDisplay
        {
            public const int byWorkOrder = 1;
        }

        public void Initialize(BaseDataAccess oDataAccess, SchedulerConfiguration oConfig, Icon icon, clsApplicationObject clsAppObject,
            ZALDETIA.InventoryManager.IBusinessLogic businessLogic)
        {
            Initialize(icon, clsAppObject);
        }
    }
}
