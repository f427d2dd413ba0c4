// The schedule tabs' toolbar events: missing from the first commit; written from their callers (BaseToolBarControl
// raises them with no arguments; the tab controls, BatchControl among them, hand them on to the host).
namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public delegate void DisplayReportsEventHandler();
    public delegate void ExportReportXmlEventHandler();
    public delegate void ModelEventHandler();
}
