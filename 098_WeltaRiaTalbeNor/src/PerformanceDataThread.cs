/*
 * Collects performance data in a background worker thread and keeps per-day totals in files under
 * `AppPath\BaseCampFiles\<UserID>`. At startup `Cycle` loads any files already written today. It
 * then loops: it pulls and clears pending data from the application object, merges it into the
 * in-memory day totals, rewrites the day files and deletes files whose date suffix is five or more
 * days old. The timer, `ForceRun` and `Stop`/`Abort` wake the loop through a shared manual-reset
 * event. The stop flag is read and written under a lock. The `Merge*` methods define how incoming
 * records are matched to existing ones and how their counts and averages are combined.
 */
using System;
using System.Timers;
using System.IO;
using System.Threading;
using System.Globalization;
using System.Diagnostics;
using logutility = WeltaRia.Log.LogUtility;


namespace WeltaRia.TalbeNor
{
    public class PerformanceDataThread
    {
        #region Private Variables

        /// <summary>
        /// Worker thread running `Cycle`; null before `Start` and after `Stop` or `Abort`.
        /// </summary>
        private System.Threading.Thread m_oThread;

        /// <summary>
        /// Created by `StartTimer` on the worker thread, so it is null until `Cycle` has started.
        /// </summary>
        private System.Timers.Timer m_oTimer;
        /// <summary>
        /// Created in the constructor, unlike the timer, so `ForceRun`, `Stop` and `Abort` can
        /// signal it before `Cycle` runs.
        /// </summary>
        private System.Threading.ManualResetEvent m_oMRE;
        private string m_sAppPath;
        private bool m_bKill;
        /// <summary>
        /// Lock object that guards `m_bKill` through the `Kill` property.
        /// </summary>
        private object m_oLocker;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private logutility m_oLU;
        /// <summary>
        /// Today's merged totals for the first data kind. They are reloaded from today's file at
        /// startup and replaced with an empty object when the date changes.
        /// </summary>
        private ZALDETIA.CommonLibrary.PerformanceData.ParadigmPerformanceData m_oPD;
        /// <summary>
        /// Today's merged totals for the configurator data, handled the same way as `m_oPD`.
        /// </summary>
        private ZALDETIA.CommonLibrary.PerformanceData.ConfiguratorPerformanceData m_oCD;
        #endregion Private Variables
        #region Properties
        /// <summary>
        /// Timer interval in milliseconds.
        /// </summary>
        private int TimerMS { get; set; }
        #endregion Properties
        #region Constructor
        public PerformanceDataThread(int TimerMS, string AppPath, ZALDETIA.ApplicationObject.clsApplicationObject AppObject)
        {
            m_sAppPath = AppPath;
            m_oAppObject = AppObject;
            this.TimerMS = TimerMS;
            m_oLocker = new object();
            m_oMRE = new ManualResetEvent(false);
        }
        #endregion Constructor
        #region Public Methods
        /// <summary>
        /// Any running worker is stopped and joined first, so each instance runs at most one
        /// `Cycle` at a time.
        /// </summary>
        public void Start()
        {
            if (m_oThread != null)
            {
                Stop();
            }
            Kill = false;
            m_oThread = new Thread(new ThreadStart(Cycle));
            m_oThread.Name = "PerformanceDataThread";
            m_oThread.Start();
        }

        /// <summary>
        /// Private, so it is reached only through `Start`. The event wakes a waiting `Cycle`, which
        /// then sees `Kill` and exits, and `Join` waits for that.
        /// </summary>
        private void Stop()
        {
            WriteMessage("Stopping Thread");
            Kill = true;
            m_oMRE.Set();
            if (m_oThread != null)
            {
                WriteMessage("Performing Join on Thread");
                m_oThread.Join();
                m_oThread = null;
                WriteMessage("Thread Stopped");
            }
        }

        /// <summary>
        /// Signals the loop and aborts the thread without waiting for it to end; exceptions from
        /// `Thread.Abort` are discarded.
        /// </summary>
        public void Abort()
        {
            WriteMessage("Aborting Thread");
            Kill = true;
            if (m_oMRE != null)
            {
                m_oMRE.Set();
            }
            if (m_oThread != null)
            {
                WriteMessage("Performing Abort on Thread");
                try
                {
                    m_oThread.Abort();
                }
                catch
                { }
                m_oThread = null;
                WriteMessage("Thread Aborted");
            }
        }

