// CreatePDF, used by frmSendETA, which mails or faxes a shipment's ETA as a PDF: runs a scheduler report over the XML
// data, with its sub-reports, and writes it as a PDF file, through the report helper the other report screens export
// with.
using ZALDETIA.CommonLibrary;
using ZALDETIA.Reporting;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class CreatePDF
    {
        /// <summary>Writes the report (its layout, the records' pattern) over the data to the PDF file; the scheduler's layouts are ActiveReports 2's.</summary>
        public void SavePDF(string data, string reportName, string definition, string recordSetPattern, ActiveReportList allActiveReports, string pdfFileName)
        {
            ReportHelper.RunAndExportReport(ReportExportTypes.Pdf, data, false, definition, recordSetPattern, allActiveReports, pdfFileName,
                ActiveReportLayoutType.ActiveReportsTwo, null, null);
        }
    }
}
