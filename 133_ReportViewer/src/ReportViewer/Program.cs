/*
 * Runs one report job described by an XML argument file and, for print and display, writes the
 * outcome to a result file. Main reads the arguments, sets the thread cultures, loads the active
 * report text and the list of all reports, then exports, prints or shows the Invoice form. In
 * display mode two static fields hold the window position and size, which the FormClosing handler
 * updates as the form closes, so the result file records where the user left the window. Signature
 * details from the form are split into parallel arrays in the same order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Threading;
using System.Globalization;
using System.Xml.Linq;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.Reporting;

namespace ReportViewer
{
	static class Program
	{
		/// <summary>
		/// Window position for display mode; it starts from the argument values and is replaced by
		/// the form's location when the form closes.
		/// </summary>
		private static System.Drawing.Point m_oLocation;
		/// <summary>
		/// Window size for display mode, set and replaced in the same way as the location.
		/// </summary>
		private static System.Drawing.Size m_oSize;

		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main(string[] args)
		{
			// The first argument is not optional, require it.
			if (args.Length < 1 || !File.Exists(args[0]))
			{
				// The exception ends the process before any culture, report or result handling, so
				// no result file is written.
				throw new ArgumentException("An argument xml file is required.");
			}

			ReportViewerArgs pArgs = ReportViewerArgs.LoadXml(args[0]);

			// Both the formatting culture and the UI culture take the interface culture, and each
			// is assigned only when it differs.
			CultureInfo oCulture = new CultureInfo(pArgs.InterfaceCulture);
			if (Thread.CurrentThread.CurrentCulture != oCulture)
			{
				Thread.CurrentThread.CurrentCulture = oCulture;
			}
			if (Thread.CurrentThread.CurrentUICulture != oCulture)
			{
				Thread.CurrentThread.CurrentUICulture = oCulture;
			}

			string oActiveReportXML = File.ReadAllText(pArgs.ReportPath);

			// The full report list is loaded before the switch, so every action receives it.
			ActiveReportList oAllReports = GetAllReports(pArgs.AllReportsPath);

			switch (pArgs.Action)
			{
				case Actions.Export:

					ReportHelper.RunAndExportReport(pArgs.ExportType, pArgs.QuoteXmlPath, pArgs.ReportSourceIsFile,
						oActiveReportXML, pArgs.RecordsetPattern, oAllReports, pArgs.DestinationFileName,
						pArgs.LayoutType, pArgs.ScriptReferences, pArgs.ActiveReportsTimeOut);
					break;
				case Actions.Print:
				    
					// Filled by RunAndPrintReport through its out parameter; the page count is the
					// only value saved for printing.
					int oPageCount = 0;
					ReportHelper.RunAndPrintReport(pArgs.QuoteXmlPath, pArgs.ReportSourceIsFile,
						oActiveReportXML, pArgs.RecordsetPattern, oAllReports, pArgs.LayoutType,
						pArgs.ScriptReferences, pArgs.ShowPrintDialog, pArgs.ActiveReportsTimeOut, out oPageCount);

					ReportViewerResults oResults = new ReportViewerResults()
                    {
                        PageCount = oPageCount
                    };
					oResults.SaveXml(pArgs.ResultPath);
					break;
				case Actions.Display:
					using (Invoice oInvoice = new Invoice())
					{
						System.Windows.Forms.ApplicationContext app = new ApplicationContext();

						app.MainForm = oInvoice;

                        // A nonzero handle makes the form a child of that window; zero leaves it
                        // top-level.
                        if (pArgs.CenterpointWindow != IntPtr.Zero.ToInt64())
                        {
                            ReportingAR.Win32UtilitiesPublic.SetParent(oInvoice, new IntPtr(pArgs.CenterpointWindow));
                        }

						oInvoice.InTabletMode = pArgs.InTabletMode;
					    oInvoice.TabletModeAction = pArgs.TabletModeAction;

                        oInvoice.Initialize(pArgs);

						// When DoReport returns false, Application.Run is skipped, but a result
						// file is still written from the form's state.
						bool needDisplay = oInvoice.DoReport(pArgs.QuoteXmlPath, 
                                                             pArgs.ReportName, 
                                                             oActiveReportXML,
                                                             pArgs.RecordsetPattern, 
                                                             oAllReports, 
                                                             pArgs.LayoutType, 
                                                             pArgs.ScriptReferences,
                                                             pArgs.PrintReportOnly, 
                                                             pArgs.ShowPrintDialog);
                        // If the form is never shown, these argument values go to the result file
                        // unchanged.
                        m_oLocation = new System.Drawing.Point(pArgs.LocationX, pArgs.LocationY);
                        m_oSize = new System.Drawing.Size(pArgs.Width, pArgs.Height);

						if (needDisplay)
						{
                            oInvoice.FormSize = m_oSize;
                            oInvoice.FormLocation = m_oLocation;
		                    // The handler must be attached before Run so that closing copies the
		                    // final location and size into the static fields.
		                    oInvoice.FormClosing += new FormClosingEventHandler(invoice_FormClosing);
							Application.Run(app);
						}

						ReportViewerResults viewerResults	= new ReportViewerResults();

                        viewerResults.LocationX             = m_oLocation.X;
                        viewerResults.LocationY             = m_oLocation.Y;
                        viewerResults.Width                 = m_oSize.Width;
                        viewerResults.Height                = m_oSize.Height;
						viewerResults.Result				= oInvoice.DialogResult;
						viewerResults.ReportIsPrinted		= oInvoice.ReportPrinted;
						viewerResults.ReportIsExported		= oInvoice.ReportExported;
						viewerResults.ReportIsViewed		= oInvoice.ReportViewed;
						viewerResults.PageCount				= oInvoice.PageCount;
						viewerResults.PDFLocation			= oInvoice.PDFLocation;
						viewerResults.TabletModeAction      = Convert.ToInt32(oInvoice.TabletModeAction);

						// With no signatures, the signature arrays are never assigned on the
						// results object.
						if (oInvoice.Signatures != null && oInvoice.Signatures.Count > 0)
						{
							List<DateTime> signatureDates	= new List<DateTime>();
							List<double> signatureWidths	= new List<double>();
							List<double> signatureHeights	= new List<double>();
							List<string> signatureNames		= new List<string>();
							List<byte[]> arr_signatureData	= new List<byte[]>();
							List<int>	signatureTypes		= new List<int>();

							// Each array index refers to the same signature, so two signatures
							// yield six arrays of length two.
							foreach (SignedDocumentSignature pSignature in oInvoice.Signatures)
							{
								signatureDates.Add(pSignature.SignatureDate);
								signatureWidths.Add(pSignature.width);
								signatureHeights.Add(pSignature.height);
								signatureNames.Add(pSignature.Name);
								arr_signatureData.Add(pSignature.image);
								signatureTypes.Add(Convert.ToInt32(pSignature.SignatureType));
							}

							viewerResults.SignatureDates	= signatureDates.ToArray();
							viewerResults.SignatureWidths	= signatureWidths.ToArray();
							viewerResults.SignatureHeights	= signatureHeights.ToArray();
							viewerResults.SignatureNames	= signatureNames.ToArray();
							viewerResults.SignatureData		= arr_signatureData.ToArray();
							viewerResults.SignatureTypes	= signatureTypes.ToArray();
						}

                        viewerResults.SaveXml(pArgs.ResultPath);
					}
					break;
				// Any other action does nothing and writes no result file.
				default:
					break;
			}
		}

		/// <summary>
		/// Ignores senders that are not a Form, which leaves the previous location and size in
		/// place.
		/// </summary>
		static void invoice_FormClosing(object sender, FormClosingEventArgs e)
		{
		    Form f = sender as Form;
		    if (f != null)
            {
                m_oLocation = f.Location;
                m_oSize = f.Size;
            }
		}

		// Load the ActiveReports script and use that as the source for the scripting
		private static ActiveReportList GetAllReports(string reportPath)
		{
			ActiveReportList oAllReports = new ActiveReportList();
			XDocument rootDocument = XDocument.Load(reportPath);
			// The root must be AllReports; otherwise Element returns null and the Elements call
			// throws.
			var nodes = rootDocument.Element("AllReports").Elements("activereport");
			
			foreach (var pReport in nodes)
			{
				// Each activereport element is serialized without formatting and loaded into its
				// own ActiveReport, kept in document order.
				var reportValue = pReport.ToString(SaveOptions.DisableFormatting);
				ActiveReport oActiveReport = new ActiveReport();
				oActiveReport.LoadSerialization(reportValue);
				oAllReports.Add(oActiveReport);
			}
			
			return oAllReports;
		}
	}
}
