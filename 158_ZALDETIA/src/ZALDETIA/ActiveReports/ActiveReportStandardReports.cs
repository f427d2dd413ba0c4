/*
 * Builds ready-to-run reports. Each static method creates one report object and may pass it
 * inputs: an XML data file location, a date range, or label text. It then hands the report to an
 * ActiveReportWrapper marked with the RPX layout type and a null second argument. Callers get the
 * wrapper, not the raw report. Only the barcode label also has its page margins adjusted through
 * the wrapper before it is returned.
 */
namespace ZALDETIA.ActiveReports
{
    using ZALDETIA.CommonLibrary;

    public class ActiveReportStandardReports
    {
        public static ActiveReportWrapper GetTrackingDefaultCostingReport()
        {
            var report = new ZALDETIA.TrackingShared.DefaultCostingReport();

            return new ActiveReportWrapper(ActiveReportLayoutType.RPX, null, report);
        }

        public static ActiveReportWrapper GetPKTestingPKTestReport(string FileURL)
        {
            var report = new ZALDETIA.PKTesting.PKTestReport();
            // FileURL is set on the report's XML data source before wrapping, so the wrapped
            // report reads its rows from that location.
            report.ds.FileURL = FileURL;

            return new ActiveReportWrapper(ActiveReportLayoutType.RPX, null, report);
        }

        public static ActiveReportWrapper GetIntegrationLogReport(System.DateTime Start, System.DateTime End, string FileURL)
        {
            // The date range goes to the report's constructor rather than to a property, so it is
            // fixed before the data source is pointed at the file.
            var report = new WeltaRia.IntegrationLogReport(Start,End);
            report.ds.FileURL = FileURL;

            return new ActiveReportWrapper(ActiveReportLayoutType.RPX, null, report);

        }

        public static ActiveReportWrapper GetUnitTestWSIDReport(string FileURL)
        {
            var report = new WeltaRia.WSIDReport();
            report.ds.FileURL = FileURL;
            return new ActiveReportWrapper(ActiveReportLayoutType.RPX, null, report);
        }

        public static ActiveReportWrapper GetPurchaseReportGrouped(string FileURL)
        {
            var report = new ZALDETIA.SchedulerNET.PurchaseReportGrouped();
            report.ds.FileURL = FileURL;
            return new ActiveReportWrapper(ActiveReportLayoutType.RPX, null, report);
        }

        public static ActiveReportWrapper GetBarcodeLabelReport(string PONumber, string PartName, string PartQuantity, string ETA, string Vendor, string Status)
        {
            var report = new ZALDETIA.SchedulerNET.Calnovio.BarcodeLabel();
            // The PO number becomes the barcode value; the other strings are passed through
            // unchanged.
            report.BarcodeValue = PONumber;
            report.PartName = PartName;
            report.PartQty = PartQuantity;
            report.ETA = ETA;
            report.Vendor = Vendor;
            report.Status = Status;
            var wrappedReport = new ActiveReportWrapper(ActiveReportLayoutType.RPX, null, report);
            // Margins are changed on the wrapper's page settings after wrapping: left and right
            // become 0.2 and top becomes 0.6, in the page settings' own units.
            var settings = wrappedReport.PageSettings;
            settings.LeftMargin = 0.2f;
            settings.RightMargin = 0.2f;
            settings.TopMargin = 0.6f;

            return wrappedReport;

        }

        public static ActiveReportWrapper GetDPEstimatorProjectReport()
        {
            var report = new ZALDETIA.DesignPoint.Reports.rptProjectReport();
            return new ActiveReportWrapper(ActiveReportLayoutType.RPX, null, report);
        }

        public static ActiveReportWrapper GetQualerixSawOptimizedReport(string FileURL)
        {
            var report = new ZALDETIA.SchedulerNET.QualerixSawOptimizedReport();
            report.ds.FileURL = FileURL;
            return new ActiveReportWrapper(ActiveReportLayoutType.RPX, null, report);
        }

    }
}