        /// <summary>
        /// Drops the day totals and stops the timer but does not end the worker thread.
        /// </summary>
        public void Dispose()
        {
            lock (this)
            {
                #region Private Variables
                m_oPD = null;
                m_oCD = null;
                #endregion Private Variables
                if (m_oTimer != null)
                {
                    m_oTimer.Enabled = false;
                    m_oTimer.Dispose();
                }
            }
        }
        #endregion Public Methods

        /// <summary>
        /// Wakes `Cycle` for an immediate pass without waiting for the timer.
        /// </summary>
        public void ForceRun()
        {
            m_oMRE.Set();
        }

        #region Private Methods
        private void OnTimedEvent(object sender, ElapsedEventArgs e)
        {
            m_oMRE.Set();
        }

        /// <summary>
        /// Each call creates a new timer. The catch block in `Cycle` calls this only when
        /// `m_oTimer` is still null, so a second timer is not created.
        /// </summary>
        private void StartTimer()
        {
            m_oTimer = new System.Timers.Timer();
            m_oTimer.Elapsed += new ElapsedEventHandler(OnTimedEvent);
            m_oTimer.Interval = TimerMS;
            m_oTimer.Enabled = true;
        }


        /// <summary>
        /// Setup runs once and its failures are caught on their own, so the merge loop still runs
        /// even if setup failed.
        /// </summary>
        private void Cycle()
        {
            // The folder is per user. All day files and the cleanup in `CleanUpBaseCampFiles` work
            // inside it.
            string BaseCampFolder = m_sAppPath + "\\BaseCampFiles\\" + m_oAppObject.User.UserID.ToString();
            ZALDETIA.CommonLibrary.PerformanceData.ConfiguratorPerformanceData oExportData = new ZALDETIA.CommonLibrary.PerformanceData.ConfiguratorPerformanceData();
            ZALDETIA.CommonLibrary.PerformanceData.ParadigmPerformanceData oPPData = null;
            ZALDETIA.CommonLibrary.PerformanceData.ConfiguratorPerformanceData oCPData = null;

            try
            {
                m_oLU = new logutility(m_sAppPath, "PerformanceData.log", false, 14);

                WriteMessage("Run Performance Data Thread Cycle");

                m_oPD = new ZALDETIA.CommonLibrary.PerformanceData.ParadigmPerformanceData();
                m_oCD = new ZALDETIA.CommonLibrary.PerformanceData.ConfiguratorPerformanceData();

                #region Start Timer
                // The hidden parent folder is created first, then the user folder inside it.
                if (!Directory.Exists(m_sAppPath + "\\BaseCampFiles"))
                {
                    DirectoryInfo oDI = new DirectoryInfo(m_sAppPath + "\\BaseCampFiles");
                    oDI.Create();
                    oDI.Attributes = FileAttributes.Hidden | FileAttributes.Directory;
                }
                if (!Directory.Exists(BaseCampFolder))
                {
                    DirectoryInfo oDI = new DirectoryInfo(BaseCampFolder);
                    oDI.Create();
                    oDI.Attributes = FileAttributes.Hidden | FileAttributes.Directory;
                }
                if (Directory.Exists(BaseCampFolder))
                {
                    // Read in current performance data from today to update
                    string sDate;
                    string fileName;
                    // Eight-digit month, day, four-digit year with the invariant culture.
                    // `CleanUpBaseCampFiles` parses these same eight characters after the last
                    // underscore.
                    sDate = DateTime.Now.ToString("MMddyyyy",
                                                  CultureInfo.InvariantCulture);
                    fileName = BaseCampFolder + "\\ParadigmPlusPerformanceData_" + sDate;
                    // Loading today's file lets totals written earlier in the day continue after a
                    // restart instead of being overwritten.
                    if (File.Exists(fileName))
                    {
                        m_oPD.LoadFromFile(fileName);
                    }

                    fileName = BaseCampFolder + "\\ConfiguratorPerformanceData_" + sDate;
                    if (File.Exists(fileName))
                    {
                        m_oCD.LoadFromFile(fileName);
                    }
                }
                #region Configurator Discrete Operation export file
                // B#23393 - all configurator log data to be stored in single file.
                if (m_oAppObject.AppConfig.EnableConfiguratorDiscreteOperationPerformanceExport)
                {
                    string filename = BaseCampFolder + "\\ConfiguratorPerformanceDataForExport_" + DateTime.Now.ToString("MMddyyyy",
                                                                                      CultureInfo.InvariantCulture);

                    // The export file is loaded only when the export setting is on, so appends
                    // continue from what is already on disk today.
                    if (System.IO.File.Exists(filename))
                    {
                        oExportData.LoadFromFile(filename);
                    }
                }
                #endregion Configurator Discrete Operation export file
                StartTimer();
                #endregion Start Timer
            }
            catch (Exception ex)
            {
                // A failure during setup is only logged and the loop still runs. The timer is
                // started here if setup failed before it was created.
                WriteMessage(ex.Message + "|" + ex.Source + "|" + ex.StackTrace);                
                if (m_oTimer == null)
                {
                    try
                    {
                        StartTimer();
                    }
                    catch (Exception tex)
                    {
                        WriteMessage(tex.Message + "|" + tex.Source + "|" + tex.StackTrace);
                    }
                }
            }

            // The first pass runs right away. Later passes run only after the event has been
            // signalled.
            while (!Kill)
            {
                WriteMessage("Timer Elapsed");
                try
                {
                    // Returns the pending data and clears it in the application object. A null out
                    // value means nothing of that kind was pending.
                    m_oAppObject.GetAndClearPerformanceDataObjects(out oPPData, out oCPData);
                    bool bPPData = (oPPData != null);
                    bool bCPData = (oCPData != null);
                    if (bPPData || bCPData)
                    {
                        // Get new filename for today's data
                        DateTime dNow = DateTime.Now;
                        DateTime dToday = dNow.Date;
                        string sTodayDate = dNow.ToString("MMddyyyy",
                                                            CultureInfo.InvariantCulture);
                        if (bPPData)
                        {
                            // If the totals were last written on an earlier day, they are replaced
                            // with an empty object, so each day's file holds only that day's data.
                            if (dToday != m_oPD.LastWrite.Date)
                            {
                                m_oPD = new ZALDETIA.CommonLibrary.PerformanceData.ParadigmPerformanceData();
                            }

                            #region handle TimedInfo
                            MergeTimedInfo(oPPData.TimedInfo, m_oPD.TimedInfo);
                            #endregion handle TimedInfo
                            #region handle OperationTotalsInfo
                            MergeOperationTotalsInfo(oPPData.OperationTotalsInfo, m_oPD.OperationTotalsInfo);
                            #endregion handle OperationTotalsInfo
                            #region handle OperationAverages
                            MergeOperationAverages(oPPData.OperationAverages, m_oPD.OperationAverages);
                            #endregion handle OperationAverages
                            #region handle CustomCode
                            MergeCustomCodeInfo(oPPData.CustomCodeInfo, m_oPD.CustomCodeInfo);
                            #endregion handle CustomCode
                            // Storing `dNow` keeps the date check above aligned with the file name
                            // built from the same instant.
                            m_oPD.LastWrite = dNow;
                            m_oPD.WriteFile(BaseCampFolder + "\\ParadigmPlusPerformanceData_" + sTodayDate);
                        }
                        if (bCPData)
                        {
                            if (dToday != m_oCD.LastWrite.Date)
                            {
                                m_oCD = new ZALDETIA.CommonLibrary.PerformanceData.ConfiguratorPerformanceData();
                            }

                            #region Configurator Discrete Operation export file
                            // B#23393-all configurator log data to be stored in single file.
                            if (m_oAppObject.AppConfig.EnableConfiguratorDiscreteOperationPerformanceExport)
                            {
                                // The export file gets every raw timed entry appended without
                                // merging. It starts empty again when the date changes.
                                if (dToday != oExportData.LastWrite.Date)
                                {
                                    oExportData = new ZALDETIA.CommonLibrary.PerformanceData.ConfiguratorPerformanceData();
                                }
                                // Raw timed entries are appended without merging, so the export
                                // file keeps every entry in the order received.
                                oExportData.TimedInfo.AddRange(oCPData.TimedInfo);
                                oExportData.LastWrite = DateTime.Now;
                                oExportData.WriteFile(BaseCampFolder + "\\ConfiguratorPerformanceDataForExport_" + DateTime.Now.ToString("MMddyyyy",
                                                                                                                                         CultureInfo.InvariantCulture));
                            }
                            #endregion Configurator Discrete Operation export file
                            #region handle TimedInfo
                            MergeTimedInfo(oCPData.TimedInfo, m_oCD.TimedInfo);
                            #endregion handle TimedInfo
                            #region handle OperationTotalsInfo
                            MergeOperationTotalsInfo(oCPData.OperationTotalsInfo, m_oCD.OperationTotalsInfo);
                            #endregion handle OperationTotalsInfo
                            #region handle OperationAverages
                            MergeOperationAverages(oCPData.OperationAverages, m_oCD.OperationAverages);
                            #endregion handle OperationAverages
                            // Stamps the configurator totals, and the file is written under
                            // today's name.
                            m_oCD.LastWrite = DateTime.Now;
                            m_oCD.WriteFile(BaseCampFolder + "\\ConfiguratorPerformanceData_" + sTodayDate);
                        }
                        // Check BaseCamp folder for really old files to clean up if any before writing a new one.
                        CleanUpBaseCampFiles(BaseCampFolder);
                    }
                }
                catch (Exception ex)
                {
                    // A failed pass is logged and posted to the error log, and the loop continues.
                    WriteMessage(ex.Message, ex.Source, ex.StackTrace);
                    if (m_oAppObject != null)
                    {
                        m_oAppObject.ErrorLog.PostMessage(ex);
                    }
                }
                
                // Exits at once if a stop came in during the pass, rather than waiting for another
                // signal.
                if (Kill)
                {
                    break;
                }
                // Blocks until the timer, `ForceRun`, `Stop` or `Abort` signals; `Reset` re-arms
                // the wait.
                m_oMRE.WaitOne();
                m_oMRE.Reset();
            }
        }

