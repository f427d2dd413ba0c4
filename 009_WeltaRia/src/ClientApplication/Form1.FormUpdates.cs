/*
 * Refreshes the main form after quote changes and runs the quote actions started from the project
 * tree: cancel, uncancel, delete, open, clear error and follow-up flags. The update methods
 * rebuild the open-quote list in th, show the quote with its read-only state, and redraw the
 * toolbar, the title bar (an HTML template or plain text) and the project tree. The shared state
 * is m_oCQ, which holds the open quotes keyed by QuotationID, along with m_oQuoteControl and
 * projectControl1. Title bar and start page paths are worked out once and cached. Encrypted files
 * are decrypted to temp files, and those files are listed in m_oTempFiles.
 */
using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Constants;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.TerminalServer;
using DorroTo;
using ZALDETIA.HelperClasses;
using ZALDETIA.HelperClasses.Resources;
using ZALDETIA.IDataAccess;
using static WeltaRia.IConfigurator;
using WeltaRia.ProgrammingPoints;
using WeltaRia.ThreadManager;
using WeltaRia.VersionInfo;
using WeltaRia.WebCommon.Encryption;
using WeltaRia.CenterpointResources;
using System.Linq;
using Strings = WeltaRia.CenterpointResources.Strings;

namespace WeltaRia.ClientApplication {
    public partial class Form1 : Form {

