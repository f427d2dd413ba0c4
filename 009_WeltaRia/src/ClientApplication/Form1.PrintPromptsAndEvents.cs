/*
 * Runs the checks and preparation around printing a quote from the main form, and keeps the File
 * menu in step with the open quotes. A print request from the overflow button or a custom UI
 * region goes through OnPrintQuote. That method checks the user's rights, asks whether to update
 * line items, checks that printing is enabled and checks the read-only dirty state, in that order,
 * before it hands the quote to Current_PrintQuote. PromptForSaveDuringPrint decides, from
 * configuration and the quote's booking state, whether printing may go on and whether the quote
 * should be saved first. TranslateLinesDuringPrint brings line items into a target culture before
 * output. The m_oCQ dictionary of open quotes, keyed by QuotationID, holds each quote's dirty
 * status: Current_DirtyQuote writes it, and the print gate and the File menu handler read it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Globalization;
using System.Threading;
using System.Xml.Serialization;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Contacts;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ClientApplication.CustomUI;
using WeltaRia.CenterpointQuoteControls;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.UpdatePK;

using System.Runtime.CompilerServices;


using System.Data.SqlClient;


namespace WeltaRia.ClientApplication
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Returns false when the print, fax or view must be abandoned, and true otherwise. The out
        /// flag saveQuote tells the caller whether to save before going on. Which behaviour applies
        /// is chosen by the AutoSaveOnPrintQuote configuration value.
        /// </summary>
        private bool PromptForSaveDuringPrint(clsQuotation quote, ReportQuoteNum reportQuoteNumber, bool faxReport, bool printReport, out bool saveQuote)
        {
            // This permission result chooses the wording for an already booked quote: without it
            // the message asks for a rebook, with it for a resubmit, or for a submit when the
            // quote has never been ordered.
            bool rebookOrResubmit = AppObject.User.ValidateSecurity("NeedsPendingBookingOnlyOnce");
            // Set to false up front so every return path leaves the out parameter assigned. Only a
            // Yes in the hard prompt, a Yes in the soft prompt when nothing blocks it, or AutoSave
            // mode sets it to true.
            saveQuote = false;
            // The configuration integer is cast to the enum. A value that matches no case falls
            // out of the switch and returns true with saveQuote false.
            AutoSaveOnPrintQuoteType autoSavePrintQuoteType = (AutoSaveOnPrintQuoteType)AppObject.AppConfig.AutoSaveOnPrintQuote;
            switch (autoSavePrintQuoteType)
            {
                // Hard mode checks fax before print, and print before view, to pick the message.
                // For a booked quote, or one already ordered that started as a PO, only an OK
                // button is shown, so the dialog can never return Yes and the method returns
                // false. Example: a booked quote being faxed shows the rebook message with OK, and
                // the fax is cancelled.
                case AutoSaveOnPrintQuoteType.AutoSaveYesNoHard:
                    //prompt user: if Yes we will save the order,
                    //		   if No , we will not print.
                    {
                        string Message = "";
                        MessageBoxButtons mbbButtons = MessageBoxButtons.YesNo;
                        if (faxReport)
                        {
                            Message = Strings.TheOrderWillBeSavedPriorToFaxingDoYouWantToContinue;
                            // BookDate above DateTime.MinValue marks the quote as booked. The
                            // quote != null tests mean that a null quote keeps the default save
                            // prompt.
                            if (quote != null && quote.BookDate > DateTime.MinValue)
                            {
                                mbbButtons = MessageBoxButtons.OK;
                                Message = Strings.TheOrderMustBeRebookedPriorToFaxing;
                                if (rebookOrResubmit)
                                {
                                    Message = Strings.TheOrderMustBeResubmittedPriorToFaxing;
                                    if (quote.FirstOrderDate == DateTime.MinValue)
                                        Message = Strings.TheOrderMustBeSubmittedPriorToFaxing;
                                }
                            }
                            else if (quote != null && quote.FirstOrderDate > DateTime.MinValue && quote.StartedAsPO)
                            {
                                // An order that was placed before and started as a PO is also
                                // blocked, always with the resubmit wording, whatever the
                                // permission says.
                                mbbButtons = MessageBoxButtons.OK;
                                Message = Strings.TheOrderMustBeResubmittedPriorToFaxing;
                            }
                        }
                        else if (printReport)
                        {
                            Message =    Strings.TheOrderWillBeSavedPriorToPrintingDoYouWantToContinue;
                            if (quote != null && quote.BookDate > DateTime.MinValue)
                            {
                                mbbButtons = MessageBoxButtons.OK;
                                Message = Strings.TheOrderMustBeRebookedPriorToPrinting;
                                if (rebookOrResubmit)
                                {
                                    Message = Strings.TheOrderMustBeResubmittedPriorToPrinting;
                                    if (quote.FirstOrderDate == DateTime.MinValue)
                                        Message = Strings.TheOrderMustBeSubmittedPriorToPrinting;
                                }
                            }
                            else if (quote != null && quote.FirstOrderDate > DateTime.MinValue && quote.StartedAsPO)
                            {
                                mbbButtons = MessageBoxButtons.OK;
                                Message = Strings.TheOrderMustBeResubmittedPriorToPrinting;
                            }
                        }
                        else
                        {
                            Message = Strings.TheOrderWillBeSavedPriorToViewingDoYouWantToContinue;
                            if (quote != null && quote.BookDate > DateTime.MinValue)
                            {
                                mbbButtons = MessageBoxButtons.OK;
                                Message = Strings.TheOrderMustBeRebookedPriorToViewing;
                                if (rebookOrResubmit)
                                {
                                    Message = Strings.TheOrderMustBeResubmittedPriorToViewing;
                                    if (quote.FirstOrderDate == DateTime.MinValue)
                                        Message = Strings.TheOrderMustBeSubmittedPriorToViewing;
                                }
                            }
                            else if (quote != null && quote.FirstOrderDate > DateTime.MinValue && quote.StartedAsPO)
                            {
                                mbbButtons = MessageBoxButtons.OK;
                                Message =    Strings.TheOrderMustBeResubmittedPriorToViewing;
                            }
                        }
                        // Anything other than Yes returns false, so No in a Yes/No box and OK in a
                        // blocking box both stop the action.
                        if (ZALDETIABox.Show(Message, Strings.Notification, mbbButtons) == DialogResult.Yes)
                        {
                            saveQuote = true;
                        }
                        else
                            return false;
                    }
                    break;
                // Soft mode always shows Yes/No. No prints without saving. Yes saves, unless the
                // quote is booked or ordered from a PO; in that case userHasToCancel turns Yes
                // into a cancel, so the user can rebook or resubmit first.
                case AutoSaveOnPrintQuoteType.AutoSaveYesNoSoft:
                    //prompt user: if Yes we will save the order
                    //if No we will just print the order.
                    {
                        string Message = "";
                        // Two line breaks put a blank line between the recommendation and any
                        // email note appended to it.
                        string Sep = Environment.NewLine + Environment.NewLine;
                        bool userHasToCancel = false;
                        if (faxReport)
                        {
                            Message = Strings.WeRecommendSavingPriorToFaxingTheOrderDoYouWantToSaveTheOrderNow;
                            if (quote != null && quote.BookDate > DateTime.MinValue)
                            {
                                userHasToCancel = true;
                                Message = Strings.WeRecommendRebookingPriorToFaxingTheOrderDoYouWantToRebookTheOrderNow;
                                if (rebookOrResubmit)
                                {
                                    Message = Strings.WeRecommendResubmittingPriorToFaxingTheOrderDoYouWantToResubmitTheOrderNow;
                                    if (quote.FirstOrderDate == DateTime.MinValue)
                                        Message = Strings.WeRecommendSubmittingPriorToFaxingTheOrderDoYouWantToSubmitTheOrderNow;
                                }
                            }
                            else if (quote != null && quote.FirstOrderDate > DateTime.MinValue && quote.StartedAsPO)
                            {
                                userHasToCancel = true;
                                Message = Strings.WeRecommendResubmittingPriorToFaxingTheOrderDoYouWantToResubmitTheOrderNow;
                            }
                        }
                        else if (printReport)
                        {
                            Message = Strings.WeRecommendSavingPriorToPrintingTheOrderDoYouWantToSaveTheOrderNow;
                            if (quote != null && quote.BookDate > DateTime.MinValue)
                            {
                                userHasToCancel = true;
                                Message = Strings.WeRecommendRebookingPriorToPrintingTheOrderDoYouWantToRebookTheOrderNow;
                                if (rebookOrResubmit)
                                {
                                    Message = Strings.WeRecommendResubmittingPriorToPrintingTheOrderDoYouWantToResubmitTheOrderNow;
                                    if (quote.FirstOrderDate == DateTime.MinValue)
                                        Message = Strings.WeRecommendSubmittingPriorToPrintingTheOrderDoYouWantToSubmitTheOrderNow;
                                }
                            }
                            else if (quote != null && quote.FirstOrderDate > DateTime.MinValue && quote.StartedAsPO)
                            {
                                userHasToCancel = true;
                                Message = Strings.WeRecommendResubmittingPriorToPrintingTheOrderDoYouWantToResubmitTheOrderNow;
                            }
                        }
                        else
                        {
                            Message = Strings.WeRecommendSavingPriorToViewingTheOrderDoYouWantToSaveTheOrderNow;

                            // The email-queue notes are added only in the view branch. The first
                            // note covers a quote that has never been booked or ordered, because
                            // saving is enough for such a quote.
                            bool useEmailQueue = AppObject.AppConfig.UseEmailQueueForReports;
                            if (quote != null && quote.BookDate == DateTime.MinValue && quote.FirstOrderDate == DateTime.MinValue && useEmailQueue)
                            {
                                Message += Sep + Strings.NoteYouMustSaveTheOrderPriorToUsingTheEmailFunctionality;
                            }
                            else if (quote != null && quote.BookDate > DateTime.MinValue)
                            {
                                userHasToCancel = true;
                                Message = Strings.WeRecommendRebookingPriorToViewingTheOrderDoYouWantToRebookTheOrderNow;
                                if (rebookOrResubmit)
                                {
                                    Message = Strings.WeRecommendResubmittingPriorToViewingTheOrderDoYouWantToResubmitTheOrderNow;
                                    if (quote.FirstOrderDate == DateTime.MinValue)
                                        Message = Strings.WeRecommendSubmittingPriorToViewingTheOrderDoYouWantToSubmitTheOrderNow;
                                }
                                // The email note follows the same rebook, submit or resubmit
                                // choice as the main message. Example: the user lacks the
                                // permission, so the note says the order must be rebooked.
                                if(useEmailQueue)
                                {
                                    if (!rebookOrResubmit)
                                        Message += Sep + Strings.NoteYouMustRebookTheOrderPriorToUsingTheEmailFunctionality;
                                    else if (quote.FirstOrderDate == DateTime.MinValue)
                                        Message += Sep + Strings.NoteYouMustSubmitTheOrderPriorToUsingTheEmailFunctionality;
                                    else
                                        Message += Sep + Strings.NoteYouMustResubmitTheOrderPriorToUsingTheEmailFunctionality;
                                }
                            }
                            else if (quote != null && quote.FirstOrderDate > DateTime.MinValue && quote.StartedAsPO)
                            {
                                userHasToCancel = true;
                                Message = Strings.WeRecommendResubmittingPriorToViewingTheOrderDoYouWantToResubmitTheOrderNow;
                                if (useEmailQueue)
                                {
                                    Message += Sep + Strings.NoteYouMustResubmitTheOrderPriorToUsingTheEmailFunctionality;
                                }
                            }
                        }
                        // A No answer leaves saveQuote false and falls through to return true, so
                        // the document is still produced.
                        if (ZALDETIABox.Show(Message, Strings.Notification, MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            if (!userHasToCancel)
                                saveQuote = true;
                            else
                                return false;
                        }
                    }
                    break;
                // AutoSave mode shows no prompt and always asks the caller to save. In retail
                // mode, a quote with no client or an empty ClientID is printed without being
                // saved.
                case AutoSaveOnPrintQuoteType.AutoSave:
                    {
                        saveQuote = true;
                        if (AppObject.AppConfig.RunInRetailMode)
                        {
                            if (quote.clientinfo == null || quote.clientinfo.ClientID == Guid.Empty)
                                saveQuote = false;
                        }
                    }
                    //no prompt--> save the order
                    break;
                // None mode shows no prompt and does not save.
                case AutoSaveOnPrintQuoteType.None:
                    break;
            }
            // Reached by every path that was not blocked, with saveQuote holding the decision.
            return true;
        }

        /// <summary>
        /// Returns false when printing must stop. Because quoteToPrint is passed by ref, the clone
        /// path hands the caller a translated copy and leaves the original quote untouched.
        /// </summary>
        private bool TranslateLinesDuringPrint(ref clsQuotation quoteToPrint, bool createClone, int alternateCultureID)
        {
            if (quoteToPrint == null)
            {
                // A null quote has nothing to translate, so printing goes on.
                return true;
            }
            int oldCurrentCultureLCID = Application.CurrentCulture.LCID;
            // The invariant culture's LCID acts as a marker for "use the current application
            // culture". Example: if alternateCultureID equals CultureInfo.InvariantCulture.LCID
            // and the application runs in en-US, the target is the en-US LCID; any other ID is
            // used as given.
            int newCultureLCID = alternateCultureID == CultureInfo.InvariantCulture.LCID ? oldCurrentCultureLCID : alternateCultureID;
            // Collects the IDs of line item masters whose culture differs from the target culture.
            System.Collections.Generic.List<Guid> linesNotInSameCultureAsQuote = quoteToPrint.GetLIMsInDifferentCulture(newCultureLCID);
            //IF THERE ARE ANY LINES NOT IN SAME CULTURE & WE ARE NOT IGNORING THIS THEN RUN UPDATE PK TO CULTURE TO TRANSLATE.
            if (linesNotInSameCultureAsQuote.Count > 0 && !AppObject.AppConfig.DoNotConsiderLinesOutOfDateOnCultureChange)
            {
                // The clone path translates a fresh copy that is not read-only, so the update does
                // not stop to prompt about locked or produced lines.
                if (createClone)
                {
                    ///READONLY DESIGNS MAY HAVE LINES IN PROD STATUS=PRODUCED OR LOCKED IN WHICH CASE UPDATE LINE ITEMS WILL THROW UP PROMPTS EXPECTING DESIGN TO BE EDITABLE
                    ///THE SMART CLONE PREVENTS PICKING UP THE _sOriginalQuote FROM QUOTATION AND MAKES SURE WE GET BACK A FRESH COPY WITH READONLY SET TO FALSE
                    quoteToPrint = quoteToPrint.SmartClone(true, false, null, null, false, false, true);
                    // A second copy of the clone keeps the locks and production statuses that the
                    // loop below clears on quoteToPrint, so the restore loop can copy them back.
                    clsQuotation cloneCopyHavingProdCompLines = quoteToPrint.SmartClone(true, false, null, null, false, false, true);
                    // The flag records that some master was locked. The position list stores
                    // (master index, line index) pairs, so the same lines can be found again in
                    // the second clone, which has the same order.
                    bool prodCompletedOrLockedOnLinesDuringClone = false;
                    System.Collections.Generic.List<Tuple<int, int>> prodCompletedOrLockedLinePositionsInClone = new System.Collections.Generic.List<Tuple<int, int>>();
                    // For each locked master, the loop records every line's position, clears its
                    // production status and lock, and unlocks the master. A locked master with no
                    // lines sets the flag but records no positions and stays locked, so nothing is
                    // restored for it later.
                    for (int limCount = 0; limCount < quoteToPrint.LineItemMasters.Count; limCount++)
                    {
                        {
                            if (quoteToPrint.LineItemMasters[limCount].IsLocked)
                            {
                                prodCompletedOrLockedOnLinesDuringClone = true;
                                ArrayList AL = quoteToPrint.LineItemMasters[limCount].LineItems;
                                for (int lineCount = 0; lineCount < AL.Count; lineCount++)
                                {
                                    prodCompletedOrLockedLinePositionsInClone.Add(new Tuple<int, int>(limCount, lineCount));
                                    ((clsLineItem)AL[lineCount]).productionStatus = ProductionStatus.NA;
                                    ((clsLineItem)AL[lineCount]).IsLocked = false;
                                    quoteToPrint.LineItemMasters[limCount].IsLocked = false;
                                }
                            }
                        }
                    }
                    int currentUICultureLCID = Thread.CurrentThread.CurrentUICulture.LCID;
                    if (currentUICultureLCID != newCultureLCID || linesNotInSameCultureAsQuote.Count > 0)
                    {
                        System.Collections.Generic.List<Guid> linesToUpdate = null;
                        // The thread culture, the UI culture and the application culture are all
                        // switched to the target, so RunUpdatePK works in that language. Each
                        // previous value is saved first so it can be put back afterwards.
                        int previousThreadCultureLCID = Thread.CurrentThread.CurrentCulture.LCID;
                        Thread.CurrentThread.CurrentCulture = new CultureInfo(newCultureLCID);
                        int previousThreadUICultureLCID = Thread.CurrentThread.CurrentUICulture.LCID;
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo(newCultureLCID);
                        int previousApplicationCultureLCID = Application.CurrentCulture.LCID;
                        Application.CurrentCulture = new CultureInfo(newCultureLCID);
                        Control parentControl = null;
                        Form parentForm = null;
                        bool updateResult;
                        // The update runs on the unlocked clone, with a null line list, a null
                        // parent control and a null parent form. The reason passed is a culture
                        // change during print.
                        UpdatePKStatic.RunUpdatePK(quoteToPrint, linesToUpdate, AppObject, m_oProgrammingPoints,
                            false, false, false, true, true, false,
                            true, false, false, CultureInfo.InvariantCulture.LCID,
                            UpdateLocations.DuringPrint, LineItemsOutOfDateReason.CultureChange, parentControl, false,
                            out updateResult, true, false, false, newCultureLCID, parentForm);
                        // The three saved cultures are restored in the same order they were
                        // changed, so the rest of the application keeps its own language.
                        Thread.CurrentThread.CurrentCulture = new CultureInfo(previousThreadCultureLCID);
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo(previousThreadUICultureLCID);
                        Application.CurrentCulture = new CultureInfo(previousApplicationCultureLCID);
                    }
                    // Copies the production status and lock flags back from the untouched second
                    // clone, position by position, so the printed copy shows the original state.
                    // Example: if master 2 was locked with 3 lines, positions (2,0), (2,1) and
                    // (2,2) are restored.
                    if (prodCompletedOrLockedOnLinesDuringClone && prodCompletedOrLockedLinePositionsInClone.Count > 0)
                    {
                        foreach (var prodCompletedOrLockedLinePosition in prodCompletedOrLockedLinePositionsInClone)
                        {
                            clsLineItemMaster cloneLIM = cloneCopyHavingProdCompLines.LineItemMasters[prodCompletedOrLockedLinePosition.Item1];
                            clsLineItemMaster translatedLIM = quoteToPrint.LineItemMasters[prodCompletedOrLockedLinePosition.Item1];
                            clsLineItem cloneLineItem = (clsLineItem)cloneLIM.LineItems[prodCompletedOrLockedLinePosition.Item2];
                            clsLineItem translatedLineItem = (clsLineItem)translatedLIM.LineItems[prodCompletedOrLockedLinePosition.Item2];
                            translatedLineItem.productionStatus = cloneLineItem.productionStatus;
                            translatedLineItem.IsLocked = cloneLineItem.IsLocked;
                            translatedLIM.IsLocked = cloneLIM.IsLocked;
                        }
                    }
                }
                else 
                {
                    // Without a clone, only the lines found to be in another culture are updated,
                    // in place on the quote itself. Any result other than OK shows an error and
                    // blocks the print.
                    if (PerformUpdateLineItems(quoteToPrint, true, false,
                        true, true, false,
                        false,  false,
                        linesNotInSameCultureAsQuote, 
                        newCultureLCID,
                        false, false, 
                        System.Threading.Thread.CurrentThread.CurrentUICulture.LCID) 
                        != DialogResult.OK)
                    {
                        ZALDETIABox.Show(Strings.TranslatingTheLineItemsFailedThePrintedQuoteWillNotBeCreated, Strings.Error, MessageBoxButtons.OK);
                        return false; //do not print anything as update line items has failed.
                    }
                }
                // Both paths then pass the quote to the programming point for custom value
                // translation in the target culture. A false result stops printing with no message
                // from this method.
                CustomTranslationInfo customTranslationInfo = new CustomTranslationInfo(quoteToPrint, AppObject, CultureInfo.GetCultureInfo(newCultureLCID));
                if (!m_oProgrammingPoints.TranslateCustomValues(customTranslationInfo))
                {
                    return false;
                }
                // Reached only when a translation ran and the custom translation succeeded. When
                // all lines already matched, this call is skipped.
                m_oProgrammingPoints.AfterQuotePrintAttempt(new AfterQuotePrintAttemptParameters(AppObject, quoteToPrint));
            }
            return true;
        }
        
        #region Events that facilitate communication between Quote Control instances
        /// <summary>
        /// Sends a request from a custom region to the same handler with a null sender, so it is
        /// never treated as an email request.
        /// </summary>
        private void OnPrintQuoteFromCustomUI(PrintQuoteFromCustomRegionEventArgs args)
        {
            OnPrintQuote(null, null);
        }

        #region Overflow Button Related Code
        private void OnPrintQuote(object sender, EventArgs e)
        {
            // An email request is recognised only by reference equality between the sender and the
            // Email menu item.
            bool fIsFromEmail = (sender == tsmiEmail);

            // With no current quote, the request goes on only if the user holds the
            // MultipleQuotePrinting right; Current_PrintQuote then receives null.
            if (m_oQuoteControl.CurrentQuote == null &&
                !AppObject.User.ValidateSecurity("MultipleQuotePrinting"))
            {
                return;
            }

            // The line-item update prompt runs before the enabled check and the read-only check. A
            // Cancel, or a failed update, ends the request here.
            if (!Current_WarnPrintQuote())
            {
                return;
            }
            if (!IsPrintingEnabled)
            {
                return;
            }

            //A read-only design that has been changed cannot be printed.
            if (m_oQuoteControl.CurrentQuote != null && m_oQuoteControl.CurrentQuote.ReadOnly)
            {
                // A read-only quote is blocked only when it is tracked in m_oCQ with any dirty
                // state other than None, so both light and heavy changes block it.
                if (m_oCQ != null && m_oCQ.ContainsKey(m_oQuoteControl.CurrentQuote.QuotationID) &&
                        m_oCQ[m_oQuoteControl.CurrentQuote.QuotationID].eIsDirty != DirtyStatus.None)
                {
                    // Shows the notice and stops, so a read-only design with unsaved changes is
                    // never passed on for printing.
                    DisplayDirtyReadOnlyDesignCannotBePrintedMessage();
                    return;
                }
            }

            // Every gate has passed. The email flag goes along so the print routine can tell an
            // email request from a plain print.
            Current_PrintQuote(m_oQuoteControl.CurrentQuote, false, false, fIsFromEmail);
        }

        /// <summary>
        /// The message is formatted with the configured singular and plural names for a retail
        /// quote.
        /// </summary>
        private void DisplayDirtyReadOnlyDesignCannotBePrintedMessage()
        {
            ZALDETIABox.Show(string.Format(
                Strings.ChangesWereMadeToAReadOnlyDesignHenceCannotBePrinted,
                    AppObject.AppConfig.SystemNameRetailQuoteSingular,
                    AppObject.AppConfig.SystemNameRetailQuotePlural),
                Strings.Notification);
        }
        #endregion

        /// <summary>
        /// This method will prompt users to update the line items before printing the current quote.
        /// </summary>
        /// <returns> true if printing may continue; false otherwise. </returns>
        private bool Current_WarnPrintQuote()
        {
            // The prompt applies only to a current quote whose Status is None, and only when the
            // update-all-line-items button is configured on; any other case goes straight to true.
            if (m_oQuoteControl.CurrentQuote != null && 
                m_oQuoteControl.CurrentQuote.Status == QuoteStatus.None &&
                AppObject.AppConfig.ShowUpdateAllLineItemsButton)
            {
                DialogResult result;
                BeforePrintQuoteWarningParam callbackArgs = new BeforePrintQuoteWarningParam(
                    m_oQuoteControl.CurrentQuote, AppObject);
                // A programming point can set SkipUpdatePK to skip the whole prompt and update.
                if (!m_oProgrammingPoints.BeforePrintQuoteWarning(callbackArgs).SkipUpdatePK)
                {
                    // When lines are configured to update on order, the prompt is skipped and the
                    // update runs as if the user had answered Yes.
                    if (AppObject.AppConfig.UpdateLinesOnOrder)
                    {
                        result = DialogResult.Yes;
                    }
                    else
                    {
                        string sPrintButtonWarning = AppObject.AppConfig.PrintButtonWarning;
                        // An empty configured warning falls back to the built-in discount update
                        // message.
                        if (sPrintButtonWarning.Length == 0)
                            sPrintButtonWarning = Strings.UpdateDiscountsBeforePrinting;

                        result = MessageBox.Show(sPrintButtonWarning, this.Text,
                            MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                    }

                    // Cancel stops printing. No goes on without updating. Yes makes the result of
                    // UpdateAllLineItems decide whether printing goes on.
                    if (result == DialogResult.Cancel)
                        return false;

                    if (result == DialogResult.Yes)
                    {
                        return m_oQuoteControl.UpdateAllLineItems(true, m_oQuoteControl.CurrentQuote.QuotationID);
                    }
                }
            }
            
            return true; //if a programming point has set SkipUpdatePK to true OR pref ShowUpdateAllLineItemsButton is false
        }

        /// <summary>
        /// Main event when the QuoteControl has changed and is marked dirty.
        /// Determines if the quote is dirty or not
        /// </summary>
        /// <param name="oQuote"></param>
        private void Current_DirtyQuote(bool fHeavy, clsQuotation oQuote)
        {
            // Quotes that m_oCQ does not track are ignored, so no status change, toolbar refresh
            // or callback happens for them.
            if (!m_oCQ.ContainsKey(oQuote.QuotationID))
                return;

            CurrentQuote oCQ = m_oCQ[oQuote.QuotationID];

            //HEAVY must happen if it is heavy, even if it was light before
            if (fHeavy)
                oCQ.eIsDirty = DirtyStatus.Heavy;
            else if (oCQ.eIsDirty == DirtyStatus.None)
                oCQ.eIsDirty = DirtyStatus.Light;

            // Stores the entry back under the same key. If CurrentQuote is a value type, this
            // write is what keeps the new status.
            m_oCQ[oQuote.QuotationID] = oCQ;

            //Rebuild the Toolbars.
            if (m_oQuoteControl.CurrentQuote == oCQ.oCurrentOpenQuote)
                Current_UpdateToolbarButtons(m_oQuoteControl.CurrentQuote);

            // The programming point receives the resulting status on every call, even when the
            // status did not change.
            AfterQuoteSetDirtyParams callbackArgs =
                new AfterQuoteSetDirtyParams(AppObject, oQuote, oCQ.eIsDirty);
            m_oProgrammingPoints.AfterQuoteSetDirty(callbackArgs);
        }
        #endregion

        private void mnuFile_DropDownOpening(object sender, EventArgs e)
        {
            // While the application is disabled, the menu items keep whatever state they had
            // before.
            if (AppObject.ApplicationDisabled)
            {
                return;
            }

            // Most File commands need a current quote. Saving also needs the quote control to
            // report that saving is enabled.
            bool fEnableCommands = (m_oQuoteControl.CurrentQuote != null);
            bool fSaveEnabled = m_oQuoteControl.SaveEnabled;
            
            mnuCloseQuote.Enabled = fEnableCommands;
            mnuSaveQuote.Enabled = fEnableCommands && fSaveEnabled;

            //Only load this if this is configured in the menus.
            if (saveAllToolStripMenuItem != null)
                saveAllToolStripMenuItem.Enabled = (m_oCQ.Count > 0) && fEnableCommands && fSaveEnabled;

            closeAllButToolStripMenuItem.Enabled = fEnableCommands;
            // Close All depends only on open quotes being tracked, not on which one is current.
            closeAllToolStripMenuItem.Enabled = m_oCQ.Count > 0;

            // The export submenu items are hidden rather than disabled when there is no current
            // quote. Each item is null-checked because the menu may not include it.
            if (menuItemExportQuote != null)
            {
                menuItemExportQuote.Enabled = fEnableCommands;

                if (menuItemExportQuoteToFile != null)
                    menuItemExportQuoteToFile.Visible = fEnableCommands;

                if (menuItemExportQuoteToFileNoImages != null)
                    menuItemExportQuoteToFileNoImages.Visible = fEnableCommands;

                if (menuItemExportQuoteToClipBoard != null)
                    menuItemExportQuoteToClipBoard.Visible = fEnableCommands;

                if (menuItemExportQuoteToClipBoardNoImages != null)
                    menuItemExportQuoteToClipBoardNoImages.Visible = fEnableCommands;
            }

            // The integration export item is enabled only when a current quote exists, if the item
            // is present.
            if (menuItemIntegrationExport != null)
                menuItemIntegrationExport.Enabled = fEnableCommands;

        }
    }
}
