// Reporting (used by FormSearch's item master labels): runs the stored reports a ReportChooser hands it over one XML
// data file, printing them or showing one in the report viewer.
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.ActiveReports;
using ZALDETIA.CommonLibrary;
using ZALDETIA.SchedulerNET;

namespace ZALDETIA.InventoryManager.CommonLibrary
{
    public class Reporting
    {
        private readonly BaseDataAccess m_oDataAccess;
        private readonly string m_sDataFile;
        private readonly DataAccessObject m_oAccount;

        public Reporting(BaseDataAccess dataAccess, string dataFile, DataAccessObject account)
        {
            m_oDataAccess = dataAccess;
            m_sDataFile = dataFile;
            m_oAccount = account;
        }

        private ActiveReportWrapper CreateReport(IActiveReport report)
        {
            return new ActiveReportWrapper(report.LayoutType, report.ScriptReferences, report.Definition, false, report.RecordSetPattern, m_sDataFile, true);
        }

        /// <summary>Prints each report over the data file on the default printer.</summary>
        public void PrintReports(ArrayList reports)
        {
            foreach (IActiveReport report in reports)
                using (ActiveReportWrapper wrapper = CreateReport(report))
                    wrapper.PrintAllPages(report.Name, null);
        }

        /// <summary>Runs one report over the data file and shows it in a viewer window.</summary>
        public void ViewReport(IActiveReport report)
        {
            using (ActiveReportWrapper wrapper = CreateReport(report))
            using (ActiveReportViewer viewer = new ActiveReportViewer(report.LayoutType))
            {
                wrapper.RunReport(false);
                ActiveReportDocument document = wrapper.GetDocument();
                if (report.LayoutType == ActiveReportLayoutType.Version2)
                    viewer.SetDocumentFromDocumentV2(document);
                else
                    viewer.SetDocumentFromDocumentV9(document);
                using (Form form = new Form { Text = report.Name, Width = 900, Height = 700 })
                {
                    viewer.ViewerControl.Dock = DockStyle.Fill;
                    form.Controls.Add(viewer.ViewerControl);
                    form.ShowDialog();
                }
            }
        }
    }
}
