/*
 * Implements the report viewer interface by delegating to ReportOutOfProcessLogic, so a report is
 * shown in a separate ReportViewer.exe process instead of this one. Initialize must be called
 * first. It stores the application object, quote and programming points, and it builds the base
 * arguments that every DisplayReport call starts from. DisplayReport records its inputs on the
 * instance and runs the display action in a fresh temp directory. It then copies the results file
 * back into properties such as PageCount, FormLocation, Signatures and TabletModeAction, raises
 * InvoiceClosing, and finally deletes the directory.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.IReportInterface;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using System.IO;
using WeltaRia.ProgrammingPoints;
using System.Drawing;

namespace ZALDETIA.Reporting
{
    public class ReportViewerOutOfProcess : IReportInterface.IReportViewerInterface
    {
        /// <summary>
        /// Report interface arguments object stored as a private variable
        /// </summary>
        private ReportViewerArgs m_oArgs;

        /// <summary>
        /// Set only by Initialize. DisplayReport reads them for the job, user and quote names, the
        /// signature sizes, the timeout and the debug path.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Type of ActiveReport being generated
        /// </summary>
        public ActiveReportLayoutType LayoutType { get; set; }

        /// <summary>
        /// Scripts for ScriptReport
        /// </summary>
        public List<ScriptReference> ScriptReferences { get; set; }

        public bool InTabletMode { get; set; }
        public TabletReportViewerAction TabletModeAction { get; set; }
        public string PDFLocation { get; set; }
        public List<SignedDocumentSignature> Signatures { get; set; }
        public bool QuoteIsReadOnly { get; set; }

        /// <summary>
        /// Show the report
        /// </summary>
        /// <param name="Path"></param>
        /// <param name="ReportName"></param>
        /// <param name="XMLDefinition"></param>
        /// <param name="RecordSetPattern"></param>
        /// <param name="AllActiveReports"></param>
        /// <returns></returns>
        public bool DisplayReport(string Path, string ReportName, string XMLDefinition, string RecordSetPattern, ActiveReportList AllActiveReports, ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences)
        {
            this.ReportName = ReportName;
            this.XMLDefinition = XMLDefinition;
            this.RecordSetPattern = RecordSetPattern;
            this.AllActiveReports = AllActiveReports;
            this.DataPath = Path;
            this.LayoutType = LayoutType;
            this.ScriptReferences = ScriptReferences;

            // argsClone starts as the same object as m_oArgs. The ref call then points argsClone
            // at a new object, so m_oArgs keeps the initial arguments and each later call starts
            // from them again.
            var argsClone = m_oArgs;
            bool bValue = false;
            // Each call gets its own random temp directory, which the finally block deletes after
            // the results have been read.
            string rootPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName());
            try
            {
                string jobName = (this.m_oQuote != null && this.m_oQuote.clientinfo != null) ? this.m_oQuote.clientinfo.JobName : string.Empty;
                string userName = (this.m_oAppObject != null && this.m_oAppObject.User != null) ? this.m_oAppObject.User.UserFullName : string.Empty;
                string quoteName = (this.m_oQuote != null) ? this.m_oQuote.QuotationName : string.Empty;

                // Signature sizes fall back to -1 when there is no application object. The debug
                // path and timeout below read AppConfig without such a check, so Initialize must
                // have been given an application object.
                int signatureWidth = this.m_oAppObject != null ? this.m_oAppObject.AppConfig.TouchQuoteSignatureWidth : -1;
                int signatureHeight = this.m_oAppObject != null ? this.m_oAppObject.AppConfig.TouchQuoteSignatureHeight : -1;
                string overridePath = !string.IsNullOrEmpty(m_oAppObject.AppConfig.DebugAppPath) ? m_oAppObject.AppConfig.DebugAppPath : null;

                // Display runs with printReportOnly false and showPrintDialog true. The current
                // FormLocation and FormSize are sent, so the child window opens where the previous
                // call's results left it.
                bValue = ReportOutOfProcessLogic.PerformReportActionOutOfProcess(ref argsClone, rootPath, Actions.Display,
                    Path, ReportName, XMLDefinition, RecordSetPattern, AllActiveReports, false, true, LayoutType, ScriptReferences, this.m_oAppObject.AppConfig.ActiveReportsTimeout,
                    this.FormLocation, this.FormSize, this.InTabletMode, jobName, userName, quoteName, this.QuoteNumber, signatureWidth, signatureHeight, this.TabletModeAction, this.QuoteIsReadOnly, overridePath);

                // When the child writes no results file, every result property keeps its previous
                // value and InvoiceClosing is not raised.
                if (System.IO.File.Exists(argsClone.ResultPath))
                {
                    ReportViewerResults results = ReportViewerResults.LoadXml(argsClone.ResultPath);
                    this.ReportPrinted = results.ReportIsPrinted;
                    this.ReportExported = results.ReportIsExported;
                    this.ReportViewed = results.ReportIsViewed;
                    this.PageCount = results.PageCount;
                    // The location and size read back here are sent again on the next
                    // DisplayReport call.
                    this.FormLocation = new Point(results.LocationX, results.LocationY);
                    this.FormSize = new Size(results.Width, results.Height);
                    // Signatures are rebuilt from parallel arrays read at the same index. The
                    // heights, widths, names, dates and types arrays must each have at least as
                    // many entries as SignatureData. If SignatureData is null, the previous
                    // Signatures list is kept.
                    if (results.SignatureData != null)
                    {
                        this.Signatures = new List<SignedDocumentSignature>();

                        for (int i = 0; i < results.SignatureData.Length; i++)
                        {
                            SignedDocumentSignature signature = new SignedDocumentSignature();
                            signature.height = results.SignatureHeights[i];
                            signature.width = results.SignatureWidths[i];
                            signature.image = results.SignatureData[i];
                            signature.Name = results.SignatureNames[i];
                            signature.SignatureDate = results.SignatureDates[i];
                            signature.SignatureType = (ZALDETIA.CommonLibrary.Quotation.WBCSignatureType)results.SignatureTypes[i];
                            this.Signatures.Add(signature);
                        }
                    }
                    this.PDFLocation = results.PDFLocation;
                    this.TabletModeAction = (TabletReportViewerAction)results.TabletModeAction;

                    // InvoiceClosing fires only after all result properties are updated, so
                    // handlers see the new values.
                    if (this.InvoiceClosing != null)
                    { this.InvoiceClosing(this, new EventArgs()); }
                }
            }
            finally
            {
                // Deletion errors are swallowed, so a leftover directory never changes the
                // returned value.
                try
                {
                    if (System.IO.Directory.Exists(rootPath))
                    {
                        System.IO.Directory.Delete(rootPath, true);
                    }
                }
                catch
                { }
            }

            return bValue;
        }

        /// <summary>
        /// Initialize the report viewer
        /// </summary>
        /// <param name="AppObject"></param>
        /// <param name="Quote"></param>
        /// <param name="ProgrammingPoints"></param>
        public void Initialize(ZALDETIA.ApplicationObject.clsApplicationObject AppObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints)
        {
            // Must run before DisplayReport. Calling it again replaces the stored objects and the
            // base arguments.
            this.m_oAppObject = AppObject;
            this.m_oQuote = Quote;
            this.m_oProgrammingPoints = ProgrammingPoints;

            // Initialize the Out of process arguments
            m_oArgs = ReportOutOfProcessLogic.InitializeOutOfProcessArguments(AppObject, Quote, ProgrammingPoints);
        }

        /// <summary>
        /// FormLocation and FormSize are both an input to DisplayReport and an output from it.
        /// </summary>
        public System.Drawing.Point FormLocation
        {
            get;
            set;
        }

        public System.Drawing.Size FormSize
        {
            get;
            set;
        }

        public bool AllowFax
        {
            get;
            set;
        }

        public bool ReportPrinted
        {
            get;
            set;
        }

        public bool ReportExported
        {
            get;
            set;
        }

        public bool ReportViewed
        {
            get;
            set;
        }

        /// <summary>
        /// Set from the results file's PageCount; it keeps its previous value when no results file
        /// is written.
        /// </summary>
        public int PageCount
        {
            get;
            set;
        }

        public string DataPath
        { get; set; }

        public string ReportName
        { get; set; }

        public string XMLDefinition
        { get; set; }

        public string RecordSetPattern
        { get; set; }

        public ActiveReportList AllActiveReports
        { get; set; }

        public Guid ID
        { get; set; }

        public string QuoteNumber
        { get; set; }

        public bool FaxReportOnly
        { get; set; }

        public ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
        { get; set; }

        #region EVENTS
        public event EventHandler InvoiceClosing;

        public event EventHandler FaxInvoice;

        public event SaveQuoteHandler SaveQuote;
        #endregion
    }
}
