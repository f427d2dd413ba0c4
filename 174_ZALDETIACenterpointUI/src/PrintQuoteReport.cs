/*
 * Produces a quote report as printed output, an on-screen viewer, or a fax or email form, for one
 * quote, a list of quotes, an already built report object, or a batch of faxed reports. Most paths
 * first write the quote data to a uniquely named temporary XML file through an invoice-creator
 * type loaded by name from configuration. That path then goes to the print, viewer or fax step,
 * after which usage metrics and print history are recorded and the file is deleted. One report
 * viewer is held in a static field and shared by every instance until Dispose releases it, so
 * event handlers are attached for each display and removed afterwards. Results the caller needs,
 * such as the tablet action, PDF location, signatures and AddContactClicked, are copied back into
 * public members once the viewer returns.
 */
using System;
using System.Collections;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ActiveReports;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using CenterpointUIResources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using static ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.IInvoiceCreator;
using ZALDETIA.IReportInterface;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.Reporting;
using ReportViewer;

namespace ZALDETIA.CenterpointUI
{
    // Inside ZALDETIA the bare names would find the namespaces of these interfaces first.
    using IDataAccess = ZALDETIA.IDataAccess.IDataAccess;
    using IInvoiceCreator = ZALDETIA.IInvoiceCreator.IInvoiceCreator;

    /// <summary>
    /// This class will print/fax/etc the quote report for the quote object that it is passed.  This class
    /// differs from GenerateInvoice in that we are printing one quote at a time from a fairly well 
    /// established process, so we don't need to worry as much about packaging, filtering, etc.  GenerateInvoice
    /// supports batch printing in addition to fax and print preview.
    /// 
    /// This only supports Fax, Display, and Print options
    /// </summary>
    public class PrintQuoteReport : IDisposable
    {
        /// <summary>
        /// The "###" is a placeholder that FaxReport and OnFaxReport replace with the quote's user
        /// quote number. FaxBatch passes the text to the fax form with the placeholder still in
        /// place.
        /// </summary>
        private const string FAX_SUBJ_TEXT = "Order Confirmation for ###";

        private clsApplicationConfiguration m_oAppConfig;
        private clsApplicationObject m_oAppObject;
        private bool m_bolManufacturer;
        private string m_sAppPath;
        private IDataAccess m_oDA;
        /// <summary>
        /// Used as the viewer's size only when the saved window state is Maximized. In that case
        /// the saved rectangle is ignored.
        /// </summary>
        private System.Drawing.Size m_DefaultFormSize = new System.Drawing.Size(600, 600);
        /// <summary>
        /// Paired with m_DefaultFormSize: the viewer's top-left position when the saved window
        /// state is Maximized.
        /// </summary>
        private System.Drawing.Point m_DefaultFormLocation = new System.Drawing.Point(10, 10);
        private System.Drawing.Icon m_oFormIcon;
        private System.Windows.Forms.IWin32Window m_oFormParent;
        /// <summary>
        /// Static, so the single viewer is shared by every PrintQuoteReport instance. It is created
        /// on first display by CreateOrUseExistingReportViewer and cleared only by Dispose.
        /// </summary>
        private static volatile IReportViewerInterface m_oReportViewer;

        /// <summary>
        /// Copied into the viewer before a display and overwritten with the viewer's value after it
        /// returns, so the caller reads the action chosen in the viewer here.
        /// </summary>
        public TabletReportViewerAction TabletModeAction;
        /// <summary>
        /// Set to the viewer's PDFLocation after a display returns. The viewer itself is given an
        /// empty string before each display.
        /// </summary>
        public string PDFLocation;
        public bool InTabletMode;
        /// <summary>
        /// Passed to the viewer only on the Display path of PrintOrDisplayReport. The path that
        /// takes an ActiveReportWrapper does not use it.
        /// </summary>
        public bool QuoteIsReadOnly;

