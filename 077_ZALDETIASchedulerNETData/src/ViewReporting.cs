// ViewReporting, ViewReportingLogic and OnViewReportingLogicGetPathFile (used by 135's schedule screens and release to
// WIP, 104's shipping screens). A scheduler report runs on an XML data file: the caller writes it (the GetPathFile event,
// or the data source paths it adds), or ViewReporting writes a view's items; the report runs through 240's report wrapper
// and is printed or shown.
using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using ZALDETIA.ActiveReports;
using ZALDETIA.CommonLibrary;
using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>Writes the data file of a report (Type: its SchedulerActiveReportTypes value) and gives its path; empty for no data.</summary>
    public delegate string OnViewReportingLogicGetPathFile(int Type, IActiveReport oIActiveReport);

    /// <summary>Prints or shows scheduler reports on the data files their caller writes.</summary>
    public class ViewReportingLogic
    {
        private readonly ArrayList m_alReports;
        private readonly ArrayList m_alDataSourceFiles = new ArrayList();
        private readonly ArrayList m_alDataSourcePaths = new ArrayList();

        public event OnViewReportingLogicGetPathFile ViewReportingLogicGetPathFile;

        /// <summary>The report window's result when a report was last shown.</summary>
        public DialogResult DialogResult { get; private set; }

        /// <summary>Whether reports have been printed.</summary>
        public bool PrintClicked { get; private set; }

        /// <summary>The reports to print or show, which their sub-reports are also taken from.</summary>
        public ViewReportingLogic(ArrayList reports, SchedulerConfiguration config)
        {
            m_alReports = reports;
        }

        public ViewReportingLogic(BaseDataAccess dataAccess, SchedulerConfiguration config)
        {
        }

        /// <summary>A data file every report printed or shown by the ...WithDataSourcePath methods runs on.</summary>
        public void AddDataSourcePath(string path)
        {
            m_alDataSourcePaths.Add(path);
        }

        public void PrintReportsWithoutCreatingData(ArrayList reports)
        {
            foreach (IActiveReport report in reports)
            {
                string dataSource = GetDataSource(report);
                if (dataSource.Length > 0)
                    Print(report, dataSource, reports);
            }
        }

        public void PrintReportsWithoutCreatingDataWithDataSourcePath(ArrayList reports)
        {
            foreach (IActiveReport report in reports)
                foreach (string dataSource in m_alDataSourcePaths)
                    Print(report, dataSource, reports);
        }

        public void ViewReportWithoutCreatingData(object report)
        {
            string dataSource = GetDataSource((IActiveReport)report);
            if (dataSource.Length > 0)
                View((IActiveReport)report, dataSource);
        }

        public void ViewReportWithoutCreatingDataWithDataSourcePath(IActiveReport report)
        {
            foreach (string dataSource in m_alDataSourcePaths)
                View(report, dataSource);
        }

        /// <summary>Deletes the data files the GetPathFile event wrote for this logic.</summary>
        public void DeleteDataSourceFiles()
        {
            foreach (string file in m_alDataSourceFiles)
                if (File.Exists(file))
                    File.Delete(file);
            m_alDataSourceFiles.Clear();
        }

        /// <summary>The report's data file: the one it names, else the one the GetPathFile event writes (kept for DeleteDataSourceFiles).</summary>
        private string GetDataSource(IActiveReport report)
        {
            if (!string.IsNullOrEmpty(report.DataSourceFileName))
                return report.DataSourceFileName;
            SchedulerActiveReport schedulerReport = report as SchedulerActiveReport;
            string path = ViewReportingLogicGetPathFile == null ? null
                : ViewReportingLogicGetPathFile(schedulerReport == null ? 0 : (int)schedulerReport.ReportType, report);
            if (string.IsNullOrEmpty(path))
                return string.Empty;
            m_alDataSourceFiles.Add(path);
            report.DataSourceFileName = path;
            return path;
        }

        private ActiveReportWrapper Run(IActiveReport report, string dataSource, IList allReports)
        {
            ActiveReportWrapper wrapper = new ActiveReportWrapper(report.LayoutType, report.ScriptReferences, report.Definition, false,
                report.RecordSetPattern, dataSource, true);
            wrapper.LoadSubReports(dataSource, true, allReports);
            wrapper.RunReport(false);
            return wrapper;
        }

        /// <summary>Prints the report on its printer (the default one when it names none), as many times as it asks.</summary>
        private void Print(IActiveReport report, string dataSource, IList reports)
        {
            PrintClicked = true;
            using (ActiveReportWrapper wrapper = Run(report, dataSource, m_alReports ?? reports))
            {
                ActiveReportDocument document = wrapper.GetDocument();
                if (!string.IsNullOrEmpty(report.PrinterName))
                    document.PrinterName = report.PrinterName;
                for (int i = 0; i < Math.Max(1, report.QuantityToPrint); i++)
                    document.PrintDocument(false, false, false);
            }
        }

        private void View(IActiveReport report, string dataSource)
        {
            using (ActiveReportWrapper wrapper = Run(report, dataSource, m_alReports ?? new ArrayList { report }))
            using (ActiveReportViewer viewer = new ActiveReportViewer(report.LayoutType))
            using (Form form = new Form())
            {
                viewer.SetDocument(wrapper);
                viewer.ViewerControl.Dock = DockStyle.Fill;
                form.Text = report.Name;
                form.Size = new System.Drawing.Size(900, 700);
                form.Controls.Add(viewer.ViewerControl);
                DialogResult = form.ShowDialog();
            }
        }
    }

    /// <summary>Prints a view's items (a schedule's batch) on a scheduler report.</summary>
    public class ViewReporting
    {
        private readonly IView m_oView;
        private readonly bool m_bUseColumnName;
        private readonly SchedulerConfiguration m_oConfig;

        public ViewReporting(BaseDataAccess dataAccess, IView view, ViewBatch batch, bool useColumnName, SchedulerConfiguration config)
        {
            m_oView = view;
            m_bUseColumnName = useColumnName;
            m_oConfig = config;
        }

        /// <summary>Writes the view's report XML to a data file, prints the report on it and deletes the file.</summary>
        public void PrintReport(SchedulerActiveReport report)
        {
            string dataSource = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() + ".xml");
            File.WriteAllText(dataSource, m_oView.GenerateReportXml(null, m_bUseColumnName));
            try
            {
                report.DataSourceFileName = dataSource;
                new ViewReportingLogic(new ArrayList { report }, m_oConfig).PrintReportsWithoutCreatingData(new ArrayList { report });
            }
            finally
            {
                report.DataSourceFileName = string.Empty;
                File.Delete(dataSource);
            }
        }

        /// <summary>
        /// The reports of the type (and the sub-reports) among those given; found is set when one of the type (not a
        /// sub-report) is there.
        /// </summary>
        public static ArrayList GetReportAndSubReports(ArrayList reports, ref bool found, SchedulerActiveReportTypes type)
        {
            ArrayList result = new ArrayList();
            foreach (SchedulerActiveReport report in reports)
            {
                if (report.SubReport || report.ReportType == type)
                    result.Add(report);
                if (!report.SubReport && report.ReportType == type)
                    found = true;
            }
            return result;
        }
    }
}
