/*
 * Runs one full update as a thread procedure and reports how it went, and maps failed components
 * onto configurable failure sections. PerformUpdates unpacks its parameter array, stamps the
 * machine's start time and runs PerformUpdatePass. If that pass left no error, was not canceled
 * and skipped at least one restartable process, it runs a second pass with the skipped set. The
 * resulting failed set drives a start-time digit code, the success-only cleanup, an exit code,
 * warning dialogs and performance metrics. DetermineComponentFailedResults turns that set into a
 * warning text and a prevent-login flag. The finally block always cleans the zip temp directory
 * and the cache lock, sends the download report when the start stamp succeeded, and closes the
 * form when a status thread exists.
 */
using System;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Resources;
using System.Threading;
using System.Collections.Generic;
using System.Linq;

namespace ZALDETIA.Autoloader
{
	public partial class Autoloader
	{
        /// <summary>
		/// Main Update method.
		/// Wrapped up in a thread procedure so it can be run either sync or async
		/// as determined by the silent switch.
		/// </summary>
		/// <param name="ContextInformation">Thread parameters</param>
        private void PerformUpdates(object ContextInformation)
		{
            // ContextInformation must be an object array with at least three elements: the active
            // thread at index 0, the default server list at index 1 (read through ToString) and
            // the failure-control flags at index 2 (unboxed by cast). Index 3 is optional.
            Object[] oParams = (Object[]) ContextInformation;

            IAutoloaderThread oActiveThread = oParams[0] as IAutoloaderThread;
            string sDefaultServerList = oParams[1].ToString();
            AutoloaderSectionsThatCanFail oAutoloaderFailureControl = (AutoloaderSectionsThatCanFail)oParams[2];
            if (oParams.Count() >= 4)
            {
                // The UI culture is copied from the same value, so resource strings and formatting
                // on this thread both follow the caller's culture.
                System.Threading.Thread.CurrentThread.CurrentCulture = oParams[3] as System.Globalization.CultureInfo;
                System.Threading.Thread.CurrentThread.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentCulture;
            }

            // Stays 0 unless the run is not canceled and gets past both passes without throwing;
            // the finally block sends it with the download report.
            int nClientSideStartTime = 0;
            string strLogMessage = string.Empty;
            
            // Gates the SendDownloadInformation report in the finally block. The updates still run
            // when the timestamp write fails; only the report is skipped.
            bool bIsUpdateStarted = true;
            // Written again to the UI just before the form closes. It keeps 0 when no outcome
            // branch below sets an exit code.
            int nFinalExitCode = 0;

            // This call sits outside the try, so the finally cleanup below does not cover an
            // exception it throws.
            if (oAutoloaderLib.DataAccessModule.UpdateMachinesAutoloaderLastStarted(UpdateServer, SessionID, this.m_gMachineID) == AutoloaderReturnCode.Success)
            {
                oAutoloaderLib.PostMessageToLogFile("Updated Machines table AutoloaderLastStarted timestamp.", "Autoloader.PerformUpdates", false);
            }
            else
            {
                oAutoloaderLib.PostMessageToLogFile("Unable to update Machines table AutoloaderLastStarted timestamp.", "Autoloader.PerformUpdates", true);
                bIsUpdateStarted = false; 
            }

            try
            {
                // Stays null unless the second pass runs. The choice of the failed set below
                // depends on that.
                HashSet<ProcessType> oProcessesRanFirstPass = null;
                HashSet<ProcessType> oAllSkippedForRestartProcesses;
                
                // First pass with no restricted set. It returns the processes skipped for restart
                // and any error text. An empty strLogMessage means no exception was caught inside
                // the pass.
                PerformUpdatePass(oActiveThread, sDefaultServerList, oAutoloaderFailureControl, null, out oAllSkippedForRestartProcesses, out strLogMessage);

                bool bCanceled = m_oALThreadHelper.oThreadedUI.Canceled;
                
                // A second pass needs three things: no cancel, no error from the first pass, and
                // at least one skipped process that ProcessTypeStatic.IsRestartable accepts.
                if (!bCanceled && String.IsNullOrEmpty(strLogMessage) && oAllSkippedForRestartProcesses.Any(obj=>ProcessTypeStatic.IsRestartable(obj)) )
                {
                    
                    // Passes the skipped set in. The pass's out set becomes oProcessesRanFirstPass
                    // and so becomes the failed set below. strLogMessage is overwritten with this
                    // pass's error text.
                    PerformUpdatePass(oActiveThread, sDefaultServerList, oAutoloaderFailureControl, oAllSkippedForRestartProcesses, out oProcessesRanFirstPass, out strLogMessage);

                    bCanceled = m_oALThreadHelper.oThreadedUI.Canceled;
                    
                    // if file copy was in the first pass, make sure it gets tried again.
                    if (oAllSkippedForRestartProcesses.Contains(ProcessType.FileCopy))
                    {
                        // Adding FileCopy leaves the failed set non-empty. The success block is
                        // then skipped, and the run goes through the failure path (Application
                        // metric, ApplicationFiles warning).
                        oProcessesRanFirstPass.Add(ProcessType.FileCopy);
                    }
                }

                // Without a second pass, every process skipped for restart in the first pass
                // counts as failed.
                var oProcessesThatFailed = oProcessesRanFirstPass == null ? oAllSkippedForRestartProcesses : oProcessesRanFirstPass;
                
                if (!bCanceled)
                {
                    // Builds nine digits, one per component group in the order shown, with 1
                    // meaning not failed. If only ReportingDB failed, "110111111" parses to
                    // 110111111. If only ConfiguratorsEntry failed, the leading 0 is lost and
                    // "011111111" parses to 11111111. The largest value, 111111111, fits in Int32.
                    nClientSideStartTime = Int32.Parse(
                        (oProcessesThatFailed.Contains(ProcessType.ConfiguratorsEntry) ? "0" : "1") +
                        ((oProcessesThatFailed.Contains(ProcessType.CenterPointDB) || oProcessesThatFailed.Contains(ProcessType.PKVendorDBs)) ? "0" : "1") +
                        (oProcessesThatFailed.Contains(ProcessType.ReportingDB) ? "0" : "1") +
                        (oProcessesThatFailed.Contains(ProcessType.DBIntegration) ? "0" : "1") +
                        (oProcessesThatFailed.Contains(ProcessType.BrandedDatabase) ? "0" : "1") +
                        (oProcessesThatFailed.Contains(ProcessType.Configurator) ? "0" : "1") +
                        (oProcessesThatFailed.Contains(ProcessType.PK) ? "0" : "1") +
                        (oProcessesThatFailed.Contains(ProcessType.Application) ? "0" : "1") +
                        (oProcessesThatFailed.Contains(ProcessType.SqlToAccess) ? "0" : "1"));

                    // if local directory has all updates.           
                    if (String.IsNullOrEmpty(strLogMessage) && oProcessesThatFailed.Count == 0)
                    {
                        // Reached only when there is no error text and the failed set is empty. An
                        // exception in here is turned into error text, which then counts as an
                        // exception below.
                        try
                        {
                            // PK deletion is optional. The status line, a "--" file name and the
                            // deleting text are pushed to the UI before the delete starts.
                            if (oAutoloaderLib.ProcessPKDeletes)
                            {
                                RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateStatus, Strings.CheckingForOldPKsToDelete);
                                RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDSetFileName, "--");
                                RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDSetEstTimeLeft, Strings.Deleting);
                                oAutoloaderLib.PerformPKDeletes(RootDirectory);
                            }
                            // We got through as many updates as we could update update manifests 
                            // to reflect the updates we got through.
                            oAutoloaderLib.DeleteManifests(true);

                            // These two flags are set only after manifests are deleted. If an
                            // earlier call throws, bIsUpdateCompleted is not set here, and the
                            // finally block then writes the error log summary.
                            m_eAutoloaderProgressStatus = AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Successful;
                            
                            bIsUpdateCompleted = true;
                            
                            // With throttling, the machine's throttle record is marked Finished
                            // and the throttling timer is disposed, if one exists.
                            if( m_bUsingThrottling)
                            {
                                oAutoloaderLib.InsertOrUpdateAutoloaderThrottleRecord(UpdateServer, SessionID, Convert.ToString( m_gMachineID), Convert.ToInt32(Progress.Finished));
                                if (null != oThrottlingTimer)
                                   oThrottlingTimer.Dispose();
                            }
                        }
                        catch ( Exception e)
                        {
                            // A caught exception here gives bHasException and exit code
                            // ErrorOccurred below, even though no process failed.
                            strLogMessage = AutoloaderLib.AutoloaderUpdaterLib.GetExceptionErrorMessage(e);
                        }
                    }
                }