        /// <summary>
        /// Dereferences AppObject straight away to cache its configuration, data access and
        /// manufacturer flag, so AppObject must not be null.
        /// </summary>
        public PrintQuoteReport(clsApplicationObject AppObject, string AppPath, System.Drawing.Icon FormIcon, System.Windows.Forms.IWin32Window FormParent)
        {
            m_oAppObject = AppObject;
            m_oAppConfig = AppObject.AppConfig;
            m_bolManufacturer = AppObject.User.Manufacturer;
            m_sAppPath = AppPath;
            m_oDA = AppObject.DataAccess;
            m_oFormIcon = FormIcon;
            m_oFormParent = FormParent;
        }
        /// <summary>
        /// Single-quote path. It loads the single-quote report list, packages the quote into a new
        /// temporary file and sends that file to fax or to print/display. It then records printed,
        /// exported and viewed metrics plus one metric per selected report option, and deletes the
        /// file. Fax produces no printed or viewed metrics here, because those flags come only from
        /// PrintOrDisplayReport.
        /// </summary>
        public void PrintReport(QuotePrintOptions PrintOption, string ReportName, string RecordSetPattern, clsQuotation Quote, ReportOptions AvailableReportOptions, List<Guid> ClientIDs, string ReportDefinition, bool ShowPrintDialog, AProgrammingPoints ProgrammingPoints, QuotePrintHeader PrintHeader, ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences, List<SignedDocumentSignature> Signatures, IntPtr ParentHandle, string ReportID)
        {
            if (m_oAppObject != null)
            {
                // Asks only for reports marked SingleQuote; the multi-quote overload asks for
                // MultiQuote instead.
                ActiveReportList allActiveReports = m_oAppObject.LocalDataAccess.GetAllActiveReports(ClientIDs, true, m_oAppObject.AppConfig.ManufacturerSeeAllReports, new List<ReportQuoteNum>(new ReportQuoteNum[] { ReportQuoteNum.SingleQuote }));

                string sPrintQuoteFilePath = null;
                // PackageQuote overwrites sPrintQuoteFilePath with a freshly generated path, so
                // the null start value is never used as a path.
                PackageQuote(ref sPrintQuoteFilePath, Quote, AvailableReportOptions, PrintHeader, Signatures);

                if (PrintOption == QuotePrintOptions.Fax)
                {
                    this.FaxReport(Quote, sPrintQuoteFilePath, ReportName, ReportDefinition, RecordSetPattern, LayoutType, allActiveReports, null, ReportID, ProgrammingPoints);
                }
                else
                {
                    // The Print, Display and any other option go through here; options other than
                    // Print and Display leave every out value false and PageCount at 0.
                    this.PrintOrDisplayReport(PrintOption, Quote, ProgrammingPoints, sPrintQuoteFilePath, ReportName, ReportDefinition, RecordSetPattern, allActiveReports, LayoutType, ScriptReferences,
                        ShowPrintDialog, out bool ReportPrinted, out bool ReportExported, Signatures, ParentHandle, out bool ReportViewed, out int PageCount);

                    if (ReportPrinted)
                    {
                        this.AddPrintHistoryEntry(Quote, ReportName);
                        
                        // The printed count is 1 for a single quote, while the pages metric uses
                        // the page count the print or viewer step reported.
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportPrinted, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportID);
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportPagesPrinted, true, ConfiguratorTypes.CenterpointReports, PageCount, false, null, ReportID);
                    }
                    if (ReportExported)
                    {
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportExported, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportID);
                    }
                    if (ReportViewed)
                    {
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportViewed, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportID);
                    }
                }

                // Option metrics are written whether or not anything was printed, exported, viewed
                // or faxed.
                if (AvailableReportOptions != null && AvailableReportOptions.ReportOptionsXml != null)
                {
                    foreach (string ReportOption in GetReportOptionsEnabledAndTrue(AvailableReportOptions.ReportOptionsXml))
                    {
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportOptionSelected, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportOption);
                    }
                }

                // Runs after the output step has returned. DeleteTempFile skips an empty path and
                // a file that no longer exists.
                DeleteTempFile(sPrintQuoteFilePath);
            }
        }

        /// <summary>
        /// Multi-quote path. It works like the single-quote overload, but all quotes are packaged
        /// into one file whose path is generated up front. Fax is refused with a message box.
        /// Printing adds one history entry per quote and counts every quote as printed.
        /// </summary>
        public void PrintReport(QuotePrintOptions PrintOption, string ReportName, string RecordSetPattern, List<clsQuotation> Quotes, ReportOptions AvailableReportOptions, List<Guid> ClientIDs, string ReportDefinition, bool ShowPrintDialog, AProgrammingPoints ProgrammingPoints, QuotePrintHeader PrintHeader, ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences, IntPtr ParentHandle, string ReportID)
        {
            if (m_oAppObject != null)
            {
                ActiveReportList allActiveReports = m_oAppObject.LocalDataAccess.GetAllActiveReports(ClientIDs, true, m_oAppObject.AppConfig.ManufacturerSeeAllReports, new List<ReportQuoteNum>(new ReportQuoteNum[] { ReportQuoteNum.MultiQuote }));

                // Here the path is made before packaging and passed in by value, unlike the
                // single-quote path where PackageQuote generates it through its ref argument.
                string sPrintQuoteFilePath = GenerateFilePath();
                PackageQuotes(sPrintQuoteFilePath, Quotes, AvailableReportOptions, PrintHeader);

                if (PrintOption == QuotePrintOptions.Fax)
                {
                    // faxing of multiple quoets from a single view is not allowed
                    ZALDETIABox.Show(CenterpointUIResources.Strings.MultipleQuoteFaxingIsNotSupported, CenterpointUIResources.Strings.Error, MessageBoxButtons.OK);
                }
                else
                {
                    // Quote is passed as null, so the viewer gets an empty ID and quote number.
                    // Signatures are also null, so PrintOrDisplayReport skips
                    // Signatures.AddRange on this path.
                    this.PrintOrDisplayReport(PrintOption, null, ProgrammingPoints, sPrintQuoteFilePath, ReportName, ReportDefinition, RecordSetPattern, allActiveReports, LayoutType, ScriptReferences,
                        ShowPrintDialog, out bool ReportPrinted, out bool ReportExported, null, ParentHandle, out bool ReportViewed, out int PageCount);

                    if (ReportPrinted)
                    {
                        foreach (clsQuotation Quote in Quotes)
                        {
                            this.AddPrintHistoryEntry(Quote, ReportName);
                        }

                        // Printed count is Quotes.Count, e.g. three quotes printed in one job add
                        // 3, while the page metric still records one total for the job.
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportPrinted, true, ConfiguratorTypes.CenterpointReports, Quotes.Count, false, null, ReportID);
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportPagesPrinted, true, ConfiguratorTypes.CenterpointReports, PageCount, false, null, ReportID);
                    }
                    if (ReportExported)
                    {
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportExported, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportID);
                    }
                    if (ReportViewed)
                    {
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportViewed, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportID);
                    }
                }

                if (AvailableReportOptions != null && AvailableReportOptions.ReportOptionsXml != null)
                {
                    foreach (string ReportOption in GetReportOptionsEnabledAndTrue(AvailableReportOptions.ReportOptionsXml))
                    {
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportOptionSelected, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportOption);
                    }
                }
                
                DeleteTempFile(sPrintQuoteFilePath);
            }
        }

        /// <summary>
        /// Runs the chosen output and reports what happened through the out values, which start as
        /// false and 0. Print runs in or out of process depending on RunReportsOutOfProcess.
        /// Display configures the shared viewer, shows it, reads results back and detaches the
        /// handlers it attached. Signatures, when not null, is the caller's list and is appended
        /// to.
        /// </summary>
        private void PrintOrDisplayReport(QuotePrintOptions PrintOption, clsQuotation Quote, AProgrammingPoints ProgrammingPoints, string sPrintQuoteFilePath, string ReportName, string ReportDefinition, string RecordSetPattern, ActiveReportList alActiveReports, ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences, bool ShowPrintDialog, out bool ReportPrinted, out bool ReportExported, List<SignedDocumentSignature> Signatures, IntPtr ParentHandle, out bool ReportViewed, out int PageCount)
        {
            ReportPrinted = false;
            ReportExported = false;
            ReportViewed = false;
            PageCount = 0;

            switch (PrintOption)
            {
                case QuotePrintOptions.Print:
                    if (m_oAppConfig.RunReportsOutOfProcess == true)
                    {
                        // Out-of-process printing returns whether the report printed and sets
                        // PageCount. The layout type is cast to the CommonLibrary enum this call
                        // expects.
                        ReportPrinted = ZALDETIA.Reporting.ReportOutOfProcessLogic.PrintReportOutOfProcess(
                            AppObject: m_oAppObject,
                            Quote: Quote,
                            ProgrammingPoints: ProgrammingPoints,
                            Path: sPrintQuoteFilePath,
                            ReportName: ReportName,
                            XMLDefinition: ReportDefinition,
                            RecordSetPattern: RecordSetPattern,
                            AllActiveReports: alActiveReports,
                            LayoutType: (ZALDETIA.CommonLibrary.ActiveReportLayoutType)LayoutType,
                            ScriptReferences: ScriptReferences,
                            ShowPrintDialog: ShowPrintDialog,
                            ActiveReportsTimeout: m_oAppObject.AppConfig.ActiveReportsTimeout,
                            PageCount: out PageCount);
                    }
                    else
                    {
                        // In-process alternative; it receives the same file path, definition,
                        // pattern and report list as the out-of-process call.
                        ReportPrinted = ReportHelper.RunAndPrintReport(sPrintQuoteFilePath, true, ReportDefinition, RecordSetPattern, alActiveReports, LayoutType, ScriptReferences, ShowPrintDialog, m_oAppObject.AppConfig.ActiveReportsTimeout, out PageCount);
                    }
                    break;
                case QuotePrintOptions.Display:
                    // May return a viewer left over from an earlier call or another instance. All
                    // properties the display needs are therefore assigned again below, rather than
                    // assuming fresh defaults.
                    IReportViewerInterface Invoice = CreateOrUseExistingReportViewer(m_oAppConfig);

                    // The multi-quote path passes a null quote, which gives Guid.Empty and an
                    // empty quote number here.
                    Invoice.ID = Quote == null ? Guid.Empty : Quote.QuotationID;
                    Invoice.QuoteNumber = Quote == null ? string.Empty : Quote.UserQuoteNumber;
                    Invoice.DataPath = sPrintQuoteFilePath;
                    Invoice.ReportName = ReportName;
                    Invoice.XMLDefinition = ReportDefinition;
                    Invoice.RecordSetPattern = RecordSetPattern;
                    Invoice.AllActiveReports = alActiveReports;
                    Invoice.LayoutType = (ZALDETIA.CommonLibrary.ActiveReportLayoutType)LayoutType;
                    // Handlers are added on the shared viewer for this display only and removed
                    // after it closes. Otherwise later displays would also call back into this
                    // instance.
                    Invoice.InvoiceClosing += new EventHandler(this.OnInvoiceClosing);
                    Invoice.FaxInvoice += new EventHandler(this.OnFaxReport);
                    Invoice.SaveQuote += new SaveQuoteHandler(this.OnSaveQuote);
                    Invoice.InTabletMode = InTabletMode;
                    Invoice.TabletModeAction = TabletModeAction;
                    Invoice.QuoteIsReadOnly = this.QuoteIsReadOnly;
                    Invoice.PDFLocation = string.Empty;
                    Invoice.ScriptReferences = ScriptReferences;
                    Invoice.Initialize(m_oAppObject, Quote, ProgrammingPoints);

                    // Tablet mode fills the desktop around the parent window. Otherwise, the viewer's
                    // saved coordinates are used only when some have been stored.
                    if (InTabletMode)
                    {
                        UIHelper.GetFillDesktopFormCoordinates(ParentHandle, out int FormLeft, out int FormTop, out System.Drawing.Size FormSize);
                        Invoice.FormLocation = new Point(FormLeft, FormTop);
                        Invoice.FormSize = FormSize;
                    }
                    else if (m_oAppObject.User.ApplicationPreferences.FormPrintReportCoordinates != System.Drawing.Rectangle.Empty)
                    {
                        if (m_oAppObject.User.ApplicationPreferences.FormPrintReportWindowState == System.Windows.Forms.FormWindowState.Maximized)
                        {
                            Invoice.FormLocation = m_DefaultFormLocation;
                            Invoice.FormSize = m_DefaultFormSize;
                        }
                        else
                        {
                            Invoice.FormLocation = m_oAppObject.User.ApplicationPreferences.FormPrintReportCoordinates.Location;
                            Invoice.FormSize = m_oAppObject.User.ApplicationPreferences.FormPrintReportCoordinates.Size;
                        }
                    }

                    // Because && short-circuits, ShowDialog runs only when DisplayReport returns
                    // true and the viewer is a Form. A Retry result then sets AddContactClicked.
                    if (Invoice.DisplayReport(sPrintQuoteFilePath, ReportName, ReportDefinition, RecordSetPattern, alActiveReports, LayoutType, ScriptReferences) && Invoice is Form && ((Form)Invoice).ShowDialog() == DialogResult.Retry)
                    {
                        // some action on the screen needs us to re-open the quote in the parent program and then re-prompt the
                        // user for the printing options
                        this.AddContactClicked = true;
                    }

                    // Read back after the viewer returns; these drive the print history and
                    // metrics recorded by the public PrintReport overloads.
                    ReportPrinted = Invoice.ReportPrinted;
                    ReportExported = Invoice.ReportExported;
                    ReportViewed = Invoice.ReportViewed;
                    PageCount = Invoice.PageCount;

                    Invoice.InvoiceClosing -= this.OnInvoiceClosing;
                    Invoice.FaxInvoice -= this.OnFaxReport;
                    // Removing a new delegate built from the same method and target detaches the
                    // earlier subscription, because delegates compare equal by method and target.
                    Invoice.SaveQuote -= new SaveQuoteHandler(this.OnSaveQuote);

                    this.TabletModeAction = Invoice.TabletModeAction;
                    this.PDFLocation = Invoice.PDFLocation;

                    // Signatures are copied into the caller's list only when the viewer ended with
                    // EmailSignature and a list was passed; the multi-quote path passes null.
                    if (this.TabletModeAction == TabletReportViewerAction.EmailSignature && Signatures != null)
                    {
                        Signatures.AddRange(Invoice.Signatures);
                    }

                    break;
            }
        }

        /// <summary>
        /// Outputs an already built report object, so no temporary data file is packaged. It can
        /// fax it, print it directly or show it in an Invoice viewer, then records history and
        /// metrics like the other overloads. PrintOption values other than these three do nothing
        /// and record nothing.
        /// </summary>
        public void PrintReport(QuotePrintOptions PrintOption,
            ActiveReportWrapper activeReport,
            string ReportName,
            clsQuotation oQuote,
            bool ShowPrintDialog,
            AProgrammingPoints ProgrammingPoints, string ReportID)
        {
            bool ReportPrinted = false;
            bool ReportExported = false;
            bool ReportViewed = false;
            int PageCount = 0;

            switch (PrintOption)
            {
                case QuotePrintOptions.Fax:
                    {
                        // The report travels as activeReport, so the file path, definition and
                        // pattern are empty and the report list is a new empty ActiveReportList.
                        this.FaxReport(oQuote, string.Empty, ReportName, string.Empty, string.Empty, activeReport.LayoutType, new ActiveReportList(), activeReport, ReportID, ProgrammingPoints);
                        break;
                    }
                case QuotePrintOptions.Print:
                    activeReport.GetDocument().PrintDocument(ShowPrintDialog, ShowPrintDialog, false);
                    // PrintDocument is assumed to succeed: ReportPrinted is set to true
                    // unconditionally once it returns.
                    PageCount = activeReport.GetDocument().PageCount;
                    ReportPrinted = true;
                    break;
                case QuotePrintOptions.Display:
                    Invoice Invoice;

                    // With out-of-process reporting on, a new Invoice is built for this call.
                    // Otherwise the shared viewer is cast to Invoice, which throws
                    // InvalidCastException if it is some other IReportViewerInterface type.
                    if (m_oAppConfig.RunReportsOutOfProcess)
                    {
                        Invoice = new Invoice();
                    }
                    else
                    {
                        Invoice = (Invoice)CreateOrUseExistingReportViewer(m_oAppConfig);
                    }

                    // Unlike PrintOrDisplayReport, no event handlers, tablet settings or window
                    // placement are applied on this path.
                    Invoice.Initialize(m_oAppObject, oQuote, ProgrammingPoints);
                    Invoice.DisplayReport(activeReport);
                    if (Invoice.ShowDialog() == DialogResult.Retry)
                    {
                        // some action on the screen needs us to re-open the quote in the parent program and then re-prompt the
                        // user for the printing options
                        this.AddContactClicked = true;
                    }

                    ReportPrinted = Invoice.ReportPrinted;
                    ReportExported = Invoice.ReportExported;
                    ReportViewed = Invoice.ReportViewed;
                    PageCount = Invoice.PageCount;
                    break;
            }

            if (ReportPrinted)
            {
                this.AddPrintHistoryEntry(oQuote, ReportName);
                
                AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportPrinted, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportID);
                AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportPagesPrinted, true, ConfiguratorTypes.CenterpointReports, PageCount, false, null, ReportID);
            }
            if (ReportExported)
            {
                AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportExported, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportID);
            }
            if (ReportViewed)
            {
                AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportViewed, true, ConfiguratorTypes.CenterpointReports, 1, false, null, ReportID);
            }
        }

        /// <summary>
        /// Fax a batch of printing batch printing report info.  This is assumed to be the result of a manufacturer faxing quotes or parts of quotes
        /// generated on their side after a print operation was elevated.  One FaxDocumentForm will be created with a print document for each different item in the BatchPrintingReportInfo list.
        /// </summary>
        /// <param name="Quotes"></param>
        /// <param name="Reports"></param>
        /// <param name="ClientIDs"></param>
        /// <param name="programmingPoints"></param>
        public void FaxBatch(List<clsQuotation> Quotes, List<BatchPrintingReportInfo> Reports, List<Guid> ClientIDs, AProgrammingPoints programmingPoints)
        {
            // Builds one fax entry per quote and report pair, e.g. 2 quotes × 3 reports gives up
            // to 6 entries. Entries with a ScheduleID get their report from the production
            // paperwork server. The others get a newly packaged temporary file. All entries go
            // into one fax form, and their temporary files are deleted after it closes.
            ActiveReportList allActiveReports;
            BatchPrintingQuoteReportInfo FaxReportInfo;
            string sPrintQuoteFilePath = string.Empty;
            allActiveReports = m_oAppObject.LocalDataAccess.GetAllActiveReports(ClientIDs, true, m_oAppObject.AppConfig.ManufacturerSeeAllReports, new List<ReportQuoteNum>(new ReportQuoteNum[] { ReportQuoteNum.SingleQuote }));
            List<BatchPrintingQuoteReportInfo> FaxReportInfos = new List<BatchPrintingQuoteReportInfo>();

            foreach (clsQuotation Quote in Quotes)
            {
                foreach (BatchPrintingReportInfo ReportInfo in Reports)
                {
                    // if a schedule is set, we need to grab the file data and metadata from the production reporting database
                    if (ReportInfo.ScheduleID > 0)
                    {
                        FaxReportInfo = new BatchPrintingQuoteReportInfo(ReportInfo);
                        FaxReportInfo.Quote = Quote;
                        // GetProductionReport returns null on any failure, and such entries are
                        // left out instead of being faxed empty.
                        FaxReportInfo.ActiveReport = GetProductionReport(Quote, ReportInfo, m_oAppObject);

                        if (FaxReportInfo.ActiveReport != null)
                        {
                            FaxReportInfos.Add(FaxReportInfo);
                        }
                    }
                    else
                    {
                        FaxReportInfo = new BatchPrintingQuoteReportInfo(ReportInfo);
                        FaxReportInfo.Quote = Quote;
                        // The ref argument receives a new path on every call, so each entry keeps
                        // its own file even though one variable is reused across the loop.
                        PackageQuote(ref sPrintQuoteFilePath, Quote, ReportInfo.AvailableReportOptions, null, null);
                        FaxReportInfo.FilePath = sPrintQuoteFilePath;
                        FaxReportInfos.Add(FaxReportInfo);
                    }
                }
            }

            // No form is shown when nothing could be prepared, e.g. when every scheduled report
            // failed to load.
            if (FaxReportInfos.Count > 0)
            {
                FormEditFax FaxForm = new FormEditFax(m_oFormIcon, m_oAppObject, allActiveReports, FaxDataParentIDTypes.NoneSelected, FAX_SUBJ_TEXT, Quotes, FaxReportInfos, programmingPoints);
                FaxForm.ShowDialog(this.m_oFormParent);
            }
            // Production entries never receive a FilePath here, and DeleteTempFile skips null or
            // empty paths.
            foreach (BatchPrintingQuoteReportInfo ReportInfo in FaxReportInfos)
            {
                DeleteTempFile(ReportInfo.FilePath);
            }
        }

        /// <summary>
        /// Get or set a flag that indicates if the calling code will need to add a contact for this quote
        /// and then re-open it in Ultra. During that re-open we need to call this class to re-prompt the user
        /// to continue on in their printing process
        /// </summary>
        public Boolean AddContactClicked { get; private set; }

        /// <summary>
        /// Always replaces FilePath with a new generated path, even when m_oAppConfig is null and
        /// nothing is written to it. The invoice creator receives the print header and signatures
        /// before it writes the quote data to that path.
        /// </summary>
        public void PackageQuote(ref string FilePath, clsQuotation Quote, ReportOptions AvailableReportOptions, QuotePrintHeader PrintHeader, List<SignedDocumentSignature> Signatures)
        {
            FilePath = GenerateFilePath();

            if (m_oAppConfig != null)
            {
                IInvoiceCreator Invoice = this.CreateInvoiceObject(m_oAppObject, PrintHeader);
                Invoice.Signatures = Signatures;
                Invoice.PackageQuote(FilePath, Quote, m_oAppObject.User, m_oDA, m_oAppConfig, AvailableReportOptions, m_oAppObject);
            }
        }

        /// <summary>
        /// Lazily yields the reports this user may pick for the quote; nothing, including the data
        /// access call, runs until the result is enumerated. Checks go in order: a single-quote
        /// report that ProgrammingPoints rejects is dropped first, then ShowAllActiveReports admits
        /// everything else, then subreports are dropped, then user type decides.
        /// </summary>
        public static IEnumerable<ActiveReport> GetAvailableCenterpointReports(bool LoadMultipleQuoteReports, AProgrammingPoints ProgrammingPoints, clsQuotation Quote, clsApplicationObject AppObject, List<Guid> ClientIDs)
        {
            // When multi-quote reports are wanted, null is passed as the quote-number filter
            // instead of a list.
            List<ReportQuoteNum> quoteNumberTypes = null;
            if (LoadMultipleQuoteReports == false)
            {
                //we only want reports that are for one quote
                quoteNumberTypes = new List<ReportQuoteNum>(new ReportQuoteNum[] { ReportQuoteNum.SingleQuote });
            }

            var reports = AppObject.LocalDataAccess.GetAllActiveReports(ClientIDs, true, AppObject.AppConfig.ManufacturerSeeAllReports, quoteNumberTypes);
            foreach (ActiveReport oReport in reports)
            {
                bool use = false;
                // ProgrammingPoints and Quote are used only for SingleQuote reports because of the
                // short-circuit, so a null ProgrammingPoints fails only when such a report is
                // present.
                if (oReport.ReportQuoteNumber == ReportQuoteNum.SingleQuote && ProgrammingPoints.CustomQuotePrintProcessing(Quote, AppObject, oReport) == false)
                {
                    use = false;
                }
                else if (AppObject.AppConfig.ShowAllActiveReports == true)
                {
                    use = true;
                }
                else if (oReport.SubReport == true)
                {
                    use = false;
                }
                else
                {
                    use = false;
                    UserTypeForReports UserType = oReport.ManufacturerOnly;

                    // Both-type reports are shown to everyone. Manufacturers and holders of
                    // CanViewManufacturerReports see any type. Dealer reports reach other users
                    // only when they lack both TwoStepUser and TwoStep; e.g. a dealer holding
                    // TwoStep gets no Dealer reports.
                    if (UserType == UserTypeForReports.Both)
                    {
                        use = true;
                    }
                    else if (AppObject.User.Manufacturer == true || AppObject.User.ValidateSecurity("CanViewManufacturerReports") == true)
                    {
                        use = true;
                    }
                    else if (UserType == UserTypeForReports.Dealer && AppObject.User.ValidateSecurity("TwoStepUser") == false && AppObject.User.ValidateSecurity("TwoStep") == false)
                    {
                        use = true;
                    }
                }
                if (use == true)
                {
                    yield return oReport;
                }
            }
        }

        /// <summary>
        /// Returns the element names of root children whose Enabled and Checked children both read
        /// "true", compared case-insensitively but untrimmed. For example
        /// &lt;Opts&gt;&lt;A&gt;&lt;Enabled&gt;True&lt;/Enabled&gt;&lt;Checked&gt;TRUE&lt;/Checked&gt;&lt;/A&gt;&lt;/Opts&gt;
        /// yields "A", while " true" with a space does not match. Malformed XML makes LoadXml throw
        /// XmlException.
        /// </summary>
        public static List<string> GetReportOptionsEnabledAndTrue(string xml)
        {
            List<string> result = new List<string>();
            XmlDocument doc = new XmlDocument();
            // With no resolver, external entities and DTDs referenced by the options XML are not
            // fetched.
            doc.XmlResolver = null;
            doc.LoadXml(xml);
            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                // Text and comment children have no such child elements, so the indexers return
                // null and those nodes are skipped.
                if (node["Enabled"] != null && node["Checked"] != null && node["Enabled"].InnerText.ToLower().Equals("true") && node["Checked"].InnerText.ToLower().Equals("true"))
                {
                    result.Add(node.Name);
                }
            }
            return result;
        }

        private string GenerateFilePath()
        {
            string Path;
            // Builds a unique temp name next to the file in m_sAppPath, with a new GUID each call,
            // e.g. "C:\App\Prog.exe" gives "C:\App\<guid>.xml" (and "/app/Prog.exe" "/app\<guid>.xml").
            Path = System.IO.Path.GetDirectoryName(m_sAppPath) + "\\" + Guid.NewGuid().ToString() + ".xml";
            // The ".enc" suffix follows the EncryptReportingXMLFile setting, e.g.
            // "C:\App\<guid>.xml.enc".
            if (m_oAppConfig.EncryptReportingXMLFile)
            {
                Path += ".enc";
            }
            return Path;
        }

        /// <summary>
        /// Tolerates a null or empty path and a file that does not exist; a file that cannot be
        /// deleted still makes FileInfo.Delete throw.
        /// </summary>
        private void DeleteTempFile(string FilePath)
        {
            if (FilePath != null && FilePath.Length > 0)
            {
                FileInfo objFile = new FileInfo(FilePath);
                if (objFile.Exists)
                {
                    objFile.Delete();
                }
            }
        }

        /// <summary>
        /// Loads the invoice-creator type named in configuration (InvoiceXMLAssembly and
        /// InvoiceXMLClass) and gives it the print header. The class name is matched ignoring case.
        /// A missing class raises ApplicationException, e.g. "Could not create Invoice XML object
        /// Asm.Cls".
        /// </summary>
        private IInvoiceCreator CreateInvoiceObject(clsApplicationObject AppObject, QuotePrintHeader PrintHeader)
        {
            string sAssembly;
            string sClass;
            IInvoiceCreator InvWorker = null;

            sAssembly = AppObject.AppConfig.InvoiceXMLAssembly;
            sClass = AppObject.AppConfig.InvoiceXMLClass;

            // Assembly.Load throws when the assembly cannot be found, so a bad InvoiceXMLAssembly
            // surfaces as that exception.
            Assembly InvocieAssembly = Assembly.Load(sAssembly);
            if (InvocieAssembly != null)
            {
                // CreateInstance returns null when the type is not found, and the cast throws
                // InvalidCastException when the type does not implement IInvoiceCreator.
                InvWorker = (IInvoiceCreator)InvocieAssembly.CreateInstance(sClass, true);

                if (InvWorker == null)
                {
                    throw new ApplicationException("Could not create Invoice XML object " + sAssembly + "." + sClass);
                }

                InvWorker.DealerPrintHeader = PrintHeader;
            }

            return InvWorker;
        }

        /// <summary>
        /// Creates the shared viewer on first use and returns the same one afterwards. The type
        /// depends on RunReportsOutOfProcess only at creation time, so a later setting change takes
        /// effect only after Dispose clears the field.
        /// </summary>
        private static IReportViewerInterface CreateOrUseExistingReportViewer(clsApplicationConfiguration appConfig)
        {
            if (m_oReportViewer == null)
            {
                if (appConfig.RunReportsOutOfProcess)
                {
                    m_oReportViewer = new ReportViewerOutOfProcess();
                }
                else
                {
                    m_oReportViewer = new Invoice();
                }
            }
            return m_oReportViewer;
        }

        internal static ActiveReportWrapper GetProductionReport(clsQuotation Quote, string ReportID, int ScheduleID, clsApplicationObject AppObject)
        {
            ActiveReportWrapper rptFile = null;
            ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration AppConfig = AppObject.AppConfig;

            try
            {
                IProductionPaperwork Invoice = (IProductionPaperwork)Activator.GetObject(typeof(IProductionPaperwork), "tcp://" + AppConfig.ProductionPaperworkRemoteServerIP + ":" + AppConfig.ProductionPaperworkRemoteServerPort + "/" + AppConfig.ProductionPaperworkRemoteServerName);
                ActiveReportLayoutType layoutType;
                List<ScriptReference> scriptReferences;

                // Layout type and script references come back with the report and are wrapped
                // together so the fax form can render it.
                object report = Invoice.GetReport(Quote.QuotationID, ReportID, ScheduleID, out layoutType, out scriptReferences);

                if (report != null)
                {
                    rptFile = new ActiveReportWrapper(layoutType, scriptReferences, report);
                }
            }
            catch { }

            return rptFile;
        }

        /// <summary>
        /// Convenience overload that takes the report ID and schedule from a batch entry.
        /// </summary>
        internal static ActiveReportWrapper GetProductionReport(clsQuotation Quote, BatchPrintingReportInfo ReportInfo, clsApplicationObject AppObject)
        {
            return GetProductionReport(Quote, ReportInfo.ReportID, ReportInfo.ScheduleID, AppObject);
        }

        /// <summary>
        /// Disposes the static viewer, which is shared by every instance, and clears it so the next
        /// display creates a new one. Disposing any instance therefore affects other instances that
        /// display reports later.
        /// </summary>
        public void Dispose()
        {
            if (m_oReportViewer != null && m_oReportViewer is IDisposable)
            {
                ((IDisposable)m_oReportViewer).Dispose();
                m_oReportViewer = null;
            }
        }

        /// <summary>
        /// Multi-quote counterpart of PackageQuote. It writes all quotes into the caller-supplied
        /// path and attaches no signatures.
        /// </summary>
        private void PackageQuotes(string FilePath, List<clsQuotation> Quotes, ReportOptions AvailableReportOptions, QuotePrintHeader PrintHeader)
        {
            if (m_oAppConfig != null)
            {
                IInvoiceCreator Invoice = this.CreateInvoiceObject(m_oAppObject, PrintHeader);
                Invoice.PackageQuotes(FilePath, Quotes, m_oAppObject.User, m_oDA, m_oAppConfig, AvailableReportOptions, m_oAppObject);
            }
        }

        /// <summary>
        /// Raised by the shared viewer while this instance is subscribed during
        /// PrintOrDisplayReport; the sender is assumed to be that viewer.
        /// </summary>
        private void OnInvoiceClosing(object sender, EventArgs e)
        {
            IReportViewerInterface Invoice = (IReportViewerInterface)sender;

            // Stores the viewer bounds as FormPrintReportCoordinates; the next display opens there.
            m_oAppObject.User.ApplicationPreferences.FormPrintReportCoordinates = new System.Drawing.Rectangle(Invoice.FormLocation.X, Invoice.FormLocation.Y, Invoice.FormSize.Width, Invoice.FormSize.Height);
        }

        /// <summary>
        /// Opens a fax form from the data the viewer was given before display. In the multi-quote
        /// path the ID passed on is Guid.Empty as a string and the quote number is empty.
        /// </summary>
        private void OnFaxReport(object sender, EventArgs e)
        {
            IReportViewerInterface Invoice = (IReportViewerInterface)sender;
            FormEditFax FaxForm = new FormEditFax(m_oFormIcon, m_oAppObject, Invoice.DataPath, Invoice.ReportName, Invoice.XMLDefinition, Invoice.RecordSetPattern, Invoice.AllActiveReports, FaxDataParentIDTypes.NoneSelected,
                Invoice.Quote, FAX_SUBJ_TEXT.Replace("###", Invoice.QuoteNumber), Invoice.LayoutType, Invoice.ScriptReferences, Invoice.ID.ToString(), null);
            FaxForm.ShowDialog(this.m_oFormParent);
        }

        /// <summary>
        /// Forwards the viewer's save request to this class's SaveQuote event and returns false
        /// when nobody subscribes. With several subscribers, the standard delegate call returns
        /// only the last one's result.
        /// </summary>
        private bool OnSaveQuote(clsQuotation oQuote)
        {
            bool SaveIt = false;

            if (SaveQuote != null)
            {
                SaveIt = SaveQuote(oQuote);
            }

            return SaveIt;
        }

        public event SaveQuoteHandler SaveQuote;

        /// <summary>
        /// Needs a non-null Quote, since its user quote number fills the subject. Manufacturers
        /// holding CanOnlyEmailReportsToUser skip the dialog, and an email is created to their own
        /// address. Its subject is, e.g., "Invoice - Q100" for report "Invoice" and quote number
        /// "Q100". Everyone else gets the fax dialog.
        /// </summary>
        private void FaxReport(clsQuotation Quote, string TempFilePath, string ReportName, string XMLDefinition, string RecordSetPattern, ActiveReportLayoutType LayoutType, ActiveReportList AllActiveReports, ActiveReportWrapper activeReport, string ReportID, AProgrammingPoints programmingPoints)
        {
            string TempFax = GenerateFilePath();

            using (FormEditFax FaxForm = new FormEditFax(m_oFormIcon, m_oAppObject, TempFilePath, ReportName, XMLDefinition, RecordSetPattern, AllActiveReports, FaxDataParentIDTypes.NoneSelected,
                Quote, FAX_SUBJ_TEXT.Replace("###", Quote.UserQuoteNumber), LayoutType, activeReport == null ? null : activeReport.ScriptReferences, ReportID, programmingPoints))
            {
                // Null on the file-based paths; set when faxing an already built report.
                FaxForm.ActiveReport = activeReport;

                if (m_oAppObject.User.Manufacturer && m_oAppObject.User.ValidateSecurity("CanOnlyEmailReportsToUser"))
                {
                    string Subject = string.Format("{0} - {1}", ReportName, Quote.QuoteNumber);
                    string Message = string.Format(CenterpointUIResources.Strings.AttachedIsTheReportNameForQuoteNumber, ReportName, m_oAppConfig.SystemNameRetailQuoteSingular, Quote.QuoteNumber);
                    FaxForm.CreateEmail(m_oAppObject.User.Email, Subject, m_oAppObject.AppConfig.EmailFromAddress, Message);
                }
                else
                {
                    FaxForm.ShowDialog(this.m_oFormParent);
                }
            }
        }

        /// <summary>
        /// Writes a Print history entry only when internal printing history is enabled and the user
        /// is a manufacturer. The report name goes into the note, with null stored as an empty
        /// string. The quote must not be null because its ID is read.
        /// </summary>
        private void AddPrintHistoryEntry(clsQuotation oQuote, string ReportName)
        {
            if (m_oAppObject != null && m_oAppObject.AppConfig.GenerateInternalPrintingHistory && m_oAppObject.User.Manufacturer)
            {
                HistoryEntry oEntry = new HistoryEntry();
                oEntry.ID = Guid.NewGuid();
                oEntry.QuoteID = oQuote.QuotationID;
                oEntry.HistoryAction = HistoryAction.Print;
                oEntry.Sequence = 1;
                oEntry.MachineID = m_oAppObject.User.MachineID;
                oEntry.UserName = m_oAppObject.User.UserName;
                oEntry.Note = (ReportName ?? string.Empty);

                m_oAppObject.RemoteDataAccessSQL.SaveQuoteHistory(oEntry);
            }
        }
    }
}