        /// <summary>
        /// Does nothing until `Cycle` creates `m_oLU`, and it discards logging failures.
        /// </summary>
        private void WriteMessage(string Msg)
        {
            if (m_oLU != null)
            {
                try
                {
                    m_oLU.PostMessage("[INFO]" + Msg);
                }
                catch
                {

                }

            }

        }

        /// <summary>
        /// Error overload that tags the entry and passes source and trace to the log.
        /// </summary>
        private void WriteMessage(string Msg, string Source, string Trace)
        {
            if (m_oLU != null)
            {
                try
                {
                    m_oLU.PostMessage("[ERROR]" + Msg, Source, Trace);
                }
                catch
                { }

            }

        }

        /// <summary>
        /// Matches on `BrandID` (equal or both null), `Operation`, `ConfiguratorType`, `UserType`
        /// and `LocalOperation`. Only the first match is updated, because of the `break`. Counts
        /// are summed and the min and max are kept, so existing `NumberRecords` 10 plus new 5 gives
        /// 15, and maxima 8 and 12 give 12. Unmatched items are added as clones.
        /// </summary>
        private void MergeOperationAverages(ZALDETIA.CommonLibrary.PerformanceData.OperationAverageInfoList NewData, ZALDETIA.CommonLibrary.PerformanceData.OperationAverageInfoList ExistingData)
        {
            foreach (ZALDETIA.CommonLibrary.PerformanceData.OperationAverageInfo nAvgItem in NewData)
            {
                bool found = false;
                foreach (ZALDETIA.CommonLibrary.PerformanceData.OperationAverageInfo eAvgItem in ExistingData)
                {
                    if (nAvgItem.BrandID == eAvgItem.BrandID || nAvgItem.BrandID == null && eAvgItem.BrandID == null)
                    {
                        if (nAvgItem.Operation == eAvgItem.Operation
                            && nAvgItem.ConfiguratorType == eAvgItem.ConfiguratorType
                            && nAvgItem.UserType == eAvgItem.UserType
                            && nAvgItem.LocalOperation == eAvgItem.LocalOperation
                            )
                        {
                            found = true;
                            // Update numbers
                            eAvgItem.NumberRecords = eAvgItem.NumberRecords + nAvgItem.NumberRecords;
                            eAvgItem.NumberOfOccurrences = eAvgItem.NumberOfOccurrences + nAvgItem.NumberOfOccurrences;
                            eAvgItem.NumberRecordsMax = Math.Max(eAvgItem.NumberRecordsMax, nAvgItem.NumberRecordsMax);
                            eAvgItem.NumberRecordsMin = Math.Min(eAvgItem.NumberRecordsMin, nAvgItem.NumberRecordsMin);
                            break;
                        }
                    }
                }
                if (!found)
                {
                    // Add a copy of the one in the queue
                    ExistingData.Add(nAvgItem.Clone());
                }
            }
        }

