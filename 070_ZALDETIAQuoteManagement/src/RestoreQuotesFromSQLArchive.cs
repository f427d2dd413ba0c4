/*
 * Restores archived quotes in one of two ways. The interactive path queues a thread-pool worker
 * that restores each quote through the SQL data access while a modal progress dialog runs. The
 * external-user path asks about each quote and then queues the chosen ones for restore in one
 * remote call. RestoreQuotes hands its inputs to the worker through fields and blocks on the
 * dialog, and the worker writes report entries and any escaping exception back into fields that
 * RestoreQuotes reads once the dialog closes. The private On* helpers marshal progress updates
 * onto the dialog's thread with Invoke, and RestoredQuoteGuids reports what the latest call
 * restored.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Errorhandler;
using ZALDETIA.ApplicationObject;
using System.Windows.Forms;
using ZALDETIA.IDataAccess;
using System.Linq;
using ZALDETIA.LocalDataAccess;

namespace ZALDETIA.QuoteManagement
{
    public class RestoreQuotesFromSQLArchive
    {
        #region Private Variables
            /// <summary>
            /// Supplies the remote data access objects, the application config and the current
            /// user's IDs.
            /// </summary>
            private clsApplicationObject m_oAppObject = null;
            /// <summary>
            /// Filled by the worker thread with one entry for each quote whose archived number was
            /// read. RestoreQuotes reads it after the dialog closes.
            /// </summary>
            private ZALDETIA.QuoteManagement.ArchiveRestoreReportList m_oArchiveRestoreReportList = null;
            /// <summary>
            /// Set by the worker only when an exception escapes the per-quote handling. It is reset
            /// to null at the start of each RestoreQuotes call.
            /// </summary>
            private System.Exception m_eException = null;
            /// <summary>
            /// Input list handed from RestoreQuotes to the worker thread.
            /// </summary>
            private List<Guid> m_alQuotes = null;
            /// <summary>
            /// Recreated at the start of each public restore call, so RestoredQuoteGuids reflects
            /// only the latest call.
            /// </summary>
            private List<Guid> m_lRestoredQuoteGuids = null;
        #endregion    
            
        #region Constructor

            public RestoreQuotesFromSQLArchive(clsApplicationObject appObject)
            {
                m_oAppObject = appObject;
            }

        #endregion
        #region Exposed Methods

            /// <summary>
            /// Blocks until the worker finishes, because ShowDialog is modal and the worker
            /// terminates the dialog in its finally block. FormIcon is used only by the report
            /// form.
            /// </summary>
            public void RestoreQuotes(List<Guid> quotes, System.Drawing.Icon FormIcon)
            {
                m_lRestoredQuoteGuids = new List<Guid>();

                this.m_oArchiveRestoreReportList = new ArchiveRestoreReportList();
                m_alQuotes = quotes;
                m_eException = null;
                ZALDETIAThreadBox4 oThreadBox = new ZALDETIAThreadBox4("Restoring Quotes...", "Restore Quote");
                                // Queued before ShowDialog because ShowDialog blocks the calling
                                // thread. The dialog is passed as the worker's state object.
                                ThreadPool.QueueUserWorkItem(new WaitCallback(RestoreQuotesThread), oThreadBox);
                oThreadBox.ShowDialog();
                oThreadBox.Dispose();
                oThreadBox = null;

                // Shown on the calling thread only after the dialog has closed.
                if (m_eException != null)
                {
                    ErrorHandler errorhandler = new ErrorHandler(m_eException);
                    errorhandler.ShowDialog();
                }

                // Failed quotes also get entries, so the report appears whenever at least one
                // quote number was read.
                if (m_oArchiveRestoreReportList.Count > 0)
                {
                    RestoreQuotesFromArchiveReport frmReport = new RestoreQuotesFromArchiveReport(m_oArchiveRestoreReportList, FormIcon);
                    frmReport.ShowDialog();
                }
            }

            /// <summary>
            /// Quotes are not restored directly here but added to a remote restore queue. The
            /// method returns whatever the queue call filled into quoteInfoList, which stays empty
            /// if no quote was chosen.
            /// </summary>
            public QuoteInfoList RestoreQuotesForExternalUsers(List<Guid> quote)
            {
                m_lRestoredQuoteGuids = new List<Guid>();
                QuoteInfoList quoteInfoList = new QuoteInfoList();
                List<Guid> quotesToRestore = new List<Guid>();
                // Skip is the starting state and means "prompt for each quote". The dialog can
                // switch it to RestoreAll or SkipAll.
                RestoreSkipResult allQuotesStatus = RestoreSkipResult.Skip;
                String errorMessage = string.Empty;

                foreach (Guid quoteGuid in quote)
                {
                    String quoteNumber = string.Empty;                     
                    
                    // errorMessage is shared across iterations and with the queue call below, so
                    // an error from any lookup survives to the final check.
                    m_oAppObject.RemoteDataAccess.GetArchivedQuoteNumber(quoteGuid, ref quoteNumber,ref errorMessage);
                    // Once RestoreAll is chosen, the remaining quotes are added without a prompt,
                    // even when their number lookup returned empty.
                    if (allQuotesStatus == RestoreSkipResult.RestoreAll )
                    {
                        quotesToRestore.Add(quoteGuid);
                    }
                    else if (quoteNumber != string.Empty)
                    {
                        // Only reached when the quote number is non-empty. Quotes with no archived
                        // number are skipped silently.
                        ZALDETIA.QuoteManagement.FormRestoreQuoteVerify frmRestore = new FormRestoreQuoteVerify(quoteNumber, m_oAppObject.AppConfig.ApplicationIconActual);
                        frmRestore.ShowDialog();
                        switch (frmRestore.Result)
                        {
                            case RestoreSkipResult.Skip:
                                break;

                            case RestoreSkipResult.Restore:
                                quotesToRestore.Add(quoteGuid);
                                break;

                            case RestoreSkipResult.RestoreAll:
                                quotesToRestore.Add(quoteGuid);
                                allQuotesStatus = RestoreSkipResult.RestoreAll;
                                break;

                            case RestoreSkipResult.SkipAll:
                                allQuotesStatus = RestoreSkipResult.SkipAll;
                                break;
                        }
                    }

                    // SkipAll ends the loop, but quotes already chosen are still queued. Example:
                    // with three quotes, choosing Restore and then SkipAll queues only the first.
                    if (allQuotesStatus == RestoreSkipResult.SkipAll)
                    {
                        break;
                    }

                    // A lookup error ends the loop after the current quote. The queue call below
                    // still runs for any quotes already chosen.
                    if(errorMessage.Length > 0)
                    {
                        break;
                    }
                   
                }

                if (quotesToRestore.Count > 0)
                {
                    m_oAppObject.RemoteDataAccess.AddToRestoreQuoteQueue(quotesToRestore, m_oAppObject.User.UserID, m_oAppObject.User.MachineID, ref quoteInfoList, ref errorMessage);
                }

                // Any error is shown in a message box and no GUIDs are recorded as restored.
                if (errorMessage.Length > 0)
                {
                    ZALDETIABox.Show(errorMessage, QuoteManagementResources.Strings.Error);
                }
                else
                {
                    // Only entries without their own error message count as restored.
                    foreach (QuoteInfo quoteInfo in (List<QuoteInfo>)quoteInfoList)
                    {
                        if (string.IsNullOrEmpty(quoteInfo.ErrorMessage))
                        {
                            m_lRestoredQuoteGuids.Add(quoteInfo.QuoteID);
                        }
                    }
                }
                return quoteInfoList;
            }

            /// <summary>
            /// Returns the list of quote guids which were restored.
            /// </summary>
            public List<Guid> RestoredQuoteGuids
            {
                get { return m_lRestoredQuoteGuids; }
            }
        #endregion

        #region Private Methods
        private void RestoreQuotesThread(object o)
        {
            ZALDETIAThreadBox4 threadBox = (ZALDETIAThreadBox4)(o as IASIProgressCallback4);
            ZALDETIAThreadBox4.NoParameterDelegate OnInitialize = new ZALDETIAThreadBox4.NoParameterDelegate(threadBox.InitializeByDelegateOnly);
            ZALDETIAThreadBox4.NoParameterDelegate OnTerminate = new ZALDETIAThreadBox4.NoParameterDelegate(threadBox.TerminateByDelegateOnly);
            // Waits up to 20 × 100 ms, about two seconds, for the dialog's UI to exist, and
            // continues either way.
            for (int i = 0; i < 20; i++)
            {
                if (threadBox.UICreated)
                {
                    break;
                }
                Thread.Sleep(100);
                Application.DoEvents();
            }
            // RunDelegateOnThreadedUI silently does nothing if the UI was not created in time or
            // the dialog was canceled.
            RunDelegateOnThreadedUI(threadBox, OnInitialize, null);
            ArchiveRestoreReport reportEntry;
            try
            {
                // Passing true disables the Cancel button, because the helper inverts the flag.
                OnChunkDisableCancel(threadBox, true);
                OnChunkMaxCount(threadBox, m_alQuotes.Count);
                OnSetText(threadBox, "Restoring quotes...");
                // One-based counter for the progress text and bar. With three quotes the label
                // reads "Restoring quote 1 of 3", then "2 of 3".
                int i = 1;
                foreach (Guid quoteGuid in m_alQuotes)
                {
                    OnSetText(threadBox, "Restoring quote " + i.ToString()+" of "+m_alQuotes.Count.ToString());
                    OnChunkCount(threadBox, i);

                    reportEntry = null;
                    bool bLockVerified = false;
                    int LockHandle = 0;
                    try
                    {
                        reportEntry = new ArchiveRestoreReport();
                        reportEntry.QuoteNumber = m_oAppObject.RemoteDataAccessSQL.GetArchiveQuoteNumber(quoteGuid);
                        // The entry joins the report list as soon as its quote number is read, so
                        // lock and restore failures still show up in the report.
                        m_oArchiveRestoreReportList.Add(reportEntry);

                        // The lock is taken per quote number. Failure means another user is
                        // restoring, and that user's name is written into the status.
                        if (m_oAppObject.RemoteDataAccessSQL.LockRestoreQuote(reportEntry.QuoteNumber, -1, out LockHandle))
                        {
                            bLockVerified = true;
                            if (m_oAppObject.RemoteDataAccessSQL.RestoreQuoteFromArchive(reportEntry.QuoteNumber, null, null))
                            {
                                reportEntry.Status = "OK";
                                m_lRestoredQuoteGuids.Add(quoteGuid);//List of quote guids which were restored.
                            }
                            else
                            {
                                reportEntry.Status = "Restore Failed";
                            }
                        }
                        else
                        {
                            reportEntry.Status = "Unable to restore this quote - This user is already restoring data: " + m_oAppObject.RemoteDataAccessSQL.GetRestoreQuoteUser();
                        }
                    }
                    catch (System.Exception e)
                    {
                        // reportEntry is null here only if constructing the entry itself threw.
                        if (reportEntry != null)
                        {
                            reportEntry.Exception = e;
                            // The status holds the message, source and stack trace on separate
                            // lines for the report form.
                            reportEntry.Status = e.Message +
                                                 Environment.NewLine +
                                                 e.Source +
                                                 Environment.NewLine +
                                                 e.StackTrace;
                        }
                    }
                    finally
                    {
                        // Releases the lock only when it was obtained. Doing this in finally means
                        // an exception during restore still releases it.
                        if (bLockVerified)
                        {
                            m_oAppObject.RemoteDataAccessSQL.UnlockRestoreQuote(LockHandle);
                        }
                    }
                    i++;
                }

            }
            catch (System.Exception e)
            {
                // Catches failures outside the per-quote block, such as from the progress calls.
                // RestoreQuotes shows this exception after the dialog closes.
                m_eException = e;
            }
            finally
            {
                // Runs in finally so the modal dialog closes and RestoreQuotes resumes even after
                // a failure.
                RunDelegateOnThreadedUI(threadBox, OnTerminate, null);
            }

        }
        #endregion
        #region Thread Delegates & Event Methods
        /// <summary>
        /// Runs the delegate synchronously on the dialog's thread via Invoke. A null options array
        /// means the delegate takes no arguments.
        /// </summary>
        private void RunDelegateOnThreadedUI(ZALDETIAThreadBox4 threadedDialog, Delegate inputDelegate, object[] options)
        {
            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                if (options != null)
                {
                    threadedDialog.Invoke(inputDelegate, options);
                }
                else
                {
                    threadedDialog.Invoke(inputDelegate);
                }
            }
        }
        /// <summary>
        /// Each of these helpers wraps a dialog method in a typed delegate and calls Invoke
        /// synchronously, so the worker waits until the update has run on the dialog's thread.
        /// </summary>
        private void OnSetText(ZALDETIAThreadBox4 threadbox, String Text)
        {
            if (threadbox != null)
            {
                ZALDETIAThreadBox4.UpdateControlDelegateString OnSetText;
                OnSetText = new ZALDETIAThreadBox4.UpdateControlDelegateString(threadbox.SetLabelValue);
                threadbox.Invoke(OnSetText, new object[] { Text });
            }
        }

        /// <summary>
        /// Sets the progress bar's current value to the one-based quote index.
        /// </summary>
        private void OnChunkCount(ZALDETIAThreadBox4 threadbox, Int32 Count)
        {
            if (threadbox != null)
            {
                ZALDETIAThreadBox4.UpdateControlDelegateInt OnProcessChunkDone;
                OnProcessChunkDone = new ZALDETIAThreadBox4.UpdateControlDelegateInt(threadbox.SetCurrentValue);
                threadbox.Invoke(OnProcessChunkDone, new object[] { Count });
            }
        }

        /// <summary>
        /// Sets the progress bar's maximum to the number of quotes being restored.
        /// </summary>
        private void OnChunkMaxCount(ZALDETIAThreadBox4 threadbox, Int32 Count)
        {
            if (threadbox != null)
            {
                ZALDETIAThreadBox4.UpdateControlDelegateInt OnProcessChunkCount;
                OnProcessChunkCount = new ZALDETIAThreadBox4.UpdateControlDelegateInt(threadbox.SetMax);
                threadbox.Invoke(OnProcessChunkCount, new object[] { Count });
            }
        }

        /// <summary>
        /// The flag is inverted before the call, so true means "disable Cancel".
        /// </summary>
        private void OnChunkDisableCancel(ZALDETIAThreadBox4 threadbox, Boolean b)
        {
            if (threadbox != null)
            {
                ZALDETIAThreadBox4.UpdateControlDelegateBool EnableDelegate;
                EnableDelegate = new ZALDETIAThreadBox4.UpdateControlDelegateBool(threadbox.CancelButtonEnable);
                threadbox.Invoke(EnableDelegate, new object[] { !b });
            }
        }

        #endregion
    }
}
