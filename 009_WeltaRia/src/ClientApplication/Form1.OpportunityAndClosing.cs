/*
 * Covers the main form's work on opportunity-driven quote creation, opening special-order (custom
 * process) quotes, loading quotes with PK update checks, background message callbacks and
 * application shutdown. Most paths share m_oCQ, a map from quote ID to CurrentQuote that is kept
 * alongside the quote tabs of m_oQuoteControl. Form_LoadQuote adds entries and tabs together,
 * CloseAllOpenQuotes walks the entries in tab order, and the dirty-data and shutdown handlers read
 * them. Shutdown runs through ClosingApplication, which lets programming points veto, saves
 * preferences and caches, closes quotes and folder updates, and only then deletes temporary quotes
 * and runs the autoloader. The message callbacks run their UI updates on the controls' threads
 * through Invoke.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml.XPath;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using ZALDETIA.HelperClasses.Resources;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SpecialOrder;
using ZALDETIA.UpdatePK;
using ZALDETIA.UpdatePKBusinessLogic;
using PelneLor = ZALDETIA.PelneLor;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Appends to the caller's list each quote of the named project that the data access
        /// returns and that the list does not already hold. The IDs already in the list are passed
        /// as an exclusion set. A quote open in a tab is taken from memory, so its unsaved state is
        /// used. Any other quote is loaded from storage, and one that fails to load (null) is
        /// skipped.
        /// </summary>
        private void FindAdditionalQuotesByProjectForForecast(ref List<clsQuotation> loadedQuotes, string projectName, string opportunityID)
        {
            // -1 is passed when the configured tree filter is zero or negative; only a positive
            // setting narrows the query.
            int intFilterLevel1 = -1;
            if (this.AppObject.AppConfig.FilterProjectTree > 0)
                intFilterLevel1 = this.AppObject.AppConfig.FilterProjectTree;

            // Collects the IDs already in the list, without repeats, so the query leaves them out.
            List<Guid> quoteAlreadyLoaded = new List<Guid>();
            QuoteLimitedInfoList quotes = new QuoteLimitedInfoList();

            foreach (clsQuotation quoteLoaded in loadedQuotes)
            {
                if (!quoteAlreadyLoaded.Contains(quoteLoaded.QuotationID))
                    quoteAlreadyLoaded.Add(quoteLoaded.QuotationID);
            }

            quotes = AppObject.DataAccess.GetQuoteLimitedInfo(projectName, intFilterLevel1, quoteAlreadyLoaded);

            foreach (QuoteLimitedInfo qInfo in quotes)
            {
                bool quoteIsOpen = false;
                clsQuotation quote = null;
                // An open tab's in-memory quote is preferred over a fresh load.
                if (m_oCQ.ContainsKey(qInfo.QuoteID))
                {
                    quote = m_oCQ[qInfo.QuoteID].oCurrentOpenQuote;
                    quoteIsOpen = quote != null;
                }
                else
                {
                    quoteIsOpen = false;
                }

                // Falls back to storage when the ID has no tab or its tab holds no quote.
                if (quote == null && !quoteIsOpen)
                {
                    quote = AppObject.DataAccess.LoadQuote(qInfo.QuoteID);
                    quoteIsOpen = quote != null;
                }

                if (quote != null && quoteIsOpen)
                {
                    loadedQuotes.Add(quote);
                }
            }
        }

        /// <summary>
        /// Opens a special order quote from the downloaded special order folder.
        /// </summary>
        /// <param name="gQuoteID">The ID of the quote.</param>
        private void OnCustomProcessClicked(Guid gQuoteID)
        {
            // Three rights decide access and mode: the manufacturer flag or EngineerQuote opens
            // the feature at all, and editing additionally needs Engineer.
            bool isManufacturer = AppObject.User.Manufacturer;
            bool hasEngineerSecurity = AppObject.User.ValidateSecurity("EngineerQuote");
            bool userIsEngineer = AppObject.User.ValidateSecurity("Engineer");

            // Special-order quotes must be enabled in configuration and the user must be a
            // manufacturer or hold EngineerQuote; anyone else only gets the access-denied box.
            if (AppObject.AppConfig.SpecialOrderQuotes && (isManufacturer || hasEngineerSecurity))
            {
                clsQuotation oQuote = new clsQuotation();

                #region opening quote for editing/approval

                bool bEdit = false;
                // Editing is granted only to a manufacturer who holds Engineer, and only while the
                // remotely stored status is SPECIAL_ORDER. A non-manufacturer with EngineerQuote,
                // or any other status, goes to the read-only region below.
                if (isManufacturer) // let user continue
                {
                    if (userIsEngineer && AppObject.RemoteDataAccessSQL.GetQuoteStatus(gQuoteID) == QuoteStatus.SPECIAL_ORDER)
                    {
                        bEdit = true;
                    }
                }

                // either editing or approving quote
                if (bEdit)
                {
                    // A quote already open in a tab must be flagged as a special order or have a
                    // review request, and the user must agree to close its tab before the quote is
                    // reloaded with lock checking. Declining, or a close that fails, ends the
                    // method with nothing opened.
                    if (this.m_oCQ.ContainsKey(gQuoteID))
                    {
                        //open existing quote
                        CurrentQuote oCQ = this.m_oCQ[gQuoteID];

                        if (!oCQ.oCurrentOpenQuote.SpecialOrderQuote && !oCQ.oCurrentOpenQuote.SpecialOrderUserRequestedReview)
                        {
                            CommonLibrary.ZALDETIABox.Show(string.Format(CenterpointResources.Strings.IsNotFlaggedAsASpecialOrder,
                                this.AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, oCQ.oCurrentOpenQuote.QuoteNumber),
                                CenterpointResources.Strings.ValidationFailure);
                            return;
                        }

                        if (CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.ThisActionWillCloseTheCurrentOpenQuoteContinue, CenterpointResources.Strings.ValidationChecking, MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            if (!this.Current_CloseQuote(true))
                            {
                                CommonLibrary.ZALDETIABox.Show(CenterpointResources.Strings.TheCurrentQuoteCouldNotBeClosed, CenterpointResources.Strings.Error);
                                return;
                            }
                        }
                        else
                        {
                            return;
                        }
                    }

                    //open quote too
                    oQuote = oSQO.LoadQuoteThreaded(gQuoteID, new LineLoadingOptions { CheckLocking = true });
                    // When this load returns null nothing more happens: bEdit stays true, so the
                    // read-only region is skipped as well.
                    if (oQuote != null)
                    {
                        if (!oQuote.SpecialOrderQuote && !oQuote.SpecialOrderUserRequestedReview)
                        {
                            CommonLibrary.ZALDETIABox.Show(string.Format(CenterpointResources.Strings.IsNotFlaggedAsASpecialOrder,
                                this.AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuoteNumber),
                                CenterpointResources.Strings.ValidationFailure);
                            return;
                        }

                        // A quote whose process is complete and approved is not edited again;
                        // clearing bEdit sends it through the read-only region, which loads it a
                        // second time with default loading options.
                        if (oQuote.SpecialOrderProcessComplete && oQuote.SpecialOrderApproval)
                        {
                            CommonLibrary.ZALDETIABox.Show(string.Format(CenterpointResources.Strings.HasAlreadyBeenApprovedAndWillBeOpenedReadOnly, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuoteNumber),
                                CenterpointResources.Strings.ValidationFailure);
                            bEdit = false;
                        }
                        else // need to open custom engineering form
                        {
                            clsLineItemMaster oMasterLineItem = new clsLineItemMaster();

                            ZALDETIA.ApplicationConfiguration.CustomProcess.CustomProcessConfiguration customConfig =
                                new ApplicationConfiguration.CustomProcess.CustomProcessConfiguration(null, this.AppObject.AppConfig.UseDynamicSpecialOrderStatus);

                            // The engineering form starts at the step that the dynamic-status
                            // configuration derives from the quote's current special-order status
                            // ID.
                            ICustomProcess form = this.CreateCustomForm();
                            form.Initialize(AppObject, null, Guid.Empty, string.Empty, oQuote.QuoteNumber,
                                oQuote.ClientID, oQuote.QuotationID, this.AppObject.User.UserID, null,
                                customConfig, false, ref oMasterLineItem, oQuote, customConfig.GetStepForWaitingStatusDynamic(oQuote.SpecialOrderStatusID), m_oProgrammingPoints);

                            // Only OK keeps the engineering changes; any other result just
                            // releases the lock for this user.
                            if (((System.Windows.Forms.Form)form).ShowDialog(this) == System.Windows.Forms.DialogResult.OK)
                            {
                                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;

                                // The form decides whether the status must advance; the update
                                // runs before the save event so listeners see the final status.
                                if (form.UpdateQuoteStatus)
                                {
                                    SpecialOrderHelper.UpdateQuoteAfterEngineering(oQuote, AppObject);
                                }

                                // Order matters here: programming points see the quote before it
                                // is written, then the remote copy is saved, its last-update time
                                // is stamped with DateTime.MaxValue, and the user's lock is
                                // released.
                                m_oProgrammingPoints.BeforeQuoteSaveEvent(new SaveQuoteInfo(this.AppObject, oQuote));
                                AppObject.RemoteDataAccessSQL.EditQuote(oQuote);
                                AppObject.RemoteDataAccessSQL.SetLastUpdateTime(oQuote.QuotationID, DateTime.MaxValue, "OnCustomProcessClicked");
                                AppObject.RemoteDataAccessSQL.UnlockQuote(oQuote.QuotationID, AppObject.User.UserID);

                                if (AppObject.AppConfig.SpecialOrderPostDownload)
                                {
                                    AppObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(oQuote.QuotationID, oQuote.QuoteNumber);
                                }

                                // Refreshes the project tree so the saved status shows, whether or
                                // not a download message was posted.
                                this.projectControl1.UpdateMe();

                                Cursor.Current = System.Windows.Forms.Cursors.Default;
                            }
                            else
                            {
                                AppObject.RemoteDataAccessSQL.UnlockQuote(oQuote.QuotationID, AppObject.User.UserID);
                            }
                            // Returns on both dialog outcomes so the read-only region never runs
                            // after an edit session.
                            return;
                        }
                    }
                }
                #endregion

                #region opening quote for read-only
                // Reached by users without edit rights and by the approved-quote case above; the
                // quote is loaded with default options and the flag check is repeated on that
                // copy.
                if (!bEdit)
                {
                    oQuote = oSQO.LoadQuoteThreaded(gQuoteID, new LineLoadingOptions());
                    if (oQuote != null)
                    {
                        if (!oQuote.SpecialOrderQuote && !oQuote.SpecialOrderUserRequestedReview)
                        {
                            CommonLibrary.ZALDETIABox.Show(string.Format(CenterpointResources.Strings.IsNotFlaggedAsASpecialOrder,
                                this.AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuoteNumber),
                                CenterpointResources.Strings.ValidationFailure);
                            return;
                        }

                        // let's roll with the quote we got back.
                        ICustomProcessReadOnly form = CreateCustomFormReadOnly();
                        clsLineItemMaster oMasterLineItem = new clsLineItemMaster();

                        ApplicationConfiguration.CustomProcess.CustomProcessConfiguration customConfig =
                            new ApplicationConfiguration.CustomProcess.CustomProcessConfiguration(null, this.AppObject.AppConfig.UseDynamicSpecialOrderStatus);

                        form.Initialize(oQuote, null, ref oMasterLineItem, AppObject, m_oProgrammingPoints, customConfig);

                        // The read-only form is shown modally and nothing is saved afterwards.
                        System.Windows.Forms.Form formros = (System.Windows.Forms.Form) form;
                        formros.ShowDialog(this);
                        return;
                    }
                }
                #endregion
            }
            else
            {
                CommonLibrary.ZALDETIABox.Show(ZALDETIA.HelperClasses.Resources.Strings.AccessDenied, ZALDETIA.HelperClasses.Resources.Strings.AccessDenied,
                    MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Create a new quote from the Opportunity
        /// </summary>
        /// <param name="sProjectName">Project Name to default the new quote to.</param>
        private void OnOpportunityClicked(string sProjectName)
        {
            // Passes false so the opportunity description names only the quote, and the caller's
            // project name is kept.
            Current_CreateQuoteFromOpportunity(sProjectName, false);
        }

        /// <summary>
        /// Creates a new quote from an opportunity picked through the custom contact search. It
        /// needs CanOpenQuote and an available network. A CustomerID of -1 or lower from the search
        /// means nothing was picked, and no quote is made. The description, cut to 50 characters,
        /// names the quote and, when ChangeProjectName is true, the project. Empty names fall back
        /// to the configured defaults or to the Unassigned string.
        /// </summary>
        private void Current_CreateQuoteFromOpportunity(string sProjectName, bool ChangeProjectName)
        {
            if (!CanOpenQuote()) return;

            // The search object is created once, only when both the assembly and class names are
            // configured, and is reused on later calls.
            if (AppObject.AppConfig.CustomerSearchAssembly.Length > 0 && AppObject.AppConfig.CustomerSearchClass.Length > 0)
            {
                if (this.m_oCustomContactSearch == null)
                {
                    m_oCustomContactSearch = CreateCustomSearch();
                }
            }

            if (AppObject.NetworkIsAvailable)
            {
                Opportunity customer = new Opportunity();
                ClientsStruct customerInfo = new ClientsStruct();
                String strQuoteName = "";

                // customerInfo is handed in through the parameters and read back afterwards, so
                // the search can replace it with the chosen client's details.
                ZALDETIA.CustomContactSearch.CustomContactSearchParameters oParms = new ZALDETIA.CustomContactSearch.CustomContactSearchParameters();
                oParms.AppObject = this.AppObject;
                oParms.CustomerInfo = customerInfo;
                customer = m_oCustomContactSearch.OpportunityRequest(oParms);
                customerInfo = oParms.CustomerInfo;

                if (customer.CustomerID > -1)
                {
                    if (customer.Description != null && customer.Description.Length > 0)
                    {
                        if (ChangeProjectName)
                        {
                            // Example: a 72-character description becomes its first 50 characters,
                            // while one of 49 characters is used whole; the quote name below
                            // follows the same rule.
                            if (customer.Description.Length < 50)
                            {
                                sProjectName = customer.Description;
                            }
                            else
                            {
                                sProjectName = customer.Description.Substring(0, 50);
                            }
                        }
                        if (customer.Description.Length < 50)
                        {
                            strQuoteName = customer.Description;
                        }
                        else
                        {
                            strQuoteName = customer.Description.Substring(0, 50);
                        }
                    }

                    // Also covers a blank name passed in by the caller when ChangeProjectName is
                    // false.
                    if (sProjectName.Length < 1)
                    {
                        //Setting the project name and quote name to a default value if it returns blank.
                        // 111100: When exporting from other apps, we're seeing requests get through with
                        // a blank description.  If this happens, we'll set a default description here.
                        if (this.AppObject.AppConfig.DefaultProjectName.Length > 0)
                            sProjectName = this.AppObject.AppConfig.DefaultProjectName;
                        else
                            sProjectName = CommonLibraryResources.Strings.Unassigned;
                    }
                    if (strQuoteName.Length < 1)
                    {
                        if (this.AppObject.AppConfig.DefaultQuoteName.Length > 0) strQuoteName = this.AppObject.AppConfig.DefaultQuoteName;
                        else strQuoteName = CommonLibraryResources.Strings.Unassigned;
                    }

                    //Checking to see if a quote was created from the opportunity.
                    //If so, the quote id changes.
                    Guid currentQuote = Guid.Empty;
                    if (m_oQuoteControl.CurrentQuote != null)
                    {
                        currentQuote = m_oQuoteControl.CurrentQuote.QuotationID;
                    }

                    // 114908: To fix multithreading issues where the procedure exits because the 
                    //forecast engine is upfront showing up.   
                    Current_NewQuote(sProjectName, strQuoteName, false, ChildQuoteTypes.PrimaryQuote,
                        Guid.Empty, true, Guid.Empty);

                    // Comparing the current quote ID before and after Current_NewQuote is how the
                    // method learns that a new quote was created and selected. If the ID did not
                    // change, or no quote is current, the opportunity and client data are not
                    // applied.
                    Guid newQuoteId = Guid.Empty;
                    if (m_oQuoteControl.CurrentQuote != null)
                    {
                        newQuoteId = m_oQuoteControl.CurrentQuote.QuotationID;
                    }

                    //Checking if a quote is created then the atomic object is set.
                    //Because of the above fix this check was moved down.
                    if (!currentQuote.Equals(newQuoteId) && m_oQuoteControl.CurrentQuote != null)
                    {
                        m_oQuoteControl.CurrentQuote.Opportunity = customer;

                        #region 57803 Get Postal Code send to engine.
                        if (customerInfo != null)
                        {
                            // An empty ClientID means the search returned no client, so the quote
                            // keeps its own client info and payment terms.
                            if (customerInfo.ClientID != Guid.Empty)
                            {
                                m_oQuoteControl.CurrentQuote.clientinfo = customerInfo;
                                // 129917 handle special code for payment term
                                if (!string.IsNullOrEmpty(customerInfo.ShipPaymentTerm))
                                {
                                    // Terms are fetched for the quote's client and matched by code
                                    // against the ship payment term; the first match wins, and no
                                    // match leaves the terms as they were.
                                    List<DealerCustomerPaymentTerm> terms = AppObject.DataAccess.GetDealerCustomerPaymentTerms(m_oQuoteControl.CurrentQuote.ClientID);
                                    foreach (DealerCustomerPaymentTerm term in terms)
                                    {
                                        if (term.PaymentTermCode == customerInfo.ShipPaymentTerm)
                                        {
                                            m_oQuoteControl.CurrentQuote.CustomerPaymentTermsID = term.PaymentTermsID;
                                            // set payment terms, but don't have control refresh
                                            m_oQuoteControl.SetCustomerPaymentTerms(m_oQuoteControl.CurrentQuote.QuotationID, term.PaymentTermsID, term.PaymentTermCode);
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                        #endregion

                        // Refreshes the form for the new quote before the quote control records
                        // the opportunity on it.
                        Form_UpdateTheWorld(m_oQuoteControl.CurrentQuote);
                        m_oQuoteControl.OpportunitySet(m_oQuoteControl.CurrentQuote, customer);
                    }
                }
            }
            else
            {
                MessageBox.Show(CenterpointResources.Strings.YouAreCurrentlyNotOnlineAndCanNotPerformThisOperation, AppObject.AppConfig.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// This function is only called by the clsApplicationObject.FireAcquireDirtyQuoteData
        /// for communication between the QuoteControl class and the Form1 so the current quote
        /// gets updated in the QuoteControl
        /// </summary>
        /// <param name="oQuote"></param>
        private void AppObject_FireAcquireDirtyQuoteData(clsQuotation oQuote)
        {
            // Ignores a null quote and any quote that has no tab in m_oCQ.
            if (oQuote == null || !m_oCQ.ContainsKey(oQuote.QuotationID)) return;

            CurrentQuote oCQ = m_oCQ[oQuote.QuotationID];
            // Tabs whose quote source is None are not refreshed.
            if (oCQ.eCurrentQuoteSource != CurrentQuoteSource.None)
            {
                // This functions assumes that the AppObject/LocalDataAccess object
                // have already been updated with the Dirty data before being called.
                // Therefore, we don't need to use oCQ.oCurrentOpenQuote since it's
                // not stale.  However, we should validate that the quote number matches
                if (oCQ.oCurrentOpenQuote.UserQuoteNumber == oQuote.UserQuoteNumber)
                    m_oQuoteControl.AcquireDirtyData(oQuote.QuotationID);
            }
        }

        /// <summary>
        /// Traps the applications exits for clean up operations.
        /// </summary>
        /// <param name="sender">The origin of this request.</param>
        /// <param name="e">The validation props.</param>
        private void ClosingApplication(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Whatever path sets Cancel (a programming-point veto, a quote that would not close,
            // vendor-mode hiding or an error), the finally block clears NextQuotingAppUI.
            try
            {
                // Programming points see every open quote with a flag that is true when its dirty
                // status is anything other than None, and may veto shutdown before any state is
                // saved.
                var beforeAppClosingParam = new BeforeApplicationClosingParam(AppObject, m_oCQ.Keys.Select(k => new BeforeApplicationClosingQuoteInfo(k, this.m_oCQ[k].eIsDirty != DirtyStatus.None)).ToList());
                m_oProgrammingPoints.BeforeApplicationClosing(beforeAppClosingParam);
                if (beforeAppClosingParam.Cancel)
                {
                    e.Cancel = true;
                    return;
                }

                // Grid state, preferences and the PK cache are saved before any quote is closed,
                // so they are kept even if the close is later cancelled.
                projectControl1.GetCurrentProjectGridState();
                AppObject.User.ApplicationPreferences.Save();

                AppObject.SavePKCacheInformation();

                try
                {
                    // if the close of open quotes fails, stop the shutting down
                    e.Cancel = !CloseAllOpenQuotes();
                    // Each step runs only if the one before it succeeded; folder updates are
                    // cancelled only after every quote closed.
                    if (!e.Cancel)
                    {
                        e.Cancel = !CancelAllFolderUpdates();
                    }

                    if (!e.Cancel)
                    {
                        // The dirty-quotes form may itself set Cancel.
                        DisplayDirtyQuotesFormForQuotesUnprocessedInBackground(e);
                        // In vendor mode the window is hidden instead of closed unless a vendor
                        // shutdown is under way; the cancel keeps the application running.
                        if (!e.Cancel && !m_bShuttingDownVendor && AppObject.VendorMode)
                        {
                            e.Cancel = true;
                            HideMe();
                        }
                    }

                    //SC#95542 - Allow programming point to cancel the closing the application.
                    var closingApplicationParam = new ApplicationClosingParam(AppObject);
                    // This programming point is raised even when an earlier step has already
                    // cancelled; its own Cancel flag is combined with e.Cancel.
                    m_oProgrammingPoints.ApplicationClosing(closingApplicationParam);
                    if (closingApplicationParam.Cancel || e.Cancel)
                    {
                        e.Cancel = true;
                        return;
                    }

                    // The temporary saved quotes are deleted only when the shutdown has not been
                    // cancelled.
                    if (!AppObject.User.Manufacturer)
                    {
                        // Applies to non-manufacturer users only; the local temporary saves are
                        // removed before any server-side deletes.
                        AppObject.LocalDataAccess.DeleteTemporarySavedQuotes();

                        // if network is not available, we are unable to delete any open quotes from the other 
                        // user contexts since we need network.  Therefore, we'll allow users to just save to 
                        // Temporarily in the local db and these will get handled whenever the autoloader next 
                        // runs.  Since with TQ loading quotes is always across network, we'll exclude TQ from 
                        // this also due to infinite stalled delete attempts on start and loading tmp-saved quotes
                        // on start as we're doing with HTLM5
                        if (!AppObject.VendorMode && AppObject.NetworkIsAvailable && AppObject.AppConfig.AutoDeleteQuoteOnExit && !AppObject.User.ValidateSecurity("DisableAutoQuoteDelete")
                            && !AppObject.User.ValidateSecurity("HideProjectTree")
                            && !UseTouchQuoteForWindows())
                        {
                            // Auto-delete needs all of these: not vendor mode, a network, the
                            // AutoDeleteQuoteOnExit setting, neither the DisableAutoQuoteDelete
                            // nor the HideProjectTree right, and UseTouchQuoteForWindows returning
                            // false. The project tree supplies the quote IDs.
                            foreach (Guid qID in projectControl1.QuotesToDeleteOnLogOff())
                            {
                                AppObject.DataAccess.DeleteQuote(qID);
                            }
                        }
                    }
                    if (!e.Cancel && !AppObject.VendorMode && ((DealerVendorProcessList)AppObject.VendorProcessList).Count > 0)
                    {
                        VendorLoginUpdateHelper.FinishUpdatesAndDispose(this);
                    }
                    // The login result decides whether the autoloader runs on exit; the two cases
                    // differ only in the first argument, and any other result skips it.
                    switch (m_eLoginResult)
                    {
                        case LoginResult.RunAutoloader:
                            CenterpointStatic.RunAutoLoader(true, false, AppObject, m_sUserName, "", QuotingApplicationUI.QuotingClient);
                            break;
                        case LoginResult.AutoloaderUpdatesNeeded:
                            CenterpointStatic.RunAutoLoader(false, false, AppObject, m_sUserName, "", QuotingApplicationUI.QuotingClient);
                            break;
                    }
                    // ole32 is there only on Windows; elsewhere there are no COM libraries to free.
                    try { CoFreeUnusedLibraries(); }
                    catch (DllNotFoundException) { }
                }
                catch (Exception ex)
                {
                    try
                    {
                        // Cancel is set first, so if showing the error handler or the question
                        // throws, the inner catch leaves the application open; only an explicit
                        // Yes lets it exit.
                        e.Cancel = true;
                        var handler = new ZALDETIA.Errorhandler.ErrorHandler(ex);
                        ((System.Windows.Forms.Form)handler).ShowDialog(this);
                        if (MessageBox.Show(this, CenterpointResources.Strings.DoYouWantToExitDespiteTheError, this.Text,
                            MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            e.Cancel = false;
                        }
                    }
                    catch { }
                }
            }
            finally
            {
                if (e.Cancel)
                {
                    NextQuotingAppUI = null;
                }
            }
        }

        /// <summary>
        /// Cancel all project or folder updates for like folders.
        /// </summary>
        /// <returns>True if cancellation is successful.</returns>
        private bool CancelAllFolderUpdates()
        {
            // The result comes straight from the project control; false keeps the application open
            // in ClosingApplication.
            return projectControl1.CancelAllProjectFolderUpdates();
        }

        /// <summary>
        /// Closes all the open quotes.
        /// </summary>
        /// <returns>True if successfully closed</returns>
        private bool CloseAllOpenQuotes()
        {
            // Closes every tracked quote in tab order and reports the ones that did not close.
            // bFirst turns true on the first failure and from then on means that at least one
            // quote did not close. Quotes that failed because they are still downloading count as
            // failures but are not named.
            string strProblemQuotes = "";
            bool bFirst = false;
            bool bDownloading = false;
            // Sorting by tab position closes quotes in ascending tab order; each tracked quote
            // needs a distinct position, since SortedList.Add throws on a repeated key.
            SortedList<int, CurrentQuote> sl = new SortedList<int, CurrentQuote>();
            foreach (CurrentQuote quoteCQ in this.m_oCQ.Values)
            {
                sl.Add(this.m_oQuoteControl.GetQuoteTabPosition(quoteCQ.oCurrentOpenQuote.QuotationID), quoteCQ);
            }
            foreach (CurrentQuote quoteCQ in sl.Values)
            {
                // Reset for each quote because Current_CloseQuote reports downloading through the
                // ref argument.
                bDownloading = false;

                //turn off background processes
                if (!this.Current_CloseQuote(false, false, quoteCQ.oCurrentOpenQuote, ref bDownloading, false))
                {
                    if (!bDownloading)
                    {
                        if (!bFirst)
                        {
                            strProblemQuotes = strProblemQuotes + quoteCQ.oCurrentOpenQuote.QuotationName;
                        }
                        else
                        {
                            strProblemQuotes = strProblemQuotes + ", " + quoteCQ.oCurrentOpenQuote.QuotationName;
                        }
                    }
                    bFirst = true;
                }
            } // end for all quotes
            sl.Clear();

            // One failure makes the whole close fail, which cancels the shutdown in
            // ClosingApplication.
            if (bFirst) // then the quote didn't close correctly
            {
                // The warning shows only when the joined names exceed nine characters. For
                // example, a single failed quote named "Office" (6 characters) gives no message,
                // and downloading quotes alone leave the text empty, yet false is still returned.
                if (strProblemQuotes.Length > 9)
                {
                    MessageBox.Show(strProblemQuotes + CenterpointResources.Strings.DidNotCloseCorrectly, CenterpointResources.Strings.FailedClose, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                // Refreshes the form for whichever quote is current after the partial close;
                // downloading tabs stay open in this case.
                Form_UpdateTheWorld(m_oQuoteControl.CurrentQuote);
                return false;
            }

            // find and remove any downloading tabs
            m_oQuoteControl.CloseDownloadingQuoteTabs();

            return true;
        }

        /// <summary>
        /// Handler for when a new message count is in.
        /// </summary>
        /// <param name="MessageCount">The number of messages.</param>
        private void MessageCount(int MessageCount)
        {
            // Invoke runs the status-panel update on the form's thread and waits for it; any
            // exception is swallowed, so the count is simply not shown.
            try
            {
                UpdateStatusPanelDelegate updatePanel = new UpdateStatusPanelDelegate(this.UpdateMessageCountStatusPanel);
                this.Invoke(updatePanel, new object[] { string.Format(CenterpointResources.Strings.UnreadMessages, MessageCount.ToString()) });
            }
            catch { } // app not visible
        }

        /// <summary>
        ///  handle stuff for batched message processing
        /// </summary>
        /// <param name="BatchModeOn">Batched mode</param>
        private void SetMessageBatchMode(bool BatchModeOn)
        {
            // Runs the project tree's batch-mode switch on the tree control's thread and waits for
            // it.
            ProjectControl.UpdateProjectTreeBatchModeDelegate oDelegate = new ProjectControl.UpdateProjectTreeBatchModeDelegate(this.projectControl1.SetMessageBatchMode);
            this.projectControl1.Invoke(oDelegate, new object[] { BatchModeOn });
        }

        /// <summary>
        /// Updates the processed quote's tree entry, but only once m_bLoaded is set. When asked, it
        /// also reloads the current quote's lines and then its header on the quote control's
        /// thread. Each Invoke waits for its UI work to finish, so lines are refreshed before the
        /// header.
        /// </summary>
        private void MessageProcessed(bool RefreshLineItemControl, Guid QuoteID)
        {
            // update the tree
            ProjectControl.UpdateControlDelegateGuid oDelegate = new ProjectControl.UpdateControlDelegateGuid(this.projectControl1.UpdateQuote);
            if (m_bLoaded)
            {
                this.projectControl1.Invoke(oDelegate, new object[] { QuoteID });
            }

            if (RefreshLineItemControl && m_oQuoteControl.CurrentQuote != null)
            {
                MasterControl.UpdateControlDelegate refreshlines = new MasterControl.UpdateControlDelegate(this.m_oQuoteControl.RefreshLines);
                this.m_oQuoteControl.Invoke(refreshlines, new object[] { this.m_oQuoteControl.CurrentQuote });
                MasterControl.LineItemsChangedRefreshQuoteHeaderDelegate refreshQuoteHeader = new MasterControl.LineItemsChangedRefreshQuoteHeaderDelegate(m_oQuoteControl.LineItemsChangedRefreshQuoteHeader);
                m_oQuoteControl.Invoke(refreshQuoteHeader);
            }
        }
        /// <summary>
        /// Both quote callbacks here pass the quote ID to em and do nothing while em is null.
        /// </summary>
        private void MessageCertify(Guid QuoteID)
        {
            if (em != null)
            {
                em.QuoteCertified(QuoteID);
            }
        }

        private void MessageOrder(Guid QuoteID)
        {
            if (em != null)
            {
                em.QuoteOrderAck(QuoteID);
            }
        }

        /// <summary>
        /// A form shown with ShowDialog is not disposed when it closes, so Close and Dispose
        /// release it once the modal session ends.
        /// </summary>
        private void menuItemCreditMemo_Click(object sender, EventArgs e)
        {
            var oFormCreditMemos = new formCreditMemos(this.Icon, this.AppObject);
            oFormCreditMemos.ShowDialog(this);
            oFormCreditMemos.Close();
            oFormCreditMemos.Dispose();
        }

        /// <summary>
        /// Same modal show, close and dispose pattern as the credit memo dialog.
        /// </summary>
        private void menuItemCreditMemoType_Click(object sender, EventArgs e)
        {
            var oFormCreditMemoType = new formCreditMemoType(this.Icon, this.AppObject);
            oFormCreditMemoType.ShowDialog(this);
            oFormCreditMemoType.Close();
            oFormCreditMemoType.Dispose();
        }

        /// <summary>
        /// Loads a quote and readies it for a tab. It checks the PK version first, loads threaded
        /// or inline, rebuilds blank preferences, applies brand filtering, updates out-of-date line
        /// items and checks for needed PK downloads. It then locks lines, starts vendors and adds a
        /// tab. Returns false if any step fails, with oQuote set to null on a version failure; oCQ
        /// receives dirty and lock status by ref.
        /// </summary>
        private bool Form_LoadQuote(Guid gQuoteID, out clsQuotation oQuote, bool UseThread, bool checkLocking, 
            ref CurrentQuote oCQ)
        {
            if (!VerifyLatestPKVersion(null, true))
            {
                oQuote = null;
                return false;
            }
            var lineLoadingOptions = new LineLoadingOptions { CheckLocking = checkLocking };
            if (UseThread)
            {
                oQuote = oSQO.LoadQuoteThreaded(gQuoteID, lineLoadingOptions);
            }
            else
            {
                oQuote = oSQO.LoadQuote(gQuoteID, lineLoadingOptions);
            }
            // Success needs both a quote and a Success status from the loader; a non-null quote
            // with any other status still counts as a failure.
            bool bSuccess = oQuote != null && oSQO.LoadQuoteStatus == PelneLor.QuoteManager.LoadQuoteStatus.Success;

            if (bSuccess)
            {
                // Get the correct preferences attached to the quote window,
                // given that they can't actually be stored with a quote now.
                // Prior to SP 7000.2 clsquotation.preferences used to be gotten
                // from here.  This would cause a condition where preferences would be lost 
                // when switching between tabs and not displayed properly
                // the oQuote.Preferences was only updated when LogIn's RealApplyPriceDates()
                // was called, but was in turn accessible across other tabs improperly
                if (oQuote.Preferences == null || oQuote.Preferences.Length == 0)
                {
                    // Blank preferences are rebuilt into XML from the locally stored markup
                    // values, preference list and disclaimer, plus the user's two-step markup and
                    // quote and line discount codes.
                    float fMarkupPercent = 0f;
                    float fMultiplier = 0f;
                    double dMarkupAmount = 0d;
                    double dIncreaseAmount = 0d;
                    float fIncreasePercent = 0f;
                    float fDecreasePercent = 0f;
                    float fListAdjustment = 0f;
                    float fDiffPercent = 0f;
                    bool bSplitLine = false;
                    bool bIQ = false;
                    float fMarkupPercent2 = 0f;
                    float fDiscountPercent2 = 0f;
                    MarkupTypes eMarkupType = MarkupTypes.Percent;
                    AppObject.LocalDataAccess.GetQuotePreferences(ref fMarkupPercent, ref fMultiplier, ref dMarkupAmount, ref dIncreaseAmount, ref fIncreasePercent, ref fDecreasePercent, ref fListAdjustment, ref fDiffPercent, ref bSplitLine, ref bIQ, oQuote.QuotationID, ref fMarkupPercent2, ref fDiscountPercent2, ref eMarkupType);
                    clsPreferencesList prefList = AppObject.LocalDataAccess.GetQuotePreferences(oQuote.QuotationID, false);
                    string strDisclaimer = AppObject.LocalDataAccess.GetQuoteDisclaimer(oQuote.QuotationID);
                    oQuote.Preferences = clsQuotation.GeneratePreferencesXML
                        (prefList, fMarkupPercent, fMultiplier, dMarkupAmount, dIncreaseAmount, fIncreasePercent, fDecreasePercent, fListAdjustment, fDiffPercent, bSplitLine, bIQ, strDisclaimer
                        , AppObject.User.TwoStepMarkupAmt, AppObject.User.TwoStepMarkupPct, AppObject.LocalDataAccess.GetUserDiscountCodes(DiscountCodesContext.Quote),
                        AppObject.LocalDataAccess.GetUserDiscountCodes(DiscountCodesContext.Line), fMarkupPercent2, fDiscountPercent2, null, eMarkupType, null);
                }

                // brand security for quote 
                // SC 42506 QI 37897 - see comments in helper method regarding what is being checked for and allowed/disallowed.
                ZALDETIA.HelperClasses.QuoteServiceOrderHelper.ApplyBrandFiltering(this.AppObject, oQuote);

                var sLinesOutOfDateReason = string.Empty;
                // Out-of-date checks run only for status None, for Certified when
                // CertifiedQuotesCanAutoUpdatePK is on, and for ChangedInPostconfiguration.
                if (oQuote.Status == QuoteStatus.None ||
                    (oQuote.Status == QuoteStatus.Certified && AppObject.AppConfig.CertifiedQuotesCanAutoUpdatePK) ||
                    oQuote.Status == QuoteStatus.ChangedInPostconfiguration)
                {
                    bool bBump;
                    WeltaRia.ProgrammingPoints.LineItemsOutOfDateReason eReason;
                    if (LineItemsOutOfDate(true, oQuote, false, WeltaRia.ProgrammingPoints.UpdateLocations.UpdateQuoteIfNeeded, out bBump, out eReason, out sLinesOutOfDateReason))
                    {
                        // don't allow status ChangedInPostconfiguration to update since line items have not been changed.
                        if (oQuote.Status != QuoteStatus.ChangedInPostconfiguration ||
                            (oQuote.Status == QuoteStatus.ChangedInPostconfiguration && ((eReason & WeltaRia.ProgrammingPoints.LineItemsOutOfDateReason.LineItemMissingPK) == WeltaRia.ProgrammingPoints.LineItemsOutOfDateReason.LineItemMissingPK)))
                        {
                            // A post-configuration quote reaches this point only when the reason
                            // flags include LineItemMissingPK, tested with a bit mask, and is
                            // always updated with bump set to true. Other statuses use the bump
                            // flag from the check.
                            bool bAborted;
                            if (oQuote.Status == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.ChangedInPostconfiguration)
                            {
                                bSuccess = PerformPKUpdate(oQuote, true, eReason, out bAborted);
                            }
                            else
                            {
                                bSuccess = PerformPKUpdate(oQuote, bBump, eReason, out bAborted);
                            }

                            // A successful update marks the tab heavily dirty except for
                            // post-configuration quotes. An aborted update still counts as
                            // success, but the quote opens read-only unless a programming point
                            // allows deleting lines with a missing PK.
                            if (bSuccess && oQuote.Status != QuoteStatus.ChangedInPostconfiguration)
                            {
                                oCQ.eIsDirty = DirtyStatus.Heavy;
                            }
                            else if (bAborted)
                            {
                                // Perhaps certified quote or didn't want to update
                                LineItemMasterRelatedParams lineItemMasterRelatedParams = new LineItemMasterRelatedParams(this.AppObject, oQuote, null);
                                if (!m_oProgrammingPoints.LineItemMissingPKCanDelete(lineItemMasterRelatedParams))
                                {
                                    oCQ.eOpenedLockStatus = OpenedLockStatus.ReadOnlyDueToPKMissing;
                                }
                                bSuccess = true;
                            }
                        }
                    }
                }

                if (bSuccess)
                {
                    bool bChangedReadOnlyTo = false;
                    // Runs only when the update step succeeded or was aborted, or no update was
                    // needed.
                    bSuccess = CheckForPKDownloadRequired(oQuote, false, ref oCQ, ref bChangedReadOnlyTo, false, true);
                }

                // Reached only after a successful initial load; when locking was checked, a later
                // failure unlocks the quote for this user.
                if (!bSuccess && checkLocking)
                {
                    AppObject.DataAccess.UnlockQuote(gQuoteID, AppObject.DataAccess.UserID);
                }
            }
            if (bSuccess)
            {
                // Everything from here runs only on full success.
                LockLinesWithMissingPKAndWrongSecurity(oQuote, ref oCQ);

                if (!AppObject.VendorMode)
                {
                    // Outside vendor mode, the vendors the quote needs are started and the user's
                    // security is reset from the vendor list.
                    DealerVendorProcessList oVendorList = (DealerVendorProcessList)AppObject.VendorProcessList;
                    oVendorList.StartNeededVendors(oQuote, UseThread, AppObject.NetworkIsAvailable);

                    AppObject.User.SetUserSecurity(oVendorList.GetVendorSecurity(AppObject.AppConfig));
                }

                // add new quote tab if there's not one there all ready
                if (bSuccess && oCQ.oCurrentOpenQuote != null && !m_oCQ.ContainsKey(gQuoteID))
                {
                    // A tab is added only when oCQ holds an open quote and the ID is not yet
                    // tracked, so an already open quote gets no second tab; the tab receives the
                    // result of AppObject.Clone().
                    m_oCQ.Add(gQuoteID, oCQ);
                    m_oQuoteControl.AddQuoteTab(oCQ.oCurrentOpenQuote, AppObject.Clone(), false, null, true, null);
                }
            }

            return bSuccess;
        }
    }
}
