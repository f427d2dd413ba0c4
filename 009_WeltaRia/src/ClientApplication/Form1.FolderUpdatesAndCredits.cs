/*
 * Runs project tree folder updates and the credit and return workflows of the main form.
 * DownloadAllQuotesForFolderUpdate picks a search routine for the update mode and runs it, either
 * on a thread handed to a Searching dialog or directly for quote shells at login. The search fills
 * the shared m_alDownloadQuotes list with quote ids whose server last-updated time is newer than
 * the local one. If none of those quotes is open and the user agrees, the method queues one
 * locally issued download message per quote and then a finishing message in local storage.
 * CancelProjectTreeFolderUpdate removes queued messages by the same reason code. The credit and
 * return entry points close open quotes, gather a parent and child quote, check their child types,
 * hand off to OpenCreditOrReturn, and then unlock both quotes.
 */
using System;
using System.IO;
using System.Drawing;
using System.Collections;
using System.Xml;
using System.Windows.Forms;
using System.Drawing.Printing;
using System.Threading;
using Microsoft.Win32;
using System.Collections.Generic;
using System.Text;

using ZALDETIA.AdvancedSearch;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CenterpointQuoteControls;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.GeneralUI;
using ZALDETIA.LocalDataAccess;
using WeltaRia.DaltaRix;
using WeltaRia.TalbeNor;
using ZALDETIA.RemoteDataAccess;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using WeltaRia.CenterpointResources;
namespace WeltaRia.ClientApplication {
    /// <summary>
    /// Summary description for Form1.
    /// </summary>
    public partial class Form1 : System.Windows.Forms.Form {
        /// <summary>
        /// Returns true only after the download messages are saved. It returns false for an unknown
        /// mode, no network, a No answer, nothing found, open quotes that block the import, or the
        /// user declining the final prompt.
        /// </summary>
        private bool DownloadAllQuotesForFolderUpdate(ReasonForLocalDownloadMessage updateMode, bool onLogin) {
            bool lRetVal = false;
            string stringComparison = "";
            ThreadStart delegateObj = null;
            // Both the DownloadQuoteShellsOnLogin right and a login call are needed. When this is
            // set, every prompt and information box below is skipped, and answers count as Yes.
            bool onLoginSecurity = AppObject.User.ValidateSecurity("DownloadQuoteShellsOnLogin") && onLogin;
            // Each mode pairs its prompt text with the search routine that fills
            // m_alDownloadQuotes. Any other reason value returns false before anything is shown.
            switch (updateMode) {
                case ReasonForLocalDownloadMessage.Contract:
                    stringComparison = WeltaRia.CenterpointResources.Strings.UpdateContractedQuotesFromServer;
                    delegateObj = new ThreadStart(SearchForContractedQuotesThread);
                    break;
                case ReasonForLocalDownloadMessage.Pending:
                    stringComparison = WeltaRia.CenterpointResources.Strings.UpdatePendingQuotesFromServer;
                    delegateObj = new ThreadStart(SearchForPendingQuotesThread);
                    break;
                case ReasonForLocalDownloadMessage.PendingChangeOrder:
                    stringComparison = WeltaRia.CenterpointResources.Strings.UpdatePendingChangeOrderQuotesFromServer;
                    delegateObj = new ThreadStart(SearchForPendingChangeOrdersThread);
                    break;
                case ReasonForLocalDownloadMessage.QuoteShell:
                    stringComparison = WeltaRia.CenterpointResources.Strings.UpdateQuoteShellsFromServer;
                    delegateObj = new ThreadStart(SearchForQuoteShellsThread);
                    break;
                default:
                    return false;
            }

            if (AppObject.NetworkIsAvailable) {
                DialogResult result;
                // The timed box is used only for quote shells while the quote shell folder is
                // shown. It falls back to No when the QuoteShellDownloadCountdown runs out.
                bool timedShowQuoteShell = updateMode == ReasonForLocalDownloadMessage.QuoteShell && AppObject.AppConfig.ShowQuoteShellFolder;

                if (onLoginSecurity) {
                    result = DialogResult.Yes;
                } else if (timedShowQuoteShell) {
                    result = ZALDETIATimedMessageBox.Show(stringComparison
                        , WeltaRia.CenterpointResources.Strings.Download
                        , MessageBoxButtons.YesNo, ZALDETIATimedButton.No, AppObject.AppConfig.QuoteShellDownloadCountdown);
                } else {
                    result = ZALDETIABox.Show(stringComparison, WeltaRia.CenterpointResources.Strings.Download, MessageBoxButtons.YesNo);
                }

                if (result == DialogResult.Yes) {
                    // A fresh list is created on every Yes. The search routines only append to
                    // this field, so it must exist before the search runs.
                    m_alDownloadQuotes = new List<Guid>();
                    bool bSearchLowerLevel;
                    if (updateMode != ReasonForLocalDownloadMessage.QuoteShell) {
                        // Only the three status modes ask this question. Quote shells take true
                        // without a prompt.
                        bSearchLowerLevel = ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.DownloadTheChildAndParentQuotesOfQuotesBeingImported, WeltaRia.CenterpointResources.Strings.Import, MessageBoxButtons.YesNo) == DialogResult.Yes;
                    }
                    else {
                        bSearchLowerLevel = true;
                    }

                    //ReSharper disable once LocalizableElement
                    Thread t = new Thread(delegateObj) { Name = "QuoteSearchThread" };
                    // At login with the right, the quote shell search runs synchronously on the
                    // calling thread with no dialog. In every other case the thread is handed to
                    // ASITBox along with the Searching text and the form title.
                    if (onLoginSecurity && updateMode == ReasonForLocalDownloadMessage.QuoteShell) {
                        SearchForQuoteShellsThread();
                    } else {
                        ASITBox.Show(t, WeltaRia.CenterpointResources.Strings.Searching, Text);
                    }

                    // An empty result leads to the "nothing found" branch, which stays silent on
                    // the login path.
                    if (m_alDownloadQuotes.Count > 0) {
                        bool bQuotesOpened = false;
                        // m_oCQ holds the quotes open in this form. Any downloaded id that matches
                        // an open quote blocks the whole import, and that quote's number is
                        // collected for the warning.
                        if (m_oCQ != null) {
                            List<string> alOpenQuoteNumbers = new List<string>();
                            foreach (CurrentQuote cq in m_oCQ.Values) {
                                Guid QuoteID = cq.oCurrentOpenQuote.QuotationID;
                                if (m_alDownloadQuotes.Contains(QuoteID)) {
                                    bQuotesOpened = true;
                                    alOpenQuoteNumbers.Add(cq.oCurrentOpenQuote.QuoteNumber);
                                }
                            }

                            if (bQuotesOpened) {
                                // Joins the collected numbers with ", ". For example, open quotes
                                // 1001 and 1002 produce "1001, 1002", which is appended to the
                                // warning text.
                                bool bFirst = true;
                                string sTemp = "";
                                foreach (string sQuoteNumber in alOpenQuoteNumbers) {
                                    if (!bFirst) {
                                        sTemp += ", ";
                                    }
                                    sTemp += sQuoteNumber;
                                    bFirst = false;
                                }

                                ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.TheFollowingQuoteSWillBeUpdatedByThisProcedureAndMustBeClosedToProceed + sTemp,  WeltaRia.CenterpointResources.Strings.Download);
                            }
                        }

                        bool bProceed = false;
                        // bProceed stays false whenever a listed quote is open. Nothing is queued,
                        // and the user has to close those quotes and run the update again.
                        if (!bQuotesOpened) {
                            if (onLoginSecurity) {
                                bProceed = true;
                            } else if (updateMode == ReasonForLocalDownloadMessage.QuoteShell) {
                                // For quote shells the user picks from m_oDownloadQuoteShells,
                                // which the shell search filled. On Yes, the dialog's
                                // DownloadQuotes replaces the found list, so only the chosen ids
                                // are queued.
                                FormQuoteShellDownload oDownload = new FormQuoteShellDownload(m_oDownloadQuoteShells, AppObject.AppConfig.QuoteShellDownloadCountdown);
                                if (oDownload.ShowDialog(this) == DialogResult.Yes) {
                                    m_alDownloadQuotes = oDownload.DownloadQuotes;
                                    bProceed = true;
                                }
                                oDownload.Close();
                                oDownload.Dispose();
                                oDownload = null;
                            } else {
                                // The count is placed in front of the prompt text. For example, 3
                                // ids give "3" followed by the ItemsFoundBeginImport text.
                                if (ZALDETIABox.Show(m_alDownloadQuotes.Count + WeltaRia.CenterpointResources.Strings.ItemsFoundBeginImport, WeltaRia.CenterpointResources.Strings.Download, MessageBoxButtons.YesNo) == DialogResult.Yes) {
                                    bProceed = true;
                                }
                            }
                        }

                        if (bProceed) {
                            List<ZALDETIA.CommonLibrary.Message> messageList = new List<ZALDETIA.CommonLibrary.Message>();
                            // Each id is marked as downloaded in the project tree for this mode
                            // and gets its own download message. Only change-order mode sets
                            // forceunordered, and overwrite and force-all-lines are always false
                            // here.
                            foreach (Guid QuoteID in m_alDownloadQuotes) {
                                projectControl1.MarkAsDownloadedForFolder(QuoteID, updateMode);
                                messageList.Add(CreateImportQuoteMessageForPMT(updateMode == ReasonForLocalDownloadMessage.PendingChangeOrder, QuoteID, updateMode, false, false));
                            }
                            //Add Finish Message
                            messageList.Add(CreateFinishedUpdateMessage(updateMode));
                            // The finishing message was added after every download message, and
                            // the whole batch is written in one SaveMessages call through the
                            // local data access wrapper.
                            var msgList = new DaltaRix.LocalDataAccess(AppObject.LocalDataAccess);
                            msgList.SaveMessages(messageList);
                            lRetVal = true;
                        } 
                    } else if (!onLoginSecurity) {
                        if (updateMode == ReasonForLocalDownloadMessage.QuoteShell && AppObject.AppConfig.ShowQuoteShellFolder) {
                            ZALDETIATimedMessageBox.Show(WeltaRia.CenterpointResources.Strings.NothingFoundToImport
                                , WeltaRia.CenterpointResources.Strings.Download
                                , AppObject.AppConfig.QuoteShellDownloadCountdown);
                        } else {
                            ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.NothingFoundToImport
                                , WeltaRia.CenterpointResources.Strings.Download
                            );
                        }
                    }
                    // Empties the shared list on every Yes path, whether or not anything was
                    // queued, so ids from this run are not seen by a later one.
                    m_alDownloadQuotes.Clear();
                }
            } else {
                // With no network, the user is told to try later, except on the silent login path.
                if (!onLoginSecurity) {
                    ZALDETIABox.Show(WeltaRia.CenterpointResources.Strings.ConnectionToServerNotFoundTryAgainLater
                    , WeltaRia.CenterpointResources.Strings.Download);
                }
            }

            return lRetVal;
        }
        /// <summary>
        /// BackgroundWorker handler that refreshes the quote shell folder through the project
        /// control. It runs on the worker's thread, not the UI thread.
        /// </summary>
        private void bw_DoWork(object sender, System.ComponentModel.DoWorkEventArgs e) {
            projectControl1.UpdateQuoteShellFolderOnLogin();
        }
        /// <summary>
        /// Cancels a queued folder update. It deletes local messages whose reason code equals the
        /// mode's integer value, which is the value both message builders store in
        /// ReasonForLocalDL. The download messages and the finishing message for that mode
        /// therefore go together.
        /// </summary>
        private void CancelProjectTreeFolderUpdate(ReasonForLocalDownloadMessage updateMode) {
            int reasonForLocalDL = (int)updateMode;
            var msgList = new DaltaRix.LocalDataAccess(AppObject.LocalDataAccess);
            msgList.DeleteLocalMessagesWithReasonCode(reasonForLocalDL);
        }
        /// <summary>
        /// Builds a locally issued background download message for one quote. For a change order
        /// the text is shaped like &lt;ZALDETIAMessage
        /// type="downloadquote"&gt;&lt;messagedata&gt;&lt;quoteid&gt;guid&lt;/quoteid&gt;&lt;forceunordered&gt;True&lt;/forceunordered&gt;&lt;/messagedata&gt;&lt;backgroundprocessing&gt;true&lt;/backgroundprocessing&gt;&lt;displaymessagetouser&gt;false&lt;/displaymessagetouser&gt;&lt;/ZALDETIAMessage&gt;.
        /// </summary>
        private ZALDETIA.CommonLibrary.Message CreateImportQuoteMessageForPMT(bool forceUnOrderedFlag, Guid quoteID, ReasonForLocalDownloadMessage mode, bool overWriteLocalQuote, bool forceDownloadAllLines) {
            ZALDETIA.CommonLibrary.Message message = new ZALDETIA.CommonLibrary.Message();
            StringBuilder sb = new StringBuilder();
            // The writer fills sb, and the text is read only after the using block has closed the
            // writer. XmlSettingHelper supplies the output settings.
            using (XmlWriter wr = XmlWriter.Create(sb, XmlSettingHelper.GetSettings())) {
                wr.WriteStartElement("ZALDETIAMessage");
                wr.WriteAttributeString("type", "downloadquote");
                wr.WriteStartElement("messagedata");

                wr.WriteStartElement("quoteid");
                wr.WriteString(quoteID.ToString());
                wr.WriteEndElement();
                // bool.ToString writes "True" or "False", so readers of this element see
                // capitalised values.
                wr.WriteStartElement("forceunordered");
                wr.WriteString(forceUnOrderedFlag.ToString());
                wr.WriteEndElement();

                // The forcedownloadalllines element is written only when requested. Otherwise it
                // is absent rather than False.
                if (forceDownloadAllLines) {
                    wr.WriteElementString("forcedownloadalllines", bool.TrueString);
                }

                // Closes messagedata. The backgroundprocessing and displaymessagetouser elements
                // are siblings of it under the root element.
                wr.WriteEndElement();
                wr.WriteStartElement("backgroundprocessing");
                wr.WriteString("true");
                wr.WriteEndElement();

                wr.WriteStartElement("displaymessagetouser");
                wr.WriteString("false");
                wr.WriteEndElement();
                wr.WriteEndElement();
                wr.Flush();
                wr.Close();
            }

            // The machine id comes from local data access, and the user id comes from the
            // logged-in user. A new MessageID is generated for every call, so two messages for the
            // same quote stay distinct.
            message.MachineID = AppObject.LocalDataAccess.GetMID();
            message.QuoteID = quoteID;
            message.UserID = AppObject.User.UserID;
            message.MessageID = Guid.NewGuid();
            message.MessageText = sb.ToString();
            message.MessageName = "";
            message.MessageDate = DateTime.Now;
            // These flags repeat the XML values: background processing on, nothing displayed to
            // the user, not yet read, finished or failed.
            message.DisplayMessageToUser = false;
            message.MessageRead = false;
            message.ProcessingFinished = false;
            message.ErrorOccurred = false;
            message.BackGroundProcessing = true;
            message.LocallyIssued = true;
            // The mode is stored as its integer value, and CancelProjectTreeFolderUpdate matches
            // on that same value.
            message.ReasonForLocalDL = (int)mode;
            // Only this flag carries the overwrite choice; the XML has no element for it.
            message.OverWriteLocalQuote = overWriteLocalQuote;

            return message;
        }
        /// <summary>
        /// Builds the marker that closes a batch. It has a root element with type
        /// finishedlocalupdate, no messagedata, and Guid.Empty as the quote, but it carries the
        /// same mode code as the batch it ends.
        /// </summary>
        private ZALDETIA.CommonLibrary.Message CreateFinishedUpdateMessage(ReasonForLocalDownloadMessage oMode) {
            ZALDETIA.CommonLibrary.Message message = new ZALDETIA.CommonLibrary.Message();
            StringBuilder sb = new StringBuilder();
            // The writer is flushed and closed explicitly before sb is read.
            XmlWriter wr = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            wr.WriteStartElement("ZALDETIAMessage");
            wr.WriteAttributeString("type", "finishedlocalupdate");
            wr.WriteEndElement();

            wr.Flush();
            wr.Close();

            message.MachineID = AppObject.LocalDataAccess.GetMID();
            message.QuoteID = Guid.Empty;
            message.UserID = AppObject.User.UserID;
            message.MessageID = Guid.NewGuid();
            message.MessageText = sb.ToString();
            message.MessageName = "";
            message.MessageDate = DateTime.Now;
            message.DisplayMessageToUser = false;
            message.MessageRead = false;
            message.ProcessingFinished = false;
            message.ErrorOccurred = false;
            message.BackGroundProcessing = true;
            message.LocallyIssued = true; //the message to finish is never sent to the server!!
            message.ReasonForLocalDL = (int)oMode;
            return message;
        }
        #region SearchThreads
        /// <summary>
        /// Searches the server for contracted quotes flagged for a project tree update. The first
        /// field of each result row is parsed as the quote Guid.
        /// </summary>
        private void SearchForContractedQuotesThread() {
            BaseAdvancedSearch oSearch;
            oSearch = CreateSearchObject();
            oSearch.UseWebService = true;
            oSearch.SearchObject.Set("Status", Convert.ToInt32(QuoteStatus.Contracted).ToString());
            oSearch.SearchObject.Set("UpdatingProjectTree", "1");
            SearchResult srSearchResult = oSearch.DoSearch();
            if (srSearchResult.SearchResultList.Count > 0) {
                foreach (FieldCollection fc in srSearchResult.SearchResultList) {
                    Field f = fc.FieldsList[0];
                    Guid QuoteID = new Guid(f.Value);
                    // Both times start at MinValue before the lookups. A quote is added only when
                    // the remote time is strictly later: a remote 10:05 against a local 10:00 is
                    // added, and equal times are skipped.
                    DateTime lastUpdatedRemote = DateTime.MinValue;
                    DateTime lastUpdatedLocal = DateTime.MinValue;
                    AppObject.RemoteDataAccess.GetQuoteLastUpdated(QuoteID, ref lastUpdatedRemote);
                    lastUpdatedLocal = AppObject.LocalDataAccess.GetLastUpdateTime(QuoteID);
                    if (lastUpdatedRemote > lastUpdatedLocal)
                        m_alDownloadQuotes.Add(QuoteID);
                }
            }
        }
        /// <summary>
        /// Same pattern as the contracted search, for pending quotes. It adds the
        /// HasNoManufacturerLines filter set to false.
        /// </summary>
        private void SearchForPendingQuotesThread() {
            BaseAdvancedSearch oSearch;
            oSearch = CreateSearchObject();
            oSearch.UseWebService = true;
            oSearch.SearchObject.Set("Status", Convert.ToInt32(QuoteStatus.Pending).ToString());
            oSearch.SearchObject.Set("UpdatingProjectTree", "1");
            oSearch.SearchObject.Set("HasNoManufacturerLines", "false");
            SearchResult srSearchResult = oSearch.DoSearch();
            if (srSearchResult.SearchResultList.Count > 0) {
                foreach (FieldCollection fc in srSearchResult.SearchResultList) {
                    Field f = fc.FieldsList[0];
                    Guid QuoteID = new Guid(f.Value);
                    DateTime lastUpdatedRemote = DateTime.MinValue;
                    DateTime lastUpdatedLocal = DateTime.MinValue;
                    AppObject.RemoteDataAccess.GetQuoteLastUpdated(QuoteID, ref lastUpdatedRemote);
                    lastUpdatedLocal = AppObject.LocalDataAccess.GetLastUpdateTime(QuoteID);
                    if (lastUpdatedRemote > lastUpdatedLocal)
                        m_alDownloadQuotes.Add(QuoteID);
                }
            }
        }
        /// <summary>
        /// Besides collecting ids, this rebuilds m_oDownloadQuoteShells with number, project name
        /// and quote name from result columns 1, 7 and 6. That list feeds the selection dialog in
        /// DownloadAllQuotesForFolderUpdate.
        /// </summary>
        private void SearchForQuoteShellsThread() {
            BaseAdvancedSearch oSearch;
            oSearch = CreateSearchObject();
            oSearch.UseWebService = true;
            oSearch.SearchObject.Set("QuoteShell", "true");
            // The search is limited to quote shells of the logged-in user.
            oSearch.SearchObject.Set("UserId", AppObject.User.UserID.ToString());
            oSearch.SearchObject.Set("UpdatingProjectTree", "1");
            // Cleared before searching so the dialog shows only this run's shells, even when
            // nothing is found.
            m_oDownloadQuoteShells.Clear();
            SearchResult srSearchResult = oSearch.DoSearch();
            if (srSearchResult.SearchResultList.Count > 0) {
                foreach (FieldCollection fc in srSearchResult.SearchResultList) {
                    Field fID = fc.FieldsList[0];
                    string sNumber = fc.FieldsList[1].Value;
                    string sProjectName = fc.FieldsList[7].Value; //7
                    string sQuoteName = fc.FieldsList[6].Value; //6
                    Guid QuoteID = new Guid(fID.Value);
                    DateTime lastUpdatedRemote = DateTime.MinValue;
                    DateTime lastUpdatedLocal = DateTime.MinValue;
                    AppObject.RemoteDataAccess.GetQuoteLastUpdated(QuoteID, ref lastUpdatedRemote);
                    lastUpdatedLocal = AppObject.LocalDataAccess.GetLastUpdateTime(QuoteID);
                    // The id list and the shell list receive entries together, so both hold the
                    // same quotes in the same order.
                    if (lastUpdatedRemote > lastUpdatedLocal) {
                        m_alDownloadQuotes.Add(QuoteID);
                        m_oDownloadQuoteShells.Add(new QuoteDownload(QuoteID, sNumber, sProjectName, sQuoteName));
                    }
                }
            }
        }
        /// <summary>
        /// Collects change orders that still have unordered lines and whose earliest LRD is no
        /// earlier than today, then applies the same newer-on-server test.
        /// </summary>
        private void SearchForPendingChangeOrdersThread() {
            BaseAdvancedSearch oSearch;
            oSearch = CreateSearchObject();
            oSearch.UseWebService = true;
            oSearch.SearchObject.Set("Status", Convert.ToInt32(QuoteStatus.ChangeOrder).ToString());  //the pending status should never be used here, LRD check handles it.
            oSearch.SearchObject.Set("HasLinesThatHaveNotBeenOrdered", "true");
            // Today's date is formatted as four-digit year, month and day with hyphens, using the
            // invariant culture so the filter text does not depend on the machine locale.
            oSearch.SearchObject.Set("EarliestLRD", DateTime.Today.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture));
            oSearch.SearchObject.Set("UpdatingProjectTree", "1");
            SearchResult srSearchResult = oSearch.DoSearch();
            if (srSearchResult.SearchResultList.Count > 0) {
                foreach (FieldCollection fc in srSearchResult.SearchResultList) {
                    Field f = fc.FieldsList[0];
                    Guid QuoteID = new Guid(f.Value);
                    DateTime lastUpdatedRemote = DateTime.MinValue;
                    DateTime lastUpdatedLocal = DateTime.MinValue;
                    AppObject.RemoteDataAccess.GetQuoteLastUpdated(QuoteID, ref lastUpdatedRemote);
                    lastUpdatedLocal = AppObject.LocalDataAccess.GetLastUpdateTime(QuoteID);
                    if (lastUpdatedRemote > lastUpdatedLocal)
                        m_alDownloadQuotes.Add(QuoteID);
                }
            }
        }
        #endregion SearchThreads
        /// <summary>
        /// Each call builds a new search object. It uses the user id, the manufacturer flag and its
        /// negation, and the four configured remote servers in order with the quote service.
        /// Initialize is called after the web service is set up.
        /// </summary>
        private BaseAdvancedSearch CreateSearchObject() {
            BaseAdvancedSearch m_oSearch = new BaseAdvancedSearch(AppObject.User.UserID, AppObject.User.Manufacturer, !AppObject.User.Manufacturer, AppObject.DataAccess, AppObject);
            ArrayList salRemoteServers = new ArrayList();
            salRemoteServers.Add(AppObject.AppConfig.RemoteServer1);
            salRemoteServers.Add(AppObject.AppConfig.RemoteServer2);
            salRemoteServers.Add(AppObject.AppConfig.RemoteServer3);
            salRemoteServers.Add(AppObject.AppConfig.RemoteServer4);
            m_oSearch.InitializeWebService(salRemoteServers, AppObject.AppConfig.QuoteService);
            m_oSearch.Initialize();
            return m_oSearch;
        }
        /// <summary>
        /// Opens the installer dialog unless a new application version is flagged, in which case
        /// OptionDisabled is shown instead.
        /// </summary>
        private void menuItemInstaller_Click(object sender, System.EventArgs e) {
            if (AppObject.NewApplicationVersion) {
                OptionDisabled();
                return;
            }
            System.Drawing.Icon oIcon;
            // Uses the already loaded icon when present; otherwise it builds one from the
            // ApplicationIcon config value.
            if (AppObject.AppConfig.ApplicationIconActual != null) {
                oIcon = AppObject.AppConfig.ApplicationIconActual;
            } else {
                oIcon = new System.Drawing.Icon(AppObject.AppConfig.ApplicationIcon);
            }
            FormInstaller oInstaller = new FormInstaller(AppObject, oIcon);
            oInstaller.ShowDialog(this);
        }
        /// <summary>
        /// Closes the current quote first if one is loaded, and the credit runs only if that close
        /// succeeds. Both quotes passed in are unlocked afterwards whatever the outcome, so this
        /// handler releases the locks it receives.
        /// </summary>
        private void OnProjectControlCreditClick(clsQuotation oParentQuote, clsQuotation oCreditQuote) {
            bool bClose = true;
            if (m_oQuoteControl.CurrentQuote != null)
            {
                bClose = Current_CloseQuote();
            }

            if (bClose)
            {
                CreditSelectedQuote(ref oParentQuote, ref oCreditQuote, null);
            }

            // unlock quote(s)
            if (oParentQuote != null)
            {
                AppObject.DataAccess.UnlockQuote(oParentQuote.QuotationID, AppObject.DataAccess.UserID);
            }
            if (oCreditQuote != null)
            {
                AppObject.DataAccess.UnlockQuote(oCreditQuote.QuotationID, AppObject.DataAccess.UserID);
            }
        }
        /// <summary>
        /// Rules for crediting: neither quote may be open in this form, the parent must be an
        /// ordinary quote (None), and an existing child must be a Credit. A Return child gets its own message that
        /// points to crediting the order. Any refusal returns false.
        /// </summary>
        private bool CreditSelectedQuote(ref clsQuotation oParentQuote, ref clsQuotation oCreditQuote, List<Guid> HiddenLineIDs) {
            // m_oCQ is keyed by quotation id. A parent or credit that is still open stops the
            // credit before any type check.
            if ((oParentQuote != null && m_oCQ.ContainsKey(oParentQuote.QuotationID)) || (oCreditQuote != null && m_oCQ.ContainsKey(oCreditQuote.QuotationID)))
            {
                MessageBox.Show(this, WeltaRia.CenterpointResources.Strings.CloseTheCurrentQuoteFirst, this.Text);
                return false;
            }

            if (oParentQuote != null)
            {
                // Only a parent whose ChildType is None can be credited. A null parent skips this
                // check.
                if (oParentQuote.ChildType != ChildQuoteTypes.None)
                {
                    MessageBox.Show(this, WeltaRia.CenterpointResources.Strings.ThisTypeOfQuoteMayNotBeCredited, Text);
                    return false;
                }
            }

            if (oCreditQuote != null)
            {
                // Return is tested before the general Credit test so that a return gets its
                // specific message rather than the generic refusal.
                if (oCreditQuote.ChildType == ChildQuoteTypes.Return)
                {
                    MessageBox.Show(this, WeltaRia.CenterpointResources.Strings.YouCanNotCreditAReturnDirectlyCreditTheOrderInstead, Text);
                    return false;
                }
                if (oCreditQuote.ChildType != ChildQuoteTypes.Credit)
                {
                    MessageBox.Show(this, WeltaRia.CenterpointResources.Strings.ThisTypeOfQuoteMayNotBeCredited, Text);
                    return false;
                }
            }

            // A null credit quote reaches this call unchanged, and OpenCreditOrReturn receives the
            // Credit type with both refs and any hidden line ids.
            return OpenCreditOrReturn(ChildQuoteTypes.Credit, ref oParentQuote, ref oCreditQuote, HiddenLineIDs);
        }
        private void OnProjectControlReturnClick(clsQuotation oParentQuote, clsQuotation oReturnQuote) {
            // Unlike the credit handler, this always calls Current_CloseQuote with the parent
            // quote, and it does not first check for a loaded current quote.
            if (Current_CloseQuote(false, false, oParentQuote)) 
            {
                // Runs only when the close succeeded. The unlocks below run in every case.
                ReturnSelectedQuote(ref oParentQuote, ref oReturnQuote, null);
            }

            // unlock quote(s)
            if (oParentQuote != null)
            {
                AppObject.DataAccess.UnlockQuote(oParentQuote.QuotationID, AppObject.DataAccess.UserID);
            }
            if (oReturnQuote != null)
            {
                AppObject.DataAccess.UnlockQuote(oReturnQuote.QuotationID, AppObject.DataAccess.UserID);
            }
        }
        /// <summary>
        /// Rules for returns: the parent must be an ordinary quote (None), and an existing child must
        /// be a Return. A Credit child gets its own message. A null quote skips its check.
        /// </summary>
        private bool ReturnSelectedQuote(ref clsQuotation oParentQuote, ref clsQuotation oReturnQuote, List<Guid> HiddenLineIDs) {
            // Unlike crediting, returns do not check m_oCQ for open quotes. Only the parent and
            // child types are tested.
            if (oParentQuote != null)
            {
                if (oParentQuote.ChildType != ChildQuoteTypes.None)
                {
                    MessageBox.Show(this, WeltaRia.CenterpointResources.Strings.ThisTypeOfQuoteMayNotBeReturned, Text);
                    return false;
                }
            }

            if (oReturnQuote != null)
            {
                // Credit is tested first so that a credit gets its own message before the generic
                // refusal.
                if (oReturnQuote.ChildType == ChildQuoteTypes.Credit)
                {
                    MessageBox.Show(this, WeltaRia.CenterpointResources.Strings.CreditsMayNotBeReturned, Text);
                    return false;
                }
                if (oReturnQuote.ChildType != ChildQuoteTypes.Return)
                {
                    MessageBox.Show(this, WeltaRia.CenterpointResources.Strings.ThisTypeOfQuoteMayNotBeReturned, Text);
                    return false;
                }
            }

            return OpenCreditOrReturn(ChildQuoteTypes.Return, ref oParentQuote, ref oReturnQuote, HiddenLineIDs);
        }
        /// <summary>
        /// Starts a credit from the menu. It is refused while the application is disabled and stops
        /// if any open quote fails to close. The BeforeLoadCreditMemo programming point can cancel,
        /// supply the quotes and hidden line ids, or ask for the project tree selection to be used.
        /// </summary>
        private void LoadCredit() {
            if (AppObject.ApplicationDisabled) {
                OptionDisabled();
                return;
            }
            if (!CloseAllOpenQuotes()) {
                return;
            }
            clsQuotation ParentQuote = null;
            clsQuotation ChildQuote = null;
            List<Guid> HiddenLineIDs = null;
            bool bSearchForQuotes;
            if (!m_oProgrammingPoints.BeforeLoadCreditMemo(ref ParentQuote, ref ChildQuote, this, oSQO, ref HiddenLineIDs, AppObject, out bSearchForQuotes)) {
                return;
            }
            if (bSearchForQuotes) {
                // A selected child that is not a Credit is unlocked and dropped.
                // CreditSelectedQuote then sees only the parent, and OpenCreditOrReturn is given a
                // null credit.
                if (projectControl1.GetSelectedParentChildQuote(out ParentQuote, out ChildQuote) && ChildQuote != null && ChildQuote.ChildType != ChildQuoteTypes.Credit) {
                    AppObject.DataAccess.UnlockQuote(ChildQuote.QuotationID, AppObject.DataAccess.UserID);
                    ChildQuote = null;
                }
            }
            // AfterLoadCreditMemo is always called after the attempt, with cancelled set when any
            // rule refused the credit.
            bool cancelled = !CreditSelectedQuote(ref ParentQuote, ref ChildQuote, HiddenLineIDs);
            m_oProgrammingPoints.AfterLoadCreditMemo(ref ParentQuote, ref ChildQuote, oSQO, AppObject, cancelled);

            // unlock quote(s)
            if (ParentQuote != null)
            {
                AppObject.DataAccess.UnlockQuote(ParentQuote.QuotationID, AppObject.DataAccess.UserID);
            }
            if (ChildQuote != null)
            {
                AppObject.DataAccess.UnlockQuote(ChildQuote.QuotationID, AppObject.DataAccess.UserID);
            }
        }
        /// <summary>
        /// Starts a return from the menu with the same disabled and close-all checks, and
        /// BeforeLoadReturn as its programming point.
        /// </summary>
        private void LoadReturn() {
            if (AppObject.ApplicationDisabled) {
                OptionDisabled();
                return;
            }
            if (!CloseAllOpenQuotes()) {
                return;
            }
            clsQuotation ParentQuote = null;
            clsQuotation ChildQuote = null;
            List<Guid> HiddenLineIDs = null;
            bool bSearchForQuotes;
            bool bShouldMoveOn = false;
            if (!m_oProgrammingPoints.BeforeLoadReturn(ref ParentQuote, ref ChildQuote, this, oSQO, ref HiddenLineIDs, AppObject, out bSearchForQuotes)) {
                return;
            }
            if (bSearchForQuotes) {
                // The project tree selection is used first. Without a selection the user searches
                // for a quote. A failed load ends the method, and no pick opens a new Return quote
                // and ends without AfterLoadReturn.
                if (projectControl1.GetSelectedParentChildQuote(out ParentQuote, out ChildQuote)) {
                    bShouldMoveOn = true;
                } else {
                    Guid QuoteID = Guid.Empty;
                    SearchForQuoteNeedingService(out QuoteID, false, QuoteSearchContext.LoadReturn);
                    if (QuoteID != Guid.Empty) {
                        if (LoadReturnQuotes(out ParentQuote, out ChildQuote, QuoteID)) {
                            bShouldMoveOn = true;
                        } else {
                            return;
                        }
                    } else {
                        Current_NewQuote(AppObject.AppConfig.DefaultProjectName, AppObject.AppConfig.DefaultQuoteName, false, ChildQuoteTypes.Return, Guid.Empty, true, Guid.Empty);
                        return;
                    }
                }
                // As with credits, a child that is not a Return is unlocked and dropped before the
                // rule checks.
                if (bShouldMoveOn && ChildQuote != null && ChildQuote.ChildType != ChildQuoteTypes.Return) {
                    AppObject.DataAccess.UnlockQuote(ChildQuote.QuotationID, AppObject.DataAccess.UserID);
                    ChildQuote = null;
                }
            }

            // AfterLoadReturn receives cancelled set whenever ReturnSelectedQuote refused or
            // failed. Both quotes are then unlocked.
            bool cancelled = !ReturnSelectedQuote(ref ParentQuote, ref ChildQuote, HiddenLineIDs);
            m_oProgrammingPoints.AfterLoadReturn(ref ParentQuote, ref ChildQuote, oSQO, AppObject, cancelled);

            // unlock quote(s)
            if (ParentQuote!=null)
            {
                AppObject.DataAccess.UnlockQuote(ParentQuote.QuotationID, AppObject.DataAccess.UserID);
            }
            if (ChildQuote!=null)
            {
                AppObject.DataAccess.UnlockQuote(ChildQuote.QuotationID, AppObject.DataAccess.UserID);
            }
        }
        /// <summary>
        /// Loads the chosen quote. A Return becomes the child, and its first parent relationship
        /// supplies the parent. Any other quote becomes the parent, and ChildQuote stays the new
        /// clsQuotation created at the start.
        /// </summary>
        private bool LoadReturnQuotes(out clsQuotation ParentQuote, out clsQuotation ChildQuote, Guid SelectedQuoteID) {
            ParentQuote = new clsQuotation();
            ChildQuote = new clsQuotation();
            // LoadQuote returning null means nothing was loaded, so there is nothing to unlock and
            // the method returns false.
            var quote = oSQO.LoadQuote(SelectedQuoteID, true, false, AppObject.AppConfig.ApplicationName, false);
            if (quote == null) {
                return false;
            }

            if (quote.ChildType == ChildQuoteTypes.Return) {
                ChildQuote = quote;

                // A return with no parent relationship is unlocked and rejected. If the first
                // parent id is Guid.Empty, ParentQuote stays the blank object and the method still
                // returns true.
                if (quote.ParentQuotes.Count > 0) {
                    Guid ParentQuoteID = ((QuoteRelationShip)quote.ParentQuotes[0]).ParentID;
                    if (ParentQuoteID != Guid.Empty) {
                        ParentQuote = oSQO.LoadQuote(ParentQuoteID, true, false, AppObject.AppConfig.ApplicationName, false);
                        // On failure the already loaded return is unlocked through
                        // DataAccess before returning false.
                        if (ParentQuote == null) {
                            AppObject.DataAccess.UnlockQuote(ChildQuote.QuotationID, AppObject.DataAccess.UserID);
                            return false;
                        }
                    }
                } else {
                    AppObject.DataAccess.UnlockQuote(ChildQuote.QuotationID, AppObject.DataAccess.UserID);
                    return false;
                }
            } else {
                ParentQuote = quote;
            }

            return true;
        }
    }
}