        /// <summary>
        /// Same matching as `MergeOperationAverages` plus `NewConfiguratorUsed`, updating only the
        /// first match. Unmatched items are added as clones.
        /// </summary>
        private void MergeTimedInfo(ZALDETIA.CommonLibrary.PerformanceData.TimedInfoList NewData, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoList ExistingData)
        {
            foreach (ZALDETIA.CommonLibrary.PerformanceData.TimedInfo tItem in NewData)
            {
                bool found = false;
                foreach (ZALDETIA.CommonLibrary.PerformanceData.TimedInfo eTimedItem in ExistingData)
                {
                    if (tItem.BrandID == eTimedItem.BrandID || tItem.BrandID == null && eTimedItem.BrandID == null)
                    {
                        if (tItem.Operation == eTimedItem.Operation
                            && tItem.ConfiguratorType == eTimedItem.ConfiguratorType
                            && tItem.UserType == eTimedItem.UserType
                            && tItem.LocalOperation == eTimedItem.LocalOperation
                            && tItem.NewConfiguratorUsed == eTimedItem.NewConfiguratorUsed)
                        {
                            found = true;
                            // Update duration info

                            int Denom = eTimedItem.NumberRecords;
                            double Num = (double)eTimedItem.Duration;

                            // Existing `Duration` 2.0 over 4 records with a new item of `Duration`
                            // 3.0 and 2 records gives (4×2.0 + 3.0) / (4 + 2) ≈ 1.83. The new
                            // `Duration` enters the numerator once. This is double arithmetic, so
                            // a zero divisor yields NaN or infinity rather than an exception.
                            eTimedItem.Duration = (((double)(Denom * Num)) + (double)tItem.Duration) / ((double)(Denom + tItem.NumberRecords));
                            eTimedItem.NumberRecords = eTimedItem.NumberRecords + tItem.NumberRecords;
                            // Null min or max values are ignored rather than treated as zero; see
                            // `CalculateMax` and `CalculateMin`.
                            eTimedItem.DurationMax = CalculateMax(eTimedItem.DurationMax, tItem.DurationMax);
                            eTimedItem.DurationMin = CalculateMin(eTimedItem.DurationMin, tItem.DurationMin);
                            break;
                        }
                    }
                }
                if (!found)
                {
                    // Add a copy of the one in the queue
                    ExistingData.Add(tItem.Clone());
                }
            }
        }

