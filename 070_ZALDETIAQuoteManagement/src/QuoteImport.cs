/*
 * Downloads a quote from the server into local storage, with or without a modal progress dialog.
 * Each public entry point packs its flags into one ImportThreadParameters object and passes it to
 * DoImportQuoteP. Without UI, DoImportQuoteP runs the worker on the calling thread. With UI, it
 * queues the worker on the thread pool and blocks on the dialog. The worker records its outcome in
 * args.Success, which the caller reads afterwards. The download runs only when the user is not in
 * local mode or the network is available; otherwise the result stays false.
 */
using System;
using System.Threading;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.LocalDataAccess;
using WeltaRia.DaltaRix;
using WeltaRia.WebCommon;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.User;

namespace ZALDETIA.QuoteManagement
{
	public class QuoteImport
	{
        /// <summary>
        /// Supplies the configuration, user and local data access that the worker hands to the
        /// download logic.
        /// </summary>
        private clsApplicationObject m_oAppObject = null;

        public QuoteImport ( clsApplicationObject oAppObject )
        {
            m_oAppObject = oAppObject;
        }

        #region do import quote on client after web service import thread 

        /// <summary>
        /// One instance per import is shared by the caller and the worker thread. It carries the
        /// inputs in and the result back out.
        /// </summary>
        private class ImportThreadParameters
        {
            public System.Guid QuoteID { get; set; }
            public ZALDETIAThreadBox4 ThreadBox { get; set; }
            public bool SkipLocking { get; set; }
            public bool LoadQuoteInfoOnly { get; set; }
            public bool ForceDownloadAllLines { get; set; }
            public bool OverwriteLocalQuote { get; set; }
            /// <summary>
            /// Written by the worker and read by DoImportQuoteP once the worker has run or the
            /// dialog has closed.
            /// </summary>
            public bool Success { get; set; }
        }

        public bool DoImportQuote(System.Guid quoteID, bool suppressUI, bool allowCancel, bool skipLocking, bool overWriteLocalQuote, bool forceDownloadAllLines)
        {
            ImportThreadParameters args = new ImportThreadParameters()
            {
                QuoteID = quoteID,
                ForceDownloadAllLines = forceDownloadAllLines,
                OverwriteLocalQuote = overWriteLocalQuote,
                LoadQuoteInfoOnly = false,
                SkipLocking = skipLocking
            };
            return DoImportQuoteP(args, suppressUI, allowCancel);

        }

        /// <summary>
        /// Like DoImportQuote, but sets LoadQuoteInfoOnly so the worker calls DownloadQuoteNoLines,
        /// and never forces a download of all lines.
        /// </summary>
        public bool DoImportQuoteNoLines(System.Guid quoteID, bool suppressUI, bool allowCancel, bool skipLocking, bool overWriteLocalQuote)
        {
            ImportThreadParameters args = new ImportThreadParameters()
            {
                QuoteID = quoteID,
                ForceDownloadAllLines = false,
                OverwriteLocalQuote = overWriteLocalQuote,
                LoadQuoteInfoOnly = true,
                SkipLocking = skipLocking
            };
            return DoImportQuoteP(args, suppressUI, allowCancel);
        }

        /// <summary>
        /// The boolean from DoImportQuote is discarded, so the local load runs even when the
        /// download failed or was cancelled.
        /// </summary>
        public clsQuotation DoImportQuoteAndLoadQuote(System.Guid quoteID, bool suppressUI, bool allowCancel, bool skipLocking, bool overWriteLocalQuote, bool forceDownloadAllLines)
        {
            this.DoImportQuote(quoteID, suppressUI, allowCancel, skipLocking, overWriteLocalQuote, forceDownloadAllLines);
            return m_oAppObject.LocalDataAccess.LoadQuote(quoteID, true);
        }

        private bool DoImportQuoteP(ImportThreadParameters args, bool suppressUI, bool allowCancel)
        {
            if (suppressUI)
            {
                // With no dialog, the worker runs synchronously here and skips both the UI wait
                // and the progress initialize and terminate calls.
                args.ThreadBox = null;
                PerformThreadedServerClientCommunicationForImport(args);
            }
            else
            {
                //Progress dialog variables
                string formTitle = string.Format(QuoteManagementResources.Strings.ImportingQuote, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                string dialogName = string.Format(QuoteManagementResources.Strings.ImportQuote, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

                using (ZALDETIAThreadBox4 threadBox = new ZALDETIAThreadBox4(formTitle, dialogName))
                {
                    threadBox.CancelButtonEnable(allowCancel);
                    args.ThreadBox = threadBox;

                    // The worker must be queued before ShowDialog, because ShowDialog blocks this
                    // thread until the dialog closes.
                    ThreadPool.QueueUserWorkItem(new WaitCallback(this.PerformThreadedServerClientCommunicationForImport), args);

                    bool dialogResult = (threadBox.ShowDialog() == DialogResult.OK);

                    // Any result other than OK, such as Cancel, returns false whatever the worker
                    // stored in Success.
                    if (dialogResult == false)
                        return false;
                }
            }
            return args.Success;
        }

        private void PerformThreadedServerClientCommunicationForImport(object parm)
        {
            ImportThreadParameters args = (ImportThreadParameters)parm;
            // Starts as false, so an exception or the local-mode skip still reports failure.
            args.Success = false;
            try
            {
                // Polls up to 20 times at 100 ms, about 2 seconds in total, for the dialog's UI to
                // be created. It continues after that even if the UI is still not ready.
                if (args.ThreadBox != null)
                {
                    //Before we start, we need to wait until the UI is created
                    for (int i = 0; i < 20; i++)
                    {
                        if (args.ThreadBox.UICreated)
                            break;

                        Thread.Sleep(100);
                        System.Windows.Forms.Application.DoEvents();
                    }

                    ZALDETIAProgressCallback4Invoker.InitializeByDelegateOnly(args.ThreadBox);
                }

                //if we are NOT in local only mode, OR ( we are on local mode and the network is up)
                if (!m_oAppObject.User.LocalMode || m_oAppObject.NetworkIsAvailable)
                {
                    QuoteDownloadBusinessLogic TDLClass = new QuoteDownloadBusinessLogic(m_oAppObject.AppConfig
                                                                                       , m_oAppObject.User
                                                                                       , m_oAppObject.LocalDataAccess
                                                                                       , m_oAppObject.User.UserID
                                                                                        );
                    if (args.LoadQuoteInfoOnly)
                    {
                        // When ThreadBox is null (the suppressUI path), this cast passes a null
                        // progress callback.
                        args.Success = TDLClass.DownloadQuoteNoLines(args.QuoteID, (IASIProgressCallback4)args.ThreadBox
                                                                   , args.SkipLocking, args.OverwriteLocalQuote);
                    }
                    else
                    {
                        args.Success = TDLClass.DownloadQuote(args.QuoteID, (IASIProgressCallback4)args.ThreadBox
                                                            , args.SkipLocking, args.OverwriteLocalQuote, args.ForceDownloadAllLines);
                    }
                }
            }
            catch { /* swallow silently. any exceptions were already handled */}
            finally
            {
                // Runs after success, failure or an exception, so a shown dialog is always told
                // the work has ended.
                if (args.ThreadBox != null)
                {
                    ZALDETIAProgressCallback4Invoker.TerminateByDelegateOnly(args.ThreadBox);
                }
            }
        }

        #endregion
    }
}
