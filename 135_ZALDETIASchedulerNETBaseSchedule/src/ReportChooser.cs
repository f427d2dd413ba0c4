// ReportChooser as the schedules open it (used by the main control's Display Reports): 199's report chooser, whose View
// is also raised with the report as an object.
using System.Collections;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class ReportChooser : ZALDETIA.InventoryManager.CommonLibrary.ReportChooser
    {
        public delegate void OnViewReportHandlerObject(object report);

        public event OnViewReportHandlerObject ViewReportObject;

        public ReportChooser(ArrayList reports) : base(reports)
        {
            ViewReport += delegate (IActiveReport report)
            {
                if (ViewReportObject != null)
                    ViewReportObject(report);
            };
        }
    }
}