                // Failures and error text are judged separately. A cancel suppresses both the
                // success and the partial-failure outcome, but not the exception outcome.
                bool bHasFailures = oProcessesThatFailed.Count > 0;
                bool bHasException = !String.IsNullOrEmpty(strLogMessage);

                bool bIsOverallSuccess = !bCanceled && !bHasException && !bHasFailures;
                bool bHasSomeFailures = !bCanceled && !bHasException && bHasFailures;

                // Stays null when the run was canceled without error text. No exit code is pushed
                // then, and nFinalExitCode keeps 0.
                AutoloaderExitCodes? eExitCode = null;
                // Exception beats the other outcomes. Error text together with failures, or with a
                // cancel, still reports ErrorOccurred.
                if (bHasException)
                {
                    oAutoloaderLib.PostMessageToLogFile("Exception has occurred: " + strLogMessage, "Autoloader.PerformUpdates", true);

                    oAutoloaderLib.SendFailureEmailIfRequired("Exception occurred: " + strLogMessage);
                    eExitCode = AutoloaderExitCodes.ErrorOccurred;
                }
                else if (bIsOverallSuccess)
                {
                    oAutoloaderLib.PostMessageToLogFile("All updates completed successfully", "Autoloader.PerformUpdates", false);
                    eExitCode = AutoloaderExitCodes.Success;
                }
                else if (bHasSomeFailures)
                {
                    oAutoloaderLib.PostMessageToLogFile("Update unsuccessful -> Some parts failed !!!", "Autoloader.PerformUpdates", true);

                    oAutoloaderLib.SendFailureEmailIfRequired("Autoloader did not successfully update all elements of the application.  Please check autoloader.log for more details.");
                    eExitCode = AutoloaderExitCodes.ErrorOccurred;
                }

