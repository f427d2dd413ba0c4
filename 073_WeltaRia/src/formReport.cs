// formReport, used by UnitTestProcess (the Report button): the units' report XML (one WSID element each) joined under
// one root, laid out by the unit test WSID report and shown in the generic report viewer, as 269's run shows its PK
// test report.
using System;
using System.Collections;
using System.IO;
using System.Text;
using ZALDETIA.ActiveReports;

namespace WeltaRia
{
	public class formReport : frmGenericReportViewer
	{
		public formReport(ArrayList ReportList)
			: base(typeof(formReport), null, CreateReport(ReportList))
		{
		}

		private static ActiveReportWrapper CreateReport(ArrayList ReportList)
		{
			StringBuilder xml = new StringBuilder("<WSIDS>");
			foreach (ReportData data in ReportList)
			{
				xml.Append(data.ReportXML);
			}
			xml.Append("</WSIDS>");

			// The report's XML data source reads a file.
			string sFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() + ".xml");
			File.WriteAllText(sFile, xml.ToString());
			try
			{
				ActiveReportWrapper oReport = ActiveReportStandardReports.GetUnitTestWSIDReport(sFile);
				oReport.RunReport(false);
				return oReport;
			}
			finally
			{
				File.Delete(sFile);
			}
		}
	}
}
