/*
 * Closes open quotes and runs the status actions that move an open quote forward: lead time,
 * engineering, workflow start, contract, book and certify. Open quotes are tracked in the m_oCQ
 * dictionary, keyed by quotation ID, and every action reads and writes the CurrentQuote entry
 * there, including its dirty and lock flags. The Guid-based entry points first open the quote
 * without UI if it is not already in m_oCQ. They run the clsQuotation overload only when the
 * matching toolbar button is enabled and visible; otherwise, with a vendor host, they post a
 * message and force-close the quote. Closing runs the BeforeCloseQuote programming point, may
 * prompt to save or reorder, then unlocks the quote and removes it from the tabs, the project
 * control and m_oCQ.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Xml.XPath;
using System.Runtime.InteropServices;

using ZALDETIA.ApplicationObject;
using ZALDETIA.WorkflowProject;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.Contacts;
using ZALDETIA.HelperClasses; 
using ZALDETIA.QuoteManagement;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;

using WeltaRia.ClientApplication;

using System.Windows.Forms;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Returns true when the quote was closed or was not tracked, and false when the close was
        /// stopped, in which case cancelledClose is set and CloseQuoteCanceled is raised. fJustDoIt
        /// skips every save and reorder prompt. bReOpeningCurrentQuote stops the vendor-host
        /// reload. bSaveAsWorkflow is only handed to the BeforeCloseQuote hook.
        /// </summary>
        bool Current_CloseQuote(bool fJustDoIt, bool bReOpeningCurrentQuote, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ref bool cancelledClose, bool bSaveAsWorkflow)
        {
            bool blnAnswer = false;
            bool bReOrderHandled = false;
            string sTmpMsg = string.Empty;
            System.Guid idQuote = System.Guid.Empty;

            // A null quote, or an empty m_oCQ, returns true at once, before any programming point
            // runs, so AfterCloseQuote is not raised in this case.
            if (oQuote == null || m_oCQ.Count == 0)
            {
                return true;
            }

            // A quote missing from m_oCQ drops to the else branch and counts as closed, so the
            // After hook, background-control disposal and UI refresh below still run for it.
            if (m_oCQ.ContainsKey(oQuote.QuotationID))
            {
                CurrentQuote oSQuote = m_oCQ[oQuote.QuotationID];

                // The hook is told whether the quote is dirty, whether it was opened read-only and
                // how many quotes are open. It can set SaveMode to answer in place of the user. A
                // mode not tested in a branch below leaves that branch's dialog to decide.
                BeforeCloseQuoteInfo ppBeforeCloseQuoteInfo = new BeforeCloseQuoteInfo(this.AppObject, oSQuote.oCurrentOpenQuote, oSQuote.eIsDirty != DirtyStatus.None, oSQuote.eOpenedLockStatus == OpenedLockStatus.Read, this.m_oCQ.Count, bReOpeningCurrentQuote, bSaveAsWorkflow);
                m_oProgrammingPoints.BeforeCloseQuote(ppBeforeCloseQuoteInfo);
                BeforeCloseQuoteSaveMode eMode = ppBeforeCloseQuoteInfo.SaveMode;

                // The reorder path applies only to a writable, dirty, booked quote, with
                // reordering enabled and fJustDoIt false. When DisableSavingAfterBooked is set,
                // only quotes that StartedAsPO get here; the rest reach the "must book" prompt
                // below.
                if ((oSQuote.eOpenedLockStatus != OpenedLockStatus.Read) && (oSQuote.oCurrentOpenQuote.Status == QuoteStatus.Booked) && !fJustDoIt && m_bReOrderEnabled && (oSQuote.eIsDirty != DirtyStatus.None))
                {
                    if ((!this.AppObject.AppConfig.DisableSavingAfterBooked) || oSQuote.oCurrentOpenQuote.StartedAsPO)
                    {
                        // This flag is set before the answer is known so the save prompt and the
                        // clean-quote branch below are skipped for this close, whatever the
                        // reorder outcome.
                        bReOrderHandled = true;
                        DialogResult reOrderAnswer = DialogResult.None;
                        if (eMode == BeforeCloseQuoteSaveMode.ContinueSave)
                        {
                            reOrderAnswer = DialogResult.Yes;
                        }
                        else if (eMode == BeforeCloseQuoteSaveMode.CancelClose)
                        {
                            reOrderAnswer = DialogResult.Cancel;
                        }
                        else if (eMode == BeforeCloseQuoteSaveMode.DoNotSave)
                        {
                            reOrderAnswer = DialogResult.No;
                        }
                        else if (this.AppObject.AppConfig.ConfirmOrderDirtyMessageBox.Length > 0)
                        {
                            reOrderAnswer = ZALDETIABox.Show(this.AppObject.AppConfig.ConfirmOrderDirtyMessageBox, oSQuote.oCurrentOpenQuote.QuotationName, MessageBoxButtons.YesNoCancel);
                        }
                        else
                        {
                            sTmpMsg = string.Format(CenterpointResources.Strings.QuotationQuoteNumberHasBeenModifiedWouldYouLikeToReorderYourChanges, this.AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, oSQuote.oCurrentOpenQuote.QuoteNumber);
                            reOrderAnswer = ZALDETIABox.Show(sTmpMsg, oSQuote.oCurrentOpenQuote.QuotationName, MessageBoxButtons.YesNoCancel);
                        }
                        switch (reOrderAnswer)
                        {
                            case DialogResult.Yes:
                                // Yes resubmits the order, and the close continues only on
                                // OrderSubmittalResult.OrderSuccessful. Any other result leaves
                                // blnAnswer false, which is handled as a cancel near the end of
                                // the method.
                                blnAnswer = Current_OrderQuote(oQuote, false) == OrderSubmittalResult.OrderSuccessful;
                                break;
                            case DialogResult.No:
                                //----- We will end up discarding the entire quote -----
                                blnAnswer = true;
                                break;
                            case DialogResult.Cancel:
                                cancelledClose = true;
                                blnAnswer = false;
                                this.m_oProgrammingPoints.CloseQuoteCanceled(new CancelCloseQuoteInfo(AppObject, oQuote.QuotationID));
                                return false;
                        }
                    }
                }

                // This is the save prompt for a writable, dirty quote when the reorder path did
                // not run. Read-only or clean quotes, and calls with fJustDoIt, go to the else-if
                // branch further down.
                if (!bReOrderHandled && (oSQuote.eOpenedLockStatus != OpenedLockStatus.Read) && (oSQuote.eIsDirty != DirtyStatus.None) && (!fJustDoIt))
                {
                    DialogResult dlgAnswer;
                    // For a quote that was booked while saving after booking is disabled, the only
                    // choices are close-and-discard (OK) or Cancel. ContinueSave and DoNotSave
                    // both map to OK because no save is offered here.
                    if (this.AppObject.AppConfig.DisableSavingAfterBooked && oSQuote.oCurrentOpenQuote.WasBooked)
                    {
                        if ((eMode == BeforeCloseQuoteSaveMode.ContinueSave) || (eMode == BeforeCloseQuoteSaveMode.DoNotSave))
                        {
                            dlgAnswer = DialogResult.OK;
                        }
                        else if (eMode == BeforeCloseQuoteSaveMode.CancelClose)
                        {
                            dlgAnswer = DialogResult.Cancel;
                        }
                        else
                        {
                            sTmpMsg = string.Format(CenterpointResources.Strings.QuotationQuoteNumberHasBeenModifiedYouMustBookToSaveYourChanges, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, oSQuote.oCurrentOpenQuote.QuoteNumber);
                            sTmpMsg += Environment.NewLine + Environment.NewLine + CenterpointResources.Strings.ContinueToCloseAndDiscardYourChanges;
                            dlgAnswer = ZALDETIABox.Show(sTmpMsg, oSQuote.oCurrentOpenQuote.QuotationName, MessageBoxButtons.OKCancel);
                        }
                        switch (dlgAnswer)
                        {
                            case DialogResult.OK:
                                blnAnswer = true;
                                break;
                            case DialogResult.Cancel:
                                cancelledClose = true;
                                blnAnswer = false;
                                this.m_oProgrammingPoints.CloseQuoteCanceled(new CancelCloseQuoteInfo(AppObject, oQuote.QuotationID));
                                return false;
                        }
                    }
                    else
                    {
                        DialogResult dlgAnswerNew;
                        if (eMode == BeforeCloseQuoteSaveMode.ContinueSave)
                        {
                            dlgAnswerNew = DialogResult.Yes;
                        }
                        else if (eMode == BeforeCloseQuoteSaveMode.DoNotSave)
                        {
                            dlgAnswerNew = DialogResult.No;
                        }
                        else if (eMode == BeforeCloseQuoteSaveMode.CancelClose)
                        {
                            dlgAnswerNew = DialogResult.Cancel;
                        }
                        else if (eMode == BeforeCloseQuoteSaveMode.SendQuote)
                        {
                            // SendQuote mode sends the quote instead of saving it. A successful
                            // send maps to No, so the quote closes without a local save; a failed
                            // send maps to Cancel and keeps the quote open.
                            dlgAnswerNew = (SendQuote(oSQuote.oCurrentOpenQuote)) ? DialogResult.No : DialogResult.Cancel;
                        }
                        else
                        {
                            // No is the default, so when the save button is disabled no dialog
                            // appears and the close goes ahead without saving.
                            dlgAnswerNew = DialogResult.No;

                            if (m_oQuoteControl.SaveEnabled)
                            {
                                // A quote with a number gets the "modified" text, naming either
                                // its number or, when DisplayQuoteNameOnIsDirtyMessage is set, its
                                // name. That name may be replaced by the tab-prefix hook. An empty
                                // number takes the unsaved-quote wording in the else branch.
                                if (oSQuote.oCurrentOpenQuote.QuoteNumber != "")
                                {
                                    string quoteTabNameOrNumber;

                                    if (AppObject.AppConfig.DisplayQuoteNameOnIsDirtyMessage)
                                    {
                                        quoteTabNameOrNumber = oSQuote.oCurrentOpenQuote.QuotationName;

                                        if (!string.IsNullOrEmpty(AppObject.AppConfig.QuoteTabPrefix))
                                        {
                                            string quoteName = m_oProgrammingPoints.SetQuotationNameByPrefix(oSQuote.oCurrentOpenQuote, AppObject.AppConfig);
                                            if (!string.IsNullOrEmpty(quoteName))
                                            {
                                                quoteTabNameOrNumber = quoteName;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        quoteTabNameOrNumber = oSQuote.oCurrentOpenQuote.QuoteNumber;
                                    }

                                    if (AppObject.AppConfig.ShowAlternativeCloseQuoteMessage)
                                    {
                                        sTmpMsg = String.Format(CenterpointResources.Strings.AlternativeCloseQuoteMessage, oSQuote.oCurrentOpenQuote.QuotationName);
                                    }
                                    else
                                    {
                                        sTmpMsg = String.Format(CenterpointResources.Strings.QuotationQuoteNumberHasBeenModifiedWouldYouLikeToSaveYourChanges, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps, quoteTabNameOrNumber);
                                    }

                                    // The prefixed name becomes the dialog caption only when the
                                    // prefix hook actually produced a different name. For example,
                                    // a name "Lobby" turned into "Q-Lobby" shows "Q-Lobby" as
                                    // caption; otherwise the plain quotation name is used.
                                    if (!string.IsNullOrEmpty(AppObject.AppConfig.QuoteTabPrefix) && !quoteTabNameOrNumber.Equals(oSQuote.oCurrentOpenQuote.QuotationName))
                                    {
                                        dlgAnswerNew = ZALDETIABox.Show(sTmpMsg, quoteTabNameOrNumber, MessageBoxButtons.YesNoCancel);
                                    }
                                    else
                                    {
                                        dlgAnswerNew = ZALDETIABox.Show(sTmpMsg, oSQuote.oCurrentOpenQuote.QuotationName, MessageBoxButtons.YesNoCancel);
                                    }
                                }
                                else
                                {
                                    if (AppObject.AppConfig.ShowAlternativeCloseQuoteMessage && !string.IsNullOrEmpty(oSQuote.oCurrentOpenQuote.QuotationName))
                                    {
                                        sTmpMsg = String.Format(CenterpointResources.Strings.AlternativeCloseQuoteMessage, oSQuote.oCurrentOpenQuote.QuotationName);
                                    }
                                    else
                                    {
                                        sTmpMsg = string.Format(CenterpointResources.Strings.AnUnsavedQuotationQuoteNumberHasBeenModifiedWouldYouLikeToSaveYourChanges, AppObject.AppConfig.SystemNameRetailQuoteSingular, oSQuote.oCurrentOpenQuote.QuotationName);

                                        // A non-empty translation override replaces the resource
                                        // text and is formatted with the quotation name alone.
                                        if (!string.IsNullOrEmpty(AppObject.TranslationConfig.AnUnsavedQuoteHasBeenModifiedWouldYouLikeToSaveYourChanges))
                                        {
                                            sTmpMsg = String.Format(AppObject.TranslationConfig.AnUnsavedQuoteHasBeenModifiedWouldYouLikeToSaveYourChanges, oSQuote.oCurrentOpenQuote.QuotationName);
                                        }
                                    }

                                    dlgAnswerNew = ZALDETIABox.Show(sTmpMsg, oSQuote.oCurrentOpenQuote.QuotationName, MessageBoxButtons.YesNoCancel);
                                }
                            }
                        }

                        switch (dlgAnswerNew)
                        {
                            case DialogResult.Yes:
                                // Yes saves the quote interactively, and the close continues only
                                // if that save returns true.
                                blnAnswer = this.Current_SaveQuote(oSQuote.oCurrentOpenQuote, false, true, true, true, true, false, true, false, false, false, false, QuoteSaveContext.Interactive, false);
                                break;
                            case DialogResult.No:
                                blnAnswer = true;
                                break;
                            case DialogResult.Cancel:
                                cancelledClose = true;
                                blnAnswer = false;
                                this.m_oProgrammingPoints.CloseQuoteCanceled(new CancelCloseQuoteInfo(AppObject, oQuote.QuotationID));
                                return false;
                        }
                    }
                }
                else if (!bReOrderHandled)
                {
                    if (eMode == BeforeCloseQuoteSaveMode.CancelClose)
                    {
                        blnAnswer = false;
                    }
                    else if (eMode == BeforeCloseQuoteSaveMode.SendQuote)
                    {
                        blnAnswer = (SendQuote(oSQuote.oCurrentOpenQuote)) ? true : false;
                    }
                    else
                    {
                        blnAnswer = true;
                    }
                }

                if (blnAnswer)
                {
                    // idQuote stays Guid.Empty when the tracked quote object is already null,
                    // which skips both unlock blocks below.
                    idQuote = System.Guid.Empty;
                    if (oSQuote.oCurrentOpenQuote != null)
                    {
                        idQuote = oSQuote.oCurrentOpenQuote.QuotationID;
                    }

                    // With a vendor host, unless the quote is being reopened, the form is hidden,
                    // remote vendor running is cleared and the quote is loaded again by ID without
                    // UI.
                    if (this.m_oVendorHost != null)
                    {
                        if (oSQuote.oCurrentOpenQuote != null)
                        {
                            if (!bReOpeningCurrentQuote)
                            {
                                AppObject.RunningRemoteVendorFunction = false;
                                HideMe();

                                oSQuote.oCurrentOpenQuote = null;
                                LoadQuoteNoUI(idQuote);
                            }
                        }
                    }

                    if (idQuote != System.Guid.Empty)
                    {
                        // Releases this user's lock on the quote. When quotes are saved and opened
                        // from the local cache, the cache's open lock is released as well.
                        AppObject.DataAccess.UnlockQuote(idQuote, AppObject.DataAccess.UserID);

                        if (AppObject.LocalDataAccess.QuoteCacheOptions.SaveAndOpenQuoteFromCache)
                        {
                            AppObject.LocalDataAccess.UnlockQuoteOnCacheFromOpen(oSQuote.oCurrentOpenQuote);
                        }
                    }

                    // Dealer (non-manufacturer) users closing a Submitted quote also query the
                    // remote lock. GetQuoteUnLock is called only when IsQuoteLocked sets the
                    // transaction value to 1.
                    if (idQuote != System.Guid.Empty && (!AppObject.User.Manufacturer && oQuote.Status == QuoteStatus.Submitted))
                    {
                        bool fUnlocked = false;
                        int iRDATransaction = 0;
                        AppObject.RemoteDataAccess.IsQuoteLocked(idQuote, ref iRDATransaction);
                        if (iRDATransaction == 1)
                        {
                            AppObject.RemoteDataAccess.GetQuoteUnLock(idQuote, ref fUnlocked);
                        }
                    }

                    // The quote is removed from the project control, its tab and m_oCQ, then the
                    // CurrentQuote fields are reset. Any code still holding that entry then sees
                    // no quote, a clean state and unknown source and lock status.
                    projectControl1.RemoveOpenQuote(oQuote);
                    this.m_oQuoteControl.RemoveQuoteTab(oQuote);
                    m_oCQ.Remove(idQuote);
                    oSQuote.oCurrentOpenQuote = null;
                    oQuoteCopy = null;
                    oSQuote.eCurrentQuoteSource = CurrentQuoteSource.Unknown;
                    oSQuote.eIsDirty = DirtyStatus.None;
                    oSQuote.eOpenedLockStatus = OpenedLockStatus.Unknown;
                    oSQuote.ParentQuote = null;
                    // Outside vendor mode, closing a quote also stops the running vendor
                    // processes.
                    if (!this.AppObject.VendorMode)
                    {
                        ((DealerVendorProcessList)AppObject.VendorProcessList).StopVendors(true, false);
                    }
                }
            }
            else
            {
                blnAnswer = true;
            }

            // This catches the paths that set blnAnswer false without returning early: a failed
            // reorder or save, CancelClose, or a failed send on a clean quote. They raise the same
            // cancel hook as the explicit Cancel answers.
            if (!blnAnswer)
            {
                cancelledClose = true;
                this.m_oProgrammingPoints.CloseQuoteCanceled(new CancelCloseQuoteInfo(AppObject, oQuote.QuotationID));
            }

            // AfterCloseQuote runs for both outcomes with the result passed in. The quote's
            // background controls are disposed even when the close was stopped.
            this.m_oProgrammingPoints.AfterCloseQuote(new CloseQuoteInfo(AppObject, oQuote, blnAnswer));

            m_bOpenFromOrderHoldForm = false;

            DisposeBackgroundQuoteControls(oQuote.QuotationID);

            GC.Collect();

            // Only a real close refreshes the whole form and the toolbar for whichever quote is
            // now current.
            if (blnAnswer)
            {
                Form_UpdateTheWorld(null);
                if (m_oQuoteControl.CurrentQuote != null)
                {
                    Current_UpdateToolbarButtons(m_oQuoteControl.CurrentQuote);
                }
            }

            projectControl1.UnSelectQuote();
           
            return blnAnswer;
        }

        private void OnCurrentLeadTimeQuote(object sender, EventArgs e)
        {
            Current_LTQuote(this.m_oQuoteControl.CurrentQuote);
        }

        /// <summary>
        /// Runs a lead-time calculation on an open quote. The quote must be in m_oCQ, since the
        /// indexer is used without a check. Nothing happens if the tracked object is not this same
        /// instance.
        /// </summary>
        private void Current_LTQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
        {
            bool bProceed = false;
            CurrentQuote oSQuote = m_oCQ[oQuote.QuotationID];

            if (oSQuote.oCurrentOpenQuote != oQuote)
            {
                return;
            }

            // Pulls pending UI edits into the quote so the hook and the validation see current
            // data.
            AppObject.GetQuoteDirtyData(oSQuote.oCurrentOpenQuote);

            // A false return from the BeforeQuoteLeadTime hook stops everything, including the
            // After hook.
            if (!this.m_oProgrammingPoints.BeforeQuoteLeadTime(oSQuote.oCurrentOpenQuote, AppObject))
            {
                return;
            }

            // Validation against the Priced status gates the calculation. When it fails, the After
            // hook and the write-back below still run, but no close happens.
            bProceed = this.m_oQuoteBusinessLogic.ValidQuote(oSQuote.oCurrentOpenQuote, QuoteStatus.Priced, this);

            if (bProceed)
            {
                this.m_oQuoteControl.AcquireDirtyData(oSQuote.oCurrentOpenQuote.QuotationID);

                // Manufacturers must confirm, and the quote is saved in locked context first.
                // Declining, or a failed save, returns without the After hook.
                if (fIsManufacturer)
                {
                    if (ZALDETIABox.Show(CenterpointResources.Strings.AreYouSureYouWantToCalculateLeadTimeForThisQuoteDoingSoWillSaveTheQuoteAndCloseIt, CenterpointResources.Strings.LeadTime, MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        if (!this.Current_SaveQuote(oSQuote.oCurrentOpenQuote, false, true, false, false, false, false, false, false, false, false, false, QuoteSaveContext.Locked, false))
                        {
                            return;
                        }
                    }
                    else
                    {
                        return;
                    }
                }

                QuoteLeadTime oLeadTime = new QuoteLeadTime(AppObject, false);
                // On success a manufacturer's quote is marked clean and refreshed in the project
                // control. For dealers, line item masters are flagged unloaded and the dirty state
                // becomes QuoteSendAttempted, so Form_UpdateTheWorld reloads them.
                if (oLeadTime.DoLeadTime(oSQuote.oCurrentOpenQuote, this.AppObject.User.SecurityXML))
                {
                    if (fIsManufacturer)
                    {
                        oSQuote.eIsDirty = DirtyStatus.None;
                        this.projectControl1.UpdateQuote(oSQuote.oCurrentOpenQuote.QuotationID);
                    }
                    else
                    {
                        //----- Have to reload the quote for the UI to show that the dirty quote was saved -----
                        oSQuote.oCurrentOpenQuote.SetLoadedLineItemMasters(false);
                        oSQuote.eIsDirty = DirtyStatus.QuoteSendAttempted;
                        this.Form_UpdateTheWorld(oSQuote.oCurrentOpenQuote);
                    }
                }
            }

            // A false return from the After hook skips the write-back and the manufacturer close.
            if (!this.m_oProgrammingPoints.AfterQuoteLeadTime(oSQuote.oCurrentOpenQuote, AppObject))
            {
                return;
            }

            // Stores the entry back under the same key after the dirty flag changes above.
            m_oCQ[oQuote.QuotationID] = oSQuote;

            // Only a manufacturer run that passed validation ends by closing the quote through the
            // three-argument close overload.
            if (bProceed && fIsManufacturer)
            {
                this.Current_CloseQuote(false, false, oSQuote.oCurrentOpenQuote);
                //----- Make sure we don't display the last project in the pdm -----
                projectControl1.UnSelectQuote();
            }
        }
        
        /// <summary>
        /// Runs lead time by quote ID, opening the quote first if needed. When the button allows
        /// it, the quote is closed afterwards with fJustDoIt true, so no save or reorder prompt
        /// appears.
        /// </summary>
        private void Current_LTQuote(System.Guid QuoteID)
        {
            if (!m_oCQ.ContainsKey(QuoteID))
            {
                Current_OpenQuote(QuoteID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
            }

            if (this.toolBarButtonLeadTime.Enabled && this.toolBarButtonLeadTime.Visible)
            {
                Current_LTQuote(m_oCQ[QuoteID].oCurrentOpenQuote);

                // If the inner call already closed the quote (manufacturer path), the entry is
                // gone and there is nothing left to close.
                if (m_oCQ.ContainsKey(QuoteID))
                {
                    Current_CloseQuote(true, false, m_oCQ[QuoteID].oCurrentOpenQuote);
                }
            }
            else
            {
                // Without a vendor host, a disabled button does nothing, and a quote opened above
                // stays open.
                if (this.m_oVendorHost != null)
                {
                    this.m_oVendorHost.AddMessage("Unable to get a lead-time for the quote - action has been disabled due to edit rules. Try editing the quote and performing the action manually.");

                    if (m_oCQ.ContainsKey(QuoteID))
                    {
                        Current_CloseQuote(true, false, m_oCQ[QuoteID].oCurrentOpenQuote);
                    }
                }
            }
        }

        /// <summary>
        /// Engineers a quote by ID, opening it first if needed. Returns the result of the
        /// clsQuotation overload when the engineering button is enabled and visible; otherwise
        /// false, after a vendor-host message and forced close.
        /// </summary>
        private bool Current_EngineerQuote(System.Guid QuoteID) 
        {
            // load quote
            if (!m_oCQ.ContainsKey(QuoteID))
            {
                Current_OpenQuote(QuoteID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
            }

            if (this.toolBarButtonEngineering.Enabled && this.toolBarButtonEngineering.Visible)
            {
                return Current_EngineerQuote(m_oCQ[QuoteID].oCurrentOpenQuote);
            }
            else
            {
                if (this.m_oVendorHost != null)
                {
                    this.m_oVendorHost.AddMessage("Unable to engineer quote - action has been disabled due to edit rules. Try editing the quote and performing the action manually.");

                    if (m_oCQ.ContainsKey(QuoteID))
                    {
                        Current_CloseQuote(true, false, m_oCQ[QuoteID].oCurrentOpenQuote);
                    }
                }
            }

            return false;
        }

        void OnCurrentEngineerQuote(object sender, EventArgs e)
        {
            Current_EngineerQuote(this.m_oQuoteControl.CurrentQuote);
        }

        /// <summary>
        /// Submits a quote to engineering and returns true only after a successful server save. A
        /// quote not in m_oCQ is wrapped in a temporary CurrentQuote. For such a quote,
        /// verification, lock checking, dirty-flag updates, the final close and the write-back are
        /// all skipped.
        /// </summary>
        private bool Current_EngineerQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote)
        {
            bool bOpen = m_oCQ.ContainsKey(Quote.QuotationID);
            bool result = false;
            CurrentQuote oSQuote;
            if (bOpen)
                oSQuote = m_oCQ[Quote.QuotationID];
            else
            {
                oSQuote = new CurrentQuote();
                oSQuote.oCurrentOpenQuote = Quote;
            }

            // Without the EngineerQuote security right, only an access-denied box is shown and
            // false is returned.
            if (AppObject.User.ValidateSecurity("EngineerQuote"))
            {

                if (bOpen)
                    this.ForceQuoteVerification(Quote, QuoteStatus.Submitted, AppObject.User);

                QuoteServerSave oServerSave = new QuoteServerSave(AppObject);

                if (!(Quote == null))
                {
                    // The quote must have lines needing engineering, and an open quote must also
                    // pass DoSomeLockChecking; a failure in either returns false silently.
                    if (this.HaveEngineerQuotes(Quote, true))
                    {
                        if (!bOpen || (bOpen && DoSomeLockChecking(false, false, Quote)))
                        {
                            string engineeringButtonCaption = this.AppObject.AppConfig.EngineeringButtonCaption;

                            if (string.IsNullOrEmpty(engineeringButtonCaption))
                            {
                                engineeringButtonCaption = CenterpointResources.Strings.Engineering;
                            }
                            // A null result means the effective date is acceptable. Any other
                            // string is shown and stops the submission. The caption and
                            // required-data tab name fill the message's placeholders.
                            string sMsg = SubmitOrderHelper.ValidateQuoteEffectiveDate(Quote, this.AppObject,
                                CenterpointResources.Strings.QuotesCannotBeSubmittedToEngineeringWithAQuoteEffectiveDate,
                                CenterpointResources.Strings.QuotesCannotBeSubmittedToEngineeringWithAFutureQuoteEffectiveDate,
                                new object[] { engineeringButtonCaption, this.AppObject.AppConfig.RequiredDataTabName });
                            if (sMsg != null)
                            {
                                ZALDETIABox.Show(sMsg, CenterpointResources.Strings.Notification, MessageBoxButtons.OK);
                                return false;
                            }

                            // Loads the UI edits so the header is current before the hook and the
                            // checks read it.
                            AppObject.GetQuoteDirtyData(Quote); //Must do to make sure the header is up to date
                            BeforeEngineeringParameters oParameters = new BeforeEngineeringParameters(AppObject, Quote);
                            if (!m_oProgrammingPoints.BeforeEngineering(oParameters))
                            {
                                return false;
                            }
                            // The hook can ask for an attribute consistency check. The sign-off
                            // form is shown if config or the user's security asks for it. A pass
                            // records m_bAttributeConsistencyChecked.
                            if (oParameters.RunConsistencyCheck)
                            {
                                bool bShowSignOffForm = AppObject.AppConfig.UseAttributeDisplaySignOffForm || AppObject.User.ValidateSecurity("UseAttributeDisplaySignOffForm");
                                if (!CheckConsistency(Quote, bShowSignOffForm))
                                    return false;
                                else
                                    m_bAttributeConsistencyChecked = true;
                            }

                            if (m_oQuoteBusinessLogic.ValidQuote(Quote, QuoteStatus.Submitted, this))
                            {
                                Quote.LastQuoteHeaderChange = System.DateTime.Now;
                                System.Guid idQuote = Quote.QuotationID;
                                // With custom process workflow, the header must validate and
                                // StartEngineering must find lines to engineer. Without it, only
                                // the special-order data is reset.
                                if (AppObject.AppConfig.EnableCustomProcessWF)
                                {
                                    if (!this.m_oQuoteControl.ValidateSave(Quote.QuotationID))
                                    {
                                        HeaderErrors oHeadError = new HeaderErrors(m_oQuoteControl.QuoteHeaderErrors(Quote.QuotationID), this.Icon, CenterpointResources.Strings.SaveValidation, CenterpointResources.Strings.SubmitQuote, AppObject);
                                        oHeadError.ShowDialog(this);
                                        return false;
                                    }

                                    SubmitEngineeringHelper.ResetSpecialOrderStatusBeforeSendingToEngineering(AppObject, Quote);
                                    if (!WorkflowHelperShared.StartEngineering(AppObject, Quote))
                                    {
                                        MessageBox.Show(CenterpointResources.Strings.ThereAreNoLinesThatRequireEngineering, CenterpointResources.Strings.NoEngineeringRequired);
                                        return false;
                                    }
                                }
                                else
                                {
                                    SubmitEngineeringHelper.ResetSpecialOrderDataBeforeSendingToEngineering(AppObject, Quote);
                                }

                                // Given Server date
                                Quote.EngineeringDate = WorkflowHelperShared.GetServerTime(AppObject);
                                // The first-sent date is set only once, while it still holds the
                                // minimum smalldatetime value.
                                if (Quote.FirstSentToEngineeringDate == SQLHelper.GetMinSmallDateTime())
                                    Quote.FirstSentToEngineeringDate = Quote.EngineeringDate;

                                // The quote is saved locally in locked context first. The server
                                // step runs only if that save succeeds and a server connection is
                                // available.
                                if (Current_SaveQuote(Quote, true, false, false, false, false, false, false, false, false, false, false, QuoteSaveContext.Locked, false)
                                    && AppObject.RemoteDataAccess.HaveServerConnection(AppObject.AppConfig.SecureService))
                                {
                                    // Status is switched to Submitted just for the server save.
                                    // For open quotes the old status is put back if the server
                                    // save fails.
                                    QuoteStatus saveStatus = Quote.Status;
                                    Quote.Status = QuoteStatus.Submitted;
                                    WeltaRia.WebCommon.ReturnCodes ret = ReturnCodes.Success;
                                    if (oServerSave.DoServerSave(Quote, false, ref ret, this.fIsManufacturer))
                                    {
                                        // After a server save, a manufacturer's quote is marked
                                        // clean. A dealer's quote is saved locally again, and its
                                        // stored error and local dirty bit are cleared.
                                        if (this.fIsManufacturer)
                                        {
                                            if (bOpen)
                                                oSQuote.eIsDirty = DirtyStatus.None;
                                            this.projectControl1.UpdateQuote(idQuote);
                                        }
                                        else
                                        {
                                             if (bOpen)
                                                oSQuote.eIsDirty = DirtyStatus.QuoteSendAttempted;
                                            Current_SaveQuote(Quote, false, false, false, false, true, false, false, true, false, false, false, QuoteSaveContext.Locked, false);
                                            AppObject.LocalDataAccess.ClearQuoteError(idQuote);
                                            AppObject.LocalDataAccess.UpdateQuoteDirtyBit(idQuote, LocalQuoteDirtyBit.Clear);
                                        }

                                        // The After hook runs before an open quote is closed
                                        // through the parameterless close overload.
                                        m_oProgrammingPoints.AfterEngineering(Quote, AppObject);
                                        if (bOpen)
                                        {
                                            this.Current_CloseQuote();
                                            //----- Make sure we don't display the last project in the pdm -----
                                            projectControl1.UnSelectQuote();
                                        }

                                        result = true;
                                        projectControl1.UpdateQuote(idQuote);
                                    }
                                    else
                                    {
                                        if (bOpen)
                                            Quote.Status = saveStatus;
                                    }
                                    // CompanyBlockedForOrders clears the serialized unit
                                    // configuration and drawing data, whether or not the server
                                    // save returned true.
                                    if (ret == ReturnCodes.CompanyBlockedForOrders)
                                    {
                                        Quote.ResetUnitConfigurationSerialize();
                                        Quote.ResetUnitDrawingSerialize();
                                    }
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                ZALDETIABox.Show(ZALDETIA.HelperClasses.Resources.Strings.AccessDenied, ZALDETIA.HelperClasses.Resources.Strings.AccessDenied, MessageBoxButtons.OK);
            }

            // Writes the possibly updated entry back, but only for quotes that were open and are
            // still tracked.
            if (bOpen && m_oCQ.ContainsKey(oSQuote.oCurrentOpenQuote.QuotationID))
                m_oCQ[Quote.QuotationID] = oSQuote;

            return result;
        }

        /// <summary>
        /// Starts the workflow for a quote after three gates: the effective-date check, the
        /// BeforeStartWorkflow hook and header validation. The user can go past header errors by
        /// answering Yes. It returns false only when one of those gates stops it; once
        /// StartWorkflow has run the result is true, even if an error was shown.
        /// </summary>
        private bool Current_StartWorkflow(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
        {
            string sMsg = SubmitOrderHelper.ValidateQuoteEffectiveDate(quote, this.AppObject,
                CenterpointResources.Strings.QuotesCannotBeSubmittedWithAQuoteEffectiveDate,
                CenterpointResources.Strings.QuotesCannotBeSubmittedWithAFutureQuoteEffectiveDate,
                new object[] { this.AppObject.AppConfig.RequiredDataTabName });
            if (sMsg != null)
            {
                ZALDETIABox.Show(sMsg, CenterpointResources.Strings.Error, MessageBoxButtons.OK);
                return false;
            }

            BeforeStartWorkflowParams oParams = new BeforeStartWorkflowParams(this.AppObject, quote);
            if (!m_oProgrammingPoints.BeforeStartWorkflow(oParams))
                return false;

            this.m_oQuoteControl.AcquireDirtyData(quote.QuotationID);

            if (!this.m_oQuoteControl.ValidateSave(quote.QuotationID))
            {
                bool bProceed = false;

                using (HeaderErrors oHeadError = new HeaderErrors(m_oQuoteControl.QuoteHeaderErrors(quote.QuotationID), this.Icon, CenterpointResources.Strings.SaveValidation, CenterpointResources.Strings.SubmitQuote, AppObject))
                {
                    bProceed = (oHeadError.ShowDialog(this) == DialogResult.Yes);
                }
                if (!bProceed)
                {
                    return false;
                }
            }

            // A null return means the workflow started; any string is the error to show.
            string sError = m_oWorkflowHelper.StartWorkflow(quote, m_oProgrammingPoints);
            if (sError == null)
            {
                // The quote is marked not dirty, then the quote control's current quote is saved
                // in locked context. If the save fails, only the toolbar is refreshed and the
                // quote stays open. If it succeeds, the parameterless close overload runs.
                Current_DirtyQuote(false, quote);
                if (!Current_SaveQuote(m_oQuoteControl.CurrentQuote, false, true, true, false, false, true, false, false, false, false, false, QuoteSaveContext.Locked, false))
                {
                    this.Current_UpdateToolbarButtons(quote);
                }
                else
                {
                    this.Current_CloseQuote();
                }
            }
            else
            {
                ZALDETIABox.Show(sError, CenterpointResources.Strings.Error);
            }

            // Clears the helper's quote reference on every path that reached StartWorkflow.
            m_oWorkflowHelper.CurrentQuote = null;
            return true;
        }

        /// <summary>
        /// Contracts a quote by ID, opening it first if needed. It uses the same toolbar button as
        /// booking, so contract and book are enabled together.
        /// </summary>
        private void Current_ContractQuote(System.Guid QuoteID)
        {
            // load quote
            if (!m_oCQ.ContainsKey(QuoteID))
            {
                Current_OpenQuote(QuoteID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
            }

            if (this.toolBarButtonContractBook.Enabled && this.toolBarButtonContractBook.Visible)
            {
                Current_ContractQuote(m_oCQ[QuoteID].oCurrentOpenQuote);
            }
            else
            {
                if (this.m_oVendorHost != null)
                {
                    this.m_oVendorHost.AddMessage("Unable to contract quote - action has been disabled due to edit rules. Try editing the quote and performing the action manually.");

                    if (m_oCQ.ContainsKey(QuoteID))
                    {
                        Current_CloseQuote(true, false, m_oCQ[QuoteID].oCurrentOpenQuote);
                    }
                }
            }
        }

        /// <summary>
        /// Books a quote by ID, opening it first if needed. It is gated by
        /// toolBarButtonContractBook, the same button as contracting.
        /// </summary>
        private void Current_BookQuote(System.Guid QuoteID)
        {
            // load quote
            if (!m_oCQ.ContainsKey(QuoteID))
            {
                Current_OpenQuote(QuoteID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
            }

            if (this.toolBarButtonContractBook.Enabled && this.toolBarButtonContractBook.Visible)
            {
                Current_BookQuote(m_oCQ[QuoteID].oCurrentOpenQuote);
            }
            else
            {
                if (this.m_oVendorHost != null)
                {
                    this.m_oVendorHost.AddMessage("Unable to book quote - action has been disabled due to edit rules. Try editing the quote and performing the action manually.");

                    if (m_oCQ.ContainsKey(QuoteID))
                    {
                        Current_CloseQuote(true, false, m_oCQ[QuoteID].oCurrentOpenQuote);
                    }
                }
            }
        }

        /// <summary>
        /// Certifies the current quote through DoCertify and ignores the result.
        /// </summary>
        void OnCurrentCertifyQuote(object sender, EventArgs e)
        {
            DoCertify(m_oQuoteControl.CurrentQuote);

        }

        /// <summary>
        /// Certifies by ID, opening the quote first if needed. Returns DoCertify's result when the
        /// certify button is enabled and visible; otherwise false, after a vendor-host message and
        /// forced close.
        /// </summary>
        private bool Current_CertifyQuote(System.Guid QuoteID)
        {
            // load quote
            if (!m_oCQ.ContainsKey(QuoteID))
            {
                Current_OpenQuote(QuoteID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
            }

            if (this.toolBarButtonCertify.Enabled && this.toolBarButtonCertify.Visible)
            {
                return DoCertify(m_oCQ[QuoteID].oCurrentOpenQuote);
            }
            else
            {
                if (this.m_oVendorHost != null)
                {
                    this.m_oVendorHost.AddMessage("Unable to certify quote - action has been disabled due to edit rules. Try editing the quote and performing the action manually.");

                    if (m_oCQ.ContainsKey(QuoteID))
                    {
                        Current_CloseQuote(true, false, m_oCQ[QuoteID].oCurrentOpenQuote);
                    }
                }
            }

            return false;
        }
    }
}
