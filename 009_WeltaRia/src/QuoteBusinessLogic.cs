/*
 * Runs the checks a quote must pass before it can be ordered, showing each problem to the user and
 * reporting whether the order may go on. ValidateStandardQuoteOrder drives the flow: it syncs a
 * warranty quote that is open on screen, validates the quote for the Pending status, refreshes
 * price book, product knowledge and line pricing, re-validates, and then raises BeforeDoOrder.
 * Validation helpers return lazy sequences of InvalidQuoteMessage; HandleValidationMessage shows
 * each message and marks the shared ValidQuoteResult invalid when needed. Screen work such as
 * refreshing lines, toolbars or line updates is handed to the form through events. The dictionary
 * of open quotes and the product knowledge type cache are shared by every method of one instance.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;
using ZALDETIA.HelperClasses;
using ZALDETIA.GeneralUI;
using ZALDETIA.Contacts;
using WeltaRia.ProgrammingPoints;
using static ZALDETIA.HelperClasses.SubmitOrderHelper;

namespace WeltaRia
{
    /// <summary>
    /// Holds no quote state of its own beyond the shared open-quote dictionary and a product
    /// knowledge type cache; each public check takes the quote to work on as an argument.
    /// </summary>
    public class QuoteBusinessLogic
    {
        /// <summary>
        /// Raised as the last step of ValidateStandardQuoteOrder, and whatever the handler returns
        /// becomes that method's result. Like the other events here it is invoked with no null
        /// check, so a handler must be attached before any flow that reaches it runs.
        /// </summary>
        public delegate bool OnBeforeDoOrder(clsQuotation Quote, bool QuoteIsBeingCanceled, bool SkipMasterControlValidationOnSave, ref bool bQuoteSaved, bool bQuoteIsCurrent, ref CurrentQuote oCQ);
        public event OnBeforeDoOrder BeforeDoOrder;

        public delegate void OnCurrentUpdateToolbarButtons(clsQuotation oQuote);
        public event OnCurrentUpdateToolbarButtons CurrentUpdateToolbarButtons;

        public delegate bool OnValidateAllRequiredProjectDataAnswered(Guid quoteID);
        public event OnValidateAllRequiredProjectDataAnswered ValidateAllRequiredProjectDataAnswered;

        /// <summary>
        /// The handler's DialogResult steers the order flow: OK continues with stop-type checks,
        /// while No on an open quote marks that quote heavily dirty. UpdatedPK tells whether the
        /// handler already updated the product knowledge, which decides if a separate line update
        /// is still needed.
        /// </summary>
        public delegate DialogResult OnCheckForQuoteOutOfDatePK(clsQuotation Quote, UpdateLocations Location, out bool UpdatedPK);
        public event OnCheckForQuoteOutOfDatePK CheckForQuoteOutOfDatePK;

        /// <summary>
        /// Called both to reprice after an automatic price book switch and to refresh pricing
        /// before an order; a Cancel result undoes the price book switch in VerifyPriceBook.
        /// </summary>
        public delegate DialogResult OnPerformUpdateLineItems(clsQuotation oQuote, bool KeepCustomDealerPrice, bool ScreensRequired,
            bool KeepCustomCustomerPrice, bool UseUpdatePKConfiguratorFunction, bool UseLatestPK, bool ChangeLIIDs, bool CalculateCosting, 
            List<Guid> LineItemMasterIDs, int AlternateCultureID);
        public event OnPerformUpdateLineItems PerformUpdateLineItems;

        public delegate void OnRefreshLines(clsQuotation oQuote);
        public event OnRefreshLines RefreshLines;

        public delegate void OnFormUpdateTheWorld(clsQuotation oQuote, QuoteTabs? TabToDisplay);
        public event OnFormUpdateTheWorld FormUpdateTheWorld;

        public delegate bool OnValidateSubmit(Guid quoteID);
        public event OnValidateSubmit ValidateSubmit;

        public delegate DialogResult OnShowOrderValidationError(clsQuotation oQuote);
        public event OnShowOrderValidationError ShowOrderValidationError;

        /// <summary>
        /// Cache entry for GetPKType; only PKType is read back, and PKVersion is stored alongside
        /// it.
        /// </summary>
        private class PKTypeWrapper
        {
            private int m_iPKVersion;
            private PKTypes m_ePKType;

            public int PKVersion { get => m_iPKVersion; set => m_iPKVersion = value; }
            public PKTypes PKType { get => m_ePKType; set => m_ePKType = value; }
        }

        #region Private Variables

        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Cache for GetPKType, keyed by the product knowledge version text followed by the
        /// configurator GUID text; entries are never removed for the life of this object.
        /// </summary>
        private Hashtable m_alPKTypes;
        private AProgrammingPoints m_oProgrammingpoints;
        /// <summary>
        /// Quotes currently open on screen, keyed by quotation ID and shared with the caller that
        /// passed it in; a quote that is not in it is treated as not current, and screen-refresh
        /// events are mostly skipped for it.
        /// </summary>
        private Dictionary<Guid, CurrentQuote> m_oCurrentQuoteDic;

        #endregion

        #region Constructor

        public QuoteBusinessLogic(Dictionary<Guid, CurrentQuote> currentQuoteDic,
                                          clsApplicationObject appObject,
                                          AProgrammingPoints programmingpoints)
        {
            m_oCurrentQuoteDic = currentQuoteDic;
            m_oAppObject = appObject;
            m_alPKTypes = new Hashtable();
            m_oProgrammingpoints = programmingpoints;
        }

        #endregion

        #region Order Validation Methods

        /// <summary>
        /// Returns true only when every step passes and the BeforeDoOrder handler returns true. A
        /// current quote whose dictionary entry holds a different quote instance is rejected at
        /// once, so the caller must pass the very object that is open on screen.
        /// </summary>
        public bool ValidateStandardQuoteOrder(clsQuotation quote, clsQuotation quoteCopy, IWin32Window owningWindow)
        {
            bool bQuoteIsCurrent = m_oCurrentQuoteDic.ContainsKey(quote.QuotationID);

            //all the logic for orders needs to happen before the quote is saved. 
            if (bQuoteIsCurrent && m_oCurrentQuoteDic[quote.QuotationID].oCurrentOpenQuote != quote)
            {
                return false;
            }

            // For a quote that is not open, a fresh CurrentQuote wrapping it stands in for the
            // dictionary entry, so BeforeDoOrder always gets a wrapper to work with.
            CurrentQuote oCQ = new CurrentQuote();
            if (bQuoteIsCurrent)
            {
                oCQ = m_oCurrentQuoteDic[quote.QuotationID];
            }
            else
            {
                oCQ.oCurrentOpenQuote = (clsQuotation)quote;
            }

            // The Quote object held in CurrentQuote is kept up to date.
            // But every once in a while, depending upon where we are in the flow, we re-sync this Quote object with the DB version.
            // A QuoteCopy is a DB version of the quote populated earlier in the order process. 
            // In most cases the quote and quoteCopy have the same vals.
            OrderQuoteStatusValidation(quote, quoteCopy);

            bool bDoCheckCreditResult = false;

            // Any failure inside this block returns false; only the BeforeDoOrder calls can return
            // true.
            if (ValidQuote(quote, QuoteStatus.Pending, owningWindow))
            {
                // The returned DialogResult is checked again below: this call can succeed and
                // still report a non-OK result, for example when the out-of-date product knowledge
                // prompt returns No.
                if (!UpdateLinesForPendingOrder(quote, owningWindow, out var dialogResultUpdateLines, out var updatedPK))
                {
                    return false;
                }

                if (!ValidatePendingOrderAfterUpdateLines(quote, owningWindow))
                {
                    if (bQuoteIsCurrent)
                    {
                        FormUpdateTheWorld(quote, null);
                    }
                    return false;
                }

                // A result other than OK, such as No from the product knowledge prompt or Cancel
                // from the line update, ends the order here without error messages.
                if (dialogResultUpdateLines == DialogResult.OK)
                {

                    // A quote that is not open on screen skips ValidateSubmit, and false is then
                    // passed as the skip-validation flag to BeforeDoOrder.
                    bool validateSubmitResult = false;
                    if (bQuoteIsCurrent)
                    {
                        validateSubmitResult = ValidateSubmit(quote.QuotationID);
                    }
                    // if the quote is not current or is current but passes validate submit, do the before order event now. 
                    if ((!bQuoteIsCurrent) || (validateSubmitResult))
                    {
                        // The ref flag is handed to the handler for the quote-saved argument; the
                        // order flow does not read it back afterwards.
                        return BeforeDoOrder(quote, false,
                                             validateSubmitResult,
                                             ref bDoCheckCreditResult, bQuoteIsCurrent, ref oCQ);
                    }
                    else if (ShowOrderValidationError(quote) == DialogResult.Yes)
                    {
                        //if clicked OK do the before order event normally
                        return BeforeDoOrder(quote, false,
                                             true,
                                             ref bDoCheckCreditResult, bQuoteIsCurrent, ref oCQ);
                    }
                    else
                    {
                        // Only an open quote can reach this branch, so the screen is always
                        // refreshed before giving up.
                        FormUpdateTheWorld(quote, null);
                        return false;
                    }
                }
                else
                {
                    if (bQuoteIsCurrent)
                    {
                        //need to refresh the page because lines can switch from available to unavailable when attempting to order that do not affect pricing
                        FormUpdateTheWorld(quote, null);
                    }
                }

                // Reached when the line update result was not OK.
                return false;

            }

            return false;
        }

        /// <summary>
        /// Sometimes a quote goes through an order session where the user gets to screens with the quote open but then goes 
        /// back
        /// and edits something which affects model numbers, e.g. ship date when warrantied.  This changes the model numbers 
        /// and would fail
        /// at DO ORDER unless we save those changes on the order quote first here.
        /// </summary>

        public void OrderQuoteStatusValidation(clsQuotation quote, clsQuotation quoteCopy)
        {
            bool bQuoteIsCurrent = m_oCurrentQuoteDic.ContainsKey(quote.QuotationID);

            CurrentQuote currentQuote = new CurrentQuote();
            if (bQuoteIsCurrent)
            {
                currentQuote = m_oCurrentQuoteDic[quote.QuotationID];
            }
            else
            {
                currentQuote.oCurrentOpenQuote = quote;
            }

            // The sync only applies to an open-on-screen warranty quote that has already left the open
            // status. All other quotes are left as they are.
            if (bQuoteIsCurrent &&
                quote.Status != QuoteStatus.None &&
                QuoteHelper.QuoteIsWarrantyOrder(quote))

            {
                if (m_oAppObject.AppConfig.AllowSaveOnShipDateChangeWhenWarrantied && currentQuote.eOpenedLockStatus == OpenedLockStatus.Locked)
                {
                    // Getting a quote to be pending now will sync it with backend so that we can recalc the line items 
                    if (SaveQuoteReadOnlyProperties(ref currentQuote.oCurrentOpenQuote, quoteCopy))
                    {
                        currentQuote.eOpenedLockStatus = OpenedLockStatus.NotLocked;
                        if (currentQuote.eIsDirty == DirtyStatus.Heavy)
                        {

                            ZALDETIABox.Show(CenterpointResources.Strings.WarrantyOrderUpdateWarning, CenterpointResources.Strings.QuoteValidation,
                                    MessageBoxButtons.OK);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Raises an HCS form dialog if needed.
        /// </summary>
        public bool ValidateShipDates(clsQuotation quote, bool allowToContinue, IWin32Window owningWindow)
        {
            return HandleValidationMessage(SubmitOrderHelper.ValidateShipDates(m_oAppObject.AppConfig, quote, allowToContinue), owningWindow);
        }

        /// <summary>
        /// Raises an HCS form dialog if needed.
        /// </summary>
        public bool ValidQuote(clsQuotation quote, QuoteStatus targetStatus, IWin32Window owningWindow)
        {
            DirtyStatus isDirty = m_oCurrentQuoteDic.ContainsKey(quote.QuotationID) ? m_oCurrentQuoteDic[quote.QuotationID].eIsDirty : DirtyStatus.None;
            ValidQuoteResult result = new ValidQuoteResult();
            foreach (var message in ValidQuoteBizLogic(quote, targetStatus, result, isDirty))
            {
                HandleValidationMessage(message, owningWindow);
            }
            return result.IsValid;
        }

        /// <summary>
        /// Returns true for null or for an informational message. A warning returns true only if
        /// accepted; otherwise, and for any other message type such as an error, it sets
        /// message.Result.IsValid to false and returns false. That write is how a user's Cancel
        /// stops the checks that follow inside ValidQuoteBizLogic.
        /// </summary>
        public static bool HandleValidationMessage(InvalidQuoteMessage message, IWin32Window owningWindow)
        {
            if (message == null)
            {
                return true;
            }

            Form owningForm = owningWindow as Form;
            // The caption comes from the owner's title when the owner is a Form; other window
            // handles fall back to the generic validation caption.
            string caption = owningForm != null ? owningForm.Text : CenterpointResources.Strings.QuoteValidation;
            bool okClicked;
            // Long messages use a resizable viewer; there a warning counts as accepted only when
            // the dialog returns Ignore, not OK.
            if (message.IsLongMessage)
            {
                FormViewMessage.FVMButtons buttons = FormViewMessage.FVMButtons.OK;
                FormViewMessage.FVMIcons icon = FormViewMessage.FVMIcons.None;
                if (message.MessageType == ErrorTypes.Warning)
                {
                    buttons = FormViewMessage.FVMButtons.OKCancel;
                    icon = FormViewMessage.FVMIcons.Warning;
                }

                using (FormViewMessage heightSensitiveMessageBox = new FormViewMessage(message.MessageText, caption, icon, buttons))
                {
                    okClicked = heightSensitiveMessageBox.ShowDialog(owningWindow) == DialogResult.Ignore;
                }
            }
            else
            {
                MessageBoxButtons buttons = MessageBoxButtons.OK;
                MessageBoxIcon icon = MessageBoxIcon.None;
                MessageBoxDefaultButton defaultButton = MessageBoxDefaultButton.Button1;
                if (message.MessageType == ErrorTypes.Warning)
                {
                    buttons = MessageBoxButtons.OKCancel;
                    icon = MessageBoxIcon.Exclamation;
                    // With Cancel as the default button, pressing Enter on a warning rejects it.
                    defaultButton = MessageBoxDefaultButton.Button2;
                }

                okClicked = MessageBox.Show(owningWindow, message.MessageText, caption, buttons, icon, defaultButton) == DialogResult.OK;
            }

            switch (message.MessageType)
            {
                case ErrorTypes.Warning:
                    if (okClicked)
                    {
                        return true;
                    }
                    message.Result.IsValid = false;
                    return false;
                case ErrorTypes.Message:
                    return true;
                default:
                    message.Result.IsValid = false;
                    return false;
            }
        }

        /// <summary>
        /// Lazy sequence: each check runs only as the caller enumerates, and the caller is expected
        /// to handle each message before asking for the next. The shared helper's messages come
        /// first; once they are all handled, result.IsValid is read back, so a warning the caller
        /// cancelled (which set IsValid to false) skips the test-PK and project-data checks. The
        /// finally block writes the final state into result even if enumeration stops early.
        /// </summary>
        public IEnumerable<InvalidQuoteMessage> ValidQuoteBizLogic(clsQuotation quote, QuoteStatus targetStatus, ValidQuoteResult result, DirtyStatus isDirty)
        {
            // Reset so a result object reused from an earlier run starts out valid.
            result.IsValid = true;
            Boolean isValid = true;

            foreach (var message in SubmitOrderHelper.ValidQuoteBizLogic(m_oAppObject, quote, targetStatus, false, result, isDirty))
            {
                yield return message;
            }

            isValid = result.IsValid;
            try
            {
                //result null check is not enough for the double promo screens Check DO 243046.
                if (isValid && !NoLinesHaveTestPK(quote))
                {
                    isValid = false;
                    StringBuilder message = new StringBuilder();
                    message.Append(CenterpointResources.Strings.OneOrMoreLinesHasBeenCreatedUsingATestPkVersionThisQuoteCannotBeSavedUnlessTheLinesAreRemoved);
                    message.Append(Environment.NewLine);
                    message.Append(Environment.NewLine);
                    message.Append(GetLinesWithTestPKError(quote));
                    yield return new InvalidQuoteMessage(result, message.ToString(), ErrorTypes.Error, true);
                }

                // Runs only while still valid and with project-level data on; the
                // ValidateAllRequiredProjectDataAnswered handler must then be attached.
                if (isValid && m_oAppObject.AppConfig.UseProjectLevelData)
                {
                    if (!ValidateAllRequiredProjectDataAnswered(quote.QuotationID))
                    {
                        isValid = false;
                        yield return new InvalidQuoteMessage(result, CenterpointResources.Strings.SomeRequiredProjectQuestionsNotYetAnsweredMessage, ErrorTypes.Error, false);
                    }
                }
            }
            finally
            {
                // The local flag overwrites whatever the caller's handling wrote, so a check that
                // failed here stays failed and a pass keeps the helper's state.
                result.IsValid = isValid;
            }
        }

        /// <summary>
        /// Same show-every-message pattern as ValidQuote, for the checks that must run after line
        /// items were refreshed.
        /// </summary>
        public bool ValidatePendingOrderAfterUpdateLines(clsQuotation quote, IWin32Window owningWindow)
        {
            ValidQuoteResult result = new ValidQuoteResult();
            foreach (var message in SubmitOrderHelper.ValidatePendingOrderAfterUpdateLines(m_oAppObject, m_oProgrammingpoints, quote, result))
            {
                HandleValidationMessage(message, owningWindow);
            }
            return result.IsValid;
        }

        /// <summary>
        /// Returns false to stop the order when the price book is invalid or the product knowledge
        /// step blocks it. When line updates are not allowed for the quote, it returns true with an
        /// OK result and updatedPK false.
        /// </summary>
        public bool UpdateLinesForPendingOrder(clsQuotation quote, IWin32Window owningWindow, out DialogResult dialogResult, out bool updatedPK)
        {
            updatedPK = false;
            dialogResult = DialogResult.OK;

            if (SubmitOrderHelper.AllowLineUpdatesForPendingOrder(m_oAppObject.AppConfig, quote))
            {
                if (!VerifyPriceBook(quote, false, true, owningWindow))
                    return false;

                // continueOnPendingOrder is false only when stop types on the lines forbid a
                // pending order or a product knowledge update.
                dialogResult = OnOrderUpdatePK(quote, out updatedPK, out var continueOnPendingOrder);
                if (!continueOnPendingOrder)
                    return false;
            }
            else
            {
                dialogResult = DialogResult.OK;
            }

            return true;
        }

        /// <summary>
        /// This function occurs when the Do Order button is pushed.  The idea here is that we need to check to see if the 
        /// quote needs updating before doing the order
        /// </summary>
        private DialogResult OnOrderUpdatePK(clsQuotation oQuote,
                                    out bool bUpdatedPK, out bool bOrderResult)
        {
            bool bQuoteIsCurrent = m_oCurrentQuoteDic.ContainsKey(oQuote.QuotationID);

            CurrentQuote oCQ = new CurrentQuote();
            if (bQuoteIsCurrent)
            {
                oCQ = m_oCurrentQuoteDic[oQuote.QuotationID];
            }
            else
            {
                oCQ.oCurrentOpenQuote = oQuote;
            }

            DialogResult dialogResult = CheckForQuoteOutOfDatePK(oQuote, UpdateLocations.OrderPending, out bUpdatedPK);
            // Starts true, so every path except the stop-type block leaves the order allowed; the
            // DialogResult alone then decides.
            bOrderResult = true;
            if (dialogResult == DialogResult.OK)
            {
                StopTypeAllowableAction saActions = SubmitOrderHelper.DetermineAllowableSendInActionsFromLIMStopTypes(oQuote);
                // Both flags must be present; missing either one blocks the order, and an open
                // quote gets its toolbar and lines refreshed so the blocked state shows.
                if ((saActions & StopTypeAllowableAction.OrderPending) != StopTypeAllowableAction.OrderPending || (saActions & StopTypeAllowableAction.PerformPK) != StopTypeAllowableAction.PerformPK)
                {
                    if (bQuoteIsCurrent)
                    {
                        CurrentUpdateToolbarButtons(oQuote);
                        RefreshLines(oQuote);
                    }
                    bOrderResult = false;
                    return dialogResult;
                }
            }
            else if (dialogResult == DialogResult.No && bQuoteIsCurrent)
            {
                oCQ.eIsDirty = DirtyStatus.Heavy;
                // Writes the wrapper back so the dictionary entry holds the heavily dirty status
                // before the toolbar refresh reads it.
                m_oCurrentQuoteDic[oQuote.QuotationID] = oCQ;
                //Need to update the icons to flag the quote as "dirty".
                CurrentUpdateToolbarButtons(oQuote);
                RefreshLines(oQuote);
            }

            // When the out-of-date check did not already update the product knowledge, lines are
            // repriced if the configuration asks for it, keeping custom dealer and customer
            // prices; the update's own result replaces the OK, so a Cancel there stops the order.
            if (dialogResult == DialogResult.OK && !bUpdatedPK && m_oAppObject.AppConfig.UpdateLinesOnOrder)
            {
                //the configuratorfunction was not used to update the quote. Update lines to make sure pricing is current. DO 236182
                dialogResult = PerformUpdateLineItems(oQuote, true, false, true, true, false, false, false, null, CultureInfo.InvariantCulture.LCID);
            }
            return dialogResult;
        }

        /// <summary>
        /// Returns false whenever the quote's price book is invalid, even after a replacement book
        /// was assigned, so the caller stops and the user must try again with the new pricing. With
        /// price books disabled it always returns true.
        /// </summary>
        public bool VerifyPriceBook(clsQuotation quote, bool serviceRequest, bool isInOrderFlow, IWin32Window owningWindow)
        {
            bool VerifyPriceBook = true;
            if (m_oAppObject.AppConfig.EnablePriceBooks)
            {
                bool hasValidPriceBook = SubmitOrderHelper.HasValidPriceBook(m_oAppObject, m_oProgrammingpoints, quote, serviceRequest, isInOrderFlow);

                // Captured before any automatic switch so a cancelled line update can restore the
                // earlier book.
                int iOldPriceBook = quote.PriceBook;
                string oldPriceBookBackendName = quote.PriceBookBackendName;

                if (!hasValidPriceBook)
                {
                    string message;
                    bool defaultPriceBookMessage = false;

                    // If the user can select the price book in edit quote, give them the option to pick
                    if (m_oAppObject.AppConfig.AllowPriceBookSelection && !serviceRequest)
                    {
                        // A price book of 0 counts as none chosen and gets the must-select
                        // message; any other invalid book asks for a new one. The book itself is
                        // not changed on this path.
                        message = quote.PriceBook == 0 ? CenterpointResources.Strings.YouMustSelectAPriceBookBeforeContinuing :
                            CenterpointResources.Strings.TheCurrentPriceBookIsInvalidPleaseSelectANewPriceBookForThisQuote;
                    }
                    else
                    {
                        // If not, find and assign the most current price book so they can move on. 
                        DateTime pricebookEffective = m_oProgrammingpoints.GetPriceBookEffectiveDate(new ProgrammingPoints.GetPriceBookEffectiveDateParams(m_oAppObject, quote, isInOrderFlow));
                        // The first book in the returned list is taken as the replacement; when
                        // the list is null or empty, nothing is assigned and the user is told none
                        // are available.
                        clsPriceBookList pbl = m_oAppObject.DataAccess.GetPriceBooks(false, quote.ClientID, pricebookEffective);

                        if (pbl != null && pbl.Count > 0)
                        {
                            clsPriceBook priceBook = pbl[0];

                            quote.PriceBook = priceBook.ID;
                            quote.PriceBookBackendName = priceBook.BackendName;

                            message = CenterpointResources.Strings.ThePriceBookForTheQuoteWasInvalidPricingWillNowBeUpdated;
                            defaultPriceBookMessage = true;
                        }
                        else
                        {
                            message = CenterpointResources.Strings.ThePriceBookForTheQuoteIsInvalidAndThereAreNoPriceBooksAvailableContactYourSystemAdministrator;
                        }
                    }

                    MessageBox.Show(owningWindow,
                        message,
                        CenterpointResources.Strings.QuoteValidation, MessageBoxButtons.OK, MessageBoxIcon.None);

                    if (defaultPriceBookMessage)
                    {
                        // Reprices with the newly assigned book; if the user cancels the update,
                        // the quote goes back to its previous book and backend name, and the
                        // method still returns false.
                        if (PerformUpdateLineItems(quote, true, false, true, false, false, false, false, null, CultureInfo.InvariantCulture.LCID) == DialogResult.Cancel)
                        {
                            quote.PriceBook = iOldPriceBook;
                            quote.PriceBookBackendName = oldPriceBookBackendName;
                        }
                    }

                    VerifyPriceBook = false;
                }
            }

            return VerifyPriceBook;
        }
        /// <summary>
        /// Raises an HCS form dialog if needed
        /// </summary>
        public bool ValidateProductUseablity(clsQuotation quote, bool allowToContinue, IWin32Window owningWindow)
        {
            return HandleValidationMessage(SubmitOrderHelper.ValidateProductUseablity(m_oAppObject, m_oProgrammingpoints, quote, allowToContinue), owningWindow);
        }

        /// <summary>
        /// Raises an HCS form dialog if needed
        /// </summary>
        public bool PerformCreditCheck(CreditCheckContext context, clsQuotation quote, IWin32Window owningWindow)
        {
            return HandleValidationMessage(SubmitOrderHelper.PerformCreditCheck(m_oAppObject, context, quote), owningWindow);
        }

        /// <summary>
        /// Saves out the readonly business logic properties of a quote.
        /// This should only be done under very special controlled circumstances.
        /// </summary>
        /// <param name="quote">The quote to update.</param>
        /// <param name="quoteCopy"></param>
        /// <returns>A boolean indicating if the save was done or not.</returns>
        public bool SaveQuoteReadOnlyProperties(ref clsQuotation quote, clsQuotation quoteCopy)
        {
            //get a copy of the database version of the quote
            clsQuotation dbQuote = new clsQuotation();
            if (quoteCopy != null)
            {
                dbQuote = (clsQuotation)quoteCopy.SmartClone(true, false, null, null, false, false, true);
            }
            else
            {
                return false;
            }

            // Identity and concurrency fields come from the in-memory quote so the rebuilt copy
            // stands for the same record and revision.
            dbQuote.QuotationID = quote.QuotationID;
            dbQuote.QuoteNumber = quote.QuoteNumber;
            dbQuote.ClientID = quote.ClientID;
            dbQuote.LastServerUpdate = quote.LastServerUpdate;
            Boolean bSaveDone = false;

            //update shipdates
            if (dbQuote.ShipDate != quote.ShipDate)
            {
                dbQuote.ShipDate = quote.ShipDate;
                bSaveDone = true;
            }

            // Masters and lines are paired by position, on the assumption that both quotes hold
            // the same lines in the same order; a slot that is null on either side is skipped.
            for (int iPos = 0; iPos <= dbQuote.LineItemMasters.Count - 1; iPos++) //loop through master lines
            {
                if (dbQuote.LineItemMasters[iPos] != null && quote.LineItemMasters[iPos] != null)
                {
                    clsLineItemMaster dbLIM = dbQuote.LineItemMasters[iPos];
                    clsLineItemMaster LIM = quote.LineItemMasters[iPos];

                    for (int iLine = 0; iLine <= dbLIM.LineItems.Count - 1; iLine++) //loop through line items
                    {
                        if (dbLIM.LineItems[iLine] != null && LIM.LineItems[iLine] != null)
                        {
                            if (((clsLineItem)dbLIM.LineItems[iLine]).ShipDate != ((clsLineItem)LIM.LineItems[iLine]).ShipDate)
                            {
                                ((clsLineItem)dbLIM.LineItems[iLine]).ShipDate = ((clsLineItem)LIM.LineItems[iLine]).ShipDate;
                                bSaveDone = true;
                            }

                            if (setLineItemShipDatesToMatch((clsLineItem)dbLIM.LineItems[iLine], (clsLineItem)LIM.LineItems[iLine]))
                            {
                                bSaveDone = true;
                            }
                        }
                    }

                    //update special order warranty data
                    if (LIM.ReorderFlag != dbLIM.ReorderFlag
                        || (LIM.ReorderDetails != null && LIM.ReorderDetails.CompareReorderDetails(dbLIM.ReorderDetails)))
                    {
                        dbLIM.ReorderFlag = LIM.ReorderFlag;
                        dbLIM.ReorderDetails = LIM.ReorderDetails;
                        bSaveDone = true;
                    }


                }
            }

            //if no editable properties need updates then don't do the save
            if (bSaveDone)
            {
                //Service requests get saved in the opened state.  This ensures that after saving we will have on the readonly 
                //properties of the quote changed.
                dbQuote.ReadOnly = false;

                //set the current status variables on the quote so it doesn't get altered if this is a service request
                dbQuote.POStatusCode = quote.POStatusCode;
                // Keeps the in-memory purchase-order status codes on the rebuilt copy, so only the
                // properties copied above differ from the database version.
                CopyQuotePOLineItemStatuses(dbQuote, quote);

                quote = dbQuote;

            }
            return bSaveDone;
        }

        /// <summary>
        /// Set the ship date on the line item and all sub-lines to match the passed in line
        /// </summary>
        /// <param name="lineToChange"></param>
        /// <param name="lineToMatch"></param>
        /// <returns></returns>
        private Boolean setLineItemShipDatesToMatch(clsLineItem lineToChange, clsLineItem lineToMatch)
        {
            Boolean bChanged = false;

            for (int i = 0; i <= lineToChange.LineItems.Count - 1; i++) //loop through line items
            {
                if (lineToChange.LineItems[i] != null && lineToMatch.LineItems[i] != null)
                {
                    clsLineItem LI = lineToChange.LineItems[i];
                    clsLineItem LILocal = lineToMatch.LineItems[i];

                    if (LI.ShipDate != LILocal.ShipDate)
                    {
                        LI.ShipDate = LILocal.ShipDate;

                        bChanged = true;
                    }
                    if (setLineItemShipDatesToMatch(LI, LILocal))
                    {
                        bChanged = true;
                    }
                }
            }

            return bChanged;
        }

        /// <summary>
        /// set some properties to the current values to keep them from affecting the save
        /// </summary>
        /// <param name="oldQuote"></param>
        /// <param name="newQuote"></param>
        private void CopyQuotePOLineItemStatuses(clsQuotation oldQuote, clsQuotation newQuote)
        {
            for (int iPos = 0; iPos <= oldQuote.LineItemMasters.Count - 1; iPos++) //loop through master lines
            {
                if (oldQuote.LineItemMasters[iPos] != null && newQuote.LineItemMasters[iPos] != null)
                {
                    clsLineItemMaster oldLIM = oldQuote.LineItemMasters[iPos];
                    clsLineItemMaster LIM = newQuote.LineItemMasters[iPos];

                    for (int iLine = 0; iLine <= oldLIM.LineItems.Count - 1; iLine++) //loop through line items
                    {
                        if (oldLIM.LineItems[iLine] != null && LIM.LineItems[iLine] != null)
                        {
                            if ((((clsLineItem)oldLIM.LineItems[iLine]).POLineItem != null) && (((clsLineItem)LIM.LineItems[iLine]).POLineItem != null))
                            {
                                ((clsLineItem)oldLIM.LineItems[iLine]).POLineItem.StatusCode1 = ((clsLineItem)LIM.LineItems[iLine]).POLineItem.StatusCode1;
                                ((clsLineItem)oldLIM.LineItems[iLine]).POLineItem.StatusCode2 = ((clsLineItem)LIM.LineItems[iLine]).POLineItem.StatusCode2;
                            }

                            setLineItemPOStatusCodesToMatch((clsLineItem)LIM.LineItems[iLine], (clsLineItem)oldLIM.LineItems[iLine]);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Set the po line item status codes on the line item and all sub-lines to match the passed in line
        /// </summary>
        /// <param name="lineToChange"></param>
        /// <param name="lineToMatch"></param>
        private void setLineItemPOStatusCodesToMatch(clsLineItem lineToMatch, clsLineItem lineToChange)
        {
            for (int i = 0; i <= lineToChange.LineItems.Count - 1; i++) //loop through line items
            {
                if (lineToChange.LineItems[i] != null && lineToMatch.LineItems[i] != null)
                {
                    clsLineItem LILocal = lineToChange.LineItems[i];
                    clsLineItem LI = lineToMatch.LineItems[i];

                    if ((LILocal.POLineItem != null) && (LI.POLineItem != null))
                    {
                        LILocal.POLineItem.StatusCode1 = LI.POLineItem.StatusCode1;
                        LILocal.POLineItem.StatusCode2 = LI.POLineItem.StatusCode2;
                    }

                    setLineItemPOStatusCodesToMatch(LI, LILocal);
                }
            }
        }

        /// <summary>
        /// Gets a string containing line numbers for each line that has a test PK and 
        /// the PK version that the line was created with
        /// </summary>
        private string GetLinesWithTestPKError(clsQuotation quote)
        {
            StringBuilder message = new StringBuilder();
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                if (GetPKType(lim.ProductKnowledgeVer, lim.ConfiguratorID) == PKTypes.InternalTesting)
                {
                    message.Append("Line " + lim.NumberForDisplay.ToString() + " was created with test PK Version " + lim.ProductKnowledgeVer.ToString());
                    message.Append(Environment.NewLine);
                }

            }
            return message.ToString();
        }

        /// <summary>
        /// checks if any line on the order contains a test PK version
        /// </summary>
        private bool NoLinesHaveTestPK(clsQuotation quote)
        {
            bool blnTestLinesExist = true;
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                if (GetPKType(lim.ProductKnowledgeVer, lim.ConfiguratorID) == PKTypes.InternalTesting)
                {
                    blnTestLinesExist = false;
                    break;
                }
            }
            return blnTestLinesExist;
        }

        /// <summary>
        /// checks to see if a PK is test or release for a configurator
        /// </summary>
        private PKTypes GetPKType(int pkVersion, Guid configuratorID)
        {
            PKTypes pkType = PKTypes.Release;
            if (m_alPKTypes.ContainsKey(pkVersion.ToString() + configuratorID.ToString()))
            {
                pkType = ((PKTypeWrapper)m_alPKTypes[pkVersion.ToString() + configuratorID.ToString()]).PKType;
            }
            else
            {
                if (m_oAppObject.User.Manufacturer)
                {
                    pkType = m_oAppObject.RemoteDataAccessSQL.GetPKType(pkVersion, configuratorID);
                }
                else
                {
                    pkType = m_oAppObject.LocalDataAccess.GetPKType(pkVersion, configuratorID);
                }
                PKTypeWrapper pk = new PKTypeWrapper();
                pk.PKType = pkType;
                pk.PKVersion = pkVersion;
                m_alPKTypes.Add(pkVersion.ToString() + configuratorID.ToString(), pk);
            }

            return pkType;
        }

        /// <summary>
        /// Raises an HCS form dialog if needed
        /// </summary>
        public Boolean NoLinesOverMaximumQty(clsQuotation quote, IWin32Window owningWindow)
        {
            return HandleValidationMessage(SubmitOrderHelper.NoLinesOverMaximumQty(quote), owningWindow);
        }

        #endregion

        #region Validate Shipdates
        /// <summary>
        /// Creates the two header controls when the caller passes null and fills them with the
        /// quote; the ref parameters hand new controls back so callers can reuse or dispose them.
        /// The first control uses the app object of the quote's master control when one is
        /// registered for the quote, the second always uses appObject.
        /// </summary>
        public void CreateAndUpdateQuoteHeaderControl(clsQuotation quote, bool forCopy, ref QuoteHeaderControl quoteHeaderControl1, ref QuoteHeaderControl2 quoteHeaderControl2, QuoteControl quoteControl, clsApplicationObject appObject, 
                                                      AProgrammingPoints programmingPoints, clsContacts contactsObject, Control parent)
        {
            clsApplicationObject masterControlAppObject = appObject;
            if (quoteControl != null && quoteControl.MasterControls != null && quoteControl.MasterControls.ContainsKey(quote.QuotationID))
            {
                masterControlAppObject = quoteControl.MasterControls[quote.QuotationID].AppObject;
            }

            if (quoteHeaderControl1 == null)
            {
                quoteHeaderControl1 = new QuoteHeaderControl();
                quoteHeaderControl1.Parent = parent;
            }
            quoteHeaderControl1.AppObject = masterControlAppObject;
            quoteHeaderControl1.AlternateProgrammingPoints = programmingPoints;
            quoteHeaderControl1.UpdateQuoteHeader(quote, masterControlAppObject.DataAccess, forCopy);

            if (quoteHeaderControl2 == null)
            {
                quoteHeaderControl2 = new QuoteHeaderControl2();
                quoteHeaderControl2.Initialize(programmingPoints);
                quoteHeaderControl2.Parent = parent;
            }
            quoteHeaderControl2.AppObject = appObject;
            quoteHeaderControl2.Quote = quote;
            quoteHeaderControl2.Contacts = contactsObject;
        }

        /// This sub-routine replaces all of the current validate routines, so that
        /// all platforms can access the header validation functionality via the Business logic dll

        public IEnumerable<InvalidQuoteMessage> TouchQuoteValidateHeaderData(clsQuotation quote, ValidQuoteResult result)
        {
            // Reset so a result object reused from an earlier run starts out valid; the local flag
            // is the value written back at the end.
            result.IsValid = true;
            Boolean bValid = true;

            QuoteHeaderControl quoteHeaderControl1 = new QuoteHeaderControl();
            QuoteHeaderControl2 quoteHeaderControl2 = new QuoteHeaderControl2();
            clsContacts contactsObject = new clsContacts(m_oProgrammingpoints, m_oAppObject);
            QuoteBasedPricing quoteBasedPricing = null;

            try
            {
                CreateAndUpdateQuoteHeaderControl(quote, false, ref quoteHeaderControl1, ref quoteHeaderControl2, null, m_oAppObject, m_oProgrammingpoints, contactsObject, null);
                quoteBasedPricing = new QuoteBasedPricing(quote, quoteHeaderControl1.CustomerDiscount, m_oAppObject, m_oProgrammingpoints);
                bool headerValid = quoteHeaderControl1.ValidateSubmit();
                // The non-short-circuit & runs the second control's validation even when the first
                // failed, so both controls' error lists are filled.
                headerValid = headerValid & quoteHeaderControl2.ValidateSubmit();

                // Setup charge errors are checked only when both header controls passed.
                if (headerValid && m_oAppObject.AppConfig.SetupCharges)
                {
                    headerValid = quoteBasedPricing.CheckForErrors().Count == 0;
                }

                if (!headerValid)
                {
                    QuoteHeaderErrorList QuoteHeaderErrors = new QuoteHeaderErrorList();
                    if (quoteHeaderControl1.QuoteHeaderErrors != null)
                    {
                        QuoteHeaderErrors.AddRange(quoteHeaderControl1.QuoteHeaderErrors);
                    }
                    // Pricing errors are collected whenever setup charges are on, including when a
                    // header control already failed.
                    if (m_oAppObject.AppConfig.SetupCharges)
                    {
                        QuoteHeaderErrors.AddRange(quoteBasedPricing.CheckForErrors());
                    }
                    if (quoteHeaderControl2.QuoteHeaderErrors != null)
                    {
                        QuoteHeaderErrors.AddRange(quoteHeaderControl2.QuoteHeaderErrors);
                    }

                    foreach (QuoteHeaderError error in QuoteHeaderErrors)
                    {
                        yield return new InvalidQuoteMessage(result, error.ErrorMessage, error.ErrorType, false);

                        // Only Error entries mark the header invalid directly; warnings and
                        // messages do so only when the caller's handling of the yielded message
                        // set result.IsValid to false, which is re-read after each message.
                        if (error.ErrorType == ErrorTypes.Error)
                        {
                            bValid = false;
                        }

                        if (!result.IsValid)
                        {
                            bValid = false;
                        }
                    }
                }
            }
            finally
            {
                // Written before disposal so the result is set even when the caller stops
                // enumerating early.
                result.IsValid = bValid;

                quoteHeaderControl2.Dispose();
                quoteHeaderControl1.Dispose();
                contactsObject.Dispose();
                quoteBasedPricing = null;
            }
        }
        #endregion
    }
}