        #region Form Updates
        /// <summary>
        /// Redraws using the user's preferred start tab.
        /// </summary>
        private void Form_UpdateTheWorld(clsQuotation oQuote) {
            Form_UpdateTheWorld(oQuote, AppObject.User.ApplicationPreferences.DefaultStartTab);
        }
        /// <summary>
        /// Redraws the form around one quote. A null TabToDisplay is passed through to DisplayQuote
        /// unchanged.
        /// </summary>
        private void Form_UpdateTheWorld(clsQuotation oQuote, QuoteTabs? TabToDisplay) {
            // If no quote is given, the start page is hidden and neither workflow queue is on, the
            // current quote is shown instead, since there is no start page to fall back to.
            if (null == oQuote && AppObject.AppConfig.HideStartPageTab && !AppObject.AppConfig.EnableWFQ && !AppObject.AppConfig.EnableCustomProcessWF) {
                oQuote = m_oQuoteControl.CurrentQuote;
            }
            // Rebuilds th's list: every open quote except the one passed in, then that quote last.
            // It is added even when it is null.
            if(th != null)
            {
                var openQuotes = m_oCQ.Values;
                th.ClearQuoteLists();
                foreach(var opq in openQuotes)
                {
                    // The null check comes first so a null oQuote never has its QuotationID read.
                    if (oQuote == null || opq.oCurrentOpenQuote.QuotationID != oQuote.QuotationID)
                    {
                        th.AddOpenQuote(opq.oCurrentOpenQuote);
                    }
                }
                th.AddOpenQuote(oQuote);
            }
            if (oQuote != null) {
                // Stays false for a quote that is not in m_oCQ.
                bool fIsReadOnly = false;
                if (m_oCQ.ContainsKey(oQuote.QuotationID)) {
                    // A quote is read-only if it is flagged read-only or checked out by someone
                    // else, unless the user holds ModifyReadOnlyQuotes. Templates are always
                    // read-only. Example: ReadOnly true and the right granted gives (true &&
                    // false) || false = false, so it is editable. A template gives true whatever
                    // the rights.
                    fIsReadOnly = ((oQuote.ReadOnly || m_oCQ[oQuote.QuotationID].eOpenedLockStatus == OpenedLockStatus.CheckedOutByOther) && !AppObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
                                  || oQuote.Status == QuoteStatus.QuoteTemplate;
                }
                m_oQuoteControl.DisplayQuote(oQuote.QuotationID, TabToDisplay, m_bOpenFromOrderHoldForm, fIsReadOnly);
            }
            // mbUpdatePricing is a one-shot flag. It is cleared even when there is no quote to
            // reprice.
            if (mbUpdatePricing) {
                if (oQuote != null) m_oQuoteControl.UpdatePricing(true, oQuote.QuotationID);
                mbUpdatePricing = false;
            }
            Current_UpdateToolbarButtons(oQuote);
            Form_UpdateQuoteTitleBar(oQuote);
            if (oQuote != null) {
                // ShowLines is queued with BeginInvoke, so it runs after the current message has
                // been handled, once DisplayQuote and the title bar are done.
                m_oQuoteControl.BeginInvoke(new GuidDelegate(m_oQuoteControl.ShowLines), oQuote.QuotationID);
            }

        }
        /// <summary>
        /// Partial refresh: only the current quote's tree node is reloaded, or the whole tree if no
        /// quote is open.
        /// </summary>
        private void Form_UpdateTheUniverse() {
            Form_UpdateTheUniverse(false, false);
        }
        /// <summary>
        /// RefreshAll asks for a full reload of the project tree. DoNotRefreshAllNoMatterWhat
        /// blocks every full reload, in both branches. Example: (false, true) with no current quote
        /// reloads nothing in the tree.
        /// </summary>
        private void Form_UpdateTheUniverse(bool RefreshAll, bool DoNotRefreshAllNoMatterWhat) {
            // The status bar shows the customer-system name and role when that identity is in use,
            // and otherwise the login name and group.
            if (AppObject.AppConfig.UseCustomerSystemUserID)
            {
                toolStripStatusLabelUser.Text = AppObject.User.CustomerSystemUserFirstName + " " +
                                                AppObject.User.CustomerSystemUserLastName + " - " +
                                                AppObject.User.CustomerSystemUserRole;
            }
            else
            {
                toolStripStatusLabelUser.Text = AppObject.User.UserName + " - " + AppObject.DataAccess.GetGroupNameForUser(AppObject.User.UserID);
            }
            m_oQuoteControl.Update();
            if (m_oQuoteControl.CurrentQuote != null) {
                // The false argument is passed to SelectQuote the same way
                // OnFormErrorSelectedQuote passes true.
                projectControl1.SelectQuote(m_oQuoteControl.CurrentQuote.QuotationID, false);
            }
            //reload projects control
            if (RefreshAll) {
                if (!DoNotRefreshAllNoMatterWhat) projectControl1.UpdateMe();
            } else {
                if (m_oQuoteControl.CurrentQuote != null) {
                    projectControl1.UpdateQuote(m_oQuoteControl.CurrentQuote.QuotationID);
                } else if (!DoNotRefreshAllNoMatterWhat) projectControl1.UpdateMe();
            }
        }
        /// <summary>
        /// Builds the banner in this order: an optional "(ChildType) " prefix, an optional "Project
        /// - ", the quote name, " - UserQuoteNumber", then the shipping name or the customer name
        /// with an optional integration ID, then the template suffix. Example: no child type,
        /// project names shown, project P1, quote Q1, number 42, customer C1 gives "P1 - Q1 - 42 -
        /// C1".
        /// </summary>
        private void Form_UpdateQuoteTitleBar(clsQuotation oQuote) {
            // Stays null when there is no quote. The HTML branch replaces that with
            // Strings.Projects, while the text branch shows it as is.
            string BannerString = null;
            var CustomerName = string.Empty;
            var ProjectName = string.Empty;
            var QuoteName = string.Empty;
            var CSSUserFirstName = AppObject.User.CustomerSystemUserFirstName;
            var CSSUserLastName = AppObject.User.CustomerSystemUserLastName;
            // Both version strings are read from their files on every title bar update.
            var ProductVersionInfo = VersionInfoLogic.GetVersionInfoFromFile(
                GeneralConstants.APP_VERSION_FILE, false);

            var CustomProductVersionInfo = VersionInfoLogic.GetVersionInfoFromFile(
                ZALDETIA.CommonLibrary.Constants.GeneralConstants.CUSTOM_APP_VERSION_FILE, false);

            // Literal values for template placeholders that are replaced without HTML encoding.
            var hyphen = "-";
            var leftBracket = "(";
            var rightBracket = ")";
            
            if (oQuote != null) {
                // BannerString may still be null here. C# string concatenation treats null as
                // empty, so the later += and + steps work.
                if (oQuote.ChildType != ChildQuoteTypes.None) BannerString = "(" + oQuote.ChildType + ") ";
                if (AppObject.AppConfig.DisplayProjectNameOnTitleBar)
                {
                    BannerString = BannerString + oQuote.ProjectName + " - ";
                }

                BannerString += oQuote.QuotationName;
                ProjectName = oQuote.ProjectName;
                QuoteName = oQuote.QuotationName;

                if (!string.IsNullOrEmpty(oQuote.UserQuoteNumber))
                    BannerString += " - " + oQuote.UserQuoteNumber;
                // The shipping name and the customer name are alternatives. The customer segment
                // is skipped when the shipping name is shown.
                if (AppObject.AppConfig.ShowShippingNameOnQuoteTitleBar)
                    BannerString += " - " + m_sShippingName;
                else
                {
                    var tmpclientid = oQuote.ClientID;
                    AppObject.DataAccess.GetClientIntegrationID(tmpclientid);
                    // A Guid.Empty client means no customer is attached, so no customer segment is
                    // added.
                    if (tmpclientid != Guid.Empty)
                    {
                        CustomerName = AppObject.DataAccess.GetClientName(tmpclientid);
                        if (!string.IsNullOrEmpty(CustomerName))
                        {
                            BannerString += " - " + CustomerName;

                            // The integration ID is added only after a non-empty customer name and
                            // only when configured. It goes in parentheses.
                            if (AppObject.AppConfig.ShowClientIntegrationIDOnQuoteTitleBar)
                            {
                                var custProjectID = AppObject.DataAccess.GetClientIntegrationID(tmpclientid);
                                if (!string.IsNullOrEmpty(custProjectID))
                                    BannerString += " (" + custProjectID + ")";
                            }
                        }
                    }
                }
                // The template suffix needs templates turned on and a non-zero template ID. An
                // empty template name leaves the banner unchanged.
                if (AppObject != null && AppObject.AppConfig != null && AppObject.AppConfig.UseQuoteTemplates && oQuote.QuoteTemplateID != 0) {
                    var templateName = "";
                    templateName =  AppObject.DataAccess.GetTemplateNameByID(oQuote.QuoteTemplateID);
                    if (templateName != "")
                    {
                        BannerString = BannerString + " - From " + AppObject.AppConfig.SystemNameTemplateSingular + " - " + templateName;
                    }
                }

            }
            // HTML mode: the template is read from disk on every call, its placeholders are
            // filled, and the result is written to wb1.
            if (AppObject.AppConfig.HtmlTitleBar) {
                if (null == BannerString) BannerString = Strings.Projects;
                string filePath = null;
                try {
                    // HTMLTitleLock keeps the path lookup, the file read and the browser write
                    // together, so two updates cannot interleave their output.
                    lock (HTMLTitleLock) {
                        filePath = HtmlTitleBarPath;
                        var html = File.ReadAllText(filePath);
                        // Text that comes from quote or user data is HtmlEncoded. Version strings,
                        // fixed symbols, paths and the date are inserted raw.
                        var html1 = html.Replace("#INFO#", System.Net.WebUtility.HtmlEncode(BannerString));
                        // The customer-system placeholders are filled only in that mode. Otherwise
                        // any such tokens stay in the page as literal text.
                        if (AppObject.AppConfig.UseCustomerSystemUserID)
                        {
                            html1 = html1.Replace("#PROJECTNAME#", System.Net.WebUtility.HtmlEncode(ProjectName));
                            // The template has to spell this token exactly as #QUOTATONNAME# for
                            // it to be replaced.
                            html1 = html1.Replace("#QUOTATONNAME#", System.Net.WebUtility.HtmlEncode(QuoteName));
                            html1 = html1.Replace("#CUSTOMERSYSTEMUSERFIRSTNAME#", System.Net.WebUtility.HtmlEncode(CSSUserFirstName));
                            html1 = html1.Replace("#CUSTOMERSYSTEMUSERLASTNAME#", System.Net.WebUtility.HtmlEncode(CSSUserLastName));
                            html1 = html1.Replace("#PRODUCTVERSION#", ProductVersionInfo);
                            html1 = html1.Replace("#CUSTOMPRODUCTVERSION#", CustomProductVersionInfo);
                            html1 = html1.Replace("#HYPHEN#", hyphen);
                            html1 = html1.Replace("#LEFTBRACKET#", leftBracket);
                            html1 = html1.Replace("#RIGHTBRACKET#", rightBracket);
                            html1 = html1.Replace("#CLIENTNAME#", System.Net.WebUtility.HtmlEncode(AppObject.CustomerIntegrationStoreName));
                            html1 = html1.Replace("#CLIENTID#", System.Net.WebUtility.HtmlEncode(AppObject.CustomerIntegrationStoreNumber));
                        }
                        html1 = html1.Replace("#CPDIR#", sAppPath);
                        // #CSSCPDIR# gives the application path with forward slashes, for use in
                        // CSS or URLs. #CPDIR# keeps the backslashes.
                        html1 = html1.Replace("#CSSCPDIR#", sAppPath.Replace("\\", "/"));
                        html1 = html1.Replace("#DATE#", m_oProgrammingPoints.GetDate());
                        WriteToWebBrowserForHTMLTitleBar(html1, filePath);
                    }


                } catch (Exception) {

                    // A null filePath means the failure happened inside the HtmlTitleBarPath
                    // getter before a path was known, so the message points at the setting instead
                    // of a file.
                    if (filePath != null) WriteToWebBrowserForHTMLTitleBar("There is a problem with your HTML. Most likely the file is not correctly named/located/defined. You tried to load: " + filePath, filePath);
                    else WriteToWebBrowserForHTMLTitleBar("There is a problem with your HTML. Most likely the file is not correctly named/located/defined. Check the HtmlTitleBarPath configuration setting.", filePath);
                }
            }else
            {
                // Plain text mode. This can be null when no quote is shown.
                textControl1.DisplayText = BannerString;
            }
        }
        /// <summary>
        /// Writes HTML into the title bar browser. It can be called from any thread.
        /// </summary>
        private void WriteToWebBrowserForHTMLTitleBar (String Newhtml, string filePath)
        {
            try
            {
                // Off the UI thread, the call re-runs itself on the UI thread through Invoke, then
                // returns so the write is not done twice.
                if (wb1.InvokeRequired)
                {
                    wb1.Invoke(new Action<String, string>(WriteToWebBrowserForHTMLTitleBar), Newhtml, filePath);
                    return;
                }
                // OpenNew(true) replaces the whole document, so each write fully overwrites the
                // previous title bar.
                wb1.Document.OpenNew(true);
                wb1.Document.Write(Newhtml);
            }
            catch (Exception)
            {
                // On failure the page is replaced with an error text that names the file. This
                // fallback write has no catch of its own.
                wb1.Document.OpenNew(true);
                wb1.Document.Write("There is a problem with your HTML. Most likely the file is not correctly named/located/defined. You tried to load: " + filePath);
            }
        }
        /// <summary>
        /// Lazily resolves and caches the title bar template path, so the work is done once per
        /// form instance.
        /// </summary>
        private string HtmlTitleBarPath {
            get {
                if (null == m_sHtmlTitleBarPath) {
                    string sPath = sAppPath;
                    // DebugAppPath, when set, replaces the application folder as the base for the
                    // lookup.
                    if (!string.IsNullOrEmpty(AppObject.AppConfig.DebugAppPath)) {
                        sPath = AppObject.AppConfig.DebugAppPath;
                    }

                    string sHtmlTitlebarPath = AppObject.AppConfig.HtmlTitleBarPath;
                    // A configured name is used only if that file exists under the base. Otherwise
                    // the default titlebar.html is used, and its existence is not checked. A
                    // missing default shows up as a read failure in Form_UpdateQuoteTitleBar.
                    if (sHtmlTitlebarPath != null && !File.Exists(Path.Combine(sPath, sHtmlTitlebarPath)))
                        sHtmlTitlebarPath = null;
                    if (null == sHtmlTitlebarPath) {
                        sHtmlTitlebarPath = "titlebar.html";
                    }

                    string fullPath = System.IO.Path.Combine(sPath, sHtmlTitlebarPath);

                    // look at the full path, it might be encrypted
                    FENMEROEncryptedFile file;
                    FENMEROEncryptedHelper.LoadString(fullPath, out file);
                    // Encrypted templates are decrypted to a temp file, and the cache points at
                    // that copy. The path goes into m_oTempFiles so it can be cleaned up later.
                    if (file.Encrypted) {
                        fullPath = FENMEROEncryptedHelper.CreateTempFile(file);
                        m_oTempFiles.Add(fullPath);
                    }

                    // If anything above throws, the cache stays null and the lookup is tried again
                    // on the next call.
                    m_sHtmlTitleBarPath = fullPath;
                }
                return m_sHtmlTitleBarPath;
            }
        }

        /// <summary>
        /// Lazily resolves and caches the start page location, using the same base-folder and
        /// decryption steps as HtmlTitleBarPath.
        /// </summary>
        private string DefaultStartUrl
        {
            get {
                if (null == m_sStartUrl)
                {
                    string sPath = sAppPath;

                    if (!String.IsNullOrEmpty(AppObject.AppConfig.DebugAppPath))
                    {
                        sPath = AppObject.AppConfig.DebugAppPath;
                    }

                    string StartUrl;
                    StartUrl = AppObject.AppConfig.StartPage;
                    // With no StartPage configured, images\index.html is used if it exists, and
                    // otherwise images\start.mht.
                    if (StartUrl == null)
                    {
                        if (File.Exists(Path.Combine(sPath, "images\\index.html")))
                            StartUrl = "images\\index.html";
                        else
                            StartUrl = "images\\start.mht";
                    }

                    // The chosen file is resolved through the branding lookup before it is checked
                    // for encryption.
                    string sStartupAddr = AppObject.AppConfig.GetApplicationBrandingImagesFile(sPath, StartUrl);

                    // Any error is swallowed and m_sStartUrl stays null. The property then returns
                    // null, and the lookup runs again on the next read.
                    try
                    {
                        FENMEROEncryptedFile file;
                        FENMEROEncryptedHelper.LoadString(sStartupAddr, out file);

                        if (file.Encrypted)
                        {
                            sStartupAddr = FENMEROEncryptedHelper.CreateTempFile(file);
                            m_oTempFiles.Add(sStartupAddr);
                        }
                        m_sStartUrl = sStartupAddr;
                        // Do not delete the file at this point,
                        // it will be deleted when the application closes...
                    }
                    catch
                    {
                    }
                }
                return m_sStartUrl;
            }
        }


        #endregion
        #region Quotes

        // Return false if you should not reload the form1 quote tab
        private bool Form_SetQuoteCancelledStatus(Guid gQuoteID, CanceledStatus cancelledStatus) {
            // The wording defaults to Cancel. Only CanceledStatus.False switches it to Uncancel,
            // and it is used in every message below.
            string actionName = "Cancel";
            string actionCompletedName = "Canceled";
            if (cancelledStatus == CanceledStatus.False)
            {
                actionName = "Uncancel";
                actionCompletedName = "Uncanceled";
            }
            // The quote has to be open, because its in-memory copy and lock state are used from
            // here on.
            if (!m_oCQ.ContainsKey(gQuoteID)) {
                ZALDETIABox.Show(Strings.OpenTheQuoteBeforeTryingTo + actionName.ToLower() + Strings.It, actionName);
                return false;
            }
            CurrentQuote oCurrentOpenQuote = m_oCQ[gQuoteID];
            // When someone else has the quote checked out, cancelling is refused, but uncancelling
            // is allowed. The exception is a warranty order that started as a PO and is no longer
            // OrderUnsubmitted, which may still be cancelled.
            if (oCurrentOpenQuote.eOpenedLockStatus == OpenedLockStatus.CheckedOutByOther && cancelledStatus != CanceledStatus.False) //You can uncancel quote even if it's in read only mode
            {
                if (!(oCurrentOpenQuote.oCurrentOpenQuote.StartedAsPO && oCurrentOpenQuote.oCurrentOpenQuote.Status != QuoteStatus.OrderUnsubmitted && QuoteHelper.QuoteIsWarrantyOrder(oCurrentOpenQuote.oCurrentOpenQuote))) 
                {
                    ZALDETIABox.Show(Strings.ThisQuoteIsOpenedInReadOnlyModeAndCannotBe + actionCompletedName.ToLower() + ".", actionName);
                    return false;
                }
            }

            if (AppObject.ApplicationDisabled) {
                ZALDETIABox.Show(Strings.TheApplicationHasBeenDisabledThe + actionName.ToLower() + Strings.CannotOccur, actionName);
                return false;
            }

            clsQuotation oCurrentQuote = oCurrentOpenQuote.oCurrentOpenQuote;
            // Pulls in pending edits before the quote number is checked and the cancel runs.
            AppObject.GetQuoteDirtyData(oCurrentQuote);
         
            if (string.IsNullOrEmpty(oCurrentQuote.QuoteNumber)) {
                ZALDETIABox.Show(Strings.ThisQuoteHasNotYetBeenAssignedAQuoteNumberAndCannotBe + actionCompletedName.ToLower() + ".", actionName);
                return false;
            }
            // The callback lets the cancellation code update the cancelled status of the lines
            // through the quote control.
            CancelQuoteInfo info = new CancelQuoteInfo(AppObject, oCurrentQuote, new CancelQuoteInfo.ProcessLines(m_oQuoteControl.SetCancelledStatusForLinesOnQuote));
            bool Cancelled;
            // The programming points do the actual cancel or uncancel. Their result, Cancelled, is
            // the value this method returns.
            if (cancelledStatus == CanceledStatus.True)
            {
                QuoteCancellationInputParams infoparams = CancellationHelper.GetQuoteCancellationInfo(info, m_oProgrammingPoints, false);
                Cancelled = m_oProgrammingPoints.CancelOrder(infoparams);
            }
            else
            {
                QuoteUncancellationInputParams infoparams = CancellationHelper.GetQuoteUncancellationInfo(info, m_oProgrammingPoints, false);
                Cancelled = m_oProgrammingPoints.UncancelOrder(infoparams);
            }
            
            bool Ordered = false;
            if (Cancelled) {
                if (cancelledStatus == CanceledStatus.True) {
                    // After a successful cancel, a manufacturer's quote on verification Hold has
                    // its hold released.
                    if (AppObject.AppConfig.EnableQuoteVerificationQueue) {
                        if (m_oCQ[gQuoteID].oCurrentOpenQuote.Status == QuoteStatus.Hold && AppObject.User.Manufacturer) {
                            AppObject.RemoteDataAccessSQL.CancelQuoteVerificationHold(m_oCQ[gQuoteID].oCurrentOpenQuote.QuotationID);
                        }
                    }
                    // When the cancellation asks for an order, the order must go through.
                    // Otherwise the cancel is rolled back. Cancelled stays true, so the method
                    // still returns true after a rollback.
                    if (info.OrderQuote) {
                        OrderSubmittalResult retVal;
                        if (!AppObject.User.ValidateSecurity("Order")) {
                            ZALDETIABox.Show(ZALDETIA.HelperClasses.Resources.Strings.AccessDenied, ZALDETIA.HelperClasses.Resources.Strings.AccessDenied);
                            retVal = OrderSubmittalResult.OrderUnsuccessful;
                        } else {
                            retVal = DoOrder(m_oCQ[gQuoteID].oCurrentOpenQuote, true, true, false, false);
                        }

                        if (retVal == OrderSubmittalResult.OrderSuccessful) {
                            Ordered = true;
                        } else {
                            info.Quote = oCurrentQuote;
                            m_oProgrammingPoints.RollbackCancelOrder(info);
                        }
                    } else Ordered = true;
                }
                Form_UpdateTheUniverse(false, false);
            }


            // The quote is reloaded as checked out by me when an unordered cancel asks for a
            // refresh, and after any uncancel attempt, even a failed one.
            if ((!Ordered && info.RefreshQuote) || cancelledStatus == CanceledStatus.False) {
                if(m_oCQ.ContainsKey(gQuoteID))
                {
                    CurrentQuote oCurrentOpenQuote1 = m_oCQ[gQuoteID];
                    oCurrentOpenQuote1.eOpenedLockStatus = OpenedLockStatus.CheckedOutByMe;
                    // The modified entry is written back into m_oCQ so the new lock status is
                    // kept.
                    m_oCQ[gQuoteID] = oCurrentOpenQuote1;
                }
                if (m_oCQ.ContainsKey(gQuoteID)) Form_UpdateTheWorld(oCurrentQuote, null);
            }
            // Example: a plain cancel (OrderQuote false) sets Ordered to true and closes the
            // quote. A cancel whose order fails leaves Ordered false and only reloads the quote if
            // RefreshQuote is set.
            if(Ordered && !info.OrderQuote && m_oCQ.ContainsKey(gQuoteID))
            {
                Current_CloseQuote(true, false, m_oCQ[gQuoteID].oCurrentOpenQuote);
            }
            return Cancelled;
        }
        private bool Form_DeleteQuote(Guid gQuoteID, bool fJustDoIt) {
            // Returns true only when a delete was actually performed.
            bool result = false;

            // Open quotes cannot be deleted. They must be closed first.
            if (m_oCQ.ContainsKey(gQuoteID)) {
                ZALDETIABox.Show(Strings.ThisQuoteIsCurrentlyOpen, Strings.Delete);
                return result;
            }
            Cursor.Current = Cursors.WaitCursor;
            // The status comes from a limited-info lookup of the stored quote, since the quote is
            // not open.
            QuoteLimitedInfo QuoteData = AppObject.DataAccess.GetQuoteLimitedInfo(gQuoteID, false);
            Cursor.Current = Cursors.Default;
            QuoteStatus Status = QuoteData.Status;
            string DeleteMessage = null;
            // Only manufacturers are blocked by status. Canceled, pending, ordered and
            // already-deleted quotes show a message and are left alone. Other users skip this
            // check.
            if (AppObject.User.Manufacturer) {
                switch (Status) {
                    case QuoteStatus.OrderCanceled: {  // Canceled
                            DeleteMessage = Strings.ThisOrderHasBeenCanceledYouAreUnableToDeleteThisOrderAtThisTime;
                            break;
                        }
                    case QuoteStatus.pendingOrder:
                    case QuoteStatus.PendingPriced:
                    case QuoteStatus.Ordered:
                    case QuoteStatus.OrderHeld:
                    case QuoteStatus.OrderUnsubmitted:
                    case QuoteStatus.PendingOrder: // Pending
                        DeleteMessage = Strings.ThisQuoteIsCurrentlyPendingYouAreUnableToDeleteThisQuoteAtThisTime;
                        break;
                    case QuoteStatus.OrderDeleted: { // Deleted
                            DeleteMessage = Strings.ThisQuoteHasAlreadyBeenDeleted;
                            break;
                        }
                }
            }
            if (!string.IsNullOrEmpty(DeleteMessage)) {
                ZALDETIABox.Show(DeleteMessage, Strings.Delete);
                return result;
            }
            // A submitted order is deleted without cancelling the order. It is confirmed only if
            // configured, and fJustDoIt plays no part here.
            if (Status == QuoteStatus.OrderSubmitted) {
                DialogResult dlgResult;
                if (AppObject.AppConfig.ShowConfirmDeleteOrderInsteadOfCancelMessage) {
                    dlgResult = ZALDETIABox.Show(Strings.ThisQuoteIsCurrentlyOrderedIfYouDeleteThisQuoteYouAreNotCancellingTheOrderWouldYouLikeToContinueDeletingTheQuote, Strings.Delete, MessageBoxButtons.OKCancel);
                } else {
                    dlgResult = DialogResult.OK;
                }
                if (dlgResult == DialogResult.OK) {
                    AppObject.DataAccess.DeleteQuote(gQuoteID);
                    projectControl1.UpdateQuote(gQuoteID);
                    // Passing true stops a full tree reload, so only the deleted quote's node is
                    // refreshed.
                    Form_UpdateTheUniverse(false, true);
                    result = true;
                }
            } else if ((fJustDoIt ? DialogResult.OK : ZALDETIABox.Show(Strings.AreYouSureYouWantToDeleteThisQuote, Strings.Delete, MessageBoxButtons.OKCancel)) == DialogResult.OK) {
                // A manufacturer's quote on verification Hold has its hold released before the
                // delete.
                if (AppObject.AppConfig.EnableQuoteVerificationQueue) {
                    if (QuoteData.Status == QuoteStatus.Hold && AppObject.User.Manufacturer) {
                        AppObject.RemoteDataAccessSQL.CancelQuoteVerificationHold(QuoteData.QuoteID);
                    }
                }
                AppObject.DataAccess.DeleteQuote(gQuoteID);
                projectControl1.UpdateQuote(gQuoteID);
                Form_UpdateTheUniverse(false, true);
                // The workflow queue is refreshed only in this branch and not after deleting a
                // submitted order.
                m_oQuoteControl.RefreshWFQ();
                result = true;
            }
            return result;
        }
        /// <summary>
        /// Opens the quote, then returns whether another quote may be opened.
        /// </summary>
        public bool OnSelectedQuote(Guid gQuoteID) {
            Cursor.Current = Cursors.WaitCursor;
            m_bOpenFromOrderHoldForm = false;
            Current_OpenQuote(gQuoteID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
            Cursor.Current = Cursors.Default;
            // The limit is the user's OpenQuoteLimit if it is above 0, and otherwise the terminal
            // or desktop config limit. The result is false once the open count reaches the limit,
            // or in vendor mode with one quote open. Example: user limit 0, QuoteOpenLimit 5 and 5
            // open gives false.
            if ((TerminalServer.IsTerminalSession() == false && ((AppObject.User.ApplicationPreferences.OpenQuoteLimit > 0) ? AppObject.User.ApplicationPreferences.OpenQuoteLimit : AppObject.AppConfig.QuoteOpenLimit) <= m_oCQ.Count) || (TerminalServer.IsTerminalSession() == true && ((AppObject.User.ApplicationPreferences.OpenQuoteLimit > 0) ? AppObject.User.ApplicationPreferences.OpenQuoteLimit : AppObject.AppConfig.TerminalQuoteOpenLimit) <= m_oCQ.Count) || (AppObject.VendorMode && m_oCQ.Count == 1)) {
                return false;
            } else {
                return true;
            }
        }
        /// <summary>
        /// Adds the quote to the recent list and refreshes its node before opening it.
        /// </summary>
        public void OnSelectedQuoteIntegrationManager(Guid gQuoteID) {
            ArrayList Quotes = new ArrayList();
            Quotes.Add(gQuoteID);
            projectControl1.AddRecentQuotes(Quotes);
            projectControl1.UpdateQuote(gQuoteID);
            Cursor.Current = Cursors.WaitCursor;
            Current_OpenQuote(gQuoteID, false, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
            Cursor.Current = Cursors.Default;
        }
        /// <summary>
        /// Only selects the quote in the tree. It always returns true.
        /// </summary>
        public bool OnFormErrorSelectedQuote(Guid gQuoteID) {
            projectControl1.SelectQuote(gQuoteID, true);
            return true;
        }
        /// <summary>
        /// Lets the programming point handle a key press on the main form.
        /// </summary>
        private void Form1_OnKeyDownEvent(object sender, KeyEventArgs e) {
            OnKeyDownInFormMainInfo ProgrammingPointInfo = new OnKeyDownInFormMainInfo(this.AppObject, this.m_oQuoteControl.CurrentQuote, e);
            // Handled is copied only when the programming point reports that it acted. Otherwise e
            // is left alone.
            if (this.m_oProgrammingPoints.OnKeyDownInFormMain(ProgrammingPointInfo)) {
                e.Handled = ProgrammingPointInfo.Handled;
            }
        }
        /// <summary>
        /// Clears a quote's error, both in the open copy and in the data store.
        /// </summary>
        public void OnDeleteQuoteError(Guid gQuoteID) {
            Cursor.Current = Cursors.WaitCursor;
            //***** First, Update the current quote structure
            CurrentQuote oCurrentOpenQuote = new CurrentQuote();
            // A closed quote gets a NotFound placeholder, so the in-memory update below is
            // skipped.
            if (m_oCQ.ContainsKey(gQuoteID)) oCurrentOpenQuote = m_oCQ[gQuoteID]; // If it's open then use that information
            else // Otherwise fake it and have it clear
            {
                oCurrentOpenQuote.eIsDirty = DirtyStatus.None;
                oCurrentOpenQuote.eCurrentQuoteSource = CurrentQuoteSource.NotFound;
                oCurrentOpenQuote.oCurrentOpenQuote = null;
            }
            // The NotFound test runs first, so the null quote in the placeholder is never read.
            if (oCurrentOpenQuote.eCurrentQuoteSource != CurrentQuoteSource.NotFound && oCurrentOpenQuote.oCurrentOpenQuote.QuotationID == gQuoteID) {
                oCurrentOpenQuote.oCurrentOpenQuote.QuoteError = QuoteErrors.None;
                oCurrentOpenQuote.oCurrentOpenQuote.QuoteErrorMessage = "";
                // Dirty state only goes up: ReallyReallyDirty is kept, and anything lower becomes
                // Heavy.
                if (oCurrentOpenQuote.eIsDirty != DirtyStatus.ReallyReallyDirty) oCurrentOpenQuote.eIsDirty = DirtyStatus.Heavy;

            }

            //***** Next, Check to see if we are an offline user, then clear the error locally
            QuoteStatus oLocalQuoteStatus = AppObject.LocalDataAccess.GetQuoteStatus(gQuoteID);
            QuoteStatus oRemoteStatus = default(QuoteStatus);
            if (AppObject.RemoteDataAccess.GetQuoteStatus(gQuoteID, out oRemoteStatus) == WeltaRia.WebCommon.ReturnCodes.Success) {
                // The store is not cleared when the server already has the order as submitted, the
                // local copy does not, and the local copy still has changes waiting to upload.
                // Clearing then would conflict with the server's state.
                if (oLocalQuoteStatus != QuoteStatus.OrderSubmitted && oRemoteStatus == QuoteStatus.OrderSubmitted && AppObject.LocalDataAccess.GetQuoteDirtyBit(gQuoteID) == (int)LocalQuoteDirtyBit.UploadToServer) {
                    ZALDETIABox.Show(Strings.ClearErrorQuoteMessage, Strings.ClearError);
                } else {
                    AppObject.DataAccess.ClearQuoteError(gQuoteID);
                    projectControl1.UpdateQuote(gQuoteID);
                }
            } else {
                // When the server status cannot be read, nothing is cleared in the store.
                ZALDETIABox.Show(Strings.CouldNotGetQuoteStatus, Strings.ClearError);
            }
            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Shows the follow-up flag dialog and saves any change to the open quote or to the store.
        /// </summary>
        public void OnSetQuoteFlag(Guid gQuoteID, string sQuoteNumber) {
            bool IsQuoteOpen = false;
            IsQuoteOpen = m_oCQ.ContainsKey(gQuoteID);
            Cursor.Current = Cursors.WaitCursor;
            LockReason lock_reason = oDataAccess.QuoteLocked(gQuoteID);
            // Only unlocked quotes, quotes locked by the current user and failed lock checks go
            // ahead. Any other lock reason does nothing.
            if (lock_reason == LockReason.NotLocked || lock_reason == LockReason.LockedByCurrentUser || lock_reason == LockReason.GeneralLockFailed) {
                clsQuoteFlag oQuoteFlagData = new clsQuoteFlag();
                // The current flag comes from the open quote, or from the store for a
                // non-manufacturer. Manufacturers must open the quote first.
                if (IsQuoteOpen) {
                    oQuoteFlagData.QuoteFlag = m_oCQ[gQuoteID].oCurrentOpenQuote.QuoteFlag;
                    oQuoteFlagData.QuoteFlagMessage = m_oCQ[gQuoteID].oCurrentOpenQuote.QuoteFlagMessage;
                } else if (fIsManufacturer == false) {
                    oDataAccess.ViewQuoteFlag(gQuoteID, ref oQuoteFlagData.QuoteFlag, ref oQuoteFlagData.QuoteFlagMessage);
                } else {
                    ZALDETIABox.Show(Strings.OpenQuoteBeforeSettingTheFollowUpFlag, Strings.CloseQuote);
                    return;
                }

                FormQuoteFlagMessage frmQuoteFlagMessage = new FormQuoteFlagMessage();
                frmQuoteFlagMessage.Initiailize(false, oQuoteFlagData.QuoteFlagMessage, oQuoteFlagData.QuoteFlag);
                frmQuoteFlagMessage.ShowDialog(this);
                // The flag is saved only when the dialog returns OK and reports changes.
                if (frmQuoteFlagMessage.DialogResult == DialogResult.OK) {
                    if (frmQuoteFlagMessage.IsDirty) {
                        oQuoteFlagData = frmQuoteFlagMessage.QuoteFlagStruct;

                        // For an open quote the flag goes on the in-memory copy, which is marked
                        // dirty and saved with the quote. For a closed quote it is written
                        // straight to the store.
                        if (IsQuoteOpen) {
                            CurrentQuote tmpCurrentQuote = m_oCQ[gQuoteID];
                            tmpCurrentQuote.oCurrentOpenQuote.QuoteFlag = oQuoteFlagData.QuoteFlag;
                            tmpCurrentQuote.oCurrentOpenQuote.QuoteFlagMessage = oQuoteFlagData.QuoteFlagMessage;
                            if (tmpCurrentQuote.eIsDirty != DirtyStatus.ReallyReallyDirty) tmpCurrentQuote.eIsDirty = DirtyStatus.Heavy;
                            m_oCQ[gQuoteID] = tmpCurrentQuote;

                        } else {
                            AppObject.DataAccess.SetQuoteFlag(gQuoteID, oQuoteFlagData.QuoteFlag, oQuoteFlagData.QuoteFlagMessage);
                            // Non-manufacturers also mark the local quote for upload, so the
                            // change reaches the server.
                            if (!fIsManufacturer) AppObject.LocalDataAccess.UpdateQuoteDirtyBit(gQuoteID, LocalQuoteDirtyBit.UploadToServer);
                        }

                        projectControl1.UpdateQuote(gQuoteID);
                    }
                }
            }
            Cursor.Current = Cursors.Default;
        }
        /// <summary>
        /// Clears the follow-up flag on the open copy, if there is one, and always in the store.
        /// </summary>
        public void OnClearQuoteFlag(Guid gQuoteID) {
            Cursor.Current = Cursors.WaitCursor;
            CurrentQuote oCurrentOpenQuote;
            oCurrentOpenQuote = new CurrentQuote();
            oCurrentOpenQuote.eCurrentQuoteSource = CurrentQuoteSource.NotFound;

            // If it's open then use that information
            if (m_oCQ.ContainsKey(gQuoteID)) oCurrentOpenQuote = m_oCQ[gQuoteID];

            // Dirty state only goes up, in the same way as in OnDeleteQuoteError.
            if (oCurrentOpenQuote.eCurrentQuoteSource != CurrentQuoteSource.NotFound && oCurrentOpenQuote.oCurrentOpenQuote.QuotationID == gQuoteID) {
                oCurrentOpenQuote.oCurrentOpenQuote.QuoteFlag = QuoteFlags.None;
                oCurrentOpenQuote.oCurrentOpenQuote.QuoteFlagMessage = "";
                if (oCurrentOpenQuote.eIsDirty != DirtyStatus.ReallyReallyDirty) oCurrentOpenQuote.eIsDirty = DirtyStatus.Heavy;
            }

            // The store is cleared even when the quote is open, so the tree refresh after it shows
            // no flag.
            AppObject.DataAccess.ClearQuoteFlag(gQuoteID);
            projectControl1.UpdateQuote(gQuoteID);
            Cursor.Current = Cursors.Default;
        }
        #endregion
    }
}
