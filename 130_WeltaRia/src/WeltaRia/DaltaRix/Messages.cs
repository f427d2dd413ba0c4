/*
 * Dispatches queued XML messages about quotes to handlers chosen by the first attribute of the
 * root element. The handlers apply server-side changes to locally stored quotes and to the
 * caller's in-memory list of open quotes. ProcessMessage takes a lock on the instance, classifies
 * the text with GetMessageType and calls one handler. Most handlers parse
 * messagedata/updatedatabase/quote, call UpdateQuote, and then either mark the message finished
 * and keep it for display or delete it. Writes to local quotes use a processing lock ID that
 * Initialize obtains and Dispose releases, with a per-quote lock and unlock around each write.
 * Handlers also record the last quote ID and a few flags, which callers read through the
 * properties after each call.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using System.Linq;
using System.Globalization;
using System.IO;
using System.Reflection;

using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using WeltaRia.Log;

namespace WeltaRia.DaltaRix
{
    /// <summary>
    /// One instance serves one caller's message loop. The data-access objects, the open-quote list
    /// and the lock ID set in Initialize are shared by every handler. The result flags are written
    /// by the handlers and read back through the properties.
    /// </summary>
    public class Messages
    {
        /// <summary>
        /// Quote ID of the most recently handled message, exposed through QuoteID.
        /// ProcessUpdateQuoteSave resets it to Guid.Empty first. Several handlers declare a local
        /// of the same name and copy it here only at a later step.
        /// </summary>
        private Guid gQuoteID = Guid.Empty;
        /// <summary>
        /// Owner token passed when locking and unlocking quotes. When it is Guid.Empty, Dispose
        /// skips the release.
        /// </summary>
        private Guid gLockID;

        /// <summary>
        /// Set to true by ProcessOrder after a successful order message. No code here sets it back
        /// to false, so once raised it stays raised for this instance.
        /// </summary>
        private bool bRecievedOrderAckMessage = false;
        /// <summary>
        /// Set to true on success by both ProcessCertify and ProcessBooking. Like the order flag,
        /// it is only ever assigned true.
        /// </summary>
        private bool bRecievedCertifyMessage = false;

        #region Shared Varaibles

        private ZALDETIA.IDataAccess.IDataAccess oDA = null;
        private IMessagesDataAccess oMDA = null;
        private RemoteDataAccess oRDA = null;
        /// <summary>
        /// Quotes the caller currently has open. Handlers change these objects in place (status,
        /// lead times, quote number) and check membership through QuoteOpen before touching stored
        /// copies. The list may be null or empty.
        /// </summary>
        private List<clsQuotation> m_lOpenQuotes = null;
        private Guid gUserID = Guid.Empty;
        /// <summary>
        /// When true, most handlers skip storage updates and report success. No
        /// QuoteDownloadBusinessLogic is created in that case, so DownloadQuote never reaches it.
        /// </summary>
        private bool bIsManufacturer = false;
        /// <summary>
        /// Optional. WriteMessage does nothing while this is null, which is always the case with
        /// the five-argument constructor.
        /// </summary>
        LogUtility m_oLog = null;
        clsDataAccess m_oLocalDataAccess;
        clsDataAccess m_oThreadDataAccess;

        /// <summary>
        /// Signature used to pass AbortWorkWithOptionalMessage through the progress callback's
        /// Invoke in ProcessErrorMessage.
        /// </summary>
        public delegate void AbortWithMessage(String Message);
        /// <summary>
        /// Resolves the progress callback for a quote. When no resolver is set, downloads run
        /// without a progress bar and archived error messages do not abort any progress.
        /// </summary>
        public delegate IASIProgressCallback4 RetrievesDownloadProgressCallback(Guid QuoteID);

        private event RetrievesDownloadProgressCallback RetrieveDownloadProgressCallback;
        /// <summary>
        /// Holds ReasonForLocalDL from a finishedlocalupdate message. It is -1 whenever the current
        /// ProcessMessage call handled any other type, because every call resets it.
        /// </summary>
        private int m_iRecievedFinishedProjectFolderUpdate = -1;

        /// <summary>
        /// Receives the quote ID and the user text when an archived error message carries a user
        /// message.
        /// </summary>
        public delegate void UpdateArchiveRestoreError(Guid quoteID, String ErrorMessage);

        /// <summary>
        /// May be null. ProcessErrorMessage checks it before raising.
        /// </summary>
        private event UpdateArchiveRestoreError UpdateArchiveRestoreQuoteError;

        #endregion

        #region Serialization
        // if you change members of this class, please increment this counter
        private const Int32 SerializationVersion = 1;
        #endregion

        #region Contructors

        /// <summary>
        /// Full constructor. Initialize stores every argument as given, including null callbacks
        /// and a null log.
        /// </summary>
        public Messages(ZALDETIA.IDataAccess.IDataAccess generalDataAccess,
            IMessagesDataAccess messagesDataAccess,
            RemoteDataAccess remoteDataAccess,
            List<clsQuotation> openQuotes, Guid userID,
            bool isManufacturer,
            LogUtility logUtility,
            clsDataAccess localDataAccess,
            clsDataAccess threadDataAccess,
            RetrievesDownloadProgressCallback retrieveDLCallback,
            UpdateArchiveRestoreError updateRestoreError)
        {
            Initialize(generalDataAccess, messagesDataAccess, remoteDataAccess, openQuotes,
                userID, isManufacturer, logUtility, localDataAccess, threadDataAccess,
                retrieveDLCallback, updateRestoreError);
        }

        /// <summary>
        /// Convenience constructor for a single open quote. It builds the message and remote data
        /// access from the main local data access, the application configuration and the user. It
        /// always runs as a non-manufacturer with no log and no callbacks.
        /// </summary>
        public Messages(clsDataAccess mainLocalDataAccess,
            clsDataAccess threadLocalDataAccess,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation openQuote,
            ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig,
            ZALDETIA.User.clsUser user)
        {
            // creates an inline List with one entry
            Messages.RetrievesDownloadProgressCallback RetDLCallback = null;
            Messages.UpdateArchiveRestoreError UpdateRestoreError = null;
            List<clsQuotation> OpenQuotes = new List<clsQuotation>(1);
            OpenQuotes.Add(openQuote);
            // mainLocalDataAccess fills both the general data-access slot and the local one. This
            // satisfies the clsDataAccess cast that Initialize makes for non-manufacturers.
            Initialize(mainLocalDataAccess,
                new LocalDataAccess(mainLocalDataAccess),
                new RemoteDataAccess(appConfig, user),
                OpenQuotes, user.UserID, false,
                null,
                mainLocalDataAccess,
                threadLocalDataAccess,
                RetDLCallback,
                UpdateRestoreError);
        }


        /// <summary>
        /// Stores the dependencies first, then obtains the lock ID, then builds the download
        /// helper. The order matters because the helper is given gLockID and the stored fields, so
        /// it must be created after both are set.
        /// </summary>
        private void Initialize(ZALDETIA.IDataAccess.IDataAccess generalDataAccess,
                                                  ZALDETIA.IDataAccess.IMessagesDataAccess messagesDataAccess,
                                                  RemoteDataAccess remoteDataAccess,
                                                  List<clsQuotation> openQuotes, Guid userID,
                                                  bool isManufacturer, LogUtility logUtility,
                                                  clsDataAccess localDataAccess,
                                                  clsDataAccess threadDataAccess,
                                                  RetrievesDownloadProgressCallback retrieveDLCallback,
                                                  UpdateArchiveRestoreError updateRestoreError)
        {
            oDA = generalDataAccess;
            oMDA = messagesDataAccess;
            oRDA = remoteDataAccess;
            m_lOpenQuotes = openQuotes;
            gUserID = userID;
            bIsManufacturer = isManufacturer;
            m_oLog = logUtility;
            m_oLocalDataAccess = localDataAccess;
            m_oThreadDataAccess = threadDataAccess;
            RetrieveDownloadProgressCallback = retrieveDLCallback;
            UpdateArchiveRestoreQuoteError = updateRestoreError;

            // The ID comes from the local and thread data-access pair, and Dispose hands it back
            // to the same pair.
            this.gLockID = ZALDETIA.LocalDataAccess.clsDataAccess.ObtainProcessingLockID(m_oLocalDataAccess, m_oThreadDataAccess);

            // Only non-manufacturers get a download helper. The direct cast of oDA means
            // generalDataAccess must be a clsDataAccess here, or construction throws
            // InvalidCastException.
            if (bIsManufacturer == false)
            {
                m_oQuoteDownloadBusinessLogic = new QuoteDownloadBusinessLogic((ZALDETIA.LocalDataAccess.clsDataAccess)this.oDA, oRDA,
                                                                                                                 m_lOpenQuotes, gUserID, m_oLog, m_oLocalDataAccess,
                                                                                                                 gLockID, this.RetrieveDownloadProgressCallback);
            }

        }
        #endregion


        #region Properties
        public bool RecievedOrderAckMessage
        {
            get { return bRecievedOrderAckMessage; }
        }

        public bool RecievedOrderCertifyMessage
        {
            get { return bRecievedCertifyMessage; }
        }

        public int RecievedFinishedProjectFolderUpdate
        { get { return m_iRecievedFinishedProjectFolderUpdate; } }

        /// <summary>
        /// Returns whatever a handler last stored. This can be Guid.Empty, or a value left over
        /// from an earlier message when the current handler did not assign it.
        /// </summary>
        public Guid QuoteID
        {
            get { return gQuoteID; }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Releases the processing lock ID through the same two data-access objects it was obtained
        /// from. An empty ID means there is nothing to release.
        /// </summary>
        public void Dispose()
        {
            if (this.gLockID != Guid.Empty)
            {
                ZALDETIA.LocalDataAccess.clsDataAccess.RemoveProcessingLockID(this.gLockID, m_oLocalDataAccess, m_oThreadDataAccess);
            }
        }

        /// <summary>
        /// Processes a message with no target quote by forwarding Guid.Empty.
        /// </summary>
        public bool ProcessMessage(Message m, ref bool RefreshLineItemControl)
        {
            return this.ProcessMessage(m, ref RefreshLineItemControl, Guid.Empty);
        }

        /// <summary>
        /// Returns true when the handler finished. False leaves the message in storage for a later
        /// pass. RefreshLineItemControl is only ever set to true, and only on the leadtime path.
        /// </summary>
        public bool ProcessMessage(Message m, ref bool RefreshLineItemControl, Guid QuoteIDToProcess)
        {
            // All handlers on this instance run one at a time, because they share gQuoteID, the
            // flags and the open-quote objects.
            lock (this)
            {
                bool bRet = false;
                m_iRecievedFinishedProjectFolderUpdate = -1;
                string Error = "";
                
                // Empty text maps to deleteme. Unparsable XML maps to erroroccurred, with the
                // exception text placed in Error. Otherwise the type is the root element's first
                // attribute.
                switch (GetMessageType(m.MessageText, ref Error))
                {
                    case "downloadquote":

                        bRet = DownloadQuote(m);
                        break;
                    case "deletequote":

                        bRet = DeleteQuote(m);
                        break;
                    case "deleteme":
                        oMDA.DeleteMessage(m.MessageID);
                        bRet = true;
                        break;
                    case "usermessage":
                        // The result of DeleteMessage is ignored and the case always reports success.
                        oMDA.DeleteMessage(m.MessageID);
                        bRet = true;
                        break;
                    // Reported as handled without touching storage, so this method neither updates
                    // nor deletes the message.
                    case "leadtimeack":
                        bRet = true;
                        break;
                    case "leadtime":
                        bRet = ProcessLeadTime(m, ref RefreshLineItemControl);
                        break;
                    case "certifypending":
                        bRet = ProcessQuoteChangeStatus(m, QuoteStatus.PendingCertification);
                        break;
                    case "bookingpending":
                        bRet = ProcessQuoteChangeStatus(m, QuoteStatus.PendingBooked);
                        break;
                    case "certify":
                        bRet = ProcessCertify(m);
                        break;
                    case "booking":
                        bRet = ProcessBooking(m);
                        break;
                    case "order":
                        bRet = ProcessOrder(m);
                        break;
                    // The message is kept as a finished, non-error record so it is shown to the
                    // user. The result is whatever UpdateMessage returns.
                    case "removeorderhold":
                        m.ProcessingFinished = true;
                        m.ErrorOccurred = false;
                        m.DisplayMessageToUser = true;
                        bRet = oMDA.UpdateMessage(m);
                        break;
                    case "orderpending":
                        bRet = ProcessQuoteChangeStatus(m, QuoteStatus.PendingOrder);
                        break;
                    case "errormessage":
                        bRet = ProcessErrorMessage(m);
                        break;
                    case "updatequote":
                        bRet = ProcessUpdateQuote(m);
                        break;
                    case "quoteserversave":
                        bRet = ProcessUpdateQuoteSave(m);
                        break;
                    // Reported as handled, but the message is neither updated nor deleted here.
                    case "quotesaved":
                        bRet = true;
                        break;
                    case "deletemessage":
                        bRet = DeleteMessage(m);
                        break;
                    case "deleteallmessages":
                        bRet = DeleteAllMessages(m);
                        break;
                    case "getdata":
                        bRet = GetData(m);
                        break;
                    case "pendingverification":
                        bRet = ProcessVerificationPending(m);
                        break;
                    case "verificationcomplete":
                        bRet = ProcessVerificationComplete(m);
                        break;
                    // The message becomes a finished error record carrying the parse exception
                    // text, which ProcessMessageDisplay later returns for display.
                    case "erroroccurred": //Parse Error has occurred
                        m.ProcessingFinished = true;
                        m.ErrorOccurred = true;
                        m.ErrorMessage = Error;
                        m.DisplayMessageToUser = true;
                        bRet = oMDA.UpdateMessage(m);
                        break;
                    // Exposes ReasonForLocalDL through RecievedFinishedProjectFolderUpdate for
                    // this call only. The next call resets it to -1.
                    case "finishedlocalupdate":
                        m_iRecievedFinishedProjectFolderUpdate = m.ReasonForLocalDL;
                        bRet=oMDA.DeleteMessage(m.MessageID);
                        break;
                    case "retryerroredquotes":
                        bRet = RetryErroredQuotes(m);
                        break;
                    // Unknown types are deleted and reported as handled even when the delete
                    // fails, so they are not retried.
                    default:
                        bRet = oMDA.DeleteMessage(m.MessageID);
                        bRet = true;
                        break;
                }
                return bRet;
            }
        }

        /// <summary>
        /// Linear search of the open-quote list by QuotationID. A null or empty list means the
        /// quote is not open.
        /// </summary>
        private bool QuoteOpen(Guid QuoteID)
        {
            if (m_lOpenQuotes != null
                && m_lOpenQuotes.Count > 0)
            {
                foreach (clsQuotation oQuote in m_lOpenQuotes)
                {
                    if (oQuote.QuotationID == QuoteID)
                        return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Deletes a locally stored quote that is not open, holding the quote lock while it does
        /// so. It returns true without deleting for manufacturers, for open quotes and when the
        /// lock cannot be taken; MessageSkipped stays false in those cases. It returns false only
        /// when oDA is not a clsDataAccess.
        /// </summary>
        private bool DeleteQuote(Guid QuoteID, ref bool MessageSkipped)
        {
            if (bIsManufacturer == false
                && QuoteOpen(QuoteID) == false)
            {
                ZALDETIA.LocalDataAccess.clsDataAccess localDataAccess = oDA as ZALDETIA.LocalDataAccess.clsDataAccess;
                if (localDataAccess == null)
                    return false;
                
                bool bLockSuccessful = false;
                try
                {
                    // A quote that does not exist counts as success. Setting MessageSkipped makes
                    // the caller delete the message instead of keeping it for display.
                    if (localDataAccess.QuoteExists(QuoteID) == false) //No need to delete this.
                    {
                        MessageSkipped = true;
                        return true;
                    }
                    //Lock Quote, if open be sure to db the current members.
                    //Before deleting the quote.
                    if (localDataAccess.LockQuoteOrContinueLock(QuoteID, gLockID))
                    {
                        bLockSuccessful = true;
                        if (QuoteOpen(QuoteID) == false)//Check now that we have the lock
                        {
                            localDataAccess.DeleteQuote(QuoteID);
                        }
                    }
                }
                finally
                {
                    // The unlock runs only when this call took the lock, so nothing is unlocked
                    // after a failed attempt.
                    if (bLockSuccessful)
                        localDataAccess.UnlockQuote(QuoteID, this.gLockID);
                }
            }
            return true;
        }

        /// <summary>
        /// Applies the updatedatabase section of an error reply through UpdateQuote's closed-quote
        /// path. For archived quotes that carry a user message, it also aborts the download
        /// progress and raises the restore-error event. The quote ID is copied to the field as soon
        /// as it is read, before UpdateQuote runs, so the callback and event see this quote.
        /// </summary>
        private bool ProcessErrorMessage(Message m)
        {
            bool bRet = false;
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);

            Guid gQuoteID = Guid.Empty;
            XmlNode root = docXML.DocumentElement;
            XmlNode updatedatabase = null;
            XmlNode quoteNode = null;
            XmlNode datanode = null;
            XmlNode quoteid = null;
            XmlNode messageData = null;
            XmlNode userMessage = null;
            String sProblemMessage = String.Empty;
            bool bIsArchive = false;

            if (root != null)
            {
                if (root.Attributes != null)
                {
                    // A CultureInfo attribute on the root replaces the invariant culture.
                    // UpdateQuote's fallback date parsing then follows that culture's conventions.
                    quoteNode = root.Attributes.GetNamedItem("CultureInfo");
                    if (quoteNode != null)
                    {
                        format = new System.Globalization.CultureInfo(quoteNode.Value, true);
                    }
                }
                messageData = root.SelectSingleNode("archived");
                if (messageData != null)
                {
                    // TryParse leaves bIsArchive false when the text is not a boolean, so a
                    // malformed flag is treated as not archived.
                    Boolean.TryParse(messageData.InnerText, out bIsArchive);
                }

                datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    //Get the user defined message if there is one.
                    userMessage = datanode.SelectSingleNode("usermessage");
                    if (userMessage != null)
                    {
                        sProblemMessage = userMessage.InnerText;
                    }
                    //Look for the logged message containing upload XML.
                    updatedatabase = datanode.SelectSingleNode("updatedatabase");

                    //  Get quote ID
                    quoteNode = updatedatabase.SelectSingleNode("quote");
                    if (quoteNode != null)
                    {
                        quoteid = quoteNode.SelectSingleNode("quoteid");
                        gQuoteID = new Guid(quoteid.InnerText);
                        this.gQuoteID = gQuoteID;
                    }
                    bool bStatusChanged = false;            //Fix for TT # 3912// Not relavent here.
                    // bStatusChanged receives UpdateQuote's MessageSkipped output. It is true when
                    // the quote was missing locally or busy in a background process.
                    bRet = UpdateQuote(updatedatabase, gQuoteID, format, false, ref bStatusChanged);

                    //Below is just a safeguard, that should never happen in production.
                    //But has been needed when a robust testing may have occured.
                    if (bIsArchive && !String.IsNullOrEmpty(sProblemMessage))
                    {
                        // The callback is resolved for this.QuoteID, which was just set from the
                        // message. The resolver may return null, in which case no abort is sent.
                        IASIProgressCallback4 Progress = null;
                        if (this.RetrieveDownloadProgressCallback != null)
                            Progress = this.RetrieveDownloadProgressCallback(this.QuoteID);
                        if (Progress != null)
                        {
                            // The callback is prepared for delegate-only invocation.
                            // AbortWorkWithOptionalMessage is then called through Invoke, with the
                            // user text as its single argument.
                            ZALDETIAProgressCallback4Invoker.InitializeByDelegateOnly(Progress);
                            Progress.Invoke(new AbortWithMessage(Progress.AbortWorkWithOptionalMessage), new object[] { sProblemMessage });
                        }
                        if (this.UpdateArchiveRestoreQuoteError != null)
                        {
                            this.UpdateArchiveRestoreQuoteError(this.gQuoteID, sProblemMessage);
                        }
                    }

                    // Only on success is the message either kept as finished for display or
                    // deleted. A skipped update is deleted rather than shown. On failure the
                    // message is left untouched for retry.
                    if (bRet)
                    {
                        if ((m.DisplayMessageToUser) && (bStatusChanged == false))
                        {
                            m.ProcessingFinished = true;
                            bRet = oMDA.UpdateMessage(m);
                        }
                        else
                        {
                            bRet = oMDA.DeleteMessage(m.MessageID);
                        }
                    }
                }
            }
            return bRet;
        }

        /// <summary>
        /// Sets the new status on the matching open quote only. Nothing is written to storage, and
        /// this method neither updates nor deletes the message. It returns false when the quote is
        /// not open.
        /// </summary>
        private bool ProcessQuoteChangeStatus(Message m, ZALDETIA.CommonLibrary.Quotation.QuoteStatus NewQuoteStatus)
        {
            bool bRet = false;

            XmlDocument messageXML = new XmlDocument();
            messageXML.LoadXml(m.MessageText);

            XmlNode root = messageXML.DocumentElement;
            if (root != null)
            {
                XmlNode messageDataNode = root.SelectSingleNode("messagedata");
                if (messageDataNode != null)
                {
                    XmlNode quoteIDNode = messageDataNode.SelectSingleNode("quoteid");
                    // new Guid throws FormatException when the quoteid text is not a GUID, so a
                    // malformed message aborts processing with an exception.
                    gQuoteID = new Guid(quoteIDNode.InnerText);
                    bRet = UpdateOpenQuoteQuoteStatus(NewQuoteStatus, gQuoteID);
                }
            }

            return bRet;
        }

        /// <summary>
        /// Changes only the first open quote whose ID matches, and reports whether one was found.
        /// </summary>
        private bool UpdateOpenQuoteQuoteStatus(QuoteStatus status, Guid gQuoteID)
        {
            if (m_lOpenQuotes != null
                && m_lOpenQuotes.Count > 0)
            {
                foreach (clsQuotation oQuote in m_lOpenQuotes)
                {
                    if (oQuote.QuotationID == gQuoteID)
                    {
                        oQuote.Status = status;
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Reads the quote ID, an optional ship-date exclusion dictionary and the lineitemmasters
        /// node, then passes them to UpdateLeadTimes. Without a lineitemmasters node it returns
        /// false and the message stays.
        /// </summary>
        private bool ProcessLeadTime(Message m, ref bool RefreshLineItemControl)
        {
            bool bRet = false;

            XmlDocument messageXML = new XmlDocument();
            messageXML.LoadXml(m.MessageText);

            XmlNode root = messageXML.DocumentElement;
            if (root != null)
            {
                XmlNode messageDataNode = root.SelectSingleNode("messagedata");
                if (messageDataNode != null)
                {
                    XmlNode quoteIDNode = messageDataNode.SelectSingleNode("quoteid");
                    gQuoteID = new Guid(quoteIDNode.InnerText);
                    // When the message has no dictionary this stays empty. Open quotes visited in
                    // UpdateLeadTimes then receive an empty exclusion set instead of keeping their
                    // previous one.
                    var shipDateExclusions = new ZALDETIA.CommonLibrary.ShipDateExclusionDictionary();

                    XmlNode excludShipDateDict = messageDataNode.SelectSingleNode("ShipDateExclusionDictionary");
                    if (excludShipDateDict != null)
                        shipDateExclusions.LoadSerialization(excludShipDateDict);

                    // quoteIDNode is reused here to hold the lineitemmasters node.
                    quoteIDNode = messageDataNode.SelectSingleNode("lineitemmasters");
                    if (quoteIDNode != null)
                    {
                        bRet = UpdateLeadTimes(quoteIDNode, gQuoteID, ref RefreshLineItemControl, bIsManufacturer, shipDateExclusions);

                        if (bRet)
                        {
                            if (m.DisplayMessageToUser)
                            {
                                m.ProcessingFinished = true;
                                bRet = oMDA.UpdateMessage(m);
                            }
                            else
                            {
                                bRet = oMDA.DeleteMessage(m.MessageID);
                            }
                        }
                    }
                }
            }
            return bRet;
        }

        /// <summary>
        /// Walks lineitemmasters, then each master, then each child group, then each line item,
        /// reading attributes by position. Every open quote is searched for each line item, not
        /// just the one matching gQuoteID. Storage is written through UpdateLeadTime after each
        /// group, and the first false result stops the walk.
        /// </summary>
        private bool UpdateLeadTimes(XmlNode LineItemMasters, Guid gQuoteID, ref bool RefreshLineItemControl, bool IsManufacturer,
            ZALDETIA.CommonLibrary.ShipDateExclusionDictionary shipDateExclusions)
        {
            Guid gLineItemID;
            int iLeadTime, iPurchasingLeadTime;
            bool bRet = true;
            foreach (XmlNode LineItemMaster in LineItemMasters)
            {
                foreach (XmlNode LineItems in LineItemMaster)
                {
                    foreach (XmlNode LineItem in LineItems.ChildNodes)
                    {
                        // Attributes are read by position, not by name. For example, a LineItem
                        // whose attributes are a GUID, "10" and "4" gets LeadTime 10 and
                        // PurchasingLeadTime 4. Non-numeric text throws FormatException from
                        // Convert.ToInt32.
                        gLineItemID = new Guid(GetAttrValue(LineItem, 0));
                        iLeadTime = Convert.ToInt32(GetAttrValue(LineItem, 1));
                        iPurchasingLeadTime = Convert.ToInt32(GetAttrValue(LineItem, 2));

                        if (m_lOpenQuotes != null && m_lOpenQuotes.Count > 0)
                        {
                            foreach (clsQuotation Q in m_lOpenQuotes)
                            {
                                // This assignment repeats for every line item visited, but it
                                // always stores the same dictionary on the quote whose ID matches
                                // the message.
                                if (Q.QuotationID == gQuoteID)
                                    Q.ShipDateExclusions = shipDateExclusions;

                                foreach (clsLineItemMaster LM in Q)
                                {
                                    foreach (clsLineItem item in LM.LineItems)
                                    {
                                        if (item.LineItemID == gLineItemID)
                                        {
                                            item.LeadTime = iLeadTime;
                                            item.PurchasingLeadTime = iPurchasingLeadTime;
                                            RefreshLineItemControl = true;
                                            // break leaves only the line-item loop. The search
                                            // continues through the remaining masters and open
                                            // quotes.
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                    // UpdateLeadTime receives the full lineitemmasters node rather than the
                    // current group, once per group. Manufacturers keep bRet true and write
                    // nothing.
                    if (IsManufacturer == false)
                        bRet = oMDA.UpdateLeadTime(gQuoteID, LineItemMasters);
                    if (bRet == false)
                        break;
                }
            }
            return bRet;
        }

        /// <summary>
        /// Handles a save acknowledgement for a quote that may still be open. The open quote's
        /// number and LastServerUpdate are refreshed in memory first. UpdateQuote then runs in
        /// open-quote mode, comparing the stored time with the server time.
        /// </summary>
        private bool ProcessUpdateQuoteSave(Message m)
        {
            bool bRet = false;
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
            String sQuoteNumber = "";//Used for RefreshQuoteNumner
            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);
            DateTime LastServerUpdate;
            XmlNode root = docXML.DocumentElement;
            // Reset before parsing, so QuoteID reads Guid.Empty when the message has no quote
            // node.
            gQuoteID = Guid.Empty;

            if (root != null)
            {
                XmlNode datanode = null;

                if (root.Attributes != null)
                {
                    XmlNode fm = root.Attributes.GetNamedItem("CultureInfo");
                    if (fm != null)
                    { format = new System.Globalization.CultureInfo(fm.Value, true); }
                }

                datanode = root.SelectSingleNode("messagedata");

                if (datanode != null)
                {
                    XmlNode quote;
                    XmlNode updatedatabase = datanode.SelectSingleNode("updatedatabase");

                    //  Get quote ID
                    quote = updatedatabase.SelectSingleNode("quote");
                    if (quote != null)
                    {
                        XmlNode node = quote.SelectSingleNode("quoteid");
                        gQuoteID = new Guid(node.InnerText);
                        //Get Values for updating Open Quotes...Before update of the quote.
                        node = quote.SelectSingleNode("QuoteNumber");
                        sQuoteNumber = node.InnerText;
                        node = quote.SelectSingleNode("LastServerUpdate");
                        // Text in the fixed "yyyy-MM-dd HH:mm:ss" pattern parses on the first try.
                        // Anything else falls back to culture-aware DateTime.Parse, which throws
                        // if that also fails.
                        try
                        { LastServerUpdate = DateTime.ParseExact(node.InnerText, "yyyy-MM-dd HH:mm:ss", format); }
                        catch
                        { LastServerUpdate = DateTime.Parse(node.InnerText, format); }

                        // Only the first matching open quote changes. If the quote is not open
                        // nothing changes in memory, but the stored quote is still passed to
                        // UpdateQuote below.
                        if (m_lOpenQuotes != null && m_lOpenQuotes.Count > 0)
                        {
                            foreach (clsQuotation quotation in m_lOpenQuotes)
                            {
                                if (quotation.QuotationID == gQuoteID)
                                {
                                    quotation.UserQuoteNumber = sQuoteNumber; //We have to update this because we save in background now.
                                    quotation.LastServerUpdate = LastServerUpdate;
                                    break;
                                }
                            }
                        }
                    }
                    bool bStatusChanged = false;
                    // Passing true selects the open-quote branch of UpdateQuote. That branch only
                    // compares times; it never locks the quote or checks for a background process.
                    bRet = UpdateQuote(updatedatabase, gQuoteID, format, true, ref bStatusChanged);
                    if (bRet)
                    {
                        if ((m.DisplayMessageToUser) && (bStatusChanged == false))
                        {
                            m.ProcessingFinished = true;
                            bRet = oMDA.UpdateMessage(m);
                        }
                        else
                        {
                            bRet = oMDA.DeleteMessage(m.MessageID);
                        }
                    }
                }
            }
            return bRet;
        }


        /// <summary>
        /// Applies a server update to a quote that is not open, using UpdateQuote's locked path.
        /// The result decides whether the message is kept for display or deleted.
        /// </summary>
        private bool ProcessUpdateQuote(Message m)
        {
            bool bRet = false;
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);

            Guid gQuoteID = Guid.Empty;
            XmlNode root = docXML.DocumentElement;
            if (root != null)
            {
                XmlNode datanode = null;
                XmlNode fm = null;
                if (root.Attributes != null)
                {
                    fm = root.Attributes.GetNamedItem("CultureInfo");
                    if (fm != null)
                    {
                        format = new System.Globalization.CultureInfo(fm.Value, true);
                    }
                }

                datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode quote;
                    XmlNode updatedatabase = datanode.SelectSingleNode("updatedatabase");

                    //  Get quote ID
                    quote = updatedatabase.SelectSingleNode("quote");
                    if (quote != null)
                    {
                        XmlNode node = quote.SelectSingleNode("quoteid");
                        gQuoteID = new Guid(node.InnerText);
                        this.gQuoteID = gQuoteID;
                    }
                    bool bStatusChanged = false;
                    // If the quote is open, UpdateQuote falls through to false, so the message is
                    // neither updated nor deleted and is retried later.
                    bRet = UpdateQuote(updatedatabase, gQuoteID, format, false, ref bStatusChanged);

                    if (bRet)
                    {
                        if ((m.DisplayMessageToUser) && (bStatusChanged == false))
                        {
                            m.ProcessingFinished = true;
                            bRet = oMDA.UpdateMessage(m);
                        }
                        else
                        {
                            bRet = oMDA.DeleteMessage(m.MessageID);
                        }
                    }
                }
            }
            return bRet;
        }

        /// <summary>
        /// Follows the same flow as ProcessUpdateQuote, except that manufacturers skip the update
        /// and succeed outright. On success the quote ID is published and RecievedOrderAckMessage
        /// is raised.
        /// </summary>
        private bool ProcessOrder(Message m)
        {
            bool bRet = false;
            bool bStatusChanged = false;
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);

            Guid gQuoteID;
            XmlNode root = docXML.DocumentElement;
            gQuoteID = Guid.Empty;

            if (root != null)
            {
                XmlNode datanode = null;
                XmlNode fm;
                if (root.Attributes != null)
                {
                    fm = root.Attributes.GetNamedItem("CultureInfo");
                    if (fm != null)
                    {
                        format = new System.Globalization.CultureInfo(fm.Value, true);
                    }
                }

                datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode updatedatabase = datanode.SelectSingleNode("updatedatabase");

                    XmlNode node = updatedatabase.SelectSingleNode("quote");
                    if (node != null)
                    {
                        node = node.SelectSingleNode("quoteid");
                        gQuoteID = new Guid(node.InnerText);
                    }

                    if (bIsManufacturer == false)
                    {
                        bRet = UpdateQuote(updatedatabase, gQuoteID, format, false, ref bStatusChanged);
                    }
                    else
                    {
                        bRet = true;
                    }

                    if (bRet)
                    {
                        if ((m.DisplayMessageToUser) && (bStatusChanged == false))
                        {
                            m.ProcessingFinished = true;
                            bRet = oMDA.UpdateMessage(m);
                        }
                        else
                        {
                            bRet = oMDA.DeleteMessage(m.MessageID);
                        }
                        // Published once the message was updated or deleted, even if that call
                        // returned false.
                        this.gQuoteID = gQuoteID;
                        this.bRecievedOrderAckMessage = true;
                    }
                }
            }
            return bRet;
        }

        /// <summary>
        /// Applies the booking reply only while the stored quote is still PendingBooked. Otherwise
        /// the reply is logged, treated as handled and marked skipped, so the message is deleted
        /// rather than shown. On success it raises the same flag as ProcessCertify.
        /// </summary>
        private bool ProcessBooking(Message m)
        {
            bool bRet = false;
            bool bStatusChanged = false;     //Fix for TT # 3912
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);

            WriteMessage("******Start Processing booking");

            Guid gQuoteID;
            XmlNode root = docXML.DocumentElement;
            gQuoteID = Guid.Empty;

            if (root != null)
            {
                XmlNode datanode = null;
                XmlNode fm;
                if (root.Attributes != null)
                {
                    fm = root.Attributes.GetNamedItem("CultureInfo");
                    if (fm != null)
                    {
                        format = new System.Globalization.CultureInfo(fm.Value, true);
                    }
                }

                datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode updatedatabase = datanode.SelectSingleNode("updatedatabase");

                    XmlNode node = updatedatabase.SelectSingleNode("quote");
                    if (node != null)
                    {
                        node = node.SelectSingleNode("quoteid");
                        gQuoteID = new Guid(node.InnerText);
                    }
                    WriteMessage("QuoteID: " + gQuoteID.ToString());


                    if (bIsManufacturer == false)
                    {
                        // GetQuoteStatus is read again for the log line below, so the logged
                        // status comes from a second query.
                        if (oMDA.GetQuoteStatus(gQuoteID) == QuoteStatus.PendingBooked)
                            bRet = UpdateQuote(updatedatabase, gQuoteID, format, false, ref bStatusChanged);    //Fix for TT # 3912
                        else
                        {
                            WriteMessage("NOTE - Status of quote is no longer pending! - no update performed. Current Status is : " + oMDA.GetQuoteStatus(gQuoteID).ToString());
                            bRet = true;
                            bStatusChanged = true;
                        }
                    }
                    else
                    {
                        bRet = true;
                    }

                    if (bRet)
                    {
                        if ((m.DisplayMessageToUser) && (bStatusChanged == false))
                        {                         //Fix for TT # 3912
                            m.ProcessingFinished = true;
                            bRet = oMDA.UpdateMessage(m);
                        }
                        else
                        {
                            bRet = oMDA.DeleteMessage(m.MessageID);
                        }
                        this.gQuoteID = gQuoteID;
                        this.bRecievedCertifyMessage = true;
                    }
                }
            }
            WriteMessage("*****End Processing booking");
            return bRet;
        }

        /// <summary>
        /// Accepts the update only while the stored status is PendingCertification, OrderReview or
        /// UnCertifyPending. Any other status is logged and handled as a stale reply, which deletes
        /// the message.
        /// </summary>
        private bool ProcessCertify(Message m)
        {
            bool bRet = false;
            bool bStatusChanged = false;     //Fix for TT # 3912
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);

            WriteMessage("******Start Processing certification");

            Guid gQuoteID = Guid.Empty;
            XmlNode root = docXML.DocumentElement;
            if (root != null)
            {
                XmlNode datanode = null;
                XmlNode fm;
                if (root.Attributes != null)
                {
                    fm = root.Attributes.GetNamedItem("CultureInfo");
                    if (fm != null)
                    {
                        format = new System.Globalization.CultureInfo(fm.Value, true);
                    }
                }

                datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode updatedatabase = datanode.SelectSingleNode("updatedatabase");

                    XmlNode node = updatedatabase.SelectSingleNode("quote");
                    if (node != null)
                    {
                        node = node.SelectSingleNode("quoteid");
                        gQuoteID = new Guid(node.InnerText);
                    }
                    WriteMessage("QuoteID: " + gQuoteID.ToString());
                    if (bIsManufacturer == false)
                    {
                        // Reading the stored status here, before UpdateQuote, is what keeps a late
                        // certification reply from overwriting a quote that has already moved on.
                        switch (oMDA.GetQuoteStatus(gQuoteID))
                        {
                            case QuoteStatus.PendingCertification:
                            case QuoteStatus.OrderReview:
                            case QuoteStatus.UnCertifyPending:
                                bRet = UpdateQuote(updatedatabase, gQuoteID, format, false, ref bStatusChanged);    //Fix for TT # 3912
                                break;
                            default:
                                WriteMessage("NOTE - Status of quote is no longer pending! - no update performed. Current Status is : " + oMDA.GetQuoteStatus(gQuoteID).ToString());
                                bRet = true;
                                bStatusChanged = true;
                                break;
                        }
                    }
                    else
                    {
                        bRet = true;
                    }

                    if (bRet)
                    {
                        if ((m.DisplayMessageToUser) && (bStatusChanged == false))
                        {                         //Fix for TT # 3912
                            m.ProcessingFinished = true;
                            bRet = oMDA.UpdateMessage(m);
                        }
                        else
                        {
                            bRet = oMDA.DeleteMessage(m.MessageID);
                        }
                        this.gQuoteID = gQuoteID;
                        this.bRecievedCertifyMessage = true;
                    }
                }
            }
            WriteMessage("*****End Processing certification");
            return bRet;
        }

        /// <summary>
        /// Applies a verification-complete update. Unless the stored quote is in OrderReview, the
        /// status element is removed first, so the update changes the other fields but leaves the
        /// stored status. Manufacturers succeed and have the message deleted.
        /// </summary>
        private bool ProcessVerificationComplete(Message m)
        {
            bool bRet = false;
            bool bStatusChanged = false;     //Fix for TT # 3912
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);

            WriteMessage("******Start processing verification complete");

            Guid gQuoteID = Guid.Empty;
            XmlNode root = docXML.DocumentElement;
            if (root != null)
            {
                XmlNode datanode = null;
                XmlNode fm;
                if (root.Attributes != null)
                {
                    fm = root.Attributes.GetNamedItem("CultureInfo");
                    if (fm != null)
                    {
                        format = new System.Globalization.CultureInfo(fm.Value, true);
                    }
                }

                datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode updatedatabase = datanode.SelectSingleNode("updatedatabase");

                    XmlNode node = updatedatabase.SelectSingleNode("quote");
                    if (node != null)
                    {
                        node = node.SelectSingleNode("quoteid");
                        gQuoteID = new Guid(node.InnerText);

                    }
                    WriteMessage("QuoteID: " + gQuoteID.ToString());

                    if (bIsManufacturer == false)
                    {
                        if (oMDA.GetQuoteStatus(gQuoteID) != QuoteStatus.OrderReview)
                        {
                            XmlNode quote = updatedatabase.SelectSingleNode("quote");
                            XmlNode quoteStatus = quote.SelectSingleNode("status");
                            // Removing the node from the parsed document means UpdateQuote
                            // receives a quote node without a status element.
                            quote.RemoveChild(quoteStatus);

                        }

                        bRet = UpdateQuote(updatedatabase, gQuoteID, format, false, ref bStatusChanged);
                    }
                    else
                    {
                        bRet = true;
                        bStatusChanged = true;
                    }

                    if (bRet)
                    {
                        if ((m.DisplayMessageToUser) && (bStatusChanged == false))
                        {
                            m.ProcessingFinished = true;
                            bRet = oMDA.UpdateMessage(m);
                        }
                        else
                        {
                            bRet = oMDA.DeleteMessage(m.MessageID);
                        }
                        this.gQuoteID = gQuoteID;
                    }
                }
            }
            WriteMessage("*****End processing verification complete");
            return bRet;
        }

        /// <summary>
        /// Works like ProcessVerificationComplete, but with no status check and no removal, so the
        /// whole quote node is applied.
        /// </summary>
        private bool ProcessVerificationPending(Message m)
        {
            bool bRet = false;
            bool bStatusChanged = false;     //Fix for TT # 3912
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);

            WriteMessage("******Start processing verification pending");

            Guid gQuoteID = Guid.Empty;
            XmlNode root = docXML.DocumentElement;
            if (root != null)
            {
                XmlNode datanode = null;
                XmlNode fm;
                if (root.Attributes != null)
                {
                    fm = root.Attributes.GetNamedItem("CultureInfo");
                    if (fm != null)
                    {
                        format = new System.Globalization.CultureInfo(fm.Value, true);
                    }
                }

                datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode updatedatabase = datanode.SelectSingleNode("updatedatabase");

                    XmlNode node = updatedatabase.SelectSingleNode("quote");
                    if (node != null)
                    {
                        node = node.SelectSingleNode("quoteid");
                        gQuoteID = new Guid(node.InnerText);
                    }
                    WriteMessage("QuoteID: " + gQuoteID.ToString());
                    if (bIsManufacturer == false)
                    {
                        bRet = UpdateQuote(updatedatabase, gQuoteID, format, false, ref bStatusChanged);

                    }
                    else
                    {
                        bRet = true;
                        bStatusChanged = true;
                    }

                    if (bRet)
                    {
                        if ((m.DisplayMessageToUser) && (bStatusChanged == false))
                        {
                            m.ProcessingFinished = true;
                            bRet = oMDA.UpdateMessage(m);
                        }
                        else
                        {
                            bRet = oMDA.DeleteMessage(m.MessageID);
                        }
                        this.gQuoteID = gQuoteID;
                    }
                }
            }
            WriteMessage("*****End processing verification pending");
            return bRet;
        }
        
        /// <summary>
        /// Applies a server quote node to local storage and returns whether the caller may treat
        /// the message as handled. MessageSkipped is set when there is nothing to apply or a
        /// background process holds the quote. Open-quote mode only compares times; closed mode
        /// checks, locks, re-checks and then compares.
        /// </summary>
        private bool UpdateQuote(XmlNode root, Guid QuoteID, System.IFormatProvider format, bool ProcessOpenQuote, ref bool MessageSkipped)
        {
            WriteMessage("****Begin update of quote");
            if (ProcessOpenQuote == true)   //Quote is currently open
            {
                XmlNode quote = root.SelectSingleNode("quote");
                //Get current server datetime
                DateTime dtLast = oDA.GetLastUpdateTime(QuoteID);
                // MaxValue makes a missing LastServerUpdate count as newer than any stored time,
                // so the fields are applied. If the stored time is earlier than the server time
                // the fields are written; if it is equal or later, nothing is written but true is
                // still returned.
                DateTime dtCurrentServerDate = DateTime.MaxValue;

                XmlNode server = quote.SelectSingleNode("LastServerUpdate");
                if (server != null)
                {
                    try
                    { dtCurrentServerDate = DateTime.ParseExact(server.InnerText, "yyyy-MM-dd HH:mm:ss", format); }
                    catch
                    { dtCurrentServerDate = Convert.ToDateTime(server.InnerText, format); 
                    }
                }
                //Only show update to quote fields when the response has come from the server. 
                //Could be several bak and forsth as the user has been working with the quote while on the server.
                if (dtLast < dtCurrentServerDate)
                    return oMDA.UpdateQuoteFields(quote, QuoteID, format);
                else
                    return true;    //Continue with the response and ignore this XML.
            }
            else
            {
                // Manufacturers have no local copy to change, so they succeed immediately.
                if (bIsManufacturer == false)
                {
                    //Checks to ensure that the quote is not open.
                    if (QuoteOpen(QuoteID) == false)
                    {

                        ZALDETIA.LocalDataAccess.clsDataAccess localDataAccess = oDA as ZALDETIA.LocalDataAccess.clsDataAccess;
                        if (localDataAccess == null)
                            return false;

                        bool bLockSuccessful = false;
                        try
                        {
                            // Nothing to update: the caller deletes the message because
                            // MessageSkipped is true.
                            if (localDataAccess.QuoteExists(QuoteID) == false)
                            {
                                //No need to continue
                                MessageSkipped = true;
                                return true;
                            }
                            //Lock Quote
                            if (localDataAccess.LockQuoteOrContinueLock(QuoteID, gLockID))
                            {
                                bLockSuccessful = true;
                                if (QuoteOpen(QuoteID) == false)//Check now that we have the lock
                                {

                                    //Check for background process in progress. If so skip this response and 
                                    //Leave message in the queue to be processed when the quote is not longer 
                                    //In the background process.
                                    Guid gProcessID = Guid.Empty;
                                    int OpenTransactionCount = -1;
                                    // Any background state other than None returns false with
                                    // MessageSkipped set. Callers act only on true, so the message
                                    // remains queued.
                                    if (localDataAccess.GetQuoteBackgroundProcess(QuoteID, out gProcessID,
                                        out OpenTransactionCount)
                                        != ZALDETIA.CommonLibrary.QueueBackgroundProcess.None)
                                    {
                                        MessageSkipped = true;
                                        return false;
                                    }

                                    XmlNode quote = root.SelectSingleNode("quote");
                                    //Get current server datetime
                                    DateTime dtLast = localDataAccess.GetLastUpdateTime(QuoteID);
                                    DateTime dtCurrentServerDate = DateTime.MaxValue;

                                    XmlNode server = quote.SelectSingleNode("LastServerUpdate");
                                    if (server != null)
                                    {
                                        try
                                        { dtCurrentServerDate = DateTime.ParseExact(server.InnerText, "yyyy-MM-dd HH:mm:ss", format); }
                                        catch
                                        { dtCurrentServerDate = Convert.ToDateTime(server.InnerText, format); }
                                    }
                                    //Only show update to quote fields when the response has come from the server. 
                                    //Could be several bak and forsth as the user has been working with the quote while on the server.

                                    //We also need to process any updates related to the finish ProductionStatus
                                    //As users can master their Orders Online and we still want to track this data.
                                    XmlNode prodStatus = quote.SelectSingleNode("LineItemMasters/LineItemMaster/LineItems/LineItem/productionstatus");
                                    // One productionstatus element under any line item is enough
                                    // to apply the fields, even when the stored time is newer than
                                    // the server time.
                                    if ((dtLast < dtCurrentServerDate) || (prodStatus != null))
                                    {
                                        return oMDA.UpdateQuoteFields(quote, QuoteID, format);
                                    }
                                    else
                                    {
                                        WriteMessage("NOTE - LOCAL datetime is newer than last server time, no changes will be applied");
                                        WriteMessage("Local Date : " + dtLast.ToString());
                                        WriteMessage("Server Date : " + dtCurrentServerDate.ToString());
                                        return true;    //Continue with the response and ignore this XML.
                                    }
                                }
                                else
                                {
                                    // Reached when the quote was opened after the first check.
                                    // Control then falls through to the final return false.
                                    WriteMessage("Failed to obtain a lock");
                                }
                            }
                            else
                            {
                                WriteMessage("Quote is locked");
                            }
                        }
                        catch (Exception oExcept)
                        {
                            // Any exception from the data-access calls is rethrown as a plain
                            // Exception whose message joins the caught message, source and stack
                            // trace. The finally block still releases the lock during unwinding.
                            throw new Exception(oExcept.Message + oExcept.Source + oExcept.StackTrace);
                        }
                        finally
                        {
                            if (bLockSuccessful)
                                localDataAccess.UnlockQuote(QuoteID, this.gLockID);
                        }
                    }
                }
                else
                    return true;
            }
            // Reached when the quote is open or the lock or re-check fails. These cases return
            // false, so the caller leaves the message for a later pass.
            WriteMessage("****End update of quote");
            return false;
        }

        /// <summary>
        /// Created in Initialize only for non-manufacturers. DownloadQuote uses it only on that
        /// path.
        /// </summary>
        private QuoteDownloadBusinessLogic m_oQuoteDownloadBusinessLogic;

        /// <summary>
        /// Starts a quote download through QuoteDownloadBusinessLogic. Locally issued messages may
        /// carry forceunordered and forcedownloadalllines flags; server messages may carry an
        /// archived flag on the root. A progress bar is requested whenever a progress resolver is
        /// set. On failure, a locally issued message is deleted and any other message stays for
        /// retry.
        /// </summary>
        private bool DownloadQuote(Message m)
        {
            bool bProcessingFinishedBln = false;

            //Start the downloading of the quote.
            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);
          
            XmlNode root = docXML.DocumentElement;
            if (root != null)
            {
                XmlNode datanode = null;

                datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode node = datanode.SelectSingleNode("quoteid");
                    if (node != null)
                    {
                        gQuoteID = new Guid(node.InnerText);

                        bool bForceUnordered = false;
                        bool bUpdateProgressBar = false;
                        bool bIsArchive = false;
                        bool bForceDownloadAllLines = false;

                        // The flags are read from different places depending on origin. A server
                        // message never sets the force flags, and a local message never sets the
                        // archive flag.
                        if (m.LocallyIssued)
                        {
                            node = datanode.SelectSingleNode("forceunordered");
                            if (node != null)
                                Boolean.TryParse(node.InnerText, out bForceUnordered);
                            node = datanode.SelectSingleNode("forcedownloadalllines");
                            if (node != null)
                                bForceDownloadAllLines = Boolean.Parse(node.InnerText);

                            if (this.RetrieveDownloadProgressCallback != null)
                                bUpdateProgressBar = true;
                        }
                        else
                        {
                            node = root.SelectSingleNode("archived");
                            if (node != null)
                                Boolean.TryParse(node.InnerText, out bIsArchive);

                            if (this.RetrieveDownloadProgressCallback != null)
                                bUpdateProgressBar = true;
                        }
                        
                        bool bMessageSkipped = false;
                        //Checks in here for manufacturer...
                        //If already open quote is locked etc.
                        if (this.bIsManufacturer)
                        {
                            bProcessingFinishedBln = true;
                        }
                        else
                        {
                            // bMessageSkipped comes back through the out parameter and decides
                            // below whether the message is shown or deleted.
                            bProcessingFinishedBln = m_oQuoteDownloadBusinessLogic.DownloadQuote(gQuoteID, out bMessageSkipped, m.LocallyIssued,
                                bForceUnordered, bUpdateProgressBar, bIsArchive, m.OverWriteLocalQuote, bForceDownloadAllLines);
                        }

                        // On success the usual keep-or-delete rule applies. Otherwise only a
                        // locally issued message is removed, and the method still returns false.
                        if (bProcessingFinishedBln)
                        {
                            if ((m.DisplayMessageToUser) && (bMessageSkipped == false))
                            {
                                m.ProcessingFinished = true;
                                bProcessingFinishedBln = oMDA.UpdateMessage(m);
                            }
                            else
                            {
                                bProcessingFinishedBln = oMDA.DeleteMessage(m.MessageID);
                            }
                        }
                        else if (m.LocallyIssued)
                        {//For Local update deliteme request, as there is no point 
                            //In notifying the user their machines needs a restart.
                            //As this will cause a massive tracing of errors.
                            //Which will have to be deleted anways.

                            //Also as deleteme requests are delete every time the client is fed up
                            //with there is no need to keep them. There are a maximum of 5 and after that
                            // They are deleted as the XML file just can't hold anymore.
                            oMDA.DeleteMessage(m.MessageID);
                        }
                    }
                }
            }
            return bProcessingFinishedBln;
        }
          
        /// <summary>
        /// Deletes the message named in messagedata/messageid, then this command message itself.
        /// The delete results are ignored and true is always returned. Without a messageid node,
        /// neither message is deleted.
        /// </summary>
        private bool DeleteMessage(Message m)
        {
            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);

            XmlNode root = docXML.DocumentElement;
            if (root != null)
            {
                XmlNode datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode node = datanode.SelectSingleNode("messageid");
                    if (node != null)
                    {
                        oMDA.DeleteMessage(new Guid(node.InnerText));
                        oMDA.DeleteMessage(m.MessageID);
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Clears every stored message through oMDA, including this one, and always reports
        /// success.
        /// </summary>
        private bool DeleteAllMessages(Message m)
        {
            oMDA.DeleteAllMessages();
            return true;
        }

        /// <summary>
        /// Reads a getfile node whose first two attributes are the file name and a subfolder, then
        /// uploads the file through ProcessFile. Every exception is swallowed, the message is
        /// deleted in finally, and true is returned, so a failed upload is never retried.
        /// </summary>
        private bool GetData(Message m)
        {
            try
            {
                XmlDocument docXML = new XmlDocument();
                docXML.LoadXml(m.MessageText);

                XmlNode root = docXML.DocumentElement;
                if (root != null)
                {
                    XmlNode datanode = root.SelectSingleNode("messagedata");
                    if (datanode != null)
                    {
                        XmlNode node = datanode.SelectSingleNode("getfile");
                        if (node != null)
                        {
                            string FileName = GetAttrValue(node, 0);
                            string Path = GetAttrValue(node, 1);
                            ProcessFile(FileName, Path);
                        }
                    }
                }
            }
            catch
            {
            }
            finally
            {
                oMDA.DeleteMessage(m.MessageID);
            }
            return true;
        }

        /// <summary>
        /// Clears the error flag on every errored quote in the default project grid and marks it
        /// SaveOnLocalServer, but only if none of them is locked. If any is locked, no quote is
        /// touched and the message is kept. Returns true only when the message was deleted, so
        /// manufacturers and the locked case return false.
        /// </summary>
        private bool RetryErroredQuotes(Message m)
        {
            bool bStatus = false;
            bool bMessageNotDeleted = true;
            if (m == null)
                return false;
            WriteMessage("***Begin Retry Errored Quotes...");
            if (bIsManufacturer == false)
            {
                if (m_oLocalDataAccess == null)
                    return false;
                //Reset Error Flags for the quotes that have an error, set them to Save on Local Server
                CenterpointView oView = this.m_oLocalDataAccess.GetDefaultCenterpointView(CenterpointViewTypes.ProjectGrid, 0);
                // Keeps only the display rows of the default project-grid view whose QuoteError is
                // not None.
                var oErroredQuotes = (from oQuote in m_oLocalDataAccess.LoadQuoteDisplayInfo(oView.GetDisplayFieldMetaData(), -1, gUserID) where oQuote.QuoteError != QuoteErrors.None select oQuote);
                // With zero errored quotes, this only logs, and the message is then deleted below.
                if (oErroredQuotes.Count() == 0)
                    WriteMessage("RetryErroredQuotes: No Errored Quotes found.");
                else if (oErroredQuotes.Any(oQuoteInfo => this.m_oLocalDataAccess.QuoteIsLocked(oQuoteInfo.QuoteID)))
                { //not all quotes can be update fail the message for now.
                    WriteMessage("RetryErroredQuotes: One or more quotes are Locked, so not changing any of the quotes and not deleting the'retryerroredquotes' message.");
                    // Setting bMessageNotDeleted to false is what stops the delete below, leaving
                    // the message for another attempt.
                    bMessageNotDeleted = false;
                }
                else
                {
                    foreach (ProjectGridDisplayQuoteInfo oQuote in oErroredQuotes)
                    {
                        //Lock Quote, don't bother messaging the user that they don't want it 
                        //to be updated as that's not the point of the retry ersored quotes function.
                        bool bLockSuccessful = false;
                        // Each quote is checked again inside the loop, because the earlier Any
                        // pass and this loop are separate reads. A quote locked or opened in
                        // between is logged and skipped.
                        try
                        {
                            //Check that the quote is unlocked and not already open, if so we don't need to touch it.
                            if (m_oLocalDataAccess.QuoteIsLocked(oQuote.QuoteID) == false && QuoteOpen(oQuote.QuoteID) == false)
                            {
                                if (m_oLocalDataAccess.LockQuoteOrContinueLock(oQuote.QuoteID, gLockID))
                                {
                                    bLockSuccessful = true;
                                    //Clear Error and Save updated DirtyBit on Background Thread
                                    m_oLocalDataAccess.ClearQuoteError(oQuote.QuoteID);
                                    m_oLocalDataAccess.UpdateQuoteDirtyBit(oQuote.QuoteID, ZALDETIA.CommonLibrary.Quotation.LocalQuoteDirtyBit.SaveOnLocalServer);
                                    WriteMessage(String.Format("RetryErroredQuotes: Quote: {0}: Cleared errors and Saved on BackGround Thread.", oQuote.QuoteName));
                                }
                                else
                                    WriteMessage("RetryErroredQuotes: Failed to obtain lock for Quote: " + oQuote.QuoteID.ToString());
                            }
                            else
                                WriteMessage("RetryErroredQuotes: Quote is locked: " + oQuote.QuoteID.ToString());
                        }
                        finally
                        {
                            if (bLockSuccessful)
                                m_oLocalDataAccess.UnlockQuote(oQuote.QuoteID, this.gLockID);
                        }
                    }
                }
                // The assignment inside the condition stores the delete result in bStatus, which
                // becomes the return value. When bMessageNotDeleted is false the delete is not
                // attempted and bStatus stays false.
                if (bMessageNotDeleted && (bStatus = oMDA.DeleteMessage(m.MessageID)))
                    WriteMessage("RetryErroredQuotes: Deleted Message.");
            }
            else
                WriteMessage("RetryErroredQuotes: Not an External user.");
            WriteMessage("***End Retry Errored Quotes...");
            return bStatus;
        }

        /// <summary>
        /// Resolves a file relative to the folder holding this assembly and uploads its Base64
        /// contents, wrapped by CreateXML, through oRDA.PostData. The file is read only when its
        /// resolved full path begins with that folder plus a trailing backslash and the file
        /// exists. Otherwise nothing is sent.
        /// </summary>
        private void ProcessFile(String FileName, String Path)
        {
            string sPath;
            string sSubPath;
            string sFile;
            FileStream input;
            byte[] bin = null;
            #region GetFileDetails
            Assembly my = typeof(Messages).Assembly;
            string l = my.Location;

            //Strip off the dll name from the location so that we get the right path.
            sPath = System.IO.Path.GetDirectoryName(l);

            //Attach on the first part of the sub path
            if (Path != null
                && Path.Length > 0)
            {
                // Path is appended without a separator, so it must begin with one. For example,
                // folder C:\App, Path \logs and FileName a.txt give C:\App\logs\a.txt.
                sSubPath = sPath + Path + "\\" + FileName;
            }
            else
            {
                sSubPath = sPath + "\\" + FileName;
            }

            // The trailing backslash stops a sibling such as C:\AppOther from matching C:\App. A
            // Path of \..\.. resolves above the folder and fails the StartsWith check.
            string sBaseFolder = System.IO.Path.GetFullPath(sPath).TrimEnd('\\') + "\\";
            string sFullPath = System.IO.Path.GetFullPath(sSubPath);

            if (sFullPath.StartsWith(sBaseFolder, StringComparison.OrdinalIgnoreCase)
                && File.Exists(sSubPath))
            {
                FileInfo f = new FileInfo(sSubPath);
                input = f.OpenRead();
                // The whole file is held in memory. Convert.ToInt32 throws OverflowException for
                // lengths above Int32.MaxValue.
                bin = new byte[input.Length];
                input.Read(bin, 0, Convert.ToInt32(input.Length));
                String sFileToUpload = Convert.ToBase64String(bin);

                sFile = CreateXML(sFileToUpload, sSubPath);
                this.oRDA.PostData(sFile);

            }
            #endregion
        }

        /// <summary>
        /// Builds a string of the form &lt;GetData
        /// Version="1"&gt;&lt;FileLocation&gt;path&lt;/FileLocation&gt;&lt;attachments&gt;&lt;attachment&gt;base64&lt;/attachment&gt;&lt;/attachments&gt;&lt;/GetData&gt;.
        /// The Version value comes from SerializationVersion, and the writer settings come from
        /// XmlSettingHelper.
        /// </summary>
        private string CreateXML(string sFile, string sFileAndPath)
        {
            var result = new StringBuilder();
            XmlWriter post = XmlWriter.Create(result, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
            post.WriteStartElement("GetData");
            post.WriteAttributeString("Version", SerializationVersion.ToString());
            post.WriteStartElement("FileLocation");
            post.WriteString(sFileAndPath);
            post.WriteEndElement();
            post.WriteStartElement("attachments");
            post.WriteStartElement("attachment");
            post.WriteString(sFile);
            post.WriteEndElement();      //End attachment
            post.WriteEndElement();      //End attachments
            post.WriteEndElement();      //End GetData
            // Flush and Close must run before ToString, or buffered output may be missing from the
            // StringBuilder.
            post.Flush();
            post.Close();

            return result.ToString();
        }

        #endregion

        #region Private Support Methods

        /// <summary>
        /// Parses the quote ID and delegates to DeleteQuote(Guid, ref bool). When the quote was
        /// already absent (bNoneDeleted true), the message is deleted instead of kept for display.
        /// Without a quoteid node it returns false and the message stays.
        /// </summary>
        private bool DeleteQuote(Message m)
        {
            bool bRet = false;
            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(m.MessageText);

            XmlNode root = docXML.DocumentElement;
            if (root != null)
            {
                XmlNode datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode node = datanode.SelectSingleNode("quoteid");
                    if (node != null)
                    {
                        gQuoteID = new Guid(node.InnerText);

                        bool bNoneDeleted = false;
                        bRet = DeleteQuote(gQuoteID, ref bNoneDeleted);

                        if (bRet)
                        {
                            if ((m.DisplayMessageToUser) && (bNoneDeleted == false))
                            {
                                m.ProcessingFinished = true;
                                bRet = oMDA.UpdateMessage(m);
                            }
                            else
                            {
                                bRet = oMDA.DeleteMessage(m.MessageID);
                            }
                        }
                    }
                }
            }
            return bRet;
        }

        /// <summary>
        /// Logging must not disturb message handling, so a null log is ignored and any exception
        /// from PostMessage is swallowed.
        /// </summary>
        private void WriteMessage(String Message)
        {
            if (m_oLog != null)
            {
                try
                {
                    m_oLog.PostMessage(Message);
                }
                catch { }
            }
        }

        #endregion

        #region Private Static Methods

        /// <summary>
        /// Returns the text to show for a stored message. That is the usermessage element for the
        /// listed types, the parse exception text for erroroccurred, and null for every other type,
        /// including deleteme, getdata and the delete commands.
        /// </summary>
        public static String ProcessMessageDisplay(String sMessageXML)
        {
            String sRet = null;
            String Error = "";

            switch (GetMessageType(sMessageXML, ref Error))
            {
                case "downloadquote":
                case "usermessage":
                case "leadtimeack":
                case "leadtime":
                case "certifypending":
                case "bookingpending":
                case "booking":
                case "certify":
                case "order":
                case "orderpending":
                case "errormessage":
                case "quotesaved":
                case "deletequote":
                case "quoteserversave":
                case "removeorderhold":
                case "updatequote":
                case "pendingverification":
                case "verificationcomplete":
                    sRet = GetUserMessage(sMessageXML);
                    break;
                case "erroroccurred":
                    sRet = Error;
                    break;
            }
            return sRet;
        }

        /// <summary>
        /// Empty text is checked before parsing and returns deleteme without clearing Error. For
        /// well-formed XML the type is the root's first attribute, whatever its name; for example,
        /// &lt;msg type="leadtime"&gt; gives leadtime. A root with no attributes makes GetAttrValue
        /// throw rather than return erroroccurred.
        /// </summary>
        private static String GetMessageType(String sXML, ref String Error)
        {
            if (sXML.Length == 0)
                return "deleteme";

            Error = "";

            XmlDocument docXML = new XmlDocument();
            try
            {
                docXML.LoadXml(sXML);
            }
            catch (Exception ex)
            {
                Error = ex.ToString();
                return "erroroccurred";
            }
            return GetAttrValue(docXML.DocumentElement, 0);
        }

        /// <summary>
        /// Returns the messagedata/usermessage text, or null when any step of that path is missing.
        /// </summary>
        private static String GetUserMessage(String sMessageXML)
        {
            String sText = null;
            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(sMessageXML);
            XmlNode root = docXML.DocumentElement;
            if (root != null)
            {
                XmlNode datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    XmlNode UserMessage = datanode.SelectSingleNode("usermessage");
                    if (UserMessage != null)
                    {
                        sText = UserMessage.InnerText;
                    }
                }
            }
            return sText;
        }

        /// <summary>
        /// Selects an attribute by its position in document order, not by name. An index past the
        /// last attribute makes this throw.
        /// </summary>
        private static String GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }
        #endregion

        /// <summary>
        /// Copies only the user quote number and LastServerUpdate from an update message into a new
        /// QuoteData; all other fields keep their defaults. Missing nodes leave the matching field
        /// unset rather than failing.
        /// </summary>
        public static QuoteData FillQuoteData(String sXML)
        {
            
            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
            QuoteData oQuote = new QuoteData();
            XmlDocument docXML = new XmlDocument();
            docXML.LoadXml(sXML);

            XmlNode root = docXML.DocumentElement;
            if (root != null)
            {
                XmlNode datanode = null;
                XmlNode quote;
                XmlNode updatedatabase;
                bool bParsingQuote = false;

                //Only use invariant culture for parsing quotes.
                //All other times use the Current culture.
                if (root.Attributes != null)
                {
                    quote = root.Attributes.GetNamedItem("CultureInfo");
                    if (quote != null)
                    {
                        format = new System.Globalization.CultureInfo(quote.Value, true);
                    }

                    // The mere presence of NewDateFormat, whatever its value, switches date
                    // parsing to the fixed "yyyy-MM-dd HH:mm:ss" pattern. Without it,
                    // DateTime.Parse uses the CultureInfo attribute's culture or the invariant
                    // culture.
                    quote = root.Attributes.GetNamedItem("NewDateFormat");
                    if (quote != null)
                    {
                        bParsingQuote = true;
                    }
                }

                datanode = root.SelectSingleNode("messagedata");
                if (datanode != null)
                {
                    updatedatabase = datanode.SelectSingleNode("updatedatabase");
                    if (updatedatabase != null)
                    {
                        quote = updatedatabase.SelectSingleNode("quote");
                        if (quote != null)
                        {
                            // The element name here is lowercase quotenumber. If it is absent,
                            // UserQuoteNumber keeps its default.
                            XmlNode qnode = quote.SelectSingleNode("quotenumber");
                            if (qnode != null)
                                oQuote.UserQuoteNumber = qnode.InnerText;

                            qnode = quote.SelectSingleNode("LastServerUpdate");
                            if (qnode != null)
                            {
                                if (bParsingQuote)
                                {
                                    oQuote.LastServerUpdate = DateTime.ParseExact(qnode.InnerText, "yyyy-MM-dd HH:mm:ss", format);
                                }
                                else
                                {
                                    oQuote.LastServerUpdate = DateTime.Parse(qnode.InnerText, format);
                                }
                            }
                        }
                    }
                }
            }
            return oQuote;
        }
    }
}
