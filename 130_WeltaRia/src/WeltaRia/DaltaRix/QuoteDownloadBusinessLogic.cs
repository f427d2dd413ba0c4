/*
 * Downloads quotes from a remote server into local storage, deciding for each quote whether the
 * download may go ahead. Each public entry point first calls OkToDownloadQuote, which checks the
 * caller's open-quote list, whether the quote exists locally, the quote lock, background
 * processing and the dirty bit. On Continue it calls DoQuoteDownloadAndSave, which fetches through
 * GetQuoteFromServer and saves only when overwriting is forced or the server copy is newer.
 * GetQuoteFromServer sends hash codes so the server returns only changed line item masters,
 * drawings, configurations and attachments. Failures are logged and reported to the progress
 * callback as an abort, and any lock flagged as held is released in a finally block using
 * m_gLockID.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using IxnoLin;
using System.Xml;
using WeltaRia.Common;

namespace WeltaRia.DaltaRix
{
    /// <summary>
    /// Replacement class for DataAccess.clsDataAccessCore
    /// </summary>
    public class QuoteDownloadBusinessLogic
    {
        /// <summary>
        /// Backwards compatibility constructor
        /// </summary>
        /// <param name="appConfig"></param>
        /// <param name="user"></param>
        /// <param name="localDataAccess"></param>
        /// <param name="lockID"></param>
        public QuoteDownloadBusinessLogic(clsApplicationConfiguration appConfig, 
                                          clsUser user, 
                                          ZALDETIA.LocalDataAccess.clsDataAccess localDataAccess, 
                                          Guid lockID)
        {
            // The same data access object serves as both general and local store. The open-quote
            // list stays the field's empty list, so QuoteAlreadyOpen is false for every quote ID,
            // and the download-progress retrieval delegate is left unset.
            m_oGeneralDataAccess = localDataAccess;
            m_oRemoteDataAccess = new RemoteDataAccess(appConfig, user);
            m_gUserID = user.UserID;
            m_oLocalDataAccess = localDataAccess;
            m_gLockID = lockID;

            string sAssemblyDir = string.Empty;
            // The log file QuoteDownload.log is written in the directory of the assembly that
            // holds UploadQuoteToServerShared.
            string sAssemblyFileName = typeof(DaltaRix.UploadQuoteToServerShared).Assembly.Location;
            sAssemblyDir = System.IO.Path.GetDirectoryName(sAssemblyFileName);
            m_oLog = new WeltaRia.Log.LogUtility(sAssemblyDir, "QuoteDownload.log", false, 14);
        }

        /// <summary>
        /// Class-maintained reusable namespace constructor
        /// </summary>
        /// <param name="generalDataAccess"></param>
        /// <param name="remoteDataAccess"></param>
        /// <param name="openQuotes"></param>
        /// <param name="userID"></param>
        /// <param name="log"></param>
        /// <param name="localDataAccess"></param>
        /// <param name="lockID"></param>
        /// <param name="retrieveDLCallback"></param>
        public QuoteDownloadBusinessLogic(clsDataAccess generalDataAccess, 
                                          RemoteDataAccess remoteDataAccess, 
                                          List<clsQuotation> openQuotes, 
                                          Guid userID, 
                                          WeltaRia.Log.LogUtility log, 
                                          clsDataAccess localDataAccess, 
                                          Guid lockID,
                                          Messages.RetrievesDownloadProgressCallback retrieveDLCallback)
        {
            // All collaborators are injected. openQuotes may be null, because QuoteAlreadyOpen
            // treats null like an empty list.
            m_oGeneralDataAccess = generalDataAccess;
            m_oRemoteDataAccess = remoteDataAccess;
            m_lOpenQuotes = openQuotes;
            m_gUserID = userID;
            m_oLog = log;
            m_oLocalDataAccess = localDataAccess;
            m_gLockID = lockID;
            RetrieveDownloadProgressCallback = retrieveDLCallback;
        }

        /// <summary>
        /// Uses the callback overload with no progress callback and locking enabled. It neither
        /// overwrites a dirty local copy nor forces all lines, so only changed line item masters
        /// are requested.
        /// </summary>
        public bool DownloadTemplateQuote(Guid quoteID)
        {
            return DownloadQuote(quoteID, null, false, false, false);
        }

        /// <summary>
        /// Designed to be the first-time download method.
        /// </summary>
        /// <param name="quoteID"></param>
        /// <param name="downloadSkipped"></param>
        /// <param name="issuedLocally"></param>
        /// <param name="forceUnorderedFlag"></param>
        /// <param name="attemptToRetrieveDLCallback"></param>
        /// <returns></returns>
        public bool DownloadQuote(Guid quoteID, 
                                  out bool downloadSkipped, 
                                  bool issuedLocally, 
                                  bool forceUnorderedFlag, 
                                  bool attemptToRetrieveDLCallback, 
                                  bool wasArchived, 
                                  bool overWriteLocalQuote,
                                  bool forceDownloadAllLines)
        {
            // A lock owned under the user's own ID cannot be told apart from the user's
            // interactive lock, so a background download under that ID is refused before any other
            // work.
            if (m_gUserID == m_gLockID)
            {
                throw new ArgumentException("QuoteDownloadBusinessLogic cannot be constructed " +
                    "with the user's ID as the lock ID and then be used to do a background processing download.");
            }

            // downloadSkipped must be assigned on every path, including the early return below.
            downloadSkipped = false;
            if (m_oLocalDataAccess == null)
            {
                return false;
            }
            else
            {
                // For a quote that was neither issued locally nor archived, a missing local copy
                // ends the call as a successful skip. Such quotes are downloaded only if they were
                // downloaded before.
                if (issuedLocally == false && wasArchived == false)
                {
                    //By design, only previously downloaded quotes should be left on the server
                    if (m_oLocalDataAccess.QuoteExists(quoteID) == false)
                    {
                        downloadSkipped = true;
                        return true;
                    }
                }
            }

            bool acquiredLock = false;
            try
            {
                // This path checks for background processing and may take over an existing lock
                // held under m_gLockID, unlike the other overloads, which need an exclusive lock.
                switch (OkToDownloadQuote(quoteID, overWriteLocalQuote, true, false, true, out acquiredLock))
                {
                    case OkToDownloadReturnCodes.SkipMessage:
                        downloadSkipped = true;
                        return true;
                    case OkToDownloadReturnCodes.Continue:
                        // Marks the lock as held so the finally block unlocks the quote on every
                        // Continue path. That includes a quote missing locally, for which
                        // OkToDownloadQuote returned before locking, and a lock that was continued
                        // rather than newly acquired.
                        acquiredLock = true;
                        IASIProgressCallback4 progressCallback = null;
                        if (attemptToRetrieveDLCallback)
                        {
                            // The progress callback is looked up per quote ID through the delegate
                            // supplied to the second constructor. A null result means the download
                            // runs without progress reporting.
                            progressCallback = RetrieveDownloadProgressCallback(quoteID);
                            if (progressCallback != null)
                            {
                                ZALDETIAProgressCallback4Invoker.InitializeByDelegateOnly(progressCallback);
                            }
                        }
                        bool retVal = DoQuoteDownloadAndSave(quoteID, forceUnorderedFlag, overWriteLocalQuote, 
                            forceDownloadAllLines, progressCallback, false);
                        // The invoker is terminated only after a successful, uncanceled download.
                        // On failure the error callbacks have already aborted the work through
                        // AbortWorkWithOptionalMessage.
                        if (retVal == true && progressCallback != null && progressCallback.Canceled == false)
                        {
                            ZALDETIAProgressCallback4Invoker.TerminateByDelegateOnly(progressCallback);
                        }
                        return retVal;
                    // WaitAndRetry returns false so the caller can try again later. This overload
                    // has no catch block, so exceptions reach the caller after the finally block
                    // runs.
                    case OkToDownloadReturnCodes.WaitAndRetry:
                        return false;
                    default:
                        return false;
                }
            }
            finally
            {
                if (acquiredLock)
                {
                    m_oGeneralDataAccess.UnlockQuote(quoteID, m_gLockID);
                }
            }
        }

        /// <summary>
        /// Downloads only the quote's attributes, without lines. Background processing is not
        /// checked here, and when locking an exclusive lock is needed. Exceptions are logged,
        /// passed to the callback and turned into false.
        /// </summary>
        public bool DownloadQuoteNoLines(Guid quoteID, IASIProgressCallback4 progressCallback, bool skipLocking, bool overWriteLocalQuote)
        {
            bool acquiredLock = false;
            try
            {
                switch (OkToDownloadQuote(quoteID, overWriteLocalQuote, false, skipLocking, false, out acquiredLock))
                {
                    case OkToDownloadReturnCodes.SkipMessage:
                        return true;
                    case OkToDownloadReturnCodes.Continue:
                        return DoQuoteDownloadAndSave(quoteID, false, overWriteLocalQuote, false, progressCallback, true);
                    case OkToDownloadReturnCodes.WaitAndRetry:
                        return false;
                    default:
                        return false;
                }
            }
            catch (Exception ex)
            {
                PostMessage("Exception importing quote " + quoteID.ToString() + " without lines:" + Environment.NewLine + ex.ToString());
                CallBackError(progressCallback, ex);
                return false;
            }
            finally
            {
                if (acquiredLock)
                {
                    m_oGeneralDataAccess.UnlockQuote(quoteID, m_gLockID);
                }
            }
        }

        /// <summary>
        /// Same flow as DownloadQuoteNoLines except that line item masters are fetched;
        /// forceDownloadAllLines requests every master, not just the changed ones.
        /// </summary>
        public bool DownloadQuote(Guid quoteID, IASIProgressCallback4 progressCallback, bool skipLocking, bool overWriteLocalQuote, bool forceDownloadAllLines)
        {
            bool acquiredLock = false;
            try
            {
                switch (OkToDownloadQuote(quoteID, overWriteLocalQuote, false, skipLocking, false, out acquiredLock))
                {
                    case OkToDownloadReturnCodes.SkipMessage:
                        return true;
                    case OkToDownloadReturnCodes.Continue:
                        return DoQuoteDownloadAndSave(quoteID, false, overWriteLocalQuote, forceDownloadAllLines, progressCallback, false);
                    case OkToDownloadReturnCodes.WaitAndRetry:
                        return false;
                    default:
                        return false;
                }
            }
            catch (Exception ex)
            {
                PostMessage("Exception importing quote " + quoteID.ToString() + ":" + Environment.NewLine + ex.ToString());
                CallBackError(progressCallback, ex);
                return false;
            }
            finally
            {
                if (acquiredLock)
                {
                    m_oGeneralDataAccess.UnlockQuote(quoteID, m_gLockID);
                }
            }
        }

        /// <summary>
        /// Completes an import from a quote already in hand. It sets the personal info tag,
        /// registers the import with the server, then saves with no server hash codes. No lock or
        /// OkToDownloadQuote check is done.
        /// </summary>
        public void FinishImportQuoteFromCache(clsQuotation quote)
        {
            ImportUserAndSetPIT(quote);
            m_oGeneralDataAccess.SaveDownloadedQuote(quote, m_gUserID, null);
        }

        /// <summary>
        /// Fetches a quote from the server without saving or locking. The server hash codes are
        /// discarded, and the return code and error XML are handed back to the caller.
        /// </summary>
        public ReturnCodes LoadTestDownloadQuote(Guid quoteID, bool forceDownloadAllLines, out clsQuotation quote, out string errorXML)
        {
            LineItemMasterHashCodeList serverHashCodes;
            return GetQuoteFromServer(quoteID, forceDownloadAllLines, null, false, out quote, out serverHashCodes, out errorXML);
        }

        /// <summary>
        /// Checks run in a fixed order: open in this process, missing locally, lock, open again,
        /// background process, dirty. A quote that does not exist locally returns Continue before
        /// any lock is tried, so acquiredLock stays false.
        /// </summary>
        private OkToDownloadReturnCodes OkToDownloadQuote(Guid quoteID, bool overWriteLocalQuote, bool checkBackgroundProcess, 
            bool skipLocking, bool allowInheritLock, out bool acquiredLock)
        {
            // An empty lock ID is rejected only when locking will be attempted; skipLocking
            // callers may use Guid.Empty.
            if (skipLocking == false && m_gLockID == Guid.Empty)
            {
                throw new ArgumentException("QuoteDownloadBusinessLogic cannot be constructed " +
                    "with an empty lock ID and then be used to do locking.");
            }
            acquiredLock = false;

            //See if the quote is already open locally
            if (QuoteAlreadyOpen(quoteID))
            {
                return OkToDownloadReturnCodes.WaitAndRetry;
            }

            //If the quote doesn't exist locally, OK to download
            if (m_oLocalDataAccess.QuoteExists(quoteID) == false)
            {
                return OkToDownloadReturnCodes.Continue;
            }

            if (skipLocking == false)
            {
                if (allowInheritLock)
                {
                    // LockQuoteOrContinueLock reports through acquiredLock whether a new lock was
                    // taken, so the caller releases only what this call obtained.
                    if (m_oGeneralDataAccess.LockQuoteOrContinueLock(quoteID, m_gLockID, out acquiredLock) == false)
                    {
                        return OkToDownloadReturnCodes.WaitAndRetry;
                    }
                }
                else
                {
                    if (m_oGeneralDataAccess.LockQuoteExclusive(quoteID, m_gLockID) == false)
                    {
                        return OkToDownloadReturnCodes.WaitAndRetry;
                    }
                    // An exclusive lock was obtained, so the caller's finally block must release
                    // it even if a later check returns WaitAndRetry or SkipMessage.
                    acquiredLock = true;
                }
            }

            //Must double check in case another thread just opened the quote in the time it took
            //to acquire the lock
            if (QuoteAlreadyOpen(quoteID))
            {
                //May notice quote gets locked and unlocked.
                //Ok if another thread that has access to this quote's
                //Quotation object (e.g. inside UploadQuoteToServerShared)
                //Was reloading the quote and is intending to regain the lock.
                return OkToDownloadReturnCodes.WaitAndRetry;
            }

            //Determine if BG process operating on quote, if so, skip
            int iQueueStatus = 0;
            // Only the returned process kind is used; the machine ID and queue status outputs are
            // ignored.
            Guid gMachineID = Guid.Empty;
            // Background processing is checked only when checkBackgroundProcess is true; of the
            // entry points, only the first DownloadQuote overload asks for it.
            if (checkBackgroundProcess && m_oGeneralDataAccess.GetQuoteBackgroundProcess(quoteID, out gMachineID, out iQueueStatus) != QueueBackgroundProcess.None)
            {
                return OkToDownloadReturnCodes.SkipMessage;
            }

            //Determine if local quote is Dirty, if so, skip
            if (overWriteLocalQuote == false && LocalQuoteIsDirty(quoteID))
            {
                return OkToDownloadReturnCodes.SkipMessage;
            }
            return OkToDownloadReturnCodes.Continue;
        }

        private bool DoQuoteDownloadAndSave(Guid quoteID, bool forceUnorderedFlag, 
            bool overWriteLocalQuote, bool forceDownloadAllLines, 
            IASIProgressCallback4 progressCallback, bool noLines)
        {
            // Both flags are plain bools, so the non-short-circuit & behaves like &&; the two
            // modes request different data from the server.
            if (forceDownloadAllLines & noLines)
            {
                throw new ArgumentException("Cannot use both forceDownloadAllLines and noLines flags.");
            }

            clsQuotation quote;
            string strErrorXML;
            LineItemMasterHashCodeList serverHashCodes;
            ReturnCodes retcode = GetQuoteFromServer(quoteID, forceDownloadAllLines, progressCallback, noLines, out quote, out serverHashCodes, out strErrorXML);
            switch (retcode)
            {
                // Cancellation ends with false and no error callback, because the user already
                // stopped the work.
                case ReturnCodes.Canceled:
                    break;
                case ReturnCodes.Success:
                    if (progressCallback != null && progressCallback.Canceled)
                    {
                        return false;
                    }
                    // Saves only when forced or the server copy is newer. For example, local last
                    // update 10:00 and server update 09:00 leads to no save, yet the method still
                    // returns true.
                    if (overWriteLocalQuote || m_oGeneralDataAccess.GetLastUpdateTime(quoteID) < quote.LastServerUpdate)
                    {
                        if (forceUnorderedFlag)
                        {
                            quote.HasLinesThatHaveNotBeenOrdered = true;
                        }
                        // The user lookup and the server import registration happen here, before
                        // the local save, so they have already run even if SaveDownloadedQuote
                        // then fails.
                        ImportUserAndSetPIT(quote);

                        if (progressCallback != null && progressCallback.Canceled)
                        {
                            return false;
                        }
                        //Save quote attributes locally
                        if (m_oGeneralDataAccess.SaveDownloadedQuote(quote, m_gUserID, serverHashCodes) == false)
                        {
                            PostMessage("Unable to SaveQuote during DownloadQuote().");
                            foreach (ZALDETIA.IDataAccess.OutputError itm in m_oGeneralDataAccess.OutputErrors)
                            {
                                PostMessage(itm.Description);
                            }
                            CallBackError(progressCallback, m_oGeneralDataAccess.OutputErrors);
                            // Errors are cleared after reporting so they are not reported again by
                            // a later save on the same data access object.
                            m_oGeneralDataAccess.ClearOutputErrors();
                            return false;
                        }
                    }
                    return true;
                default:
                    // Any other return code is logged with the server's error XML and reported to
                    // the callback, and the method returns false.
                    PostMessage("Download of quote failed with return code " + retcode.ToString() + ". Received error message: " + strErrorXML);
                    CallBackError(progressCallback, strErrorXML, retcode);
                    break;
            }
            return false;
        }

        private ReturnCodes GetQuoteFromServer(Guid quoteID, bool forceDownloadAllLines, 
            IASIProgressCallback4 progressCallback, bool noLines, 
            out clsQuotation quote, 
            out LineItemMasterHashCodeList serverHashCodes,
            out string errorXML)
        {
            if (forceDownloadAllLines & noLines)
            {
                throw new ArgumentException("Cannot use both forceDownloadAllLines and noLines flags.");
            }

            quote = new clsQuotation();
            errorXML = null;
            if (noLines)
            {
                serverHashCodes = null;
                // The no-lines request sends no hash codes, so serverHashCodes is null and must
                // not be used for a save that expects them.
                return m_oRemoteDataAccess.GetQuoteFromServerNoLines(quoteID, ref quote, ref errorXML, progressCallback);
            }
            else
            {
                LineItemMasterHashCodeList localHashCodes = m_oGeneralDataAccess.GetHashCodesForLineItemMasters(quoteID);

                serverHashCodes = new LineItemMasterHashCodeList();
                // The server's hash codes are requested for this machine, user and quote, then
                // compared below with the locally stored ones.
                m_oRemoteDataAccess.DoGetHashCodesForLineItemMasters(ref serverHashCodes, m_oGeneralDataAccess.GetMID(),
                    m_gUserID, quoteID);

                List<Guid> lineMasterIDList = new List<Guid>();
                // Builds the list of line item masters to fetch: those missing locally or whose
                // hash differs. For example, server {A:1, B:2, C:3} and local {A:1, B:9} give {B,
                // C}. Local-only masters are never listed, and forceDownloadAllLines lists every
                // server master.
                foreach (LineItemMasterHashCode serverHashCode in serverHashCodes)
                {
                    bool isSame = false;
                    if (forceDownloadAllLines == false)
                    {
                        foreach (LineItemMasterHashCode localHashCode in localHashCodes)
                        {
                            if (serverHashCode.LineItemMasterID == localHashCode.LineItemMasterID)
                            {
                                isSame = true;
                                if (serverHashCode.HashCode != localHashCode.HashCode)
                                {
                                    lineMasterIDList.Add(serverHashCode.LineItemMasterID);
                                }
                                break;
                            }
                        }
                    }
                    if (isSame == false)
                    {
                        lineMasterIDList.Add(serverHashCode.LineItemMasterID);
                    }
                }

                // Empty strings go to the server when no local copy loads, and the drawing reload
                // further down is skipped.
                string strDrawingHashCodes = "";
                string strConfigGroupHashCodes = "";

                // The local quote is loaded only to serialize its drawing and configuration
                // hashes. The reference is dropped right after so the object is not kept for the
                // whole download.
                clsQuotation localQuote = m_oGeneralDataAccess.LoadQuote(quoteID, true);
                if (localQuote != null)
                {
                    QuoteUnitDrawingComparison drawingCompare = new QuoteUnitDrawingComparison();
                    drawingCompare.Initialize(localQuote);
                    strDrawingHashCodes = drawingCompare.GetSerialization();

                    QuoteUnitConfigurationComparison configCompare = new QuoteUnitConfigurationComparison();
                    configCompare.Initialize(localQuote);
                    strConfigGroupHashCodes = configCompare.GetSerialization();
                }
                localQuote = null;

                // Attachment hash codes go with the request so the server can limit which
                // attachments it returns.
                AttachmentHashCodeList attachmentHashCodes = m_oGeneralDataAccess.GetHashCodesForAttachments(quoteID);

                // Cancellation is checked before and after the server call so a canceled download
                // never reaches DoQuoteDownloadAndSave's save step.
                if (progressCallback != null && progressCallback.Canceled)
                {
                    return ReturnCodes.Canceled;
                }
                ReturnCodes returnCode = m_oRemoteDataAccess.GetQuoteFromServerUdatesOnly(quoteID, 
                    ref quote, ref errorXML, lineMasterIDList.ToArray(), strDrawingHashCodes, 
                    strConfigGroupHashCodes, progressCallback, attachmentHashCodes);

                if (progressCallback != null && progressCallback.Canceled)
                {
                    return ReturnCodes.Canceled;
                }
                //Since this method is now being used to return new drawings as well as updates to existing QDs
                // we must be sure to load the new Drawing objects into the quote
                if (returnCode == ReturnCodes.Success && string.IsNullOrEmpty(strDrawingHashCodes) == false)
                {
                    m_oLocalDataAccess.LoadDrawings(quote);
                }
                return returnCode;
            }
        }

        /// <summary>
        /// Builds a new personal info tag with this machine's ID and the quote's last user ID. It
        /// makes sure that user exists locally, then registers the import with the server using the
        /// current user and machine.
        /// </summary>
        private void ImportUserAndSetPIT(clsQuotation quote)
        {
            PersonalInfoTag tagPIT = new PersonalInfoTag();
            tagPIT.gMachineID = m_oGeneralDataAccess.GetMID();
            tagPIT.gUserID = quote.PIT.gUserID;

            //May be a new user to us, so if he won't be in our local database...get him
            if (m_oLocalDataAccess.UserExists(tagPIT.gUserID) == false)
            {
                ZALDETIA.User.clsUser user = new ZALDETIA.User.clsUser();
                user.UserID = tagPIT.gUserID;
                ReturnCodes retCode = m_oRemoteDataAccess.GetUser(ref user);
                // Any return code other than Success or BadUserID leaves the quote's user ID in
                // the tag without adding that user locally.
                switch (retCode)
                {
                    case ReturnCodes.Success:
                        //Save user to local database
                        m_oLocalDataAccess.AddUser(user);
                        break;
                    case ReturnCodes.BadUserID:
                        //Set tagPIT.gUserID to m_gUserID so we don't try to set the PIT with a user ID
                        // that doesn't exists in our local database- the method SaveDownLoadedQuote() would 
                        // throw an exception if we did.  In the rare event that a user would be deleted on
                        // the server but still exist on a local machine, the user's historical data would still
                        // be present- this would just set the last changed by user to the current user instead
                        // of keeping the user who changed it historically- not terrible.
                        tagPIT.gUserID = m_gUserID;
                        break;
                }
            }

            // Replaces the downloaded tag entirely, so any other tag fields from the server are
            // not kept.
            quote.PIT = tagPIT;

            //Register this user and machine as having imported this quote.
            m_oRemoteDataAccess.DoImportQuote(quote.QuotationID, m_gUserID, tagPIT.gMachineID);
        }

        /// <summary>
        /// The delegate type lets AbortWorkWithOptionalMessage be passed to the progress callback's
        /// Invoke with one string argument.
        /// </summary>
        public delegate void AbortWithMessage(string Message);
        /// <summary>
        /// Uses the server's user message only when the XML marks it as displayable to the user.
        /// Malformed XML, missing nodes or a flag that does not parse as true all fall back to the
        /// formatted return-code message.
        /// </summary>
        private void CallBackError(IASIProgressCallback4 progressCallback, string errorXML, ReturnCodes returnCode)
        {
            if (progressCallback != null)
            {
                //<RETURNCODE=4>
                //<ASIMESSAGE><MESSAGEDATA><USERMESSAGE>Quote  has been deleted by another user.</USERMESSAGE></MESSAGEDATA></ASIMESSAGE>
                string retString = null;
                if (string.IsNullOrEmpty(errorXML) == false)
                {
                    try
                    {
                        XmlDocument doc = new XmlDocument();
                        // With no resolver, the parser does not fetch external resources
                        // referenced by the XML.
                        doc.XmlResolver = null;
                        doc.LoadXml(errorXML);
                        XmlNode displayMessage = doc.SelectSingleNode("ZALDETIAMessage").SelectSingleNode("displaymessagetouser");
                        bool result = false;
                        bool.TryParse(displayMessage.InnerText, out result);
                        if (result)
                        {
                            retString = doc.SelectSingleNode("ZALDETIAMessage/messagedata/usermessage").InnerText;
                        }
                    }
                    catch
                    {
                        //swallow exception and move on.
                    }
                }
                if (retString == null)
                {
                    retString = string.Format(Strings.QuoteDownloadErrorMessage, returnCode.ToString());
                }
                progressCallback.Invoke(new AbortWithMessage(progressCallback.AbortWorkWithOptionalMessage), new object[] { retString });
            }
        }

        /// <summary>
        /// Joins all error descriptions with single spaces, so ["A", "B"] gives "A B". An empty
        /// list yields the generic save failure text.
        /// </summary>
        private void CallBackError(IASIProgressCallback4 progressCallback, ZALDETIA.IDataAccess.OutputErrorList errors)
        {
            if (progressCallback != null)
            {
                string strError;
                if (errors.Count == 0)
                {
                    strError = Strings.QuoteSaveErrorMessage;
                }
                else
                {
                    strError = errors[0].Description;
                    for (int i = 1; i < errors.Count; i++)
                    {
                        strError += " " + errors[i].Description;
                    }
                }
                progressCallback.Invoke(new AbortWithMessage(progressCallback.AbortWorkWithOptionalMessage), new object[] { strError });
            }
        }

        /// <summary>
        /// Only the exception message reaches the callback; the full exception text goes to the log
        /// in the callers.
        /// </summary>
        private void CallBackError(IASIProgressCallback4 progressCallback, Exception ex)
        {
            if (progressCallback != null)
            {
                string strError = Strings.QuoteImportExceptionMessage + " " + ex.Message;
                progressCallback.Invoke(new AbortWithMessage(progressCallback.AbortWorkWithOptionalMessage), new object[] { strError });
            }
        }

        /// <summary>
        /// Logging failures are swallowed so a log problem never changes a download result; with no
        /// log the message is dropped.
        /// </summary>
        private void PostMessage(string message)
        {
            if (m_oLog != null)
            {
                try
                {
                    m_oLog.PostMessage(message);
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// Linear scan by QuotationID over quotes open in this process; a null or empty list means
        /// no quote is open.
        /// </summary>
        private bool QuoteAlreadyOpen(Guid quoteID)
        {
            if (m_lOpenQuotes != null && m_lOpenQuotes.Count > 0)
            {
                foreach (clsQuotation quote in m_lOpenQuotes)
                {
                    if (quote.QuotationID == quoteID)
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Only a dirty bit equal to 1 counts as dirty; any other stored value is treated as clean.
        /// </summary>
        private bool LocalQuoteIsDirty(Guid quoteID)
        {
            bool quotationDirty = false;

            //Check for unsaved local changes before overwriting
            if (m_oGeneralDataAccess.GetQuoteDirtyBit(quoteID) == 1)
            {
                quotationDirty = true;
            }
            return quotationDirty;
        }

        /// <summary>
        /// WaitAndRetry makes callers return false, SkipMessage makes them return true with nothing
        /// downloaded, and Continue starts the download.
        /// </summary>
        private enum OkToDownloadReturnCodes
        {
            WaitAndRetry,
            SkipMessage,
            Continue
        }

        /// <summary>
        /// Set only by the second constructor, and called only when the first DownloadQuote
        /// overload is asked to retrieve a callback.
        /// </summary>
        private Messages.RetrievesDownloadProgressCallback RetrieveDownloadProgressCallback;
        /// <summary>
        /// Owner ID for quote locks taken and released here. It must not be empty when locking, and
        /// for background downloads it must differ from the user ID.
        /// </summary>
        private Guid m_gLockID;
        /// <summary>
        /// Handles locks, saves, hash codes, dirty bits and background status. The first
        /// constructor uses the same object as m_oLocalDataAccess.
        /// </summary>
        private clsDataAccess m_oGeneralDataAccess;
        private RemoteDataAccess m_oRemoteDataAccess;
        /// <summary>
        /// The second constructor replaces this initializer with the caller's list, which may be
        /// null.
        /// </summary>
        private List<clsQuotation> m_lOpenQuotes = new List<clsQuotation>();
        private Guid m_gUserID;
        private WeltaRia.Log.LogUtility m_oLog;
        /// <summary>
        /// Used for existence checks, users and drawing loads. When it is null, the first
        /// DownloadQuote overload returns false at once.
        /// </summary>
        private clsDataAccess m_oLocalDataAccess;


    }
}
