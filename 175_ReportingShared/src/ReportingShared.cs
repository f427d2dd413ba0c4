using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Reflection;

using DataDynamics.ActiveReports;
using DataDynamics.ActiveReports.Viewer;
using DataDynamics.ActiveReports.DataSources;
using ActiveReport = DataDynamics.ActiveReports.ActiveReport;

using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.SchedulerNET;

namespace ReportingShared
{
	/// <summary>
	/// Builds ActiveReports reports from stored layout XML, wires their XML data source and
	/// sub-reports, and prints them.
	/// </summary>
	public class ReportingShared
	{
		/* if we're running in zaldetia-live mode */
		/* the data assess object will be used to retrieve sub-reports*/
		/* if this is null, then it will assume we're not on zaldetia-live*/
		private BaseDataAccess m_oDataAccess;

		public ReportingShared()
		{
		}

		/// <summary>
		/// When null, sub-reports come only from the list passed to PrintReport; when set, they are
		/// looked up through the scheduling database.
		/// </summary>
		public BaseDataAccess DataAccess
		{
			get
			{
				return m_oDataAccess;
			}
			set
			{
				m_oDataAccess = value;
			}
		}

		/// <summary>
		/// Prints report using the passed in definition/recordset pattern
		/// </summary>
		/// <param name="ReportName">Name of report</param>
		/// <param name="XMLDefinition"></param>
		/// <param name="RecordSetPattern"></param>
		/// <returns>True if successful</returns>
		
