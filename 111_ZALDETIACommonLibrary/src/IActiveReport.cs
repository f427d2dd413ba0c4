// IActiveReport: a stored report as the scheduler and reporting parts read it (ActiveReport implements it, and 062's
// SchedulerActiveReport).
namespace ZALDETIA.CommonLibrary
{
    public interface IActiveReport
    {
        string ID { get; set; }
        string Name { get; set; }
        string Definition { get; set; }
        string RecordSetPattern { get; set; }
        int ViewID { get; set; }
        ActiveReportLayoutType LayoutType { get; }
        System.Collections.Generic.List<ScriptReference> ScriptReferences { get; }
        string PrinterName { get; set; }
        int QuantityToPrint { get; set; }
        string DataSourceFileName { get; set; }
    }
}