        /// <summary>
        /// Matches on `BrandID`, `Operation`, `ConfiguratorType` and `OperationSubType`. There is
        /// no `break`, so every matching existing item is updated. An unmatched item is added as
        /// the same object taken from the incoming list, not a clone.
        /// </summary>
        private void MergeOperationTotalsInfo(ZALDETIA.CommonLibrary.PerformanceData.OperationTotalsInfoList NewData, ZALDETIA.CommonLibrary.PerformanceData.OperationTotalsInfoList ExistingData)
        {
            foreach (ZALDETIA.CommonLibrary.PerformanceData.OperationTotalsInfo tItem in NewData)
            {
                bool found = false;
                foreach (ZALDETIA.CommonLibrary.PerformanceData.OperationTotalsInfo eTotalItem in ExistingData)
                {
                    if (tItem.BrandID == eTotalItem.BrandID || tItem.BrandID == null && eTotalItem.BrandID == null)
                    {
                        if (tItem.Operation == eTotalItem.Operation
                            && tItem.ConfiguratorType == eTotalItem.ConfiguratorType
                            && tItem.OperationSubType == eTotalItem.OperationSubType)
                        {
                            // Preference averages are re-weighted only for PreferencesUsed,
                            // using the use counts from before NumberUses is increased below. The
                            // order matters here.
                            if (tItem.Operation == ZALDETIA.CommonLibrary.PerformanceData.OperationType.PreferencesUsed)
                            {
                                #region Update total number of preferences
                                foreach (ZALDETIA.CommonLibrary.PerformanceData.PreferenceTotalsInfo nPrefItem in tItem.PreferenceList)
                                {
                                    foreach (ZALDETIA.CommonLibrary.PerformanceData.PreferenceTotalsInfo ePrefItem in eTotalItem.PreferenceList)
                                    {
                                        if (nPrefItem.Preference == ePrefItem.Preference)
                                        {
                                            // Example: existing `AvgPerLine` 1.5 with `NumberUses`
                                            // 2 and new `AvgPerLine` 3.0 with `NumberUses` 1 gives
                                            // (1.5×2 + 3.0) / (2 + 1) = 2.0. Incoming preferences
                                            // with no existing match are not added.
                                            ePrefItem.AvgPerLine = (((double)(ePrefItem.AvgPerLine * eTotalItem.NumberUses)) + (double)nPrefItem.AvgPerLine) / ((double)(eTotalItem.NumberUses + tItem.NumberUses));
                                        }
                                    }
                                }
                                #endregion Update total number of preferences
                            }
                            found = true;
                            // Update total number of uses
                            eTotalItem.NumberUses = eTotalItem.NumberUses + tItem.NumberUses;
                        }

                    }
                }
                if (!found)
                {
                    // Just add reference to the one in the queue
                    ExistingData.Add(tItem);
                }
            }
        }

