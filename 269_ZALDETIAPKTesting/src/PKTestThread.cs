/*
 * Runs saved product-knowledge test cases in a separate worker process and folds each result back
 * into a Windows Forms list row. InitializeTestThreads fills the shared static settings, counters
 * and objects once, and the constructor throws until it has run. The constructor snapshots the app
 * object, testing settings and quote into instance fields. Start binary-serializes the instance to
 * a temp file and launches PKTestingWorker.exe on it, limited by a static process count. The
 * public ProcessTestCase rebuilds its inputs from the serialized strings and runs the configurator
 * comparisons. On process exit the file is read back, counters and session results are updated,
 * and per-client grouping may run on a BackgroundWorker.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// Serializable so Start can write the whole instance to a temp file with BinaryFormatter and
    /// Update_Results can read a copy back. Only instance fields without NonSerialized travel with
    /// it: the XML strings, the quote bytes, the client, brand, count and flag fields. Static
    /// fields are never part of a BinaryFormatter payload.
    /// </summary>
    [Serializable]
    public class PKTestThread : IDisposable
    {
        /// <summary>
        /// Assigned only through SetTargetThread, under a lock on this instance.
        /// </summary>
        [NonSerialized]
        Thread m_oTargetThread;

        /// <summary>
        /// Created anew by AfterExternalProcessThread for each grouping run.
        /// ProcessClientGroupingTestCase polls its CancellationPending and reports progress through
        /// it.
        /// </summary>
        [NonSerialized]
        BackgroundWorker m_oBackgroundWorker;
        /// <summary>
        /// Created with an initial count of zero and a maximum of one before each grouping run. It
        /// is released by RunWorkerCompleted on error or cancel, and by the worker method itself
        /// when its loop ends without cancellation.
        /// </summary>
        [NonSerialized]
        Semaphore m_oWorkerSemaphore;

        /// <summary>
        /// Selects the configurator ID in RunConfigurator. BOM and drawing output are only produced
        /// when it equals ConfiguratorTypes.lineItem.
        /// </summary>
        [NonSerialized]
        ConfiguratorTypes m_eType;
        /// <summary>
        /// Markup date handed to the configurator on the second run, the one with isFirstResult
        /// false. DateTime.MinValue until set.
        /// </summary>
        [NonSerialized]
        DateTime m_dtMarkupDate2 = DateTime.MinValue;
        /// <summary>
        /// Markup date handed to the configurator on the first run. The effective dates below
        /// follow the same split between the two runs.
        /// </summary>
        [NonSerialized]
        DateTime m_dtMarkupDate = DateTime.MinValue;
        [NonSerialized]
        DateTime m_dtEffectiveDate2 = DateTime.MinValue;
        [NonSerialized]
        DateTime m_dtEffectiveDate = DateTime.MinValue;
        /// <summary>
        /// Index of m_oLVI within its ListView, captured in Start and used by the event raisers to
        /// address the row; -1 until then. BinaryFormatter does not run field initializers, so in a
        /// deserialized copy this field is 0 rather than -1.
        /// </summary>
        [NonSerialized]
        int m_iProcessingIndex = -1;

        /// <summary>
        /// Sub-item positions within the test's ListViewItem. Status, name and runtime are the ones
        /// written or read in this class.
        /// </summary>
        private const int SUBITEM_STATUS = 0;
        private const int SUBITEM_GROUPID = 1;
        private const int SUBITEM_TESTID = 2;
        private const int SUBITEM_NAME = 3;
        private const int SUBITEM_RUNTIME = 4;
        private const int SUBITEM_MAXRUNTIME = 5;

        private const string sTotalOption = "Total Options ";
        private const string sExactMatches = "Exact Matches ";

        /// <summary>
        /// Process-wide cancel flag shared by every instance. Start skips the launch once it is
        /// true, Update_Results marks the row Canceled instead of reading results, and
        /// AfterExternalProcessThread starts no grouping. The grouping worker sets it when it sees
        /// a cancellation request.
        /// </summary>
        [NonSerialized]
        public static bool _bIsCancelled;
        /// <summary>
        /// When true and session info exists, Update_Results records each failure category into the
        /// session. It also flushes the buffered session results in batches.
        /// </summary>
        [NonSerialized]
        public static bool _bSavePKTestRunInfo;
        /// <summary>
        /// Filled by Update_Results with the finished case's PKTestID at the position given by
        /// field i.
        /// </summary>
        [NonSerialized]
        public static int?[] _iPKTestCaseIDs;
        /// <summary>
        /// Run-wide tallies shared across all instances. InitializeTestThreads seeds them;
        /// Update_Results, Update_ErrorMessage and AddFatalWorkerError raise them.
        /// AfterExternalProcessThread sends them to the UI through UpdateCounts.
        /// </summary>
        [NonSerialized]
        public static int _iErrorCount;
        /// <summary>
        /// Raised once for every case whose results Update_Results reads back, whether the case
        /// passes or fails.
        /// </summary>
        [NonSerialized]
        public static int _iTotalTestCases;
        /// <summary>
        /// Raised when bSuccess holds and the BOM, drawing and nomenclature flags all matched, even
        /// if the row is then painted yellow.
        /// </summary>
        [NonSerialized]
        public static int _iTotalTestCasesSuccess;
        /// <summary>
        /// Number of cases that had at least one PK conversion message; the total of those messages
        /// is kept in _iTotalPKAttributeErrorsCount.
        /// </summary>
        [NonSerialized]
        public static int _iTestCasePKAttributeErrorsCount;
        [NonSerialized]
        public static int _iTotalPKAttributeErrorsCount;
        /// <summary>
        /// Number of failed cases whose PK1 run found price errors; _iPricingErrorsCount sums those
        /// errors.
        /// </summary>
        [NonSerialized]
        public static int _iPricingErrorsInCasesCount;
        [NonSerialized]
        public static int _iPricingErrorsCount;
        /// <summary>
        /// Static, so it holds the outcome of the most recently finished case. Update_Results
        /// resets it to false and sets it to true only for a passing case when a group is
        /// configured. It is forwarded as ProcessGrouping and decides whether grouping reruns the
        /// configurator.
        /// </summary>
        [NonSerialized]
        public static bool bProcessGrouping;
        /// <summary>
        /// Session result collector. The result-adding calls check it for null first, but
        /// ProcessClientGroupingTestCase reads its ID without a check, so grouping needs it set.
        /// </summary>
        [NonSerialized]
        public static PKTestRunSessionInformation _oPKTestSessionInfo;
        /// <summary>
        /// Shared application object used for data access and configuration flags. Each constructor
        /// call stores its serialization in _oAppObjectXML.
        /// </summary>
        [NonSerialized]
        public static ZALDETIA.ApplicationObject.clsApplicationObject _oAppObject;
        /// <summary>
        /// String snapshot taken in the constructor and exposed through oAppObjectXML. A string
        /// field travels in the binary payload, while the static it comes from does not.
        /// </summary>
        private string _oAppObjectXML;
        [NonSerialized]
        public static PkTestingClass _oPKTestingClass;
        /// <summary>
        /// Snapshot of the shared testing settings, taken the same way and exposed through
        /// oPKTestingClassXML.
        /// </summary>
        private string _oPKTestingClassXML;
        [NonSerialized]
        public static ZALDETIA.CommonLibrary.Quotation.clsQuotation _oQuote;
        /// <summary>
        /// Binary snapshot of the shared quote, exposed through oQuoteBytes.
        /// </summary>
        private byte[] _oQuoteBytes;
        /// <summary>
        /// Live result of the in-process run. It is not serialized; the OnSerializing hook copies
        /// it into oResultDataXML so the reading side can rebuild it.
        /// </summary>
        [NonSerialized]
        public ResultData oResultData;

        /// <summary>
        /// Carries oResultData across the process boundary. Update_Results loads it into a fresh
        /// ResultData only when it is non-empty.
        /// </summary>
        public string oResultDataXML;
        /// <summary>
        /// Serialized PKTest for this case. The public ProcessTestCase and
        /// GenerateDefaultResultData(PKTestThread) load it without an emptiness check, and Dispose
        /// clears it.
        /// </summary>
        public string oPKtestXML;
        /// <summary>
        /// Serialized configurator settings for the first run; oCS2XML holds those for the second
        /// run. An empty string leaves ProcessTestCase with a default ConfiguratorStruct.
        /// </summary>
        public string oCSXML;
        public string oCS2XML;
        /// <summary>
        /// Passed by ref to the private ProcessTestCase, whose finally block sets it to an empty
        /// string whatever the outcome.
        /// </summary>
        public string sReportXML;
        public string sUnitXML;
        /// <summary>
        /// Client for every configurator run of the main test. Update_Results copies this
        /// instance's value onto the row's TagObject.
        /// </summary>
        public Guid gClientID;
        /// <summary>
        /// Filled by ref through CompareDataPricing during ProcessTestCase. Update_Results copies
        /// it onto the rebuilt ResultData as PK1PriceErrorsCount.
        /// </summary>
        public int iPK1PriceErrorsCount;
        public int iBrandID;
        /// <summary>
        /// Set by ProcessTestCase from its comparison outcome. On the launching side,
        /// oPKTestProcess_Exited overwrites it from the worker's exit code, where 1 means success.
        /// </summary>
        public bool bSuccess;
        /// <summary>
        /// Turns on nomenclature data collection in RunConfigurator and the comparisons in
        /// CompareNomenclatureWrapper. It also gates recording of nomenclature failures in
        /// Update_Results.
        /// </summary>
        public bool bRunNomenclatureTest;

        public delegate void ErrorOccuredHandler(Errorhandler.ErrorHandler ehError);
        [field: NonSerialized]
        public event ErrorOccuredHandler ErrorOccured;
        /// <summary>
        /// Raises ErrorOccured, then marks this row's status cell as Error in red through
        /// UpdateListViewItem, using m_iProcessingIndex. Application.DoEvents pumps pending window
        /// messages so the change can paint before control returns.
        /// </summary>
        protected virtual void OnErrorOccured(Errorhandler.ErrorHandler ehError)
        {
            if (this.ErrorOccured != null)
            {
                this.ErrorOccured(ehError);
            }

            if (this.UpdateListViewItem != null)
            {
                this.UpdateListViewItem(this.m_iProcessingIndex, SUBITEM_STATUS, "Error", Color.Red);
            }

            Application.DoEvents();
        }

        /// <summary>
        /// Color is nullable; callers pass null when only the status text changes.
        /// </summary>
        public delegate void UpdateListViewItemHandler(int Index, int SubItem, string Text, Color? Color);
        [field: NonSerialized]
        public event UpdateListViewItemHandler UpdateListViewItem;
        /// <summary>
        /// Raises UpdateListViewItem if anyone subscribed, then pumps window messages with
        /// Application.DoEvents.
        /// </summary>
        protected virtual void OnUpdateListViewItem(int Index, int SubItem, string Text, Color? Color)
        {
            if (this.UpdateListViewItem != null)
            {
                this.UpdateListViewItem(Index, SubItem, Text, Color);
            }

            Application.DoEvents();
        }

        /// <summary>
        /// Used in two shapes: a status text with the row ID and a null percentage, or empty text
        /// with an ID and a percentage. BackgroundWorker_ProgressChanged chooses between them.
        /// </summary>
        public delegate void UpdateResultsHandler(string Text, int ID, int? Percentage);
        [field: NonSerialized]
        public event UpdateResultsHandler UpdateResults;
        protected virtual void OnUpdateResults(string Text, int ID, int? Percentage)
        {
            if (this.UpdateResults != null)
            {
                this.UpdateResults(Text, ID, Percentage);
            }

            Application.DoEvents();
        }

        /// <summary>
        /// Carries the static tallies in this fixed order: errors, pricing errors, cases with
        /// pricing errors, cases with PK attribute errors, and total PK attribute errors.
        /// </summary>
        public delegate void UpdateCountsHandler(int ErrorCount, int PricingErrorsCount, int PricingErrorsInCasesCount, int TestCasePKAttributeErrorsCount, int TotalPKAttributeErrorsCount);
        [field: NonSerialized]
        public event UpdateCountsHandler UpdateCounts;
        protected virtual void OnUpdateCounts(int ErrorCount, int PricingErrorsCount, int PricingErrorsInCasesCount, int TestCasePKAttributeErrorsCount, int TotalPKAttributeErrorsCount)
        {
            if (this.UpdateCounts != null)
            {
                this.UpdateCounts(ErrorCount, PricingErrorsCount, PricingErrorsInCasesCount, TestCasePKAttributeErrorsCount, TotalPKAttributeErrorsCount);
            }

            Application.DoEvents();
        }


        /// <summary>
        /// Compares two product-search results through ProductSearchResultsControl. Total options
        /// are always compared; exact matches are compared too unless
        /// totalNumberOptionsCompareSelected is set. A null first argument yields a fixed "not
        /// mapped" message. Returns true only when the combined message ends up empty.
        /// </summary>
        private bool CompareDataNomenclature(NomenclaturePKTestResultData NomenclaturePKTestData, NomenclaturePKTestResultData comparedNomenclaturePKTestData, bool totalNumberOptionsCompareSelected, string pkTestLabel, string comparedPKTestLabel, out string nomenclatureErrors)
        {
            nomenclatureErrors = string.Empty;

            if (NomenclaturePKTestData != null)
            {
                ProductSearchResultsControl.TotalOptionsCompare(NomenclaturePKTestData, comparedNomenclaturePKTestData, pkTestLabel, comparedPKTestLabel, out nomenclatureErrors);

                // With the totals-only switch on, exact-match differences are never examined, so
                // they can't fail the comparison.
                if (!totalNumberOptionsCompareSelected)
                {
                    string exactMatchErrors;

                    ProductSearchResultsControl.ExactMatchesCompare(NomenclaturePKTestData, comparedNomenclaturePKTestData, pkTestLabel, comparedPKTestLabel, out exactMatchErrors);

                    if (!string.IsNullOrEmpty(exactMatchErrors))
                    {
                        // The newline goes in only between two non-empty parts, so a lone
                        // exact-match message has no leading break.
                        if (!string.IsNullOrEmpty(nomenclatureErrors))
                        {
                            nomenclatureErrors += Environment.NewLine;
                        }

                        nomenclatureErrors += exactMatchErrors;
                    }
                }
            }
            else
            {
                nomenclatureErrors = "The saved test data has not been mapped to the product search answers.  The Saved Product Search cannot be compared to PK 1 or PK 2." + Environment.NewLine + Environment.NewLine;
            }

            return string.IsNullOrEmpty(nomenclatureErrors);
        }

        /// <summary>
        /// Picks the pair of nomenclature results named by comparison and compares them. Nothing
        /// happens when bRunNomenclatureTest is off or the case was EDI-imported. The outcome is
        /// folded into data: NomenclatureMatches and NomenclatureErrors record any failure.
        /// </summary>
        private bool CompareNomenclatureWrapper(ref ResultData data, PKComparisonType comparison)
        {
            var result = false;

            // Nomenclature tests should not be used for EDI test cases.
            var comparisonSuccessful = false;

            if (this.bRunNomenclatureTest && !data.EDIImported)
            {
                // The totals-only switch comes from the shared testing settings, not from this
                // method's arguments.
                bool totalNumberOptionsCompareSelected = _oPKTestingClass.RunTotalOptionsNomenclatureCompare;
                string comparisonMessage = string.Empty;

                switch (comparison)
                {
                    case PKComparisonType.SavedTestCaseVsPK1:
                        comparisonSuccessful = CompareDataNomenclature(data.SavedNomenclaturePKTestData, data.PK1NomenclaturePKTestData, totalNumberOptionsCompareSelected, "Saved Product Search", "PK 1", out comparisonMessage);
                        break;
                    case PKComparisonType.SavedTestCaseVsPK2:
                        comparisonSuccessful = CompareDataNomenclature(data.SavedNomenclaturePKTestData, data.PK2NomenclaturePKTestData, totalNumberOptionsCompareSelected, "Saved Product Search", "PK 2", out comparisonMessage);
                        break;
                    case PKComparisonType.PK1VsPK2:
                        comparisonSuccessful = CompareDataNomenclature(data.PK1NomenclaturePKTestData, data.PK2NomenclaturePKTestData, totalNumberOptionsCompareSelected, "PK 1", "PK 2", out comparisonMessage);
                        break;
                }

                // NomenclatureMatches acts as a first-failure latch. The first failure clears it
                // and appends its message as is; once it is false, each later failure is appended
                // after two newlines.
                if (data.NomenclatureMatches)
                {
                    data.NomenclatureMatches = comparisonSuccessful;

                    if (!comparisonSuccessful)
                    {
                        data.NomenclatureErrors += comparisonMessage;
                    }
                }
                else if (!comparisonSuccessful)
                {
                    data.NomenclatureErrors += Environment.NewLine + Environment.NewLine + comparisonMessage;
                }
            }

            return result;
        }

        /// <summary>
        /// Runs after a case's results have been applied. It first sends the static counts to the
        /// UI. Then, unless cancelled and only when a group with at least one client ID is
        /// configured, it starts a BackgroundWorker that handles the case once per client.
        /// ProcessGrouping becomes processFullGrouping: when it is false each client still gets a
        /// saved row, but no configurator run.
        /// </summary>
        private void AfterExternalProcessThread(bool ProcessGrouping, PKTest PKTest, ConfiguratorStruct CS)
        {
            this.OnUpdateCounts(_iErrorCount, _iPricingErrorsCount, _iPricingErrorsInCasesCount, _iTestCasePKAttributeErrorsCount, _iTotalPKAttributeErrorsCount);

            if (!_bIsCancelled && _oPKTestingClass.Group != null && _oPKTestingClass.Group.ClientIDs.Count > 0)
            {
                // A new semaphore for each grouping run, starting at zero with a maximum of one.
                m_oWorkerSemaphore = new Semaphore(0, 1);

                m_oBackgroundWorker = new BackgroundWorker();
                m_oBackgroundWorker.WorkerReportsProgress = true;
                m_oBackgroundWorker.WorkerSupportsCancellation = true;

                // Packed in the order ProcessClientGroupingTestCaseThread unpacks them: client
                // IDs, test, configurator settings, grouping flag.
                object[] oArguments = new object[] { _oPKTestingClass.Group.ClientIDs, PKTest, CS, ProcessGrouping };
                m_oBackgroundWorker.DoWork += new DoWorkEventHandler(ProcessClientGroupingTestCaseThread);
                m_oBackgroundWorker.ProgressChanged += new ProgressChangedEventHandler(BackgroundWorker_ProgressChanged);
                m_oBackgroundWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(BackgroundWorker_RunWorkerCompleted);
                // RunWorkerAsync returns at once and DoWork runs on a thread-pool thread; the
                // DoEvents call lets the UI process messages meanwhile.
                m_oBackgroundWorker.RunWorkerAsync(oArguments);
                Application.DoEvents();
            }
        }

        /// <summary>
        /// Stores the thread under lock(this), so code that locks the same instance reads a
        /// consistent value.
        /// </summary>
        private void SetTargetThread(Thread target)
        {
            lock (this)
            {
                this.m_oTargetThread = target;
            }
        }

        #region PostProcessing worker

        /// <summary>
        /// Maps the three worker outcomes onto the row. An exception is reported through
        /// OnErrorOccured, which also marks the row Error. Cancellation marks the row Canceled. A
        /// normal finish sends "Finished" for the result's ID. The semaphore is released here only
        /// for error and cancel; a normal run releases it inside the worker.
        /// </summary>
        private void BackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Error != null)
            {
                Errorhandler.ErrorHandler ehError = new ZALDETIA.Errorhandler.ErrorHandler(e.Error);
                this.OnErrorOccured(ehError);
                m_oWorkerSemaphore.Release();
            }
            else if (e.Cancelled)
            {
                this.OnUpdateListViewItem(this.m_iProcessingIndex, SUBITEM_STATUS, "Canceled", null);
                m_oWorkerSemaphore.Release();
            }
            else
            {
                // Reading e.Result is valid only because the error and cancel cases were handled
                // first; RunWorkerCompletedEventArgs.Result throws in those cases.
                var data = (ResultData)e.Result;
                this.OnUpdateResults("Finished", data.ID, null);
                // Only the status that Update_Results set for grouped cases is replaced, so a row
                // already showing ERROR or Canceled keeps its text.
                if (this.m_oLVI.SubItems[SUBITEM_STATUS].Text == "Processing groups...")
                {
                    this.OnUpdateListViewItem(this.m_iProcessingIndex, SUBITEM_STATUS, "OK", null);
                }
            }
        }

        /// <summary>
        /// ReportProgress is used in two shapes. When UserState parses as an integer it is a row ID
        /// and the percentage slot holds a processed-client count: (3, 42) sends id 42 with value
        /// 3. Otherwise UserState is a status text and the percentage slot holds the row ID: (42,
        /// "Generating...") sends that text for id 42 with no percentage. A value of int.MinValue
        /// is ignored.
        /// </summary>
        private void BackgroundWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            if (e.ProgressPercentage != int.MinValue)
            {
                int id = 0;

                if (int.TryParse(e.UserState.ToString(), out id))
                {
                    this.OnUpdateResults(string.Empty, id, e.ProgressPercentage);
                }
                else
                {
                    this.OnUpdateResults(e.UserState.ToString(), e.ProgressPercentage, null);
                }
            }
        }

        /// <summary>
        /// DoWork handler. It unpacks the argument array in the order AfterExternalProcessThread
        /// built it and stores the returned ResultData in e.Result for RunWorkerCompleted.
        /// </summary>
        private void ProcessClientGroupingTestCaseThread(object sender, DoWorkEventArgs e)
        {
            object[] arguments = (object[])e.Argument;

            e.Result = ProcessClientGroupingTestCase((HashSet<Guid>)arguments[0], (PKTest)arguments[1], (ConfiguratorStruct)arguments[2], (bool)arguments[3], e);
        }

        /// <summary>
        /// Loops over the client IDs. For each one it builds a session client row for this test,
        /// optionally reruns the configurator as that client, and saves the row immediately.
        /// Progress is reported before and after each client. A pending cancellation sets e.Cancel
        /// and the static cancel flag and ends the loop. The running ClientGroupingProcessedCount
        /// lives on the returned ResultData.
        /// </summary>
        private ResultData ProcessClientGroupingTestCase(HashSet<Guid> clientIDs, PKTest pkTest, ConfiguratorStruct configStruct, bool processFullGrouping, DoWorkEventArgs e)
        {
            ResultData oReturnValue;
            // Reuses oResultData only when a row index is set and the field is non-null. Otherwise
            // the count and ID start from a new ResultData.
            if (m_iProcessingIndex >= 0 && oResultData != null)
            {
                oReturnValue = oResultData;
            }
            else
            {
                oReturnValue = new ResultData();
            }

            Dictionary<string, System.Collections.Generic.List<AttributeChange>> attributeChanges = new Dictionary<string, System.Collections.Generic.List<AttributeChange>>();
            PKTestSessionClientResultList pkTestSessionClientResultList = new PKTestSessionClientResultList();

            // Read once before the loop. RunConfigurator later overwrites pkTest.BrandID with the
            // brand on its output, but this copy stays fixed for all clients.
            var brandId = pkTest.BrandID;
            foreach (var clientID in clientIDs)
            {
                if (!m_oBackgroundWorker.CancellationPending)
                {
                    // The client name is trimmed only for the status message; a null or empty name
                    // is used as is.
                    var clientName = _oAppObject.DataAccess.GetClientName(clientID);
                    if (!string.IsNullOrEmpty(clientName))
                        clientName = clientName.Trim();

                    var statusMessage = $"Generating and saving test results for {_oAppObject.AppConfig.SystemNameClientSingular.ToLower()} {clientName}...";
                    m_oBackgroundWorker.ReportProgress(oReturnValue.ClientGroupingProcessedCount, oReturnValue.ID);
                    m_oBackgroundWorker.ReportProgress(oReturnValue.ID, statusMessage);

                    // Every row starts unavailable with an empty message; only a full run without
                    // errors can set IsAvailable.
                    PKTestSessionClientResult pkTestSessionClientResult = new PKTestSessionClientResult
                    {
                        SessionID = _oPKTestSessionInfo.ID,
                        TestCaseID = pkTest.PKTestID,
                        ClientID = clientID,
                        IsAvailable = false,
                        Message = string.Empty,
                    };

                    // A fresh default result for each client keeps one client's conversion errors
                    // out of the next client's message.
                    ResultData resultData = GenerateDefaultResultData(pkTest);

                    if (processFullGrouping)
                    {
                        var isErrorOccurred = false;
                        // Reruns the test as this client with the test's own PKVersion and
                        // isFirstResult true. So the first date pair applies and the PK1 fields of
                        // resultData are filled.
                        var resultClientMaster = RunConfigurator(pkTest, configStruct, pkTest.PKVersion, ref resultData, true, ref isErrorOccurred, clientID, brandId);
                        // Computed even when the run reported an error, so the message built below
                        // can still list attribute differences.
                        attributeChanges = UnitConfigurationComparisonHelper.GetAttributeChanges(pkTest.UnitConfiguration, resultClientMaster.UnitConfiguration, false);

                        if (!isErrorOccurred)
                        {
                            pkTestSessionClientResult.IsAvailable = true;
                            pkTestSessionClientResult.Price = Math.Round(Convert.ToDecimal(GetPrice(resultClientMaster)), 2, MidpointRounding.AwayFromZero);
                            pkTestSessionClientResult.PriceMods = CommonFunctions.GetPriceMods(resultClientMaster);

                            // Any changed attribute whose old value was flagged editable marks the
                            // client as unavailable and stops both loops. Changes with no editable
                            // flag, or a false one, leave availability alone.
                            var isClientSpecificDataAvailable = true;
                            foreach (var attributeChangeList in attributeChanges)
                            {
                                foreach (AttributeChange attributeChange in attributeChangeList.Value)
                                {
                                    if (attributeChange.OldValueEditable.HasValue)
                                    {
                                        if (attributeChange.OldValueEditable.Value)
                                        {
                                            pkTestSessionClientResult.IsAvailable = false;
                                            isClientSpecificDataAvailable = false;
                                            break;
                                        }
                                    }
                                }

                                if (!isClientSpecificDataAvailable) { break; }
                            }
                        }

                        // Optional hook set through InitializeTestThreads. Its attributes are
                        // copied onto the row only when the hook call returns true; a null hook
                        // skips this step.
                        if (m_oProgrammingPoints != null)
                        {
                            WeltaRia.ProgrammingPoints.ProcessingPKTestCaseGroupingSettings processingPKTestCaseGroupingSettings = new WeltaRia.ProgrammingPoints.ProcessingPKTestCaseGroupingSettings(_oAppObject, resultClientMaster);
                            if (m_oProgrammingPoints.ProcessingPKTestCaseGrouping(processingPKTestCaseGroupingSettings))
                            {
                                pkTestSessionClientResult.Attributes = processingPKTestCaseGroupingSettings.Attributes;
                            }
                        }
                    }

                    // The message combines the client's attribute differences with fatal
                    // conversion errors: the client's own when it has any, otherwise those on
                    // oReturnValue.
                    pkTestSessionClientResult.Message = BuildClientResultMessage(attributeChanges, oReturnValue, resultData);
                    pkTestSessionClientResultList.Add(pkTestSessionClientResult);

                    // The list is saved and cleared inside the loop, so each call writes one
                    // client row, and rows already written stay saved if a later client throws.
                    _oAppObject.PKTestDataAccess.SavePKTestSessionClientResults(pkTestSessionClientResultList);
                    pkTestSessionClientResultList.Clear();

                    oReturnValue.ClientGroupingProcessedCount += 1;
                    m_oBackgroundWorker.ReportProgress(oReturnValue.ClientGroupingProcessedCount, oReturnValue.ID);
                    m_oBackgroundWorker.ReportProgress(oReturnValue.ID, statusMessage);
                }
                else
                {
                    // Cancellation reaches the BackgroundWorker through e.Cancel and every
                    // instance through the static flag, which also stops Start from launching more
                    // processes.
                    e.Cancel = true;
                    _bIsCancelled = true;
                    break;
                }
            }

            // A last progress report with the final count. The semaphore is released only for a
            // run that was not cancelled; RunWorkerCompleted covers the cancel and error paths.
            m_oBackgroundWorker.ReportProgress(oReturnValue.ClientGroupingProcessedCount, oReturnValue.ID);
            if (!e.Cancel)
            {
                m_oWorkerSemaphore.Release();
            }
            return oReturnValue;
        }

        #endregion

        /// <summary>
        /// Builds an XML fragment rooted at Messages with up to two sections: AttributeDifferences,
        /// holding each change's raw serialization, and PKConversionErrors, holding one Error
        /// element per fatal message. Fatal messages come from the client result when it has any,
        /// otherwise from the base result. If neither section was written, the method returns an
        /// empty string rather than a bare Messages element.
        /// </summary>
        private string BuildClientResultMessage(Dictionary<string, System.Collections.Generic.List<AttributeChange>> AttributeChanges, ResultData BaseResult, ResultData ClientResult)
        {
            Dictionary<PKConversionErrorLevels, System.Collections.Generic.List<string>> pkConversionErrorsDictionary;
            bool hasMessages = false;
            StringBuilder stringBuilder = new StringBuilder();
            using (XmlWriter xmlWriter = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings()))
            {
                xmlWriter.WriteStartElement("Messages");
                // Compare all attribute differences
                if (AttributeChanges.Count > 0)
                {
                    hasMessages = true;
                    xmlWriter.WriteStartElement("AttributeDifferences");
                    foreach (var attributeChangeList in AttributeChanges)
                    {
                        foreach (AttributeChange attributeChange in attributeChangeList.Value)
                        {
                            // WriteRaw inserts each change's serialization unchanged, so that text
                            // has to be well-formed XML already; the writer does not escape it.
                            xmlWriter.WriteRaw(attributeChange.GetSerialization());
                        }
                    }
                    xmlWriter.WriteEndElement();
                }

                // MessageCount only creates keys for levels that actually occur, so a missing
                // FatalError key means there were no fatal messages.
                if (ClientResult.PKConverionErrorDictionary.ContainsKey(PKConversionErrorLevels.FatalError) && ClientResult.PKConverionErrorDictionary[PKConversionErrorLevels.FatalError].Count > 0)
                {
                    pkConversionErrorsDictionary = ClientResult.PKConverionErrorDictionary;
                }
                else
                {
                    pkConversionErrorsDictionary = BaseResult.PKConverionErrorDictionary;
                }
                if (pkConversionErrorsDictionary.ContainsKey(PKConversionErrorLevels.FatalError) && pkConversionErrorsDictionary[PKConversionErrorLevels.FatalError].Count > 0)
                {
                    hasMessages = true;
                    xmlWriter.WriteStartElement("PKConversionErrors");
                    foreach (string pkConversionError in pkConversionErrorsDictionary[PKConversionErrorLevels.FatalError])
                    {
                        xmlWriter.WriteStartElement("Error");
                        xmlWriter.WriteString(pkConversionError);
                        xmlWriter.WriteEndElement();
                    }
                    xmlWriter.WriteEndElement();
                }

                xmlWriter.WriteEndElement();
                xmlWriter.Flush();
                xmlWriter.Close();
            }
            // Replacing the builder discards the empty Messages element, so a client with nothing
            // to report stores an empty message.
            if (hasMessages == false)
            {
                stringBuilder = new StringBuilder();
            }
            return stringBuilder.ToString();
        }

        /// <summary>
        /// Seeds a ResultData with the saved expectations from the test: BOM, drawing, mods,
        /// prices, EDI flag and saved product-search data. It adds export switches from the app
        /// configuration, leaving the PK1 and PK2 fields for the configurator runs to fill. The
        /// group name is looked up through data access, so _oAppObject must be set.
        /// </summary>
        private ResultData GenerateDefaultResultData(PKTest pkTest)
        {
            ResultData oReturnValue = new ResultData();

            oReturnValue.ID = pkTest.PKTestID;
            oReturnValue.GroupID = pkTest.PKTestGroupID;
            oReturnValue.GroupName = _oAppObject.PKTestDataAccess.GetPKTestGroup(oReturnValue.GroupID).Name;
            oReturnValue.BomSavedResult = pkTest.BOMNative;
            oReturnValue.DrawingSavedResult = pkTest.DrawingNative;
            oReturnValue.alMods = pkTest.PriceMods;
            oReturnValue.alCustomerMods = pkTest.PriceModsCustomer;
            oReturnValue.SavedPrice = pkTest.Price;
            oReturnValue.SavedPriceCustomer = pkTest.PriceCustomer;
            oReturnValue.IncludeGroupInformationWithPriceModsOnExport = _oAppObject.AppConfig.IncludeGroupInformationWithPriceModsOnExport;
            oReturnValue.ExportErrorsAsDiscreteRows = _oAppObject.AppConfig.PKTestsCSVExportErrorsAsDiscreteRows;
            oReturnValue.IncludeErrorDetailsInExport = _oAppObject.AppConfig.PKTestsCSVExportIncludeErrorDetails;
            oReturnValue.EDIImported = pkTest.EDIImported;
            oReturnValue.SavedNomenclaturePKTestData = pkTest.NomenclaturePKTestData;

            return oReturnValue;
        }
        /// <summary>
        /// Rebuilds the PKTest from another instance's oPKtestXML and delegates to the private
        /// overload; the shared app object must already be set in this process.
        /// </summary>
        public ResultData GenerateDefaultResultData(PKTestThread opkTestArgs)
        {
            PKTest pktest = new PKTest();
            pktest.LoadSerialization(opkTestArgs.oPKtestXML);
            return GenerateDefaultResultData(pktest);
        }
        /// <summary>
        /// Runs the configurator with PK version 1. If that run reports an error, the case fails
        /// and a fatal session result is logged. Otherwise, when CompareSavedData is on, the output
        /// is compared with the saved test. When ComparePKVersions is on, version 2 also runs and
        /// its output is compared with the PK1 output; this happens even after a PK1 error.
        /// Exceptions are caught, stored in PricingMessage, logged, and make the result false.
        /// </summary>
        private bool ProcessTestCase(PKTest pkTest, ref string reportXML, ref string unitXML, ref ResultData resultData, Guid clientID, ConfiguratorStruct configStruct, ConfiguratorStruct configStruct2, ref int pk1PriceErrorsCount, int brandID)
        {
            bool oReturnValue = true;
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM = null;

            try
            {
                bool bErrorHasOccurred = false;
                // isFirstResult true stores the outputs in the PK1 fields of resultData and uses
                // the first date pair.
                LIM = RunConfigurator(pkTest, configStruct, _oPKTestingClass.PKVersion1, ref resultData, true, ref bErrorHasOccurred, clientID, brandID);
                if (bErrorHasOccurred)
                {
                    if (_oPKTestSessionInfo != null)
                    {
                        _oPKTestSessionInfo.AddFatalResult(resultData.ErrorMessage, false, pkTest);
                    }

                    oReturnValue = false;
                }
                else
                {
                    //check to see if the PKTest results match the saved pkTest result
                    if (_oPKTestingClass.CompareSavedData)
                    {

                        //Check to see if result data match
                        bErrorHasOccurred = CompareData(pkTest, LIM, ref resultData, ref pk1PriceErrorsCount);
                        if (bErrorHasOccurred)
                            oReturnValue = false;

                    }
                }

                //check to see if the pkTest results match another configurator
                if (_oPKTestingClass.ComparePKVersions)
                {
                    ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM2 = null;
                    bErrorHasOccurred = false;
                    // The second run writes the PK2 fields, uses the second date pair and shares
                    // resultData with the first run. RunConfigurator resets
                    // PKConversionErrorsCount to zero at its start, so after this call the count
                    // covers the PK2 run only.
                    LIM2 = RunConfigurator(pkTest, configStruct2, _oPKTestingClass.PKVersion2, ref resultData, false, ref bErrorHasOccurred, clientID, brandID);
                    if (bErrorHasOccurred)
                    {
                        if (_oPKTestSessionInfo != null)
                        {
                            _oPKTestSessionInfo.AddFatalResult(resultData.ErrorMessage, false, pkTest);
                        }
                    }

                    // Run the nomenclature compare for the saved test case vs. PK2.
                    var nomenclatureErrorHasOccurred = false;
                    // The saved-versus-PK2 nomenclature comparison runs only when saved-data
                    // comparison is enabled as well.
                    if (this.bRunNomenclatureTest && _oPKTestingClass.ComparePKVersions && _oPKTestingClass.CompareSavedData)
                    {
                        nomenclatureErrorHasOccurred = CompareNomenclatureWrapper(ref resultData, PKComparisonType.SavedTestCaseVsPK2);
                    }

                    //Check to see if result data match
                    bErrorHasOccurred = CompareData(LIM, LIM2, ref resultData);
                    if (bErrorHasOccurred || nomenclatureErrorHasOccurred)
                        oReturnValue = false;


                    LIM2 = null;
                }
            }
            catch (Exception ex)
            {
                // The full exception text, stack trace included, goes into PricingMessage. When
                // run info is saved, Update_Results later records that text as a pricing result.
                resultData.PricingMessage = ex.ToString();
                oReturnValue = false;
                if (_oPKTestSessionInfo != null)
                {
                    _oPKTestSessionInfo.AddFatalResult(ex.ToString(), false, pkTest);
                }
            }
            finally
            {
                // reportXML is reset to empty on every path, success, failure or exception.
                reportXML = string.Empty;
                LIM = null;

            }

            return oReturnValue;
        }

        /// <summary>
        /// Entry point that needs only the serialized fields and the shared statics. It rebuilds
        /// both configurator settings, using defaults when their XML is empty, and the PKTest. It
        /// then runs the private overload, leaving bSuccess, oResultData and iPK1PriceErrorsCount
        /// set for serialization back to the caller.
        /// </summary>
        public void ProcessTestCase()
        {
            ConfiguratorStruct CS = new ConfiguratorStruct();
            if (!string.IsNullOrEmpty(this.oCSXML))
            {
                CS.LoadSerialization(this.oCSXML);
            }

            ConfiguratorStruct CS2 = new ConfiguratorStruct();
            if (!string.IsNullOrEmpty(this.oCS2XML))
            {
                CS2.LoadSerialization(this.oCS2XML);
            }

            PKTest PKTest = new PKTest();
            PKTest.LoadSerialization(this.oPKtestXML);
            bSuccess = ProcessTestCase(PKTest, ref sReportXML, ref sUnitXML, ref oResultData, gClientID, CS, CS2, ref iPK1PriceErrorsCount, iBrandID);
        }

        /// <summary>
        /// Writes a PKTestResult XML document for one case. It holds the IDs, group, name, comment
        /// and error text, the pricing and conversion error counts and messages, the product-search
        /// section, the BOM and drawing match flags, and the conformance-rule XML for both runs.
        /// Empty pricing and conversion messages are written as "No Errors".
        /// </summary>
        private string CreateReportXML(PKTest pkTest, ResultData resultData)
        {
            var stringBuilder = new StringBuilder();
            using (var xmlWriter = XmlWriter.Create(stringBuilder, XmlSettingHelper.GetSettings()))
            {
                // Testcase Info
                xmlWriter.WriteStartElement("PKTestResult");
                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteString(pkTest.PKTestID.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("GroupID");
                xmlWriter.WriteString(pkTest.PKTestGroupID.ToString());
                xmlWriter.WriteEndElement();
                xmlWriter.WriteElementString("GroupName", resultData.GroupName);
                xmlWriter.WriteStartElement("DisplayName");
                xmlWriter.WriteString(pkTest.Name);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("Comment");
                xmlWriter.WriteString(pkTest.Comment);
                xmlWriter.WriteEndElement();
                xmlWriter.WriteStartElement("ErrorMessage");
                xmlWriter.WriteString(resultData.ErrorMessage);
                xmlWriter.WriteEndElement();
                // A null PricingErrors list is reported as a count of 0.
                xmlWriter.WriteElementString("PricingErrorsCount", resultData.PricingErrors == null ? "0" : resultData.PricingErrors.Count.ToString());
                xmlWriter.WriteElementString("PKConversionErrorsCount", resultData.PKConversionErrorsCount.ToString());

                string pricingErrorMessage = string.Empty;
                if (!string.IsNullOrEmpty(resultData.PricingMessage))
                {
                    pricingErrorMessage = resultData.PricingMessage;
                }
                else
                {
                    pricingErrorMessage = "No Errors";
                }
                xmlWriter.WriteElementString("PricingErrorMessage", pricingErrorMessage);

                string pKConversionErrorMessage = string.Empty;
                // Conversion errors are stored as XML; each parsed entry's Value becomes one line
                // of the message, with newlines only between entries.
                if (!string.IsNullOrEmpty(resultData.PKConversionErrors))
                {
                    foreach (PKConversionError pkConversionError in CompareAttributesDataHelper.BuildPKConversionErrorListFromXML(resultData.PKConversionErrors))
                    {
                        if (pKConversionErrorMessage.Length > 0)
                        {
                            pKConversionErrorMessage += Environment.NewLine;
                        }

                        pKConversionErrorMessage += pkConversionError.Value;
                    }
                }
                else
                {
                    pKConversionErrorMessage = "No Errors";
                }
                xmlWriter.WriteElementString("PKConversionErrorMessage", pKConversionErrorMessage);
                // Product Search Error message
                using (StringReader stringReader = new System.IO.StringReader(CreateProductSearchErrorMessageXML(resultData)))
                {
                    using (XmlTextReader xtr = new XmlTextReader(stringReader))
                    {
                        xmlWriter.WriteNode(xtr, false);
                    }
                }

                // Bom Matches
                xmlWriter.WriteStartElement("BomMatches");
                xmlWriter.WriteString(resultData.BomMatches.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("DrawingMatches");
                xmlWriter.WriteString(resultData.DrawingMatches.ToString());
                xmlWriter.WriteEndElement();

                // Conformance rule results
                xmlWriter.WriteRaw(resultData.ConformanceRuleResultsPK1.GetReportXML("ConformanceRuleResultsPK1"));
                xmlWriter.WriteRaw(resultData.ConformanceRuleResultsPK2.GetReportXML("ConformanceRuleResultsPK2"));
                // End PKTestResult element
                xmlWriter.WriteEndElement();
                xmlWriter.Flush();
                xmlWriter.Close();
            }
            return stringBuilder.ToString();
        }

        /// <summary>
        /// Parses the accumulated NomenclatureErrors text and builds
        /// ProductSearchErrorMessage/ProductSearchResult. For each test-case name it appends a
        /// TestCaseName element, then a TotalOptions and an ExactMatches element. Each holds one
        /// child per message, or the text "No Errors". All names share the one ProductSearchResult
        /// element. For example, a name with two total-option errors and no exact-match errors
        /// yields two TotalOption children and an ExactMatches element reading "No Errors".
        /// </summary>
        private string CreateProductSearchErrorMessageXML(ResultData resultData)
        {
            XElement productSearchErrors;

            UnitTestProcess.ProductSearchErrorParser errorParser = new UnitTestProcess.ProductSearchErrorParser(resultData.NomenclatureErrors);
            XDocument productSearchErrorMessageXML = new XDocument();
            productSearchErrorMessageXML.Add(new XElement("ProductSearchErrorMessage"));

            productSearchErrorMessageXML.Element("ProductSearchErrorMessage").Add(new XElement("ProductSearchResult"));
            foreach (string testCaseName in errorParser.TotalOptionErrors.Keys)
            {
                var productSearchResultElement = productSearchErrorMessageXML.Element("ProductSearchErrorMessage").Element("ProductSearchResult");
                productSearchResultElement.Add(new XElement("TestCaseName", testCaseName));

                // Total Options Messages
                if (errorParser.TotalOptionErrors[testCaseName].Count == 0)
                {
                    productSearchErrors = new XElement("TotalOptions", "No Errors");
                }
                else
                {
                    productSearchErrors = new XElement("TotalOptions",
                        errorParser.TotalOptionErrors[testCaseName].Select(e => new XElement("TotalOption", e)));
                }
                productSearchResultElement.Add(productSearchErrors);

                // Exact Matches Messages
                if (errorParser.ExactMatchErrors[testCaseName].Count == 0)
                {
                    productSearchErrors = new XElement("ExactMatches", "No Errors");
                }
                else
                {
                    productSearchErrors = new XElement("ExactMatches",
                     errorParser.ExactMatchErrors[testCaseName].Select(e => new XElement("ExactMatch", e)));
                }
                productSearchResultElement.Add(productSearchErrors);
            }

            return productSearchErrorMessageXML.ToString();
        }


        /// <summary>
        /// Compares a PK1 run with the saved test. Pricing fills PricingErrors and PricingMessage,
        /// and also PricingMessageCustomer when customer list prices are enabled. Pricing is
        /// totals-only when so configured or for EDI cases, and any pricing text makes the return
        /// true. BOM and drawing checks are skipped for EDI cases and only clear their match flags.
        /// EDI cases compare unit attributes instead. Nomenclature, saved versus PK1, is compared
        /// last.
        /// </summary>
        private bool CompareData(PKTest pkTest, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM, ref ResultData resultData, ref int pk1PriceErrorsCount)
        {

            bool oReturnValue = false;

            if (_oPKTestingClass.RunPricingTest)
            {
                // If it's an EDI test, always compare totals only or we'll pull the modprice values in.
                bool totalsOnly = _oPKTestingClass.PricingTestTotalsOnly || resultData.EDIImported;

                // PricingErrors is replaced on each call, while PricingMessage is appended to, so
                // any text already in it also makes the return true.
                resultData.PricingErrors = new PricingErrorList();
                resultData.PricingMessage += CompareDataPricing(
                    pkTest, LIM, ref pk1PriceErrorsCount, totalsOnly, resultData.PricingErrors);
                if (resultData.PricingMessage.Length > 0)
                    oReturnValue = true;

                if (_oAppObject.AppConfig.UseCustomerListPrice == true)
                {
                    resultData.PricingMessageCustomer += CompareDataPricingCustomer(
                        pkTest, LIM, totalsOnly);
                    if (resultData.PricingMessageCustomer.Length > 0)
                        oReturnValue = true;
                }
            }
            if (_oPKTestingClass.RunBOMTest)
            {
                // BomMatches and DrawingMatches are only ever set to false here, never back to
                // true.
                if (!resultData.EDIImported &&
                    !BomHelpers.CompareDataBOM(resultData.BomSavedResult, resultData.BomPKResult1))
                    resultData.BomMatches = false;
            }
            if (_oPKTestingClass.RunDrawingTest)
            {
                if (!resultData.EDIImported &&
                    !CompareDataDrawing(resultData.DrawingSavedResult, resultData.DrawingPKResult1,
                    ref resultData.DrawingErrorMessage))
                    resultData.DrawingMatches = false;
            }

            if (resultData.EDIImported)
            {
                this.CompareAttributesData(pkTest.UnitConfiguration, LIM.UnitConfiguration, ref resultData);
            }

            // Compare the PK Nomenclature errors
            this.CompareNomenclatureWrapper(ref resultData, PKComparisonType.SavedTestCaseVsPK1);

            return oReturnValue;
        }

        /// <summary>
        /// Passes resultData by ref to CompareAttributesDataHelper.CompareUnits with the two unit
        /// configurations.
        /// </summary>
        public void CompareAttributesData(string firstUnit, string secondUnit, ref ResultData resultData)
        {
            CompareAttributesDataHelper.CompareUnits(firstUnit, secondUnit, ref resultData);
        }

        /// <summary>
        /// Appends a mismatch block for two totals under one of three tolerance modes. Range mode:
        /// the signed percent change from the first price to the second must lie within
        /// PricingTolTgtPriceLo..Hi; 100 to 103 is +3%, which fails a 0..2 range. Percentage mode:
        /// the absolute percent difference must not exceed PricingToleranceTotalPrice. Otherwise
        /// the absolute currency difference must not exceed that same tolerance. Range mode wins
        /// when both percentage flags are set.
        /// </summary>
        private void BuildPriceFailMsg(double firstPrice, double secondPrice, ref StringBuilder stringBuilder)
        {
            if (_oPKTestingClass.UsePercentages || _oPKTestingClass.UsePercentagesRange)
            {
                double difference = 0;

                if (_oPKTestingClass.UsePercentagesRange)
                {
                    // With a first price of 0 the division gives positive or negative infinity,
                    // which falls outside any finite range. When both prices are 0 it gives NaN,
                    // which fails both comparisons, so nothing is appended.
                    difference = ((secondPrice - firstPrice) / firstPrice) * 100;

                    if (difference < _oPKTestingClass.PricingTolTgtPriceLo ||
                        difference > _oPKTestingClass.PricingTolTgtPriceHi)
                    {
                        stringBuilder.Append("Price not within range");
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append("PK1 Generated Price : " + firstPrice.ToString());
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append("PK2 Generated Price : " + secondPrice.ToString());
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append(Environment.NewLine);
                    }
                }
                else
                {
                    // Example: first 200 and second 190 give |95 - 100| = 5, which passes a
                    // tolerance of 5 and fails one of 4.9.
                    difference = Math.Abs(((secondPrice / firstPrice) * 100) - 100);

                    if (difference > _oPKTestingClass.PricingToleranceTotalPrice)
                    {
                        stringBuilder.Append("Prices do not match");
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append("PK1 Generated Price : " + firstPrice.ToString());
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append("PK2 Generated Price : " + secondPrice.ToString());
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append(Environment.NewLine);
                    }
                }
            }
            else
            {
                // Example: 100 against 102 passes a tolerance of 2 and fails a tolerance of 1.5.
                if (!WithinTolerance(firstPrice, secondPrice, _oPKTestingClass.PricingToleranceTotalPrice))
                {
                    stringBuilder.Append("Prices do not match");
                    stringBuilder.Append(Environment.NewLine);
                    stringBuilder.Append(Environment.NewLine);
                    stringBuilder.Append("PK1 Generated Price : " + firstPrice.ToString());
                    stringBuilder.Append(Environment.NewLine);
                    stringBuilder.Append("PK2 Generated Price : " + secondPrice.ToString());
                    stringBuilder.Append(Environment.NewLine);
                    stringBuilder.Append(Environment.NewLine);
                }
            }
        }

        /// <summary>
        /// Uses the same three tolerance modes as BuildPriceFailMsg, with the price-mod limits
        /// PricingTolTgtModLo/Hi and PricingTolerancePriceMod. Each appended block names the mod
        /// and its line and adds one to priceFailureCount. The line number is printed as given:
        /// CompareDataPricing(LIM, LIM) passes zero-based positions, while the saved-test
        /// comparisons pass the one-based LineItemNumber.
        /// </summary>
        private void BuildModFailMsg(double firstPrice, double secondPrice, string priceModName, ref StringBuilder stringBuilder, int lineCount, ref int priceFailureCount)
        {
            if (_oPKTestingClass.UsePercentages || _oPKTestingClass.UsePercentagesRange)
            {
                double difference = 0;

                if (_oPKTestingClass.UsePercentagesRange)
                {
                    difference = ((secondPrice - firstPrice) / firstPrice) * 100;

                    if (difference < _oPKTestingClass.PricingTolTgtModLo ||
                        difference > _oPKTestingClass.PricingTolTgtModHi)
                    {
                        stringBuilder.Append("Price mod " + priceModName + "(Line " + lineCount + ") does not fall within the targeted range");
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append("Price mod value PK1 : " + firstPrice.ToString());
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append("Price mod value PK2 : " + secondPrice.ToString());
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append(Environment.NewLine);
                        priceFailureCount++;
                    }
                }
                else
                {
                    difference = Math.Abs(((secondPrice / firstPrice) * 100) - 100);

                    if (difference > _oPKTestingClass.PricingTolerancePriceMod)
                    {
                        stringBuilder.Append("Price mod " + priceModName + "(Line " + lineCount + ") does not match the value from PK2");
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append("Price mod value PK1 : " + firstPrice.ToString());
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append("Price mod value PK2 : " + secondPrice.ToString());
                        stringBuilder.Append(Environment.NewLine);
                        stringBuilder.Append(Environment.NewLine);
                        priceFailureCount++;
                    }
                }
            }
            else
            {
                if (!WithinTolerance(firstPrice, secondPrice, _oPKTestingClass.PricingTolerancePriceMod))
                {
                    stringBuilder.Append("Price mod " + priceModName + "(Line " + lineCount + ") does not match the value from PK2");
                    stringBuilder.Append(Environment.NewLine);
                    stringBuilder.Append(Environment.NewLine);
                    stringBuilder.Append("Price mod value PK1 : " + firstPrice.ToString());
                    stringBuilder.Append(Environment.NewLine);
                    stringBuilder.Append("Price mod value PK2 : " + secondPrice.ToString());
                    stringBuilder.Append(Environment.NewLine);
                    stringBuilder.Append(Environment.NewLine);
                    priceFailureCount++;
                }
            }
        }

        /// <summary>
        /// Tests one candidate mod against a reference value under the mod tolerance mode. On a hit
        /// it sets both flags and adds the candidate to matchedPriceModList so it can't be paired
        /// again; on a miss nothing changes. Range bounds are inclusive here, matching the strict
        /// out-of-range tests in BuildModFailMsg.
        /// </summary>
        private void CompareAndFindExactMatch(ref bool matchFound, ref bool exactMatchFound, ref ArrayList matchedPriceModList, ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceModToCompare, double priceForComparison)
        {
            // The candidate's Value string is parsed with the current culture and rounded to
            // cents. A non-numeric value throws FormatException.
            double priceMod = Math.Round(double.Parse(priceModToCompare.Value), 2, MidpointRounding.AwayFromZero);

            if (_oPKTestingClass.UsePercentages || _oPKTestingClass.UsePercentagesRange)
            {
                double difference = 0;

                if (_oPKTestingClass.UsePercentagesRange)
                {
                    // Example: reference 50 and candidate 52 give +4%, a match for a -5..5 range
                    // and a miss for 0..3.
                    difference = ((priceMod - priceForComparison) / priceForComparison) * 100;

                    if (difference <= _oPKTestingClass.PricingTolTgtModHi &&
                        difference >= _oPKTestingClass.PricingTolTgtModLo)
                    {
                        //selected pricing mod might not be the best match, but its withing the tolerance
                        //so we will use it
                        matchFound = true;
                        exactMatchFound = true;
                        matchedPriceModList.Add(priceModToCompare);
                    }
                }
                else
                {
                    difference = Math.Abs(((priceMod / priceForComparison) * 100) - 100);

                    if (difference <= _oPKTestingClass.PricingTolerancePriceMod)
                    {
                        matchFound = true;
                        exactMatchFound = true;
                        matchedPriceModList.Add(priceModToCompare);
                    }
                }
            }
            else
            {
                if (WithinTolerance(priceForComparison, priceMod, _oPKTestingClass.PricingTolerancePriceMod))
                {
                    matchFound = true;
                    exactMatchFound = true;
                    matchedPriceModList.Add(priceModToCompare);
                }
            }
        }

        /// <summary>
        /// Compares two configurator outputs line by line. Totals are rounded to cents and compared
        /// first. Unless totalsOnly, each PK1 mod is paired with an unused same-named mod on the
        /// PK2 line at the same position: first one within tolerance, else the first unused
        /// same-named mod, whose difference is reported. If neither exists, "not found in PK2" is
        /// noted. A second pass reports PK2 mods with no same-named PK1 partner. Line numbers in
        /// messages are zero-based.
        /// </summary>
        private string CompareDataPricing(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster firstLIM, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster secondLIM, bool totalsOnly)
        {
            StringBuilder message = new StringBuilder();

            double firstPrice = Math.Round(GetPrice(firstLIM), 2, MidpointRounding.AwayFromZero);
            double secondPrice = Math.Round(GetPrice(secondLIM), 2, MidpointRounding.AwayFromZero);
            if (firstPrice != secondPrice)
            {
                BuildPriceFailMsg(firstPrice, secondPrice, ref message);
            }
            else
            {
                // Equal rounded totals still produce a message in range mode when both bounds are
                // strictly negative or both strictly positive, because a zero change then lies
                // outside the range.
                if (_oPKTestingClass.UsePercentagesRange)
                {
                    if (_oPKTestingClass.PricingTolTgtPriceLo < 0 && _oPKTestingClass.PricingTolTgtPriceHi < 0 ||
                        _oPKTestingClass.PricingTolTgtPriceLo > 0 && _oPKTestingClass.PricingTolTgtPriceHi > 0)
                    {
                        BuildPriceFailMsg(firstPrice, secondPrice, ref message);
                    }
                }
            }

            if (!totalsOnly)
            {
                int count = 0;
                // One matched list spans all lines, so two PK1 mods named X need two distinct PK2
                // mods named X to both match.
                ArrayList matchedPriceModList = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem in firstLIM.LineItems)
                {
                    foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiers)
                    {
                        // The parse result is discarded; the call only makes a non-numeric PK1
                        // value throw before any matching starts.
                        float.Parse(priceMod.Value);
                        bool matchFound = false;
                        // PK1 lines with no PK2 line at the same position are skipped without a
                        // message.
                        if (secondLIM.LineItems.Count > count)
                        {
                            ZALDETIA.CommonLibrary.Quotation.clsLineItem secondLI = (ZALDETIA.CommonLibrary.Quotation.clsLineItem)secondLIM.LineItems[count];
                            GetPriceMods(secondLI.PricingModifiers, priceMod.Name);
                            bool exactMatchFound = false;

                            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceModToCompare in secondLI.PricingModifiers)
                            {
                                if (!matchedPriceModList.Contains(priceModToCompare) && priceMod.Name.ToUpper() == priceModToCompare.Name.ToUpper())
                                {
                                    this.CompareAndFindExactMatch(ref matchFound, ref exactMatchFound, ref matchedPriceModList, priceModToCompare, priceMod.ValueD);

                                    if (matchFound && exactMatchFound)
                                    {
                                        break;//matched best pick possible
                                    }
                                }
                            }

                            // Fallback pairing: the first unused same-named PK2 mod is taken as
                            // the counterpart and its value difference reported, so an
                            // out-of-tolerance mod is reported as different rather than missing.
                            if (!exactMatchFound)
                            {
                                foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceModToCompare in secondLI.PricingModifiers)
                                {
                                    if (!matchedPriceModList.Contains(priceModToCompare) && priceMod.Name.ToUpper() == priceModToCompare.Name.ToUpper())
                                    {
                                        int dummy = 0;
                                        BuildModFailMsg(Math.Round(priceMod.ValueD, 2, MidpointRounding.AwayFromZero), Math.Round(priceModToCompare.ValueD, 2, MidpointRounding.AwayFromZero), priceMod.Name, ref message, count, ref dummy);
                                        matchedPriceModList.Add(priceModToCompare);
                                        matchFound = true;
                                        break;
                                    }
                                }
                            }

                            // Reached only when the PK2 line has no unused mod with this name.
                            if (!matchFound)
                            {
                                message.Append("Price mod " + priceMod.Name + "(Line " + count + ") was not found in PK2");
                                message.Append(Environment.NewLine);
                            }

                        }
                    }
                    count++;
                }

                // The reverse pass starts over with an empty matched list and ignores values; it
                // checks only that each PK2 mod has a same-named PK1 mod on the same line. Unlike
                // the first pass, mods on PK2 lines beyond the end of PK1 are each reported.
                count = 0;
                matchedPriceModList = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem in secondLIM.LineItems)
                {
                    foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiers)
                    {
                        bool matchFound = false;

                        if (firstLIM.LineItems.Count > count)
                        {
                            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceModToCompare in ((ZALDETIA.CommonLibrary.Quotation.clsLineItem)firstLIM.LineItems[count]).PricingModifiers)
                            {
                                if (priceMod.Name.ToUpper() == priceModToCompare.Name.ToUpper() && !matchedPriceModList.Contains(priceModToCompare))
                                {
                                    matchedPriceModList.Add(priceModToCompare);
                                    matchFound = true;
                                    break;
                                }
                            }
                        }

                        if (!matchFound)
                        {
                            message.Append("Price mod " + priceMod.Name + "(Line " + count + ") was found in the output, but was not defined in the input");
                            message.Append(Environment.NewLine);
                        }
                    }
                    count++;
                }
            }

            return message.ToString();
        }

        /// <summary>
        /// Applies the same algorithm as CompareDataPricing to customer list prices and
        /// PricingModifiersCustomer. PK1 mod values are parsed from their Value strings with
        /// double.Parse rather than read from ValueD, so they follow the current culture's number
        /// format.
        /// </summary>
        private string CompareDataPricingCustomer(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster firstLIM, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster secondLIM, bool totalsOnly)
        {
            StringBuilder message = new StringBuilder();

            double firstCustomerPrice = Math.Round(GetPriceCustomer(firstLIM), 2, MidpointRounding.AwayFromZero);
            double secondCustomerPrice = Math.Round(GetPriceCustomer(secondLIM), 2, MidpointRounding.AwayFromZero);
            if (firstCustomerPrice != secondCustomerPrice)
            {
                BuildPriceFailMsg(firstCustomerPrice, secondCustomerPrice, ref message);
            }
            else
            {
                if (_oPKTestingClass.UsePercentagesRange)
                {
                    if (_oPKTestingClass.PricingTolTgtPriceLo < 0 && _oPKTestingClass.PricingTolTgtPriceHi < 0 ||
                        _oPKTestingClass.PricingTolTgtPriceLo > 0 && _oPKTestingClass.PricingTolTgtPriceHi > 0)
                    {
                        BuildPriceFailMsg(firstCustomerPrice, secondCustomerPrice, ref message);
                    }
                }
            }

            if (!totalsOnly)
            {
                int count = 0;
                ArrayList matchedPriceModList = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem in firstLIM.LineItems)
                {
                    foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiersCustomer)
                    {
                        float.Parse(priceMod.Value);
                        bool matchFound = false;
                        if (secondLIM.LineItems.Count > count)
                        {
                            ZALDETIA.CommonLibrary.Quotation.clsLineItem secondLI = (ZALDETIA.CommonLibrary.Quotation.clsLineItem)secondLIM.LineItems[count];
                            GetPriceMods(secondLI.PricingModifiersCustomer, priceMod.Name);
                            bool exactMatchFound = false;

                            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceModToCompare in secondLI.PricingModifiersCustomer)
                            {
                                if (!matchedPriceModList.Contains(priceModToCompare) && priceMod.Name.ToUpper() == priceModToCompare.Name.ToUpper())
                                {
                                    this.CompareAndFindExactMatch(ref matchFound, ref exactMatchFound, ref matchedPriceModList, priceModToCompare, double.Parse(priceMod.Value));

                                    if (matchFound && exactMatchFound)
                                    {
                                        break;//matched best pick possible
                                    }
                                }
                            }

                            if (!exactMatchFound)
                            {
                                foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceModToCompare in secondLI.PricingModifiersCustomer)
                                {
                                    if (!matchedPriceModList.Contains(priceModToCompare) && priceMod.Name.ToUpper() == priceModToCompare.Name.ToUpper())
                                    {
                                        int dummy = 0;
                                        BuildModFailMsg(Math.Round(double.Parse(priceMod.Value), 2, MidpointRounding.AwayFromZero), Math.Round(double.Parse(priceModToCompare.Value), 2, MidpointRounding.AwayFromZero), priceMod.Name, ref message, count, ref dummy);
                                        matchedPriceModList.Add(priceModToCompare);
                                        matchFound = true;
                                        break;
                                    }
                                }
                            }

                            if (!matchFound)
                            {
                                message.Append("Price mod " + priceMod.Name + "(Line " + count + ") was not found in PK2");
                                message.Append(Environment.NewLine);
                            }
                        }
                    }
                    count++;
                }

                count = 0;
                matchedPriceModList = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem in secondLIM.LineItems)
                {
                    foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiersCustomer)
                    {
                        bool matchFound = false;
                        if (firstLIM.LineItems.Count > count)
                        {
                            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceModToCompare in ((ZALDETIA.CommonLibrary.Quotation.clsLineItem)firstLIM.LineItems[count]).PricingModifiersCustomer)
                            {
                                if (priceMod.Name.ToUpper() == priceModToCompare.Name.ToUpper() && !matchedPriceModList.Contains(priceModToCompare))
                                {
                                    matchedPriceModList.Add(priceModToCompare);
                                    matchFound = true;
                                    break;
                                }
                            }
                        }
                        if (!matchFound)
                        {
                            message.Append("Price mod " + priceMod.Name + "(Line " + count + ") was found in the output, but was not defined in the input");
                            message.Append(Environment.NewLine);
                        }
                    }
                    count++;
                }
            }

            return message.ToString();
        }

        /// <summary>
        /// Compares a configurator output with the saved test case. It resets priceFailureCount,
        /// compares the rounded totals, and, unless totalsOnly, matches each saved mod to the line
        /// named by its one-based LineItemNumber. It then checks every output mod against the saved
        /// list. Failures append text to the returned message and usually add a PricingError as
        /// well: DifferentTotal, DifferentModValue, RemovedMod or AddedMod. The equal-total range
        /// case appends text only.
        /// </summary>
        private string CompareDataPricing(PKTest pkTest, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM, ref int priceFailureCount, bool totalsOnly, PricingErrorList errorList)
        {
            StringBuilder oReturnValue = new StringBuilder();
            StringBuilder tempString = new StringBuilder();

            priceFailureCount = 0;

            double pkResultPrice = Math.Round(GetPrice(LIM), 2, MidpointRounding.AwayFromZero);
            double savedPrice = Math.Round(pkTest.Price, 2, MidpointRounding.AwayFromZero);

            // Compare the total price
            if (pkResultPrice != savedPrice)
            {
                // With totalsOnly, a differing total counts as one failure. Otherwise the total is
                // not counted, and priceFailureCount comes only from mod failures.
                if (totalsOnly)
                    priceFailureCount = 1;
                //count will be updated later if not totalsonly
                BuildPriceFailMsg(savedPrice, pkResultPrice, ref tempString);
                oReturnValue.Append(tempString);
                // The PK value is passed before the saved value here, the reverse of the
                // BuildPriceFailMsg call just above.
                errorList.Add(new PricingError(
                    PricingErrorTypes.DifferentTotal, pkResultPrice, savedPrice, "", tempString.ToString()));
                // Setting Length to 0 empties tempString for reuse. It is the per-failure buffer
                // whose text goes both into the result and into the PricingError.
                tempString.Length = 0;
            }
            else
            {
                if (_oPKTestingClass.UsePercentagesRange)
                {
                    if (_oPKTestingClass.PricingTolTgtPriceLo < 0 && _oPKTestingClass.PricingTolTgtPriceHi < 0 ||
                        _oPKTestingClass.PricingTolTgtPriceLo > 0 && _oPKTestingClass.PricingTolTgtPriceHi > 0)
                    {
                        BuildPriceFailMsg(pkResultPrice, savedPrice, ref oReturnValue);
                    }
                }
            }
            //only compare price modifiers for non-totals-only tests.
            if (!totalsOnly)
            {
                //Check each mod in the saved test case
                ArrayList alModsMatched = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.PKTestPriceMod pkTestPriceMod in pkTest.PriceMods)
                {
                    double savedModValue = Math.Round(pkTestPriceMod.ModValue, 2, MidpointRounding.AwayFromZero);
                    bool foundMatch = false;
                    //has to be in the correct line item

                    if (LIM.LineItems.Count >= pkTestPriceMod.LineItemNumber)
                    {
                        ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem = (ZALDETIA.CommonLibrary.Quotation.clsLineItem)LIM.LineItems[pkTestPriceMod.LineItemNumber - 1];
                        GetPriceMods(lineItem.PricingModifiers, pkTestPriceMod.ModName);
                        bool exactMatchFound = false;

                        foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiers)
                        {
                            if (!alModsMatched.Contains(priceMod) && pkTestPriceMod.ModName.ToUpper() == priceMod.Name.ToUpper())
                            {
                                this.CompareAndFindExactMatch(ref foundMatch, ref exactMatchFound, ref alModsMatched, priceMod, savedModValue);

                                if (foundMatch && exactMatchFound)
                                {
                                    break;//matched best pick possible
                                }
                            }
                        }

                        if (!exactMatchFound)
                        {
                            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiers)
                            {
                                if (!alModsMatched.Contains(priceMod) && pkTestPriceMod.ModName.ToUpper() == priceMod.Name.ToUpper())
                                {
                                    int iDummy = 0;
                                    double firstPrice = savedModValue;
                                    double secondPrice = Math.Round(priceMod.ValueD, 2, MidpointRounding.AwayFromZero);
                                    BuildModFailMsg(firstPrice, secondPrice, pkTestPriceMod.ModName, ref tempString, pkTestPriceMod.LineItemNumber, ref iDummy);
                                    oReturnValue.Append(tempString);
                                    // iDummy is 1 when BuildModFailMsg reported a difference and 0
                                    // when the pair was within tolerance, so it also decides
                                    // whether a DifferentModValue entry is added.
                                    priceFailureCount += iDummy;
                                    if (iDummy != 0)
                                    {
                                        errorList.Add(new PricingError(
                                            PricingErrorTypes.DifferentModValue, secondPrice, firstPrice, pkTestPriceMod.ModName, tempString.ToString()));
                                    }
                                    tempString.Length = 0;
                                    alModsMatched.Add(priceMod);
                                    foundMatch = true;
                                    break;
                                }
                            }
                        }

                        // A saved mod with no same-named output mod on its line counts as one
                        // failure and is recorded as RemovedMod with a current value of 0.
                        if (!foundMatch)
                        {
                            tempString.Append("Price mod " + pkTestPriceMod.ModName + "(Line " + pkTestPriceMod.LineItemNumber.ToString() + ") was not found in PK1");
                            tempString.Append(Environment.NewLine);
                            oReturnValue.Append(tempString);
                            priceFailureCount++;
                            errorList.Add(new PricingError(PricingErrorTypes.RemovedMod, 0, savedModValue, pkTestPriceMod.ModName, tempString.ToString()));
                            tempString.Length = 0;
                        }
                    }
                }

                //Now make sure that every mod in the output is also in the input
                int lineItemCount = 1;
                alModsMatched = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem in LIM.LineItems)
                {
                    foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiers)
                    {
                        bool bFoundMatch = false;
                        foreach (ZALDETIA.CommonLibrary.PKTestPriceMod modInner in pkTest.PriceMods)
                        {
                            if (!alModsMatched.Contains(modInner) && modInner.LineItemNumber == lineItemCount && modInner.ModName.ToUpper() == priceMod.Name.ToUpper())
                            {
                                bFoundMatch = true;
                                alModsMatched.Add(modInner);
                                break;
                            }
                        }

                        if (!bFoundMatch)
                        {
                            tempString.Append("Price mod " + priceMod.Name + "(Line " + lineItemCount + ") was found in the output, but was not defined in the input");
                            tempString.Append(Environment.NewLine);
                            oReturnValue.Append(tempString);
                            // Each extra output mod counts as a failure and is recorded as
                            // AddedMod, with the rounded output value and a saved value of 0.
                            priceFailureCount++;
                            double modValue = Math.Round(priceMod.ValueD, 2, MidpointRounding.AwayFromZero);
                            errorList.Add(new PricingError(PricingErrorTypes.AddedMod, modValue, 0, priceMod.Name, tempString.ToString()));
                            tempString.Length = 0;
                        }
                    }
                    lineItemCount++;
                }
            }
            return oReturnValue.ToString();
        }

        /// <summary>
        /// Customer-price counterpart of the saved-test comparison, using PriceCustomer and
        /// PriceModsCustomer. It produces message text only: no failure count and no PricingError
        /// entries. Unmatched saved mods and extra output mods are reported with the same wording
        /// as the list-price version.
        /// </summary>
        private string CompareDataPricingCustomer(PKTest pkTest, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM, bool totalsOnly)
        {
            StringBuilder oReturnValue = new StringBuilder();

            double pkResultCustomerPrice = Math.Round(GetPriceCustomer(LIM), 2, MidpointRounding.AwayFromZero);
            double savedCustomerPrice = Math.Round(pkTest.PriceCustomer, 2, MidpointRounding.AwayFromZero);

            if (savedCustomerPrice != pkResultCustomerPrice)
            {
                BuildPriceFailMsg(savedCustomerPrice, pkResultCustomerPrice, ref oReturnValue);
            }
            else
            {
                if (_oPKTestingClass.UsePercentagesRange)
                {
                    if (_oPKTestingClass.PricingTolTgtPriceLo < 0 && _oPKTestingClass.PricingTolTgtPriceHi < 0 ||
                        _oPKTestingClass.PricingTolTgtPriceLo > 0 && _oPKTestingClass.PricingTolTgtPriceHi > 0)
                    {
                        BuildPriceFailMsg(pkResultCustomerPrice, savedCustomerPrice, ref oReturnValue);
                    }
                }
            }
            //only compare price modifiers for non-totals-only tests.
            if (!totalsOnly)
            {
                //Check each mod in the saved test case
                ArrayList alModsMatched = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.PKTestPriceMod pkTestPriceMod in pkTest.PriceModsCustomer)
                {
                    double savedModValue = Math.Round(pkTestPriceMod.ModValue, 2, MidpointRounding.AwayFromZero);
                    bool foundMatch = false;
                    //has to be in the correct line item
                    if (LIM.LineItems.Count >= pkTestPriceMod.LineItemNumber)
                    {
                        ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem = (ZALDETIA.CommonLibrary.Quotation.clsLineItem)LIM.LineItems[pkTestPriceMod.LineItemNumber - 1];
                        GetPriceMods(lineItem.PricingModifiersCustomer, pkTestPriceMod.ModName);
                        bool exactMatchFound = false;

                        foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiersCustomer)
                        {
                            if (!alModsMatched.Contains(priceMod) && pkTestPriceMod.ModName.ToUpper() == priceMod.Name.ToUpper())
                            {
                                this.CompareAndFindExactMatch(ref foundMatch, ref exactMatchFound, ref alModsMatched, priceMod, savedModValue);

                                if (foundMatch && exactMatchFound)
                                {
                                    break;//matched best pick possible
                                }
                            }
                        }

                        if (!exactMatchFound)
                        {
                            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiersCustomer)
                            {
                                if (!alModsMatched.Contains(priceMod) && pkTestPriceMod.ModName.ToUpper() == priceMod.Name.ToUpper())
                                {
                                    int iDummy = 0;
                                    BuildModFailMsg(Math.Round(pkTestPriceMod.ModValue, 2, MidpointRounding.AwayFromZero), Math.Round(double.Parse(priceMod.Value), 2, MidpointRounding.AwayFromZero), pkTestPriceMod.ModName, ref oReturnValue, pkTestPriceMod.LineItemNumber, ref iDummy);
                                    alModsMatched.Add(priceMod);
                                    foundMatch = true;
                                    break;
                                }
                            }
                        }

                        if (!foundMatch)
                        {
                            oReturnValue.Append("Price mod " + pkTestPriceMod.ModName + "(Line " + pkTestPriceMod.LineItemNumber.ToString() + ") was not found in PK1");
                            oReturnValue.Append(Environment.NewLine);
                        }
                    }
                }

                //Now make sure that every mod in the output is also in the input
                int lineItemCount = 1;
                alModsMatched = new ArrayList();
                foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem in LIM.LineItems)
                {
                    foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in lineItem.PricingModifiersCustomer)
                    {
                        bool bFoundMatch = false;
                        foreach (ZALDETIA.CommonLibrary.PKTestPriceMod modInner in pkTest.PriceModsCustomer)
                        {
                            if (!alModsMatched.Contains(modInner) && modInner.LineItemNumber == lineItemCount && modInner.ModName.ToUpper() == priceMod.Name.ToUpper())
                            {
                                bFoundMatch = true;
                                alModsMatched.Add(modInner);
                                break;
                            }
                        }

                        if (!bFoundMatch)
                        {
                            oReturnValue.Append("Price mod " + priceMod.Name + "(Line " + lineItemCount + ") was found in the output, but was not defined in the input");
                            oReturnValue.Append(Environment.NewLine);
                        }
                    }
                    lineItemCount++;
                }
            }
            return oReturnValue.ToString();
        }

        /// <summary>
        /// Returns a new list holding the mods whose names equal priceModName, ignoring case
        /// through ToUpper. The input list is left as it is, and when nothing matches the list is
        /// empty.
        /// </summary>
        private ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList GetPriceMods(ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList priceMods, string priceModName)
        {
            ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList oReturnValue = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList();
            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in priceMods)
            {
                if (priceMod.Name.ToUpper() == priceModName.ToUpper())
                {
                    oReturnValue.Add(priceMod);
                }
            }
            return oReturnValue;
        }

        /// <summary>
        /// Inclusive absolute check: a difference exactly equal to the tolerance passes, so 10
        /// against 12 with tolerance 2 is within tolerance.
        /// </summary>
        private bool WithinTolerance(double firstPrice, double secondPrice, double tolerance)
        {
            bool oReturnValue = true;

            if (Math.Abs(firstPrice - secondPrice) > tolerance)
            {
                oReturnValue = false;
            }

            return oReturnValue;
        }

        /// <summary>
        /// PK1-versus-PK2 counterpart of the saved-test CompareData. It runs the same pricing, BOM,
        /// drawing, EDI-attribute and nomenclature steps, but both sides are configurator output.
        /// It doesn't touch PricingErrors or the PK1 failure count. True means PricingMessage or
        /// PricingMessageCustomer holds text, including text left by the earlier saved-test
        /// comparison on the same result.
        /// </summary>
        private bool CompareData(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster firstLIM, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster secondLIM, ref ResultData resultData)
        {

            bool oReturnValue = false;

            if (_oPKTestingClass.RunPricingTest)
            {
                // If it's an EDI test, always compare totals only or we'll pull the modprice values in.
                bool totalsOnly = _oPKTestingClass.PricingTestTotalsOnly || resultData.EDIImported;

                #region Compare the price and then the mods
                resultData.PricingMessage += CompareDataPricing(firstLIM, secondLIM, totalsOnly);
                if (resultData.PricingMessage.Length > 0)
                    oReturnValue = true;

                if (_oAppObject.AppConfig.UseCustomerListPrice == true)
                {
                    resultData.PricingMessageCustomer += CompareDataPricingCustomer(firstLIM, secondLIM, totalsOnly);
                    if (resultData.PricingMessageCustomer.Length > 0)
                        oReturnValue = true;
                }
                #endregion
            }
            if (_oPKTestingClass.RunBOMTest)
            {

                if (!resultData.EDIImported &&
                    !BomHelpers.CompareDataBOM(resultData.BomPKResult1, resultData.BomPKResult2))
                    resultData.BomMatches = false;
            }
            if (_oPKTestingClass.RunDrawingTest)
            {
                if (!resultData.EDIImported &&
                    !CompareDataDrawing(resultData.DrawingPKResult1, resultData.DrawingPKResult2,
                    ref resultData.DrawingErrorMessage))
                    resultData.DrawingMatches = false;
            }

            if (resultData.EDIImported)
            {
                this.CompareAttributesData(firstLIM.UnitConfiguration, secondLIM.UnitConfiguration, ref resultData);
            }

            //compare the nomenclature strings
            this.CompareNomenclatureWrapper(ref resultData, PKComparisonType.PK1VsPK2);
            return oReturnValue;
        }

        /// <summary>
        /// Compares prime containers as sets in both directions, using CompareTo == 0. Every
        /// container in the first list needs an equal one somewhere in the second, and the other
        /// way round. Order and duplicate counts are ignored, so [A, A] and [A] compare equal. Each
        /// unmatched container adds a line with its name, Guid and layer count, prefixed PK 1 or PK
        /// 2 by side.
        /// </summary>
        private bool CompareDataDrawing(ArrayList firstPCs, ArrayList secondPCs, ref string sErrorMessage)
        {
            bool bReturnValue = true;

            for (int firstCounter = 0; firstCounter < firstPCs.Count; firstCounter++)
            {
                bool blnFound = false;
                DorroTo.RenderControl.Primes.PrimeContainer firstPC = (DorroTo.RenderControl.Primes.PrimeContainer)firstPCs[firstCounter];
                for (int secondCounter = 0; secondCounter < secondPCs.Count; secondCounter++)
                {
                    DorroTo.RenderControl.Primes.PrimeContainer secondPC = (DorroTo.RenderControl.Primes.PrimeContainer)secondPCs[secondCounter];

                    if (firstPC.CompareTo(secondPC) == 0)
                    {
                        blnFound = true;
                        break;
                    }
                }
                if (!blnFound)
                {
                    bReturnValue = false;

                    // The comma is added only after a non-empty name, so an unnamed container
                    // reads "Prime container with Guid: ...".
                    sErrorMessage += "PK 1: Could not find a match for Prime container " + firstPC.sName;
                    if (!string.IsNullOrEmpty(firstPC.sName))
                    {
                        sErrorMessage += ", ";
                    }
                    sErrorMessage += "with Guid: " + firstPC.ID.ToString();
                    sErrorMessage += ", Number of Layers = " + firstPC.oLayers.Count.ToString();
                    sErrorMessage += System.Environment.NewLine;
                }
            }

            for (int secondCounter = 0; secondCounter < secondPCs.Count; secondCounter++)
            {
                bool blnFound = false;
                DorroTo.RenderControl.Primes.PrimeContainer secondPC = (DorroTo.RenderControl.Primes.PrimeContainer)secondPCs[secondCounter];
                for (int firstCounter = 0; firstCounter < firstPCs.Count; firstCounter++)
                {
                    DorroTo.RenderControl.Primes.PrimeContainer firstPC = (DorroTo.RenderControl.Primes.PrimeContainer)firstPCs[firstCounter];

                    if (secondPC.CompareTo(firstPC) == 0)
                    {
                        blnFound = true;
                        break;
                    }
                }
                if (!blnFound)
                {
                    bReturnValue = false;
                    sErrorMessage += "PK 2: Could not find a match for Prime container " + secondPC.sName;

                    if (!string.IsNullOrEmpty(secondPC.sName))
                    {
                        sErrorMessage += ", ";
                    }
                    sErrorMessage += "with Guid: " + secondPC.ID.ToString();
                    sErrorMessage += ", Number of Layers = " + secondPC.oLayers.Count.ToString();
                    sErrorMessage += System.Environment.NewLine;
                }
            }
            return bReturnValue;
        }

        /// <summary>
        /// Unzips both drawings and converts each into prime containers for the set comparison, but
        /// only when both arrays are non-null and non-empty. When exactly one array is null the
        /// drawings don't match, and two null arrays count as a match.
        /// </summary>
        private bool CompareDataDrawing(byte[] firstDrawing, byte[] secondDrawing, ref string sErrorMessage)
        {
            bool bReturnValue = true;

            if (firstDrawing != null && firstDrawing.Length > 0 && secondDrawing != null && secondDrawing.Length > 0)
            {
                byte[] discompressed = CommonLibrary.Zip.UnZipDataByte(firstDrawing);
                ArrayList firstPCs = new ArrayList();
                using (MemoryStream ms = new MemoryStream(discompressed))
                {
                    firstPCs = new DorroTo.RenderControl.Primes.PrimeConverter().ConvertStreamToPrimes(ms);
                }

                discompressed = CommonLibrary.Zip.UnZipDataByte(secondDrawing);
                ArrayList secondPCs = new ArrayList();
                using (MemoryStream ms = new MemoryStream(discompressed))
                {
                    secondPCs = new DorroTo.RenderControl.Primes.PrimeConverter().ConvertStreamToPrimes(ms);
                }

                bReturnValue = CompareDataDrawing(firstPCs, secondPCs, ref sErrorMessage);
            }
            else if ((firstDrawing != null && secondDrawing == null) || //they are not both null, but new only record exists
                (firstDrawing == null && secondDrawing != null))// they are not both null, but test only record exists
                bReturnValue = false;

            return bReturnValue;
        }

        /// <summary>
        /// Unrounded sum of every line's ListPrice; callers round to cents before comparing, and a
        /// master with no lines totals 0.
        /// </summary>
        private double GetPrice(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM)
        {

            double oReturnValue = 0;

            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem in LIM.LineItems)
            {
                oReturnValue += lineItem.ListPrice;
            }

            return (oReturnValue);
        }

        /// <summary>
        /// Unrounded sum of every line's CustomerListPrice, rounded to cents only by the callers.
        /// </summary>
        private double GetPriceCustomer(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM)
        {

            double oReturnValue = 0;

            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem lineItem in LIM.LineItems)
            {
                oReturnValue += lineItem.CustomerListPrice;
            }

            return (oReturnValue);
        }

        /// <summary>
        /// Builds a new line-item master for the test's unit configuration and the requested PK
        /// version, clones the quote for the client, and calls CallConfigurator.UpdatePKToLatest.
        /// On success it stores prices, mods, BOM, drawing, nomenclature data, description and
        /// conformance results in the PK1 or PK2 slots of resultData, as isFirstResult chooses. On
        /// fatal conversion messages it sets errorHasOccurred. The updated master is returned in
        /// either case.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster RunConfigurator(PKTest pkTest, ConfiguratorStruct configStruct, int pkVersion, ref ResultData resultData, bool isFirstResult, ref bool errorHasOccurred, Guid clientID, int brandID)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();

            LIM.ProductKnowledgeVer = pkVersion;
            LIM.ConfiguratorID = _oAppObject.LocalDataAccess.GetConfiguratorID(m_eType);
            LIM.ConfiguratorVersion = _oAppObject.LocalDataAccess.GetConfiguratorVersionID(LIM.ProductKnowledgeVer);
            LIM.BrandID = brandID;
            LIM.ConfiguratorClass = configStruct.ClassToLoad;
            LIM.UnitConfiguration = pkTest.UnitConfiguration;

            ZALDETIA.CommonLibrary.Quotation.clsQuotation tempquote = CommonFunctions.SetupQuoteCloneForTestCase(_oQuote, pkTest, clientID);

            // For the three listed configurator types, the master gets one seed line carrying the
            // test's product code and part number, with quantity 1, before the update.
            if (configStruct.ConfiguratorType == (int)ConfiguratorTypes.swedishCabinets ||
                    configStruct.ConfiguratorType == (int)ConfiguratorTypes.canadianCabinets ||
                    configStruct.ConfiguratorType == (int)ConfiguratorTypes.CommercialToolConfigurator)
            {
                ZALDETIA.CommonLibrary.Quotation.clsLineItem attachLine = new ZALDETIA.CommonLibrary.Quotation.clsLineItem();
                attachLine.ProductCode = pkTest.ProductCode;
                attachLine.PartNumber = pkTest.PartNumber;
                attachLine.Description = "";
                attachLine.Quantity = 1;
                LIM.AddLineItem(attachLine);
            }
            // In the test harness the version is forced to -1 and the version XML cleared, on the
            // master and on configStruct.
            if (_oAppObject.RunningFromTestHarness)
            {
                LIM.ProductKnowledgeVer = -1;
                configStruct.PKVersion = -1;
                configStruct.PKVersionXML = "";
            }

            // All configurators are indexed by ConfiguratorID for CallConfigurator; Hashtable.Add
            // throws ArgumentException on a duplicate ID.
            ZALDETIA.CommonLibrary.ConfiguratorStructList allConfigurators_Check = _oAppObject.LocalDataAccess.GetAllConfigurators(true, false, false);

            Hashtable htConfiguratorStructsById = new Hashtable();
            foreach (ZALDETIA.CommonLibrary.ConfiguratorStruct cs in allConfigurators_Check)
            {
                htConfiguratorStructsById.Add(cs.ConfiguratorID, cs);
            }

            ZALDETIA.CallOldParadigm.CallConfigurator callConfigurator = new ZALDETIA.CallOldParadigm.CallConfigurator(configStruct, _oAppObject, null, tempquote, htConfiguratorStructsById);
            callConfigurator.UseLatestPK = false;
            callConfigurator.RespectBrandVersionFilteringRule = false;
            callConfigurator.SkipUserBrandAccessChecks = true;

            // isFirstResult picks which date pair is handed to the configurator.
            if (isFirstResult)
            {
                callConfigurator.MarkupDate = m_dtMarkupDate;
                callConfigurator.EffectiveDate = m_dtEffectiveDate;
            }
            else
            {
                callConfigurator.MarkupDate = m_dtMarkupDate2;
                callConfigurator.EffectiveDate = m_dtEffectiveDate2;
            }

            //Call the ConfiguratorClass to update the LIM to the latest PK
            string sPKConversionErrors = string.Empty;
            string sNomenclatureErrors = string.Empty;
            ZALDETIA.CommonLibrary.PKConformanceRules.PKConformanceRuleList conformanceRuleResults;

            // Inputs and outputs travel in one parameter object. After the call, LineItemMaster,
            // ChangesXml, ConformanceRuleResults and SerializedNomenclaturePKTestData are read
            // back from it.
            var updateArgs = new ZALDETIA.CallOldParadigm.CallConfiguratorUpdatePKToLatestParams
            {
                LineItemMaster = LIM,
                ChangesXml = sPKConversionErrors,
                KeepPrices = false,
                KeepCustomerPrices = false,
                IgnoreChangedPKData = false,
                IgnoreOtherConfigTypes = false,
                OverriddenMinorLineNumber = -1,
                TransformationPKInfoList = null,
                ConformanceRulesToRun = _oPKTestingClass.ConformanceRules,
                ForCopy = false,
                RunNomenclaturePKTest = this.bRunNomenclatureTest
            };

            bool updateSuccessful = callConfigurator.UpdatePKToLatest(updateArgs);
            LIM = updateArgs.LineItemMaster;
            sPKConversionErrors = updateArgs.ChangesXml;
            conformanceRuleResults = updateArgs.ConformanceRuleResults;
            sNomenclatureErrors = updateArgs.SerializedNomenclaturePKTestData;

            Dictionary<PKConversionErrorLevels, List<string>> resultMessageDictionary = new Dictionary<PKConversionErrorLevels, List<string>>();
            // Reset on every call, so the count reflects only the latest run for this resultData.
            resultData.PKConversionErrorsCount = 0;
            // A reported failure becomes a success when the message XML has no FatalError entries;
            // the XML is then kept as PKConversionErrors. With fatal entries the XML becomes
            // ErrorMessage instead. Either way MinorNote and FullLog messages are added to the
            // count, so 2 minor notes and 3 log lines give 5. An update that succeeds outright
            // parses no messages and keeps a count of 0.
            if (!updateSuccessful)
            {
                // ChangesXml must be a well-formed document here, or LoadXml inside MessageCount
                // throws.
                resultMessageDictionary = MessageCount(sPKConversionErrors, ZALDETIA.CommonLibrary.PKConversionErrorLevels.FatalError);
                resultData.PKConverionErrorDictionary = resultMessageDictionary;
                if (!resultMessageDictionary.ContainsKey(PKConversionErrorLevels.FatalError) || resultMessageDictionary[PKConversionErrorLevels.FatalError].Count == 0)
                {
                    updateSuccessful = true;
                    resultData.PKConversionErrors = sPKConversionErrors;
                }
                else
                {
                    resultData.ErrorMessage = sPKConversionErrors;
                }
                if (resultMessageDictionary.ContainsKey(PKConversionErrorLevels.MinorNote))
                {
                    resultData.PKConversionErrorsCount += resultMessageDictionary[PKConversionErrorLevels.MinorNote].Count;
                }
                if (resultMessageDictionary.ContainsKey(PKConversionErrorLevels.FullLog))
                {
                    resultData.PKConversionErrorsCount += resultMessageDictionary[PKConversionErrorLevels.FullLog].Count;
                }
            }
            if (updateSuccessful)
            {
                // In the test harness the output is also stamped with version -1 and an empty
                // configurator version Guid.
                if (_oAppObject.RunningFromTestHarness)
                {
                    LIM.ProductKnowledgeVer = -1;
                    LIM.ConfiguratorVersion = System.Guid.Empty;
                }

                // Prices and mods are stored unrounded; rounding happens only in the comparison
                // methods.
                if (_oPKTestingClass.RunPricingTest)
                {
                    if (isFirstResult)
                    {
                        resultData.alPK1Mods = GetPricingMods(LIM);
                        resultData.PK1Price = GetPrice(LIM);
                        resultData.alPK1CustomerMods = GetCustomerPricingMods(LIM);
                        resultData.PK1PriceCustomer = GetPriceCustomer(LIM);
                    }
                    else
                    {
                        resultData.alPK2Mods = GetPricingMods(LIM);
                        resultData.PK2Price = GetPrice(LIM);
                        resultData.alPK2CustomerMods = GetCustomerPricingMods(LIM);
                        resultData.PK2PriceCustomer = GetPriceCustomer(LIM);
                    }
                }

                // BOMs and Drawings are only available for line items -- not attachments
                if (_oPKTestingClass.RunBOMTest &&
                    m_eType == ZALDETIA.CommonLibrary.ConfiguratorTypes.lineItem)
                {
                    if (isFirstResult)
                    {
                        resultData.BomPKResult1 = CommonLibrary.Zip.ZipData(callConfigurator.GenerateBOM(LIM));
                    }
                    else
                    {
                        resultData.BomPKResult2 = CommonLibrary.Zip.ZipData(callConfigurator.GenerateBOM(LIM));
                    }
                }

                if (_oPKTestingClass.RunDrawingTest &&
                    m_eType == ZALDETIA.CommonLibrary.ConfiguratorTypes.lineItem)
                {
                    if (isFirstResult)
                    {
                        // GetUnitDrawing turns the primes stream into UTF-8 text before zipping.
                        // CompareDataDrawing unzips both sides, so stored drawings stay
                        // compressed.
                        resultData.DrawingPKResult1 = CommonLibrary.Zip.ZipData(GetUnitDrawing(LIM.SerializedDrawingPrimes));
                    }
                    else
                    {
                        resultData.DrawingPKResult2 = CommonLibrary.Zip.ZipData(GetUnitDrawing(LIM.SerializedDrawingPrimes));
                    }
                }

                if (this.bRunNomenclatureTest)
                {
                    if (isFirstResult)
                    {
                        resultData.PK1NomenclaturePKTestData = new NomenclaturePKTestResultData();
                        resultData.PK1NomenclaturePKTestData.LoadSerialization(sNomenclatureErrors);
                    }
                    else
                    {
                        resultData.PK2NomenclaturePKTestData = new NomenclaturePKTestResultData();
                        resultData.PK2NomenclaturePKTestData.LoadSerialization(sNomenclatureErrors);
                    }
                }

                resultData.DescriptionPKResult1 = GetDescription(LIM);

                // Overwrites the test's brand with the one on the output, so later runs on the
                // same PKTest object see that brand.
                pkTest.BrandID = LIM.BrandID;

                // Conformance results are stored only when rules were requested; otherwise the
                // slot keeps its earlier value.
                if (_oPKTestingClass.ConformanceRules.Count > 0)
                {
                    if (isFirstResult)
                    {
                        resultData.ConformanceRuleResultsPK1 = conformanceRuleResults;
                    }
                    else
                    {
                        resultData.ConformanceRuleResultsPK2 = conformanceRuleResults;
                    }
                }
            }
            else
            {
                errorHasOccurred = true;
            }

            return (LIM);
        }
        /// <summary>
        /// Reads an attribute by zero-based position, so results depend on attribute order in the
        /// XML, not on attribute names.
        /// </summary>
        private static string GetAttrValue(System.Xml.XmlNode node, int count)
        {
            return node.Attributes.Item(count).Value;
        }
        /// <summary>
        /// Parses conversion-message XML into message lists grouped by level. Each child of the
        /// root is read by attribute position: the first attribute is the text, the second an
        /// integer cast to PKConversionErrorLevels. A level gets a key only when at least one
        /// message has it, and messages keep document order. Two children with the same level value
        /// produce one key holding both texts in that order.
        /// </summary>
        public static Dictionary<PKConversionErrorLevels, List<string>> MessageCount(string xml, PKConversionErrorLevels conversionErrorType)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            Dictionary<PKConversionErrorLevels, List<string>> dictionary = new Dictionary<PKConversionErrorLevels, List<string>>();
            foreach (XmlNode xn in doc.DocumentElement)
            {
                PKConversionErrorLevels conversionError = (PKConversionErrorLevels)Convert.ToInt32(GetAttrValue(xn, 1));
                string message = xn.Attributes[0].Value;
                List<string> messages = new List<string>();
                if (dictionary.ContainsKey(conversionError))
                {
                    messages = dictionary[conversionError];
                    messages.Add(message);
                }
                else
                {
                    messages.Add(message);
                    dictionary.Add(conversionError, messages);
                }
            }
            xml = null;
            return dictionary;
        }

        /// <summary>
        /// Flattens every line's customer price mods into one ArrayList in line order; line
        /// boundaries are lost.
        /// </summary>
        private System.Collections.ArrayList GetCustomerPricingMods(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            System.Collections.ArrayList pricingMods = new System.Collections.ArrayList();
            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li in lim.LineItems)
            {
                foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in li.PricingModifiersCustomer)
                {
                    pricingMods.Add(priceMod);
                }
            }

            return (pricingMods);
        }

        /// <summary>
        /// Flattens every line's price mods into one ArrayList in line order; line boundaries are
        /// lost.
        /// </summary>
        private System.Collections.ArrayList GetPricingMods(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            System.Collections.ArrayList pricingMods = new System.Collections.ArrayList();
            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItem li in lim.LineItems)
            {
                foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible priceMod in li.PricingModifiers)
                {
                    pricingMods.Add(priceMod);
                }
            }

            return (pricingMods);
        }

        /// <summary>
        /// Joins line descriptions with Environment.NewLine; lines "A" and "B" give "A", newline,
        /// "B". A master with no lines yields an empty string.
        /// </summary>
        private string GetDescription(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim)
        {

            string sReturnValue = "";

            if (lim.LineItems.Count > 0)
            {
                sReturnValue = ((ZALDETIA.CommonLibrary.Quotation.clsLineItem)lim.LineItems[0]).Description;

                for (int count = 1; count < lim.LineItems.Count; count++)
                {
                    sReturnValue += System.Environment.NewLine + ((ZALDETIA.CommonLibrary.Quotation.clsLineItem)lim.LineItems[count]).Description;
                }
            }

            return (sReturnValue);
        }

        /// <summary>
        /// Rewinds the stream, reads its full length and decodes it as UTF-8; a null or empty
        /// stream gives an empty string. The stream position is left past the data read.
        /// </summary>
        private string GetUnitDrawing(System.IO.Stream primes)
        {
            string sReturnValue = "";
            if (primes != null && primes.Length > 0)
            {
                byte[] bPrimes = null;

                bPrimes = new byte[primes.Length];

                primes.Position = 0;
                primes.Read(bPrimes, 0, (int)primes.Length);

                sReturnValue = System.Text.Encoding.UTF8.GetString(bPrimes);
            }
            return (sReturnValue);
        }

        /// <summary>
        /// Must run before any constructor call. It sets the shared statics every instance reads,
        /// and the flag the constructor checks. A later call replaces all of them, so tallies
        /// restart from the counts passed in.
        /// </summary>
        public static void InitializeTestThreads(int?[] PKTestCaseIDs,
            bool RunNomenclatureTest,
            bool SavePKTestRunInfo,
            int ErrorCount,
            int TotalTestCases,
            int TotalTestCasesSuccess,
            int TestCasePKAttributeErrorsCount,
            int TotalPKAttributeErrorsCount,
            int PricingErrorsInCasesCount,
            int PricingErrorsCount,
            PKTestRunSessionInformation PKTestSessionInfo,
            ZALDETIA.ApplicationObject.clsApplicationObject AppObject,
            PkTestingClass PKTestingClass,
            WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, int?[] iPKTestCaseIDs)
        {
            _bSavePKTestRunInfo = SavePKTestRunInfo;
            _iErrorCount = ErrorCount;
            _iTotalTestCases = TotalTestCases;
            _iTotalTestCasesSuccess = TotalTestCasesSuccess;
            _iTestCasePKAttributeErrorsCount = TestCasePKAttributeErrorsCount;
            _iTotalPKAttributeErrorsCount = TotalPKAttributeErrorsCount;
            _iPricingErrorsInCasesCount = PricingErrorsInCasesCount;
            _iPricingErrorsCount = PricingErrorsCount;
            _oPKTestSessionInfo = PKTestSessionInfo;
            _oAppObject = AppObject;
            _oPKTestingClass = PKTestingClass;
            _iPKTestCaseIDs = PKTestCaseIDs;
            m_oProgrammingPoints = ProgrammingPoints;
            _oQuote = Quote;
            bIsInitialized = true;
        }

        #region Events, Normal Properties, and Regular Methods

        /// <summary>
        /// BinaryFormatter calls this before writing the instance. It copies oResultData into
        /// oResultDataXML because the live object is NonSerialized; with oResultData null the XML
        /// field keeps its earlier value.
        /// </summary>
        [OnSerializing]
        internal void RunThisMethod(StreamingContext context)
        {
            if (oResultData != null)
            {
                oResultDataXML = oResultData.GetSerialization();
            }
        }

        /// <summary>
        /// Throws unless InitializeTestThreads has run in this process. It stores the row and
        /// serializes the shared app object, testing settings and quote into instance fields. Later
        /// changes to those statics don't reach this instance's snapshots. The quote has to support
        /// the binary-serialization interface it is cast to, or the cast throws
        /// InvalidCastException.
        /// </summary>
        public PKTestThread(ListViewItem oLVI)
        {
            if (!bIsInitialized)
            {
                throw new Exception("You must initialize PKTestThread before using it");
            }

            this.m_oLVI = oLVI;
            _oAppObjectXML = _oAppObject.GetSerialization(true, true);
            _oPKTestingClassXML = _oPKTestingClass.GetSerialization();
            _oQuoteBytes = ((ZALDETIA.CommonLibrary.WELLERIABinarySerialization)_oQuote).GetBinarySerialization();
        }

        /// <summary>
        /// Optional hook set by InitializeTestThreads; when it is null the grouping run skips the
        /// attribute step.
        /// </summary>
        private static WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints = null;
        /// <summary>
        /// The three properties expose the snapshots taken in the constructor, read-only.
        /// </summary>
        public string oAppObjectXML
        {
            get { return (_oAppObjectXML); }
        }

        public string oPKTestingClassXML
        {
            get { return (_oPKTestingClassXML); }
        }

        public byte[] oQuoteBytes
        {
            get { return (_oQuoteBytes); }
        }

        /// <summary>
        /// True once no launched worker is still counted. Start raises ThreadCount before
        /// launching, and the Exited handler lowers it at its end.
        /// </summary>
        public static bool IsComplete
        {
            get
            {
                return (ThreadCount == 0);
            }
        }

        /// <summary>
        /// Workers started and not yet through their exit handling; Start waits while this is at
        /// the MaxPKTestingProcesses limit.
        /// </summary>
        private static int ThreadCount = 0;

        [NonSerialized]
        private ZALDETIA.CommonLibrary.ParadigmPerformance pp;
        /// <summary>
        /// Temp file that carries the serialized instance to the worker and back. The same path
        /// with ".error" appended signals a fatal worker failure. Both files are deleted after they
        /// are read.
        /// </summary>
        [NonSerialized]
        private string m_sTempFilename = string.Empty;
        /// <summary>
        /// The row this instance reports to; its Tag must be a UnitTestProcess.TagObject.
        /// </summary>
        [NonSerialized]
        private ListViewItem m_oLVI;
        private static bool bIsInitialized = false;
        #endregion

        #region start
        /// <summary>
        /// Start the thread - really just starts the external process
        /// </summary>
        public void Start()
        {
            // Steps, in order: capture the row index, serialize this instance to a new temp file,
            // wait for a free process slot, start timing, then launch PKTestingWorker.exe with the
            // file path as its only argument. A process limit of zero or less, a missing
            // executable, or any other exception is written to the row as an error instead of
            // propagating.
            try
            {
                if (_oAppObject.AppConfig.MaxPKTestingProcesses <= 0)
                {
                    throw (new Exception("Separate processes set to 0"));
                }
                else
                {
                    this.m_iProcessingIndex = this.m_oLVI.ListView.Items.IndexOf(this.m_oLVI);

                    BinaryFormatter formatter = new BinaryFormatter();

                    // GetTempFileName creates an empty file, and FileMode.Create rewrites it. The
                    // file is complete before the process starts.
                    this.m_sTempFilename = Path.GetTempFileName();
                    using (FileStream fileStream = new FileStream(this.m_sTempFilename, FileMode.Create))
                    {
                        formatter.Serialize(fileStream, this);
                        fileStream.Close();
                    }

                    // A relative path, so the executable is looked up in the current working
                    // directory.
                    if (File.Exists("PKTestingWorker.exe"))
                    {
                        ProcessStartInfo startInfo = new ProcessStartInfo("PKTestingWorker.exe", this.m_sTempFilename);
                        startInfo.WindowStyle = ProcessWindowStyle.Hidden;
                        startInfo.CreateNoWindow = false;

                        Process oPKTestingProcess = new Process();
                        oPKTestingProcess.StartInfo = startInfo;

                        // Polling throttle: every 1.5 seconds it pumps window messages so the UI
                        // stays responsive, and it continues while the counted workers are at the
                        // limit.
                        while (PKTestThread.ThreadCount >= _oAppObject.AppConfig.MaxPKTestingProcesses)
                        {
                            System.Threading.Thread.Sleep(1500);
                            Application.DoEvents();
                        }

                        this.pp = new CommonLibrary.ParadigmPerformance();
                        this.pp.Start();

                        // A cancel during the wait skips the launch and leaves the row status
                        // unchanged.
                        if (PKTestThread._bIsCancelled == false)
                        {
                            this.OnUpdateListViewItem(this.m_oLVI.ListView.Items.IndexOf(this.m_oLVI), SUBITEM_STATUS, "Processing...", null);
                            Application.DoEvents();

                            // The count rises before the launch, so the next Start already sees
                            // the slot as taken. EnableRaisingEvents must be true for Exited to
                            // fire.
                            PKTestThread.ThreadCount++;
                            oPKTestingProcess.EnableRaisingEvents = true;
                            oPKTestingProcess.Exited += new EventHandler(this.oPKTestProcess_Exited);
                            oPKTestingProcess.Start();
                        }

                        if (PKTestThread._bIsCancelled == false)
                        {
                            System.Threading.Thread.Sleep(1500);
                        }
                    }
                    else
                    {
                        throw new Exception("PKTestingWorker.exe " + PKTestingResources.Strings.PKTestWorkerMissing);
                    }
                }
            }
            catch (Exception ex)
            {
                this.Update_ErrorMessage(ex);
                Application.DoEvents();
            }
        }

        #endregion

        /// <summary>
        /// Process raises Exited on a thread-pool thread when no SynchronizingObject is set, so
        /// this can run off the UI thread. Exit code 1 marks success. A ".error" file means the
        /// worker failed fatally and its text becomes the row's error; otherwise the results are
        /// read back. ThreadCount is lowered last, so the slot frees only after the row is updated.
        /// </summary>
        private void oPKTestProcess_Exited(object sender, EventArgs e)
        {
            bSuccess = (((Process)sender).ExitCode == 1);
            ((Process)sender).Exited -= new EventHandler(this.oPKTestProcess_Exited);

            try
            {
                if (!HaveFatalWorkerError())
                {
                    Update_Results();
                }
                else
                {
                    AddFatalWorkerError();
                }
            }
            catch (Exception ex)
            {
                this.Update_ErrorMessage(ex);
            }

            PKTestThread.ThreadCount--;
        }

        /// <summary>
        /// Only the presence of the file is checked; its content is read later by
        /// AddFatalWorkerError.
        /// </summary>
        private bool HaveFatalWorkerError()
        {
            return File.Exists(this.m_sTempFilename + ".error");
        }

        /// <summary>
        /// Moves the worker's error text into the row's result and deletes the error file, ignoring
        /// delete failures. It logs a fatal session result with no test attached, raises the error
        /// count and paints the row red. EnsureVisible runs on the ListView's thread through
        /// Invoke.
        /// </summary>
        private void AddFatalWorkerError()
        {
            UnitTestProcess.TagObject oTO = (UnitTestProcess.TagObject)this.m_oLVI.Tag;

            oTO.ResultData.ErrorMessage = File.ReadAllText(this.m_sTempFilename + ".error");
            try
            {
                File.Delete(this.m_sTempFilename + ".error");
            }
            catch
            {

            }
            if (_oPKTestSessionInfo != null)
            {
                _oPKTestSessionInfo.AddFatalResult(oTO.ResultData.ErrorMessage, false, null);
            }

            PKTestThread._iErrorCount++;

            this.m_oLVI.SubItems[SUBITEM_STATUS].Text = "ERROR";
            this.m_oLVI.BackColor = Color.Red;
            this.m_oLVI.ListView.Invoke((MethodInvoker)delegate { this.m_oLVI.EnsureVisible(); Application.DoEvents(); });
        }

        /// <summary>
        /// Records an exception's full text as the row's error, logs it as a fatal session result
        /// with no test, raises the error count and paints the row red.
        /// </summary>
        private void Update_ErrorMessage(Exception error)
        {
            UnitTestProcess.TagObject oTO = (UnitTestProcess.TagObject)m_oLVI.Tag;

            oTO.ResultData.ErrorMessage = error.ToString();

            if (_oPKTestSessionInfo != null)
            {
                _oPKTestSessionInfo.AddFatalResult(oTO.ResultData.ErrorMessage, false, null);
            }
            PKTestThread._iErrorCount++;

            this.m_oLVI.SubItems[SUBITEM_STATUS].Text = "ERROR";
            this.m_oLVI.BackColor = Color.Red;
            this.m_oLVI.ListView.Invoke((MethodInvoker)delegate { this.m_oLVI.EnsureVisible(); Application.DoEvents(); });
        }

        /// <summary>
        /// Update the test with results
        /// </summary>
        private void Update_Results()
        {
            // Reads the worker's copy back from the temp file and rebuilds its result, test and
            // configurator settings from their XML. It then applies them to the runtime column,
            // the TagObject, the counters, the row colour and status, and, when run info is saved,
            // the session entries by category. A cancelled run only marks the row Canceled. Every
            // path ends in AfterExternalProcessThread.
            PKTestThread oPKTest_Results = null;
            ResultData oResultData_Results = new ResultData();
            ConfiguratorStruct CS = new ConfiguratorStruct();
            PKTest oTestData = new PKTest();
            if (!PKTestThread._bIsCancelled)
            {
                BinaryFormatter formatter = new BinaryFormatter();

                try
                {
                    using (FileStream fileStream = new FileStream(this.m_sTempFilename, FileMode.Open))
                    {
                        // The deserialized object is a separate copy holding the worker's output;
                        // "as" yields null if the file holds another type.
                        oPKTest_Results = formatter.Deserialize(fileStream) as PKTestThread;
                        fileStream.Close();
                    }
                }
                finally
                {
                    // The temp file is deleted whether or not deserialization succeeded; failures
                    // to delete it are ignored.
                    try
                    {
                        File.Delete(this.m_sTempFilename);
                    }
                    catch
                    {
                    }
                }

                if (!string.IsNullOrEmpty(oPKTest_Results.oResultDataXML))
                {
                    oResultData_Results.LoadSerialization(oPKTest_Results.oResultDataXML);
                }
                if (!string.IsNullOrEmpty(oPKTest_Results.oPKtestXML))
                {
                    oTestData.LoadSerialization(oPKTest_Results.oPKtestXML);
                }

                if (!string.IsNullOrEmpty(oPKTest_Results.oCSXML))
                {
                    CS.LoadSerialization(oPKTest_Results.oCSXML);
                }

                // The PK1 price error count travels as a plain int field, so it is copied onto the
                // rebuilt result by hand.
                oResultData_Results.PK1PriceErrorsCount = oPKTest_Results.iPK1PriceErrorsCount;

                // Clean up the remoted process 
                oPKTest_Results.Dispose();

                this.pp.Stop();

                // Shown with the N2 format, so 12.3456 appears as 12.35.
                this.m_oLVI.SubItems[SUBITEM_RUNTIME].Text = pp.Time.ToString("N2");

                UnitTestProcess.TagObject oTO = (UnitTestProcess.TagObject)this.m_oLVI.Tag;

                // Update the results
                try
                {
                    oTO.Name = this.m_oLVI.SubItems[SUBITEM_NAME].Text;
                    oTO.ErrorMessage = oResultData_Results.ErrorMessage;
                    oTO.UnitData = oTestData.UnitConfigurationNative;
                    oTO.ResultData = oResultData_Results;
                    // gClientID comes from this instance, not from the deserialized copy.
                    oTO.ClientID = gClientID;
                    oTO.PKTest = oTestData;
                }
                catch (Exception ex)
                {
                    // If copying the results into the TagObject fails, the case is marked failed,
                    // counted as an error, and the exception text is recorded.
                    bSuccess = false;
                    PKTestThread._iErrorCount++;
                    oTO.ResultData.ErrorMessage = ex.ToString();

                    if (_oPKTestSessionInfo != null)
                    {
                        _oPKTestSessionInfo.AddFatalResult(oTO.ResultData.ErrorMessage, false, oTestData);
                    }
                }

                // Count the conformance rule errors
                bool hasConformanceRuleErrors = oResultData_Results.ConformanceRuleResultsPK1.FailedRules().Count > 0 || oResultData_Results.ConformanceRuleResultsPK2.FailedRules().Count > 0;
                PKTestThread._iTotalTestCases++;
                // Reset before the verdict, so it ends true only when this case passes and a group
                // is configured.
                bProcessGrouping = false;
                if (bSuccess && oResultData_Results.BomMatches && oResultData_Results.DrawingMatches && oResultData_Results.NomenclatureMatches)
                {
                    PKTestThread._iTotalTestCasesSuccess++;
                    // Yellow flags a pass with warnings: conversion messages, failed conformance
                    // rules, or a runtime that rounds above a positive MaxRunTime. Math.Round uses
                    // banker's rounding, so 10.6 becomes 11, over a limit of 10, while 10.5
                    // becomes 10. When no group is configured, the branch below sets the row
                    // green.
                    if ((oResultData_Results.PKConversionErrorsCount > 0) || hasConformanceRuleErrors || (oTestData.MaxRunTime > 0 && Math.Round(pp.Time) > oTestData.MaxRunTime))
                        this.m_oLVI.BackColor = Color.Yellow;

                    // Set a flag so we know which test cases to process grouping for.
                    if (_oPKTestingClass.Group != null)
                    {
                        bProcessGrouping = true;
                        this.m_oLVI.SubItems[SUBITEM_STATUS].Text = "Processing groups...";
                    }
                    else
                    {
                        this.m_oLVI.SubItems[SUBITEM_STATUS].Text = "OK";
                        this.m_oLVI.BackColor = Color.Green;
                    }
                }
                else
                {
                    PKTestThread._iErrorCount++;
                    // Pricing tallies move only when the worker reported failure and the PK1 run
                    // found price errors.
                    if (!bSuccess && oResultData_Results.PK1PriceErrorsCount > 0)
                    {
                        PKTestThread._iPricingErrorsInCasesCount++;
                        PKTestThread._iPricingErrorsCount += oResultData_Results.PK1PriceErrorsCount;
                    }
                    this.m_oLVI.SubItems[SUBITEM_STATUS].Text = "ERROR";
                    this.m_oLVI.BackColor = Color.Red;
                }
                // Conversion messages are tallied for passing and failing cases alike.
                if (oResultData_Results.PKConversionErrorsCount > 0)
                {
                    PKTestThread._iTestCasePKAttributeErrorsCount++;
                    PKTestThread._iTotalPKAttributeErrorsCount += oResultData_Results.PKConversionErrorsCount;
                }
                if (PKTestThread._bSavePKTestRunInfo && _oPKTestSessionInfo != null)
                {
                    // Each failed category is recorded separately, so one case can add several
                    // session entries.
                    if (!oResultData_Results.BomMatches)
                        _oPKTestSessionInfo.AddBOMResult(false, oTestData);
                    if (!oResultData_Results.DrawingMatches)
                        _oPKTestSessionInfo.AddDrawingResult(oResultData_Results.DrawingErrorMessage, false, oTestData);

                    if (this.bRunNomenclatureTest && !oResultData_Results.NomenclatureMatches)
                        _oPKTestSessionInfo.AddNomenclatureResult(oResultData_Results.NomenclatureErrors, false, oTestData);

                    // One session entry per failed rule, tagged with the rule's ID; PK1 and PK2
                    // failures go to separate calls.
                    if (oResultData_Results.ConformanceRuleResultsPK1.FailedRules().Count > 0)
                    {
                        foreach (var failedRule in oResultData_Results.ConformanceRuleResultsPK1.FailedRules())
                        {
                            _oPKTestSessionInfo.AddPKConformanceRule1Result(failedRule.RunOutputMessage, false, oTestData, (int)failedRule.ID);
                        }
                    }
                    if (oResultData_Results.ConformanceRuleResultsPK2.FailedRules().Count > 0)
                    {
                        foreach (var failedRule in oResultData_Results.ConformanceRuleResultsPK2.FailedRules())
                        {
                            _oPKTestSessionInfo.AddPKConformanceRule2Result(failedRule.RunOutputMessage, false, oTestData, (int)failedRule.ID);
                        }
                    }
                    if (!string.IsNullOrEmpty(oResultData_Results.PricingMessage))
                        _oPKTestSessionInfo.AddPricingResult(oResultData_Results.PricingMessage, false, oTestData);
                    if (oResultData_Results.PricingMessageCustomer != null && oResultData_Results.PricingMessageCustomer.Length > 0)
                        _oPKTestSessionInfo.AddCustomerPricingResult(oResultData_Results.PricingMessageCustomer, false, oTestData);
                    if (oResultData_Results.PKConversionErrorsCount > 0 && !string.IsNullOrEmpty(oResultData_Results.PKConversionErrors))
                    {
                        foreach (KeyValuePair<PKConversionErrorLevels, List<string>> s2 in UnitTestProcess.MessageCount(oResultData_Results.PKConversionErrors, PKConversionErrorLevels.FullLog))
                        {
                            foreach (string s in s2.Value)
                            {
                                _oPKTestSessionInfo.AddConversionResult(s, false, oTestData);
                            }
                        }
                    }
                    // Buffered session results are written and cleared when i equals iTotalTests -
                    // 1, or when i is a positive multiple of 20. With iTotalTests 45 that happens
                    // at i = 20, 40 and 44.
                    if (i == this.iTotalTests - 1 || (i % 20 == 0 && i > 0))
                    {
                        _oAppObject.PKTestDataAccess.SavePKTestResultInformation(_oPKTestSessionInfo.TempTestCaseResults);
                        _oPKTestSessionInfo.TempTestCaseResults.Clear();
                    }
                }
                // Indexed by i, so the array must have a slot at that position.
                _iPKTestCaseIDs[i] = oTestData.PKTestID;

                pp = null;
                oResultData_Results = null;
                oTO = null;
            }
            else
            {
                // Cancellation only changes the status text; nothing is read from the temp file.
                this.m_oLVI.SubItems[SUBITEM_STATUS].Text = "Canceled";
            }

            // Invoke marshals EnsureVisible onto the ListView's thread, which the Exited handler
            // may not be running on.
            this.m_oLVI.ListView.Invoke((MethodInvoker)delegate { this.m_oLVI.EnsureVisible(); Application.DoEvents(); });

            // Process Grouping
            AfterExternalProcessThread(bProcessGrouping, oTestData, CS);
        }

        /// <summary>
        /// Drops the large serialized strings and forces a full garbage collection. Update_Results
        /// calls it on the deserialized copy once its data has been extracted.
        /// </summary>
        public void Dispose()
        {
            this.oPKtestXML = null;
            this.oCSXML = null;
            this.oCS2XML = null;
            this.sReportXML = null;
            this.sUnitXML = null;

            GC.Collect();
        }

        private int i;
        /// <summary>
        /// Compared with i to detect the final test for the last session flush; starts at 0.
        /// </summary>
        private int iTotalTests = 0;
    }
}