		public bool PrintReport(string Path, string ReportName, string XMLDefinition, string RecordSetPattern, 
            ArrayList AllActiveReports, PrinterSettings PrinterSetting, bool InBackground, string sReportPrinterSettings,
            string sReportPageSettings)
		{
            bool bRetVal;

            bRetVal = true;
			//run the rpt
			try
			{
				//build rpt out of def
				ActiveReport oRpt;

                oRpt = new DataDynamics.ActiveReports.ActiveReport();

				//make an itembag for our script
                oRpt.AddNamedItem("ItemBag", new ZALDETIA.CommonLibrary.ReportItemBag());

				// Folder of the XML data file, keeping the trailing backslash, e.g.
				// "C:\data\orders.xml" gives "C:\data\". A path with no backslash makes
				// LastIndexOf return -1 and Substring throw.
				string sPath = Path.Substring(0, Path.LastIndexOf("\\")) + "\\";
				//the LoadLayout() function on the rpt object can only be loaded from
				//a filename.  Therefore, will write the def out to 
				//a temp .rpx file and then point LoadLayout at the file.
                System.IO.FileInfo f = new System.IO.FileInfo(sPath + "temp.rpx");
				// Removes a leftover temp file so the new definition is not mixed with old
				// content.
				if (f.Exists)
				{
					f.Delete();
				}
				//build our .rpx file
                System.IO.StreamWriter srOut = f.CreateText();
				srOut.Write(XMLDefinition);
				srOut.Close();
                // The temp file must be closed before LoadLayout reads it.
                oRpt.LoadLayout(sPath + "temp.rpx");
                f.Delete();
								
                XMLDataSource dataSource = new DataDynamics.ActiveReports.DataSources.XMLDataSource();
				dataSource.RecordsetPattern = RecordSetPattern;
				dataSource.FileURL = Path;
                oRpt.DataSource = dataSource;

                //load the sub-reports
                if (m_oDataAccess != null)
                {
                    ArrayList arrSubReportsSchedule;
                    //here to load sub-reports, assuming we're running in ZALDETIA-LIVE Mode
                    arrSubReportsSchedule = GetSubReports(Path, oRpt);
                    // With no sub-reports found, the SubReport controls are left without a report.
                    if (arrSubReportsSchedule.Count > 0)
                    {
                        LoadSubReports(Path, oRpt, arrSubReportsSchedule);
                    }
                }
                else
                {
                    LoadSubReports(Path, oRpt, AllActiveReports);
                }

                //final setup for printing
                oRpt.SetLicense("LICENSE_KEY_PLACEHOLDER");
                // The printer name is cleared before Run; the real printer is applied afterwards
                // through PrinterSettings.
                oRpt.Document.Printer.PrinterName = string.Empty;
                oRpt.Run();

                #region Printer settings section
                //" //Check if printersettings passed in. Then need to remake the printer settings from this serialized string
                if (sReportPrinterSettings.Length >0)
                {
                    PrinterSettings ReportPrinterSetting;
                    ReportPrinterSetting = Printers.DeserializeReportPrinterSettings(sReportPrinterSettings);
                    // The saved settings replace the passed-in ones except for the printer name
                    // and copy count, which stay as chosen by the caller.
                    ReportPrinterSetting.PrinterName = PrinterSetting.PrinterName;
                    ReportPrinterSetting.Copies = PrinterSetting.Copies;
                    PrinterSetting = ReportPrinterSetting;
                }
                //" Do the same for pagesettings
                if (sReportPageSettings.Length > 0)
                {
                    System.Drawing.Printing.PageSettings ReportPageSettings;
                    ReportPageSettings = ZALDETIA.CommonLibrary.Printers.DeserializeReportPageSettings(sReportPageSettings);

                    
                    // Only these five page properties are copied from the saved page settings.
                    // Margins are set from the report further down.
                    PrinterSetting.DefaultPageSettings.Color = ReportPageSettings.Color; 
                    PrinterSetting.DefaultPageSettings.Landscape = ReportPageSettings.Landscape;
                    PrinterSetting.DefaultPageSettings.PaperSize = ReportPageSettings.PaperSize;
                    PrinterSetting.DefaultPageSettings.PaperSource = ReportPageSettings.PaperSource;
                    PrinterSetting.DefaultPageSettings.PrinterResolution = ReportPageSettings.PrinterResolution;
                }
                #endregion
                
                // Report margins are multiplied by 100 into the hundredths of an inch that
                // PageSettings uses, e.g. 0.75 becomes 75. The cast truncates, so 0.755 also
                // becomes 75. These margins are applied after any saved page settings, so the
                // layout's margins always win.
                PrinterSetting.DefaultPageSettings.Margins.Bottom = (int)(oRpt.PageSettings.Margins.Bottom * 100);
                PrinterSetting.DefaultPageSettings.Margins.Top = (int)(oRpt.PageSettings.Margins.Top * 100);
                PrinterSetting.DefaultPageSettings.Margins.Left = (int)(oRpt.PageSettings.Margins.Left * 100);
                PrinterSetting.DefaultPageSettings.Margins.Right = (int)(oRpt.PageSettings.Margins.Right * 100);
                ((PrintDocument)oRpt.Document.Printer).PrinterSettings = PrinterSetting;
                oRpt.Document.Print(false, false, false);
            }
            catch (TargetInvocationException exc)
			{
                bRetVal = false;
                // In the background no dialog can be shown, so the exception goes to the caller
                // and false is never returned. In the foreground the error is shown and false is
                // returned.
                if (!InBackground)
                {
                    ErrorHandler oError = new ErrorHandler(exc);
                    oError.ShowDialog();
                }
                else
                {
                    throw exc;
                }
			}
			catch (Exception exc)
			{
                bRetVal = false;
                if (!InBackground)
                {
                    ErrorHandler oError = new ErrorHandler(exc);
                    oError.ShowDialog();
                }
                else
                {
                    throw exc;
                }
			}
			return bRetVal;
		}