        /// <summary>
        /// A null argument counts as no value: (null, 4.0) gives 4.0, two nulls give null, and two
        /// values give the larger.
        /// </summary>
        private double? CalculateMax(double? value1, double? value2)
        {
            if (value1 == null && value2 == null)
            {
                return null;
            }
            if (value1 != null && value2 == null)
            {
                return (double)value1;
            }
            if (value2 != null && value1 == null)
            {
                return (double)value2;
            }
            return Math.Max((double)value1, (double)value2);
        }

        /// <summary>
        /// Same null rules as `CalculateMax`, returning the smaller of two values.
        /// </summary>
        private double? CalculateMin(double? value1, double? value2)
        {
            if (value1 == null && value2 == null)
            {
                return null;
            }
            if (value1 != null && value2 == null)
            {
                return value1;
            }
            if (value2 != null && value1 == null)
            {
                return value2;
            }
            return Math.Min((double)value1, (double)value2);
        }

        /// <summary>
        /// Appends every incoming item without matching or merging, so repeated entries accumulate
        /// for the day.
        /// </summary>
        private void MergeCustomCodeInfo(ZALDETIA.CommonLibrary.PerformanceData.CustomCodeInfoList NewData, ZALDETIA.CommonLibrary.PerformanceData.CustomCodeInfoList ExistingData)
        {
            foreach (ZALDETIA.CommonLibrary.PerformanceData.CustomCodeInfo cItem in NewData)
            {
                ExistingData.Add(cItem);
            }
        }
        #endregion Private Methods

        #region BaseCampFolder Cleanup Stuff
        /// <summary>
        /// Called with the user's base-camp folder and searches subfolders too. The date is taken
        /// from the eight characters after the last underscore in the full path. Files whose name
        /// can't be parsed that way throw inside the try block and are skipped.
        /// </summary>
        private static void CleanUpBaseCampFiles(string AppPath)
        {
            if (Directory.Exists(AppPath))
            {
                System.Collections.Generic.List<string> files = new System.Collections.Generic.List<string>(Directory.GetFiles(AppPath, "*", SearchOption.AllDirectories));
                System.Collections.Generic.List<string> filestodelete = new System.Collections.Generic.List<string>();
                foreach (string filepath in files)
                {
                    try
                    {
                        DateTime filedate = DateTime.ParseExact(filepath.Substring(filepath.LastIndexOf("_") + 1, 8), "MMddyyyy", CultureInfo.InvariantCulture);
                        // We want to clean up files that are 5 or more days old
                        if (DateTime.Compare(DateTime.Now.AddDays(-5), filedate) > 0)
                        {
                            filestodelete.Add(filepath);
                        }
                    }
                    catch
                    {
                        // File is probably crap, just ignore it
                    }
                }
                // One try block wraps the whole loop, so the first failed delete stops the rest.
                // The remaining files are retried on a later pass.
                try
                {
                    foreach (string completefilepath in filestodelete)
                    {
                        System.IO.File.Delete(completefilepath);
                    }
                }
                catch
                {
                }
            }
        }
        #endregion BaseCampFolder Cleanup Stuff

        #region Properties
        #region Kill
        /// <summary>
        /// Reads and writes go through `m_oLocker`, so a value set by `Stop` or `Abort` on another
        /// thread is seen by the loop in `Cycle`.
        /// </summary>
        private bool Kill
        {
            get
            {
                lock (m_oLocker)
                {
                    return m_bKill;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    m_bKill = value;
                }
            }
        }
        #endregion Kill
        #endregion Properties

    }
}