                if (eExitCode.HasValue)
                {
                    // Silent mode calls the UI object directly; otherwise the update goes through
                    // the threaded UI's delegate.
                    int nExitCode = Convert.ToInt32(eExitCode.Value);
                    nFinalExitCode = nExitCode;
                    if (this.IsSilentMode)
                        m_oALThreadHelper.oThreadedUI.UpdateExitCode(nExitCode);
                    else
                        RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateExitCode, nExitCode);
                }

                string sWarningLoginMessage;
                bool bHasPreventLoginFailure;
                // Uses the library's prevent-login and display-warning section masks to build the
                // warning text and the prevent-login flag.
                DetermineComponentFailedResults(oProcessesThatFailed, oAutoloaderLib.AutoloaderFailedUpdatesThatPreventLogin, oAutoloaderLib.AutoloaderFailedUpdatesThatDisplayWarning, out sWarningLoginMessage, out bHasPreventLoginFailure);

                if (bHasPreventLoginFailure)
                {
                    // This static flag is only ever set to true in this method, never cleared.
                    Autoloader.m_bAutoloaderPreventLogin = true;
                }

                // Every dialog below appears only outside silent mode.
                if (!this.IsSilentMode)
                {
                    if (bHasException)
                    {
                        AutoloaderError.Show();
                    }

                    // The configured PK failure text may contain $PKVERSION$, which is replaced
                    // with PKVersion.
                    if (oProcessesThatFailed.Contains(ProcessType.PK) && oAutoloaderLib.PKUpdateFailedError != null && oAutoloaderLib.PKUpdateFailedError.Length > 0)
                        MessageBox.Show(oAutoloaderLib.PKUpdateFailedError.Replace("$PKVERSION$", this.PKVersion.ToString()), "Warning - Autoloader.exe");

                    // The detailed section list is shown only when the generic message is switched
                    // off. The two dialogs below never both appear.
                    if (sWarningLoginMessage.Length > 0 && !oAutoloaderLib.DisplayGenericErrorMessage)
                    {
                        MessageBox.Show(Strings.AutoloaderWasUnsuccessfulInUpdating + System.Environment.NewLine + System.Environment.NewLine + sWarningLoginMessage + Environment.NewLine + (bHasPreventLoginFailure ? Strings.YouCannotLogInToTheApplication : Strings.YouCanLogInToTheApplication),
                            "Autoloader",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning);
                    }

                    // The generic dialog needs failures with no error text and no cancel. An
                    // exception alone shows only AutoloaderError.
                    if (bHasSomeFailures && oAutoloaderLib.DisplayGenericErrorMessage)
                    {
                        string sGenericErrorMessage = oAutoloaderLib.GenericErrorMessageText;
                        // An empty configured text falls back to the resource string.
                        if (sGenericErrorMessage == string.Empty) sGenericErrorMessage = Strings.GenericErrorMessage;
                        MessageBox.Show(sGenericErrorMessage  , "Autoloader Unsuccessful", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }

                
                // From base camp the mode is service or silent depending on m_bRunningFromService;
                // otherwise it is silent or UI mode.
                AutoloaderBaseCampMetricType oMode = m_bRunFromBaseCamp ? 
                    (m_bRunningFromService ? AutoloaderBaseCampMetricType.BaseCampService : AutoloaderBaseCampMetricType.BaseCampSilent)
                    : (IsSilentMode ? AutoloaderBaseCampMetricType.SilentMode : AutoloaderBaseCampMetricType.UIMode);

                // The run metric is recorded on every path through the try, success or not. Its
                // sub-type is the Run offset plus the mode value.
                m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, Convert.ToInt32(AutoloaderOperationSubTypeOffset.Run) + Convert.ToInt32(oMode));

                if (bCanceled)
                {
                    // A cancel of type None adds no record. Any other type is recorded as the
                    // Cancel offset plus that type's value.
                    switch ( m_oALThreadHelper.oThreadedUI.CancelType )
                    {
                        case AutoloaderBaseCampCancelType.None:
                            break;
                        default:
                            m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, Convert.ToInt32(AutoloaderOperationSubTypeOffset.Cancel) + Convert.ToInt32(m_oALThreadHelper.oThreadedUI.CancelType));
                            break;
                    }
                }

                // Each group of failed processes adds one record, under a representative process
                // type. For example, a PKVendorDBs failure is recorded as CenterPointDB, and a
                // FileCopy failure as Application. Several groups can each add a record in one
                // run.
                if (oProcessesThatFailed.Count > 0)
                {
                    int nFailure = Convert.ToInt32(AutoloaderOperationSubTypeOffset.Failure);
                    if (oProcessesThatFailed.Contains(ProcessType.Configurator) || 
                        oProcessesThatFailed.Contains(ProcessType.ConfiguratorsEntry) || 
                        oProcessesThatFailed.Contains(ProcessType.PK) ||
                        oProcessesThatFailed.Contains(ProcessType.RetrievePKServerInfo) )
                    {
                        m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, nFailure + Convert.ToInt32(ProcessType.PK));
                    }

                    if (oProcessesThatFailed.Contains(ProcessType.Application) || 
                        oProcessesThatFailed.Contains(ProcessType.FileCopy))
                    {
                        m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, nFailure + Convert.ToInt32(ProcessType.Application));
                    }

                    if (oProcessesThatFailed.Contains(ProcessType.CenterPointDB) || 
                        oProcessesThatFailed.Contains(ProcessType.PKVendorDBs))
                    {
                        m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, nFailure + Convert.ToInt32(ProcessType.CenterPointDB));
                    }

                    if (oProcessesThatFailed.Contains(ProcessType.BrandedDatabase) || 
                        oProcessesThatFailed.Contains(ProcessType.BrandedDatabaseAdditional) || 
                        oProcessesThatFailed.Contains(ProcessType.DBIntegration) ||
                        oProcessesThatFailed.Contains(ProcessType.Additional) )
                    {
                        m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, nFailure + Convert.ToInt32(ProcessType.DBIntegration));
                    }

                    if (oProcessesThatFailed.Contains(ProcessType.ReportingDB))
                    {
                        m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, nFailure + Convert.ToInt32(ProcessType.ReportingDB));
                    }

                    if (oProcessesThatFailed.Contains(ProcessType.SqlToAccess))
                    {
                        m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, nFailure + Convert.ToInt32(ProcessType.SqlToAccess));
                    }

                    if (oProcessesThatFailed.Contains(ProcessType.ZipFiles))
                    {
                        m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, nFailure + Convert.ToInt32(ProcessType.ZipFiles));
                    }

                    if (oProcessesThatFailed.Contains(ProcessType.FilteringRules))
                    {
                        m_oAutoloaderPerformanceDataContainer.AddOperation(OperationType.ApplyAutoloaderUpdates, nFailure + Convert.ToInt32(ProcessType.FilteringRules));
                    }


                    // On the failure path the trial count is updated and manifests are deleted
                    // with false. The finally block then deletes them again with true when a
                    // status thread exists.
                    UpdateNumberOfTrial();
                    oAutoloaderLib.DeleteManifests(false);
                    m_eAutoloaderProgressStatus = AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                }
            }

            finally
            {
                if (bIsUpdateStarted)
                {
                    // The report text is assembled in order: server list (cache-only role), then
                    // error text, then the cancel note.
                    string sLogMessage = String.Empty;
                    // When updating from the cache only, the server list leads the message that is sent.
                    if (oAutoloaderLib.CacheRole == CacheRoles.UpdateFromCacheOnly)
                        sLogMessage = sDefaultServerList;

                    if (!String.IsNullOrEmpty(strLogMessage))
                        sLogMessage += strLogMessage;


                    // Reads Canceled again rather than bCanceled, so a cancel is reported even
                    // when an exception skipped the code that set bCanceled.
                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                        sLogMessage += "User Cancelled.\n";

                    // nClientSideStartTime is still 0 here when the run was canceled or threw
                    // before the digit code was built.
                    oAutoloaderLib.SendDownloadInformation(SessionID, UserID,
                        m_gMachineID, nClientSideStartTime, m_oDownloadInfo.CurrentAvgTransferRate,
                        sLogMessage, (int)oAutoloaderLib.CacheRole, GetAppVersion(RootDirectory));
                }

                // Local cleanup...
                CleanUpDirectory(new DirectoryInfo(this.ZipTempDirectory));
                
                // Remove the lock on the Cache Directory before leaving.
                // This is most cases will not do anything but delete an non-existent file.
                // It is required for RefreshCache though...
                // Since I can't send a manifest between calls I need to make sure that no one else
                // is refreshing the cache directory while I am 
                // (This applies only to apps that are "using" the autoloader via a GUI).
                if (m_sCacheLock != null && m_sCacheLock.Length > 0)
                {
                    // Cleared after removal, so a later pass through this code does not remove the
                    // same lock again.
                    oAutoloaderLib.RemoveLock(m_sCacheLock);
                    m_sCacheLock = string.Empty;
                }

                // The log end markers, the error summary, the exit code and the form close all
                // depend on a status thread being present.
                if (m_oALThreadHelper.oTStatus != null)
                {
                    // Runs on every path with a status thread, including after the failure path's
                    // DeleteManifests(false).
                    oAutoloaderLib.DeleteManifests(true);

                    oAutoloaderLib.PostMessageToLogFile("   =------------------ END Update ------------------=", "Autoloader.PerformUpdates", false);
                    oAutoloaderLib.PostMessageToLogFile("_-=                                                  =-_", "Autoloader.PerformUpdates", false);
                    // The error summary is written unless the success block set
                    // bIsUpdateCompleted.
                    if (!bIsUpdateCompleted)
                    {
                        oAutoloaderLib.WriteErrorLogSummary();
                    }
                    // The outcome code set above, or 0 if none was set, is written again just
                    // before the form is closed.
                    if (this.IsSilentMode)
                    {
                        // The exit code is written before the close request, in both silent and UI
                        // mode.
                        m_oALThreadHelper.oThreadedUI.UpdateExitCode(nFinalExitCode);
                        m_oALThreadHelper.oThreadedUI.CloseFormByDelegateOnly(true);
                    }
                    else
                    {
                        RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateExitCode, nFinalExitCode);
                        RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDCloseForm, true);
                    }
                }

                // The base camp download-request file is removed last, after the form close was
                // requested.
                if( File.Exists( RootDirectory + oAutoloaderLib.BaseCampDownloadRequestedFilename))
                {
                    File.Delete( RootDirectory + oAutoloaderLib.BaseCampDownloadRequestedFilename );
                }
            }
		}
        /// <summary>
        /// Walks the sections in a fixed order. A section is reported only when it is flagged in
        /// either mask and one of its process types is in the failed set. Each reported section
        /// appends its enum name and a newline to the message.
        /// </summary>
        private static void DetermineComponentFailedResults(HashSet<ProcessType> oComponentsThatFailed, AutoloaderSectionsThatCanFail oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail oAutoloaderWarningLogin, out string sWarningLoginMessage, out bool bHasPreventLoginFailure)
        {
            // Starts empty, so the caller's Length check means no flagged section failed.
            sWarningLoginMessage = "";
            bHasPreventLoginFailure = false;
            // A section counts for the message if either mask has it. It sets the prevent flag
            // only if the prevent mask has it. Example: ApplicationFiles only in the warning mask
            // and FileCopy failed gives "ApplicationFiles\n" with the prevent flag still false.
            AutoloaderSectionsThatCanFail nTotalNotifyFlaggedFailures = oAutoloaderPreventLogin | oAutoloaderWarningLogin;

            // Builds the same union inline instead of using nTotalNotifyFlaggedFailures; the
            // result is identical.
            if (AutoloaderFlagCheck(oAutoloaderPreventLogin | oAutoloaderWarningLogin, AutoloaderSectionsThatCanFail.ConfiguratorFiles))
            {
                if (oComponentsThatFailed.Contains(ProcessType.Configurator))
                {

                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.ConfiguratorFiles.ToString() + "\n";
                    // OR-ing keeps the flag true once any earlier section set it.
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.ConfiguratorFiles);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.ApplicationFiles))
            {
                // Application and FileCopy both map to ApplicationFiles, so the line is appended
                // once even if both failed.
                if (oComponentsThatFailed.Contains(ProcessType.Application) ||
                    oComponentsThatFailed.Contains(ProcessType.FileCopy))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.ApplicationFiles.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.ApplicationFiles);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.PKFiles))
            {
                if (oComponentsThatFailed.Contains(ProcessType.PK))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.PKFiles.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.PKFiles);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.CenterpointDatabase))
            {
                // CenterPointDB and PKVendorDBs get separate sections here, though the metrics
                // above group them together.
                if (oComponentsThatFailed.Contains(ProcessType.CenterPointDB))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.CenterpointDatabase.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.CenterpointDatabase);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.PKVendorClientDatabases))
            {
                if (oComponentsThatFailed.Contains(ProcessType.PKVendorDBs))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.PKVendorClientDatabases.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.PKVendorClientDatabases);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.ReportingDatabase))
            {
                if (oComponentsThatFailed.Contains(ProcessType.ReportingDB))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.ReportingDatabase.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.ReportingDatabase);
                }
            }
            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.DBIntegrationDatabases))
            {
                // DBIntegration has its own section here, while the metrics group it with branded
                // and additional failures.
                if (oComponentsThatFailed.Contains(ProcessType.DBIntegration))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.DBIntegrationDatabases.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.DBIntegrationDatabases);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.SQLToAccessDatabases))
            {
                if (oComponentsThatFailed.Contains(ProcessType.SqlToAccess))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.SQLToAccessDatabases.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.SQLToAccessDatabases);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.BrandedDatabases))
            {
                // Both branded process types share one section and append at most one line.
                if (oComponentsThatFailed.Contains(ProcessType.BrandedDatabase) || oComponentsThatFailed.Contains(ProcessType.BrandedDatabaseAdditional) )
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.BrandedDatabases.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.BrandedDatabases);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.AdditionalFiles))
            {
                if (oComponentsThatFailed.Contains(ProcessType.Additional))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.AdditionalFiles.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.AdditionalFiles);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.ManifestSpecifiedConfigurators))
            {
                if (oComponentsThatFailed.Contains(ProcessType.ConfiguratorsEntry))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.ManifestSpecifiedConfigurators.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.ManifestSpecifiedConfigurators);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.ApplicationInstalls))
            {
                // ApplicationInstall is checked only here. It plays no part in the digit code or
                // the failure metrics.
                if (oComponentsThatFailed.Contains(ProcessType.ApplicationInstall))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.ApplicationInstalls.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.ApplicationInstalls);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.CentralizedFilteringRules))
            {
                if (oComponentsThatFailed.Contains(ProcessType.FilteringRules))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.CentralizedFilteringRules.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.CentralizedFilteringRules);
                }
            }

            if (AutoloaderFlagCheck(nTotalNotifyFlaggedFailures, AutoloaderSectionsThatCanFail.VersionedZipFiles))
            {
                // The last section checked, so it ends the message when it fails.
                if (oComponentsThatFailed.Contains(ProcessType.ZipFiles))
                {
                    sWarningLoginMessage += AutoloaderSectionsThatCanFail.VersionedZipFiles.ToString() + "\n";
                    bHasPreventLoginFailure |= AutoloaderFlagCheck(oAutoloaderPreventLogin, AutoloaderSectionsThatCanFail.VersionedZipFiles);
                }
            }
        }
	}
}