        /// <summary>
        /// Loads schedule (new active report code) subreports
        /// Will recursive into subreports and load any other subreports
        /// </summary>
        /// <param name="rpt">The main (root) report loaded for printing</param>
        public ArrayList GetSubReports(string Path, ActiveReport rpt)
        {
            // Returns the schedule sub-reports named by SubReport controls in rpt and,
            // recursively, in those sub-reports. The layouts loaded here only serve to find nested
            // names; they are not attached to rpt. An empty list comes back when no SubReport
            // control exists.
            string sPath = Path.Substring(0, Path.LastIndexOf("\\")) + "\\";
            string sNames = "";
            ArrayList arrRpts = new ArrayList();
            ArrayList arrRpts2 = new ArrayList();

            foreach (Section sect in rpt.Sections)
            {
                if (sect.Controls != null && sect.Controls.Count > 0)
                {
                    foreach (ARControl ctrl in sect.Controls)
                    {
                        if (ctrl is SubReport)
                        {
                            SubReport subrpt = (SubReport)ctrl;
                            // Single quotes are doubled so a name containing an apostrophe stays
                            // inside its string literal. A null ReportName adds a match on the
                            // empty name.
                            sNames = sNames + " OR Name = '" + (subrpt.ReportName ?? "").Replace("'", "''") + "'";
                        }
                    }
                }
            }
            if (sNames.Length > 0)
            {
                // Drops the leading " OR", e.g. " OR Name = 'A' OR Name = 'B'" becomes " Name =
                // 'A' OR Name = 'B'".
                sNames = sNames.Substring(3);//remove initial ' OR '
                arrRpts = m_oDataAccess.GetAllScheduleActiveSubReports(sNames);
                // The loop enumerates arrRpts while nested results are added to the copy. Adding
                // to arrRpts itself while enumerating it would throw.
                arrRpts2 = (ArrayList)arrRpts.Clone();
                foreach (ZALDETIA.SchedulerNET.SchedulerActiveReport r in arrRpts)
                {
                    ActiveReport rpt2 = new ActiveReport();
                    rpt2.AddNamedItem("ItemBag", new ZALDETIA.CommonLibrary.ReportItemBag());
                    // Every layout passes through the same temp.rpx in the data folder. CreateText
                    // overwrites it, and it is deleted right after loading.
                    System.IO.FileInfo f = new System.IO.FileInfo(sPath + "temp.rpx");
                    //build our .rpx file
                    System.IO.StreamWriter srOut = f.CreateText();
                    srOut.Write(r.Definition);
                    srOut.Close();
                    rpt2.LoadLayout(sPath + "temp.rpx");
                    f.Delete();

                    XMLDataSource dataSource = new DataDynamics.ActiveReports.DataSources.XMLDataSource();
                    dataSource.RecordsetPattern = r.RecordSetPattern;
                    dataSource.FileURL = Path;
                    rpt2.DataSource = dataSource;
                    // Nested sub-reports are appended after their parent, so the result is one
                    // flat list of every level reached from the root.
                    arrRpts2.AddRange(GetSubReports(Path, rpt2));
                }
            }
            return arrRpts2;
        }

        /// <summary>
        /// Loads new active report code subreports
        /// Will recursive into subreports and load any other subreports
        /// </summary>
        /// <param name="rpt">The main (root) report loaded for printing</param>
		public void LoadSubReports(string Path, ActiveReport rpt, ArrayList AllActiveReports)
		{
			//need to loop each section
            string sPath = Path.Substring(0, Path.LastIndexOf("\\")) + "\\";
			foreach (Section sect in rpt.Sections)
			{
				if (sect.Controls != null && sect.Controls.Count > 0)
				{
					foreach (ARControl ctrl in sect.Controls)
					{
						if (ctrl is SubReport)
						{
							SubReport subrpt = (SubReport)ctrl;
							//build rpt out of def
                            foreach (IActiveReport ar in AllActiveReports)
                            {
                                // Every list entry whose name matches is loaded in turn, so with
                                // duplicate names the last one that has a definition is the one
                                // attached.
                                if (ar.Name == subrpt.ReportName)
                                {
                                    // Entries with a null or empty definition are skipped, leaving
                                    // the control as it was.
                                    if (ar.Definition != null && ar.Definition.Length > 0)
                                    {
                                        ActiveReport rpt2 = new ActiveReport();
                                        //make an itembag for our script
                                        rpt2.AddNamedItem("ItemBag", new ZALDETIA.CommonLibrary.ReportItemBag());
                                        System.IO.FileInfo f = new System.IO.FileInfo(sPath + "temp.rpx");
                                        //build our .rpx file
                                        System.IO.StreamWriter srOut = f.CreateText();
                                        srOut.Write(ar.Definition);
                                        srOut.Close();
                                        rpt2.LoadLayout(sPath + "temp.rpx");
                                        f.Delete();

                                        XMLDataSource dataSource = new DataDynamics.ActiveReports.DataSources.XMLDataSource();
                                        dataSource.RecordsetPattern = ar.RecordSetPattern;
                                        dataSource.FileURL = Path;
                                        rpt2.DataSource = dataSource;

                                        subrpt.Report = rpt2;
                                        // Recursion fills SubReport controls inside the sub-report
                                        // using the same list.
                                        LoadSubReports(Path, rpt2, AllActiveReports);
                                    }
                                }
                            }
						}
					}
				}
			}
		}
	}
}
