/*
 * Decides whether a quotation may be ordered, saved or sent on, shows a dialog for each problem it
 * finds and reports pass or fail as a bool. ValidateStandardQuoteOrder drives the order path
 * through several checks in turn: line stop types and ship dates, the client prompt, the credit
 * check, the save-time checks of ValidQuote, the engineering, hold, retention, certification,
 * price-book and PK steps of AfterValidQuote, product usability, hard stops and order dates, and
 * finally the BeforeDoOrder event. Work that belongs to the hosting form is requested through
 * events, such as updating line items, asking about out-of-date PK or refreshing the view. The
 * refresh events (FormUpdateTheWorld, CurrentUpdateToolbarButtons, RefreshLines) are raised only
 * when the quote is in the shared open-quote dictionary. PK types found for a version and
 * configurator are cached for the life of the instance.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Collections;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.IDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CenterpointUI;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using QuoteVerification.Resources;
using ProgrammingPoints = WeltaRia.ProgrammingPoints;
using System.Runtime.InteropServices;

namespace WeltaRia
{
    /// <summary>
    /// Handlers for the events must be attached before validation runs, because the events are
    /// called directly and several of their return values are used as results.
    /// </summary>
    public class QuoteBusinessLogic
    {
        /// <summary>
        /// The handler's return value becomes the final result of an order attempt. The third
        /// argument tells it whether master-control validation on save may be skipped. bQuoteSaved
        /// is passed by ref, but its value is not read afterwards here.
        /// </summary>
        public delegate bool OnBeforeDoOrder(clsQuotation Quote, bool QuoteIsBeingCanceled, bool SkipMasterControlValidationOnSave, ref bool bQuoteSaved);
        public event OnBeforeDoOrder BeforeDoOrder;
        public delegate void OnCurrentUpdateToolbarButtons(clsQuotation oQuote);
        public event OnCurrentUpdateToolbarButtons CurrentUpdateToolbarButtons;
        /// <summary>
        /// Consulted only when UseProjectLevelData is on. A false answer blocks the save in both
        /// ValidQuoteBizLogic and ValidQuoteBizLogic2.
        /// </summary>
        public delegate bool OnValidateAllRequiredProjectDataAnswered(Guid quoteID);
        public event OnValidateAllRequiredProjectDataAnswered ValidateAllRequiredProjectDataAnswered;
        /// <summary>
        /// The returned DialogResult picks the path in OnOrderUpdatePK: OK goes on to the stop-type
        /// check, and No marks an open quote dirty. The out flag reports whether PK was updated,
        /// and a true value suppresses the UpdateLinesOnOrder line update.
        /// </summary>
        public delegate DialogResult OnCheckForQuoteOutOfDatePK(clsQuotation Quote, ProgrammingPoints.UpdateLocations Location, out bool UpdatedPK);
        public event OnCheckForQuoteOutOfDatePK CheckForQuoteOutOfDatePK;
        /// <summary>
        /// Raised from OnOrderUpdatePK and after VerifyPriceBook applies a replacement price book.
        /// Both calls pass the invariant culture's LCID as the last argument.
        /// </summary>
        public delegate DialogResult OnPerformUpdateLineItems(clsQuotation oQuote, bool KeepCustomDealerPrice, bool ScreensRequired, bool KeepCustomCustomerPrice, bool UseUpdatePKConfiguratorFunction, bool UseLatestPK, bool ChangeLIIDs, bool CalculateCosting, List<Guid> LineItemMasterIDs, int AlternateCultureID);
        public event OnPerformUpdateLineItems PerformUpdateLineItems;
        public delegate void OnRefreshLines(clsQuotation oQuote);
        public event OnRefreshLines RefreshLines;
        /// <summary>
        /// Raised with a null tab on some failure exits of ValidateStandardQuoteOrder, and only for
        /// quotes open in a form.
        /// </summary>
        public delegate void OnFormUpdateTheWorld(clsQuotation oQuote, QuoteTabs? TabToDisplay);
        public event OnFormUpdateTheWorld FormUpdateTheWorld;
        /// <summary>
        /// Consulted only for open quotes. A true answer lets BeforeDoOrder skip master-control
        /// validation.
        /// </summary>
        public delegate bool OnValidateSubmit(Guid quoteID);
        public event OnValidateSubmit ValidateSubmit;
        /// <summary>
        /// A Yes answer orders anyway with the skip flag set. Any other answer refreshes the form
        /// and stops the order.
        /// </summary>
        public delegate DialogResult OnShowOrderValidationError(clsQuotation oQuote);
        public event OnShowOrderValidationError ShowOrderValidationError;

        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// PKTypeWrapper entries keyed by the PK version text followed by the configurator GUID
        /// text. GetPKType fills it and nothing here clears it.
        /// </summary>
        private Hashtable m_alPKTypes;
        /// <summary>
        /// Supplies the price-book effective date and the product-group fail-message override, and
        /// is passed to SubmitOrderHelper.ValidatePendingOrderAfterUpdateLines.
        /// </summary>
        private ProgrammingPoints.AProgrammingPoints m_oProgrammingpoints;
        /// <summary>
        /// Open quotes keyed by QuotationID. The dictionary reference comes from the constructor,
        /// so it is shared with its owner. A missing key means the quote being checked is not open
        /// in a form.
        /// </summary>
        private Dictionary<Guid, CurrentQuote> m_oCurrentQuoteDic;

        /// <summary>
        /// Flag shared between ValidQuoteBizLogic and whoever enumerates it. The consumer may clear
        /// it while handling a yielded message, and the iterator writes its own verdict back when
        /// enumeration ends.
        /// </summary>
        public class ValidQuoteResult
        {
            public bool IsValid;
        }

        /// <summary>
        /// One problem yielded by ValidQuoteBizLogic. It carries the shared Result so the code that
        /// displays it can mark the quote invalid.
        /// </summary>
        public class InvalidQuoteMessage
        {
            public string MessageText { get; set; }
            public string MessageCaption { get; set; }
            public Icon MessageIcon { get; set; }
            public ValidQuoteResult Result { get; set; }
            public MessageBoxButtons Buttons { get; set; }

            /// <summary>
            /// A null caption, icon or button set falls back to Strings.Error, the information icon
            /// and OK, so callers pass null to get these defaults.
            /// </summary>
            public InvalidQuoteMessage(ValidQuoteResult Result, string MessageText, string MessageCaption, Icon MessageIcon, MessageBoxButtons? Buttons)
            {
                this.Result = Result;
                this.MessageText = MessageText;
                this.MessageCaption = MessageCaption ?? Strings.Error;
                this.MessageIcon = MessageIcon ?? SystemIcons.Information;
                this.Buttons = Buttons ?? MessageBoxButtons.OK;
            }
        }

        /// <summary>
        /// Cache entry for GetPKType. Only PKType is read back; PKVersion is stored alongside it.
        /// </summary>
        class PKTypeWrapper
        {
            private int m_iPKVersion;
            public int PKVersion
            {
                get { return m_iPKVersion; }
                set { m_iPKVersion = value; }
            }
            private PKTypes m_ePKType;
            public PKTypes PKType
            {
                get { return m_ePKType; }
                set { m_ePKType = value; }
            }
        }

        /// <summary>
        /// Stores the shared dictionary, the application object and the programming points, and
        /// starts an empty PK-type cache.
        /// </summary>
        public QuoteBusinessLogic(Dictionary<Guid, CurrentQuote> currentQuoteDic, clsApplicationObject appObject, ProgrammingPoints.AProgrammingPoints programmingpoints)
        {
            m_oCurrentQuoteDic = currentQuoteDic;
            m_oAppObject = appObject;
            m_alPKTypes = new Hashtable();
            m_oProgrammingpoints = programmingpoints;
        }

        /// <summary>
        /// Main validation
        /// </summary>
        /// <param name="Quote"></param>
        /// <param name="eStatusType"></param>
        /// <returns></returns>
        public bool ValidateStandardQuoteOrder(clsQuotation Quote, clsQuotation oQuoteCopy, StatusTypes eStatusType, Form ParentForm) //Added oQuoteCopy supports SmartClone and GetChanges Dirty determination
        {
            // Read once at the start. Whether the quote is open decides later whether the refresh
            // events are raised and whether ValidateSubmit is consulted.
            bool bCurrentQuoteContainsKey = m_oCurrentQuoteDic.ContainsKey(Quote.QuotationID);

            // Runs first. A stop type without the CanOrder bit fails with no message; only
            // ship-date problems show one.
            if (OrderQuoteLineItemValidation(Quote) == false)
            {
                return false;
            }

            // The result is not used. This call may replace a read-only warranty order's open
            // quote with a clone that carries changed ship dates and unlock it for saving.
            OrderQuoteStatusValidation(Quote, oQuoteCopy); //Known status Warranty order validation for Read only properties.

            bool bQuoteSaved = false;

            // The client prompt appears only when the caller's status type is Quote or Certified.
            if (eStatusType == StatusTypes.Quote || eStatusType == StatusTypes.Certified)
            {
                if (OrderQuoteClientValidation() == false)
                {
                    return false;
                }
            }

            if (PerformCreditCheck(CreditCheckContext.OrderQuote, Quote) == false)
            {
                return false;
            }

            // ValidQuote shows its own messages. If it fails, control falls through to the final
            // false without a form refresh.
            if (ValidQuote(Quote, QuoteStatus.Complete, ParentForm) == true)
            {
                DialogResult DialogResult;
                bool bUpdatedPK;
                // The DialogResult from the PK step is kept for the final branch below, where only
                // OK goes on to ordering. bUpdatedPK is not used after this call.
                if (AfterValidQuote(Quote, out DialogResult, out bUpdatedPK) == false)
                {
                    return false;
                }

                if (ValidateProductUseablity(Quote, false) == false)
                {
                    // Product usability is checked with AllowToContinue false, so any problem is a
                    // hard stop.
                    if (bCurrentQuoteContainsKey)
                    {
                        FormUpdateTheWorld(Quote, null);
                    }
                    return false;
                }

                //Large Error.
                if (HasHardStopType(Quote))
                {
                    // The hard-stop message is fixed text; the offending lines are shown by the
                    // form refresh that follows for open quotes.
                    DisplayHardStopErrorMessage();
                    if (bCurrentQuoteContainsKey)
                    {
                        FormUpdateTheWorld(Quote, null);
                    }
                    return false;
                }

                // The order-date window is also a hard stop, and on failure no refresh is raised.
                if (ValidateOrderDates(Quote, false) == false)
                {
                    return false;
                }

                // There are three paths to ordering. A quote that is not open goes to
                // BeforeDoOrder with the skip flag false. An open quote that ValidateSubmit
                // accepts goes with the flag true. An open quote it rejects is ordered with the
                // flag true only if the user answers Yes to ShowOrderValidationError.
                if (DialogResult == DialogResult.OK)
                {
                    bool bOrderValid = false;
                    if (bCurrentQuoteContainsKey)
                    {
                        bOrderValid = ValidateSubmit(Quote.QuotationID);
                    }
                    if (!bCurrentQuoteContainsKey || bOrderValid)
                    {
                        return BeforeDoOrder(Quote, false, bOrderValid, ref bQuoteSaved);
                    }
                    else
                    {
                        if (ShowOrderValidationError(Quote) == DialogResult.Yes)
                        {
                            return BeforeDoOrder(Quote, false, true, ref bQuoteSaved);
                        }
                        else
                        {
                            FormUpdateTheWorld(Quote, null);
                            return false;
                        }
                    }
                }
                else
                {
                    // Any PK-step result other than OK, such as No or Cancel, ends the attempt and
                    // refreshes the open form.
                    if (bCurrentQuoteContainsKey)
                    {
                        FormUpdateTheWorld(Quote, null);
                    }
                    return false;
                }
            }
            return false;
        }

        /// <summary>
        /// Validate if user has enough security privilages to order. This business logic is also used in Edit Model.
        /// </summary>
        /// <returns></returns>
        public bool OrderQuoteValidateSecuritySetting()
        {
            // Asks the current user object whether the Order security key is granted;
            // ValidateStandardQuoteOrder itself does not call this.
            return m_oAppObject.User.ValidateSecurity("Order");
        }

        /// <summary>
        /// Acts only on an open warranty order that is not yet Ordered, was opened read-only and
        /// has AllowSaveOnShipDateChangeWhenWarrantied set. For such a quote, permitted edits are
        /// copied onto a clone of the saved copy. If any edits were found, the quote becomes Locked
        /// for editing and a warning is shown when it is dirty.
        /// </summary>
        public void OrderQuoteStatusValidation(clsQuotation oQuote, clsQuotation oQuoteCopy)
        {
            bool bCurrentQuoteContainsKey = m_oCurrentQuoteDic.ContainsKey(oQuote.QuotationID);
            // For a quote that is not open, a fresh CurrentQuote wraps it, but the open-quote test
            // below then fails, so nothing changes.
            CurrentQuote oCurrentQuote = new CurrentQuote();
            if (bCurrentQuoteContainsKey)
            {
                oCurrentQuote = m_oCurrentQuoteDic[oQuote.QuotationID];
            }
            else
            {
                oCurrentQuote.oCurrentOpenQuote = oQuote;
            }

            // Because && short-circuits, SaveQuoteReadOnlyProperties is reached only when every
            // other condition holds. It may replace oCurrentOpenQuote through its ref argument.
            if (bCurrentQuoteContainsKey && oQuote.Status != QuoteStatus.Ordered && ZALDETIA.HelperClasses.QuoteHelper.QuoteIsWarrantyOrder(oQuote) && m_oAppObject.AppConfig.AllowSaveOnShipDateChangeWhenWarrantied &&
            oCurrentQuote.eOpenedLockStatus == OpenedLockStatus.ReadOnly && SaveQuoteReadOnlyProperties(ref oCurrentQuote.oCurrentOpenQuote, oQuoteCopy))
            {
                // The lock status moves from ReadOnly to Locked only when
                // SaveQuoteReadOnlyProperties reported differences.
                oCurrentQuote.eOpenedLockStatus = OpenedLockStatus.Locked;
                if (oCurrentQuote.eIsDirty == DirtyStatus.Dirty)
                {
                    ZALDETIABox.Show(Strings.WarrantyOrderUpdateWarning, Strings.Notification, MessageBoxButtons.OK);
                }
            }
        }

        /// <summary>
        /// Determines the allowable send in actions from the stop types of the line item masters.
        /// </summary>
        /// <param name="Quote"></param>
        /// <returns></returns>
        public static StopTypeAllowableAction DetermineAllowableSendInActionsFromLIMStopTypes(clsQuotation Quote)
        {
            // Delegates to SubmitOrderHelper; the instance method OrderQuoteLineItemValidation
            // calls the helper directly as well.
            return SubmitOrderHelper.DetermineAllowableSendInActionsFromLIMStopTypes(Quote);
        }

        /// <summary>
        /// This logic should be in both Order and Certify process.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <returns></returns>
        public bool OrderQuoteLineItemValidation(clsQuotation oQuote)
        {
            // The stop-type result is a set of flags. A zero AND with CanOrder means that bit is
            // absent, and the method fails with no message.
            StopTypeAllowableAction allowReview = SubmitOrderHelper.DetermineAllowableSendInActionsFromLIMStopTypes(oQuote);
            if ((allowReview & StopTypeAllowableAction.CanOrder) == 0)
            {
                return false;
            }
            // AllowToContinue is false here, so any ship-date problem ends with an OK-only notice
            // and a failure.
            if (ValidateShipDates(oQuote, false) == false)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// This logic has to exist also in Certify process.
        /// </summary>
        /// <returns></returns>
        public bool OrderQuoteClientValidation()
        {
            //Client inactive but user can proceed as there is security key
            if (m_oAppObject.User.ValidateSecurity("AllowInactiveOrDeletedClientsToOrder"))
            {
                // No client status is read in this method. Whenever it is called, a user holding
                // AllowInactiveOrDeletedClientsToOrder is asked Yes/No and passes only on Yes. Any
                // other user gets a notice and is refused.
                DialogResult result = ZALDETIABox.Show(string.Format(Strings.AllowInactiveClientsToOrder, m_oAppObject.AppConfig.SystemNameClientSingular), Strings.Notification, MessageBoxButtons.YesNo);
                if (result != DialogResult.Yes)
                {
                    return false;
                }
            }
            else
            {
                ZALDETIABox.Show(string.Format(Strings.PreventInactiveOrDeletedClientsToOrder, m_oAppObject.AppConfig.SystemNameClientSingular), Strings.Notification, MessageBoxButtons.OK);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Validates that the ship date of each line lies within its start and stop ship dates.
        /// </summary>
        /// <returns></returns>
        public bool ValidateShipDates(clsQuotation oQuote, bool AllowToContinue)
        {
            // The whole check is skipped when neither UseProductGroupDates nor
            // EnforceLineItemDates is on, or when the quote's own ship date is already before
            // today.
            if ((m_oAppObject.AppConfig.UseProductGroupDates == false && m_oAppObject.AppConfig.EnforceLineItemDates == false) || oQuote.ShipDate < DateTime.Today)
            {
                return true;
            }

            string strPrompt = "";
            foreach (clsLineItemMaster LIM in (ArrayList)oQuote.LineItemMasters)
            {
                if (LIM.AllLinesCanceledOrDeleted() == false)
                {
                    foreach (clsLineItem LI in LIM.LineItems)
                    {
                        // A line is checked only if it has a start or stop ship date, is neither
                        // canceled nor deleted, and has either no PO line or a PO line with an
                        // order quantity above zero.
                        if (!(LI.StartShipDate == DateTime.MinValue && LI.StopShipDate == DateTime.MinValue) &&
                        LI.Canceled != CanceledStatus.Canceled && LI.Deleted == false && (LI.POLineItem == null || LI.POLineItem.OrderQty > 0))
                        {
                            // Example window from 1 March to 31 March. A ship date of 28 February
                            // is before the start and is listed. A ship date of 31 March equals
                            // the stop date and is also listed, because the stop date is
                            // exclusive. An unset stop date (MinValue) never triggers the second
                            // test.
                            if (LI.ShipDate < LI.StartShipDate)
                            {
                                strPrompt += Strings.Line + LIM.NumberForDisplay + "-" + LI.Number + ": " + LI.Description + Strings.StartShipDate + LI.StartShipDate.ToShortDateString() + Strings.StopShipDate + LI.StopShipDate.ToShortDateString() + "\n";
                            }
                            else if (LI.ShipDate >= LI.StopShipDate && LI.StopShipDate > DateTime.MinValue)
                            {
                                strPrompt += Strings.Line + LIM.NumberForDisplay + "-" + LI.Number + ": " + LI.Description + Strings.StartShipDate + LI.StartShipDate.ToShortDateString() + Strings.StopShipDate + LI.StopShipDate.ToShortDateString() + "\n";
                            }
                        }
                    }
                }
            }
            // AllowToContinue chooses between a Yes/No prompt, which fails only on No, and an
            // OK-only notice, which always fails.
            if (strPrompt.Length > 0)
            {
                if (AllowToContinue)
                {
                    if (MessageBox.Show(Strings.TheFollowingItemSAreNotAvailableOnTheDateRequested + strPrompt + "\n " + Strings.WouldYouLikeToContinue2, Strings.InvalidShipDate, MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
                    {
                        return false;
                    }
                }
                else
                {
                    MessageBox.Show(Strings.TheFollowingItemSAreNotAvailableOnTheDateRequested2 + "\n\n" + strPrompt + "\n " + Strings.RequestedShipDateMustBeModifiedBeforeOrdering, Strings.InvalidShipDate, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Shows each message from ValidQuoteBizLogic in turn. FormMain owns the dialogs and
        /// supplies its Text as the application name, so it must not be null. Cancel clears the
        /// shared flag. This matters only for the assessment-mismatch warning, whose answer the
        /// iterator reads back; for every other message the iterator has already decided to fail.
        /// </summary>
        public bool ValidQuote(clsQuotation oQuote, QuoteStatus TargetStatus, Form FormMain)
        {
            var depricatedResult = new ValidQuoteResult();
            DialogResult diaResult;
            // Enumeration is lazy: each dialog is shown before the iterator resumes. The
            // iterator's finally block writes its verdict into depricatedResult when the loop
            // ends.
            foreach (InvalidQuoteMessage msg in ValidQuoteBizLogic(oQuote, TargetStatus, depricatedResult, FormMain, FormMain.Text))
            {
                diaResult = ZALDETIABox.Show(msg.MessageText, msg.MessageCaption ?? Strings.Error, msg.Buttons, msg.MessageIcon, sayAgain: false, owner: FormMain);
                if (diaResult == DialogResult.Cancel)
                {
                    depricatedResult.IsValid = false;
                }//sayAgain: false for behavior backward comparability with DiaglogResult.Retry.
            }
            return depricatedResult.IsValid;
        }

        /// <summary>
        /// Runs the save-time checks as an iterator. Some failures are yielded as messages for the
        /// caller to show. Others open a FormViewMessage directly and only block. bStuffToSave
        /// gates the later checks, so the first failure normally skips the rest. The finally block
        /// copies the flag into Result.IsValid when enumeration completes or the enumerator is
        /// disposed.
        /// </summary>
        public IEnumerable<InvalidQuoteMessage> ValidQuoteBizLogic(clsQuotation oQuote, QuoteStatus TargetStatus, ValidQuoteResult Result, IWin32Window OwningWindow, string ApplicationName)
        {
            Result.IsValid = true;
            bool bStuffToSave = true;

            try
            {
                // Project name and then quotation name are limited to 50 characters. For example,
                // a 51-character project name yields one message reporting 51, and the quote-name
                // check is skipped.
                if (oQuote.ProjectName != null && oQuote.ProjectName.Length > 50)
                {
                    yield return new InvalidQuoteMessage(Result, Strings.ProjectNameMustBe50CharactersOrLessTheCurrentLengthIs + oQuote.ProjectName.Length.ToString() + ".", null, null, null);
                    bStuffToSave = false;
                }
                if (bStuffToSave && oQuote.QuotationName != null && oQuote.QuotationName.Length > 50)
                {
                    yield return new InvalidQuoteMessage(Result, Strings.QuoteNameMustBe50CharactersOrLessTheCurrentLengthIs + oQuote.QuotationName.Length.ToString() + ".", null, null, null);
                    bStuffToSave = false;
                }

                if (bStuffToSave == true)
                {
                    // Room text is limited to 250 characters per line item. Every offending line
                    // is listed in one dialog, and the save is blocked whichever button is
                    // pressed.
                    StringBuilder sb = new StringBuilder();
                    foreach (clsLineItemMaster LIM in (ArrayList)oQuote.LineItemMasters)
                    {
                        foreach (clsLineItem LI in LIM.LineItems)
                        {
                            if (LI.Room != null && LI.Room.Length > 250)
                            {
                                sb.AppendFormat(Strings.RoomFieldLengthErrorMessage, LIM.NumberForDisplay, LI.Number, LI.Room.Length, m_oAppObject.AppConfig.CommentRoomFieldTitle).AppendLine();
                            }
                        }
                    }
                    if (sb.Length > 0)
                    {
                        bStuffToSave = false;
                        FormViewMessage fvm = new FormViewMessage(sb.ToString(), Strings.Error, FormViewMessage.FVMIcons.Error, FormViewMessage.FVMButtons.OKCancel);
                        fvm.ShowDialog(OwningWindow);
                    }
                }

                //Invalid PK
                if (bStuffToSave == true && NoLinesHaveTestPK(oQuote) == false)
                {
                    // Test-PK lines block the save whatever the dialog answer.
                    // GetLinesWithTestPKError lists each master whose PK version and configurator
                    // resolve to the Test type.
                    bStuffToSave = false;
                    //Changed messagebox to FormViewMessage 
                    StringBuilder sb = new StringBuilder();
                    sb.Append(Strings.OneOrMoreLinesHasBeenCreatedUsingATestPkVersionThisQuoteCannotBeSavedUnlessTheLinesAreRemoved);
                    sb.Append(Environment.NewLine);
                    sb.Append(Environment.NewLine);
                    sb.Append(GetLinesWithTestPKError(oQuote));
                    FormViewMessage fvm = new FormViewMessage(sb.ToString(), Strings.Error, FormViewMessage.FVMIcons.Error, FormViewMessage.FVMButtons.OKCancel);
                    fvm.ShowDialog(OwningWindow);
                }

                // The ValidateAllRequiredProjectDataAnswered handler is called only when
                // UseProjectLevelData is on and every earlier check passed.
                if (bStuffToSave == true && m_oAppObject.AppConfig.UseProjectLevelData && ValidateAllRequiredProjectDataAnswered(oQuote.QuotationID) == false)
                {
                    bStuffToSave = false;
                    yield return new InvalidQuoteMessage(Result, Strings.SomeRequiredProjectQuestionsNotYetAnsweredMessage, null, null, null);
                }

                if (bStuffToSave == true)
                {
                    // Every parent relationship is compared with every child relationship. A quote
                    // listed as both parent and child gives a single message, because the break
                    // leaves the inner loop and the cleared flag stops later matches.
                    foreach (QuoteRelationShip oQuoteRelationShip in (ZALDETIA.CommonLibrary.ZALDETIAArrayList3)oQuote.ParentQuotes)
                    {
                        foreach (QuoteRelationShip oQuoteRelationShip2 in (ZALDETIA.CommonLibrary.ZALDETIAArrayList3)oQuote.ChildQuotes)
                        {
                            if (bStuffToSave && oQuoteRelationShip.ParentID == oQuoteRelationShip2.ChildID)
                            {
                                yield return new InvalidQuoteMessage(Result, Strings.RelatedItems + oQuoteRelationShip.ParentQuoteNumber + Strings.IsSetToBeBothAChildAndAParentThisIsNotAllowed, null, null, null);
                                bStuffToSave = false;
                                break;
                            }
                        }
                    }
                }
                // This reverse scan tests the same equality with the loops swapped, and it runs
                // only when the first scan found nothing.
                if (bStuffToSave == true)
                {
                    foreach (QuoteRelationShip oQuoteRelationShip in (ZALDETIA.CommonLibrary.ZALDETIAArrayList3)oQuote.ChildQuotes)
                    {
                        foreach (QuoteRelationShip oQuoteRelationShip2 in (ZALDETIA.CommonLibrary.ZALDETIAArrayList3)oQuote.ParentQuotes)
                        {
                            if (bStuffToSave && oQuoteRelationShip2.ParentID == oQuoteRelationShip.ChildID)
                            {
                                yield return new InvalidQuoteMessage(Result, Strings.RelatedItems + oQuoteRelationShip2.ParentQuoteNumber + Strings.IsSetToBeBothAChildAndAParentThisIsNotAllowed, null, null, null);
                                bStuffToSave = false;
                                break;
                            }
                        }
                    }
                }

                if (bStuffToSave == true)
                {
                    // GetLineWithDuplicateID gives back a master whose ID is shared, or null. The
                    // message names that master and uses the application name as caption with an
                    // error icon.
                    clsLineItemMaster lim = oQuote.LineItemMasters.GetLineWithDuplicateID();
                    if (lim != null)
                    {
                        bStuffToSave = false;
                        string message = string.Format(Strings.DuplicateLineIDErrorMessage, lim.NumberForDisplay, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
                        yield return new InvalidQuoteMessage(Result, message, ApplicationName, SystemIcons.Error, null);
                    }

                }
                // Check that assessment results are within limits set in AppConfig
                if (bStuffToSave == true)
                {
                    // Quantity limits apply only when moving to InProgress or Complete, and only
                    // if at least one of the three limit settings is configured. A value of -1
                    // switches off MaximumLineQty, as does a configurator type absent from either
                    // dictionary.
                    if (TargetStatus == QuoteStatus.InProgress || TargetStatus == QuoteStatus.Complete) 
                    {
                        if (m_oAppObject.AppConfig.MaximumLineQty > -1 ||
                            m_oAppObject.AppConfig.ConfiguratorQtyLimits.Count > 0 ||
                            m_oAppObject.AppConfig.ConfiguratorQtyWarnings.Count > 0)
                        {
                            StringBuilder sb = new StringBuilder();
                            bool bError = false;
                            bool bWarning = false;
                            foreach (clsLineItemMaster clm in ((ArrayList)oQuote.LineItemMasters))
                            {
                                foreach (clsLineItem cli in clm.LineItems)
                                {
                                    int maxForConfigType = -1;
                                    if (m_oAppObject.AppConfig.ConfiguratorQtyLimits.Count > 0 &&
                                        m_oAppObject.AppConfig.ConfiguratorQtyLimits.ContainsKey((int)cli.ConfiguratorType))
                                    {
                                        maxForConfigType = m_oAppObject.AppConfig.ConfiguratorQtyLimits[(int)cli.ConfiguratorType];
                                    }
                                    int warningForConfigType = -1;
                                    if (m_oAppObject.AppConfig.ConfiguratorQtyWarnings.Count > 0 &&
                                        m_oAppObject.AppConfig.ConfiguratorQtyWarnings.ContainsKey((int)cli.ConfiguratorType))
                                    {
                                        warningForConfigType = m_oAppObject.AppConfig.ConfiguratorQtyWarnings[(int)cli.ConfiguratorType];
                                    }
                                    // Worked cases. With MaximumLineQty 100 and a type limit of
                                    // 50, a quantity of 60 exceeds the type limit and is an error.
                                    // With no type limit, 120 exceeds 100 and is an error. With a
                                    // warning level of 30 and no limit exceeded, 40 is a warning.
                                    // Both error branches append the same text.
                                    if ((cli.Quantity > m_oAppObject.AppConfig.MaximumLineQty && m_oAppObject.AppConfig.MaximumLineQty > -1) ||
                                        (maxForConfigType > -1 && cli.Quantity > maxForConfigType))
                                    {
                                        if ((m_oAppObject.AppConfig.MaximumLineQty < maxForConfigType || maxForConfigType <= -1) && m_oAppObject.AppConfig.MaximumLineQty > -1)
                                        {
                                            sb.Append(string.Format(Strings.FormMainValidQuoteErrorQuantityExceeded, Strings.Error, clm.NumberForDisplay.ToString(), cli.Number.ToString(), cli.Quantity.ToString()));
                                            sb.Append(Environment.NewLine);
                                            bError = true;
                                        }
                                        else if (maxForConfigType > -1)
                                        {
                                            sb.Append(string.Format(Strings.FormMainValidQuoteErrorQuantityExceeded, Strings.Error, clm.NumberForDisplay.ToString(), cli.Number.ToString(), cli.Quantity.ToString()));
                                            sb.Append(Environment.NewLine);
                                            bError = true;
                                        }
                                    }
                                    else if (cli.Quantity > warningForConfigType && warningForConfigType > -1)
                                    {
                                        sb.Append(string.Format(Strings.FormMainValidQuoteErrorQuantityExceeded, Strings.Warning, clm.NumberForDisplay.ToString(), cli.Number.ToString(), cli.Quantity.ToString()));
                                        sb.Append(Environment.NewLine);
                                        bWarning = true;
                                    }
                                }
                            }
                            // When only warnings were found, two extra lines of explanation are
                            // appended to the list.
                            if (bWarning && !bError)
                            {
                                sb.Append(Environment.NewLine + Strings.FormMainValidQuoteWarningsOnlyMessage1 + Environment.NewLine + Strings.FormMainValidQuoteWarningsOnlyMessage2);
                            }
                            // Errors show OK/Cancel with an error icon, and warnings alone show
                            // OK/Ignore. Any result other than Ignore blocks the save, so the save
                            // continues only when a warnings-only dialog is answered with Ignore.
                            if (bError || bWarning)
                            {
                                //NOTE:  displaying the form is what should cancel the save.   If the user says "Yes" to ignore, the save still happens.
                                //Neither the caller nor the form messages really communicate this.
                                DialogResult dr = DialogResult.None;
                                FormViewMessage.FVMIcons icons = FormViewMessage.FVMIcons.Warning;
                                FormViewMessage.FVMButtons buttons = FormViewMessage.FVMButtons.OKIgnore;
                                string caption = Strings.Warning;

                                if (bError)
                                {
                                    icons = FormViewMessage.FVMIcons.Error;
                                    buttons = FormViewMessage.FVMButtons.OKCancel;
                                    caption = Strings.Error;
                                }
                                FormViewMessage fvm = new FormViewMessage(sb.ToString(), caption, icons, buttons);
                                dr = fvm.ShowDialog(OwningWindow);
                                if (dr != DialogResult.Ignore)
                                {
                                    bStuffToSave = false;
                                }
                            }
                        }
                    }
                }


                // This check is not gated by bStuffToSave, so it can yield a second message after
                // an earlier failure. A user for whom CannotSaveQuotes validates always fails
                // here.
                if (m_oAppObject.User.ValidateSecurity("CannotSaveQuotes"))
                {
                    yield return new InvalidQuoteMessage(Result, Strings.ThisQuoteCannotBeSaved, null, null, null);
                    bStuffToSave = false;
                }

                // The master-count limit applies when MaximumLineItemMastersPerQuote is not -1 and
                // the user lacks OverrideLineItemMasterMaximum. For example, a limit of 20 rejects
                // a quote with 21 masters.
                if (bStuffToSave == true && m_oAppObject.AppConfig.MaximumLineItemMastersPerQuote > -1 &&
                    m_oAppObject.User.ValidateSecurity("OverrideLineItemMasterMaximum") == false)
                {
                    if (((ArrayList)oQuote.LineItemMasters).Count > m_oAppObject.AppConfig.MaximumLineItemMastersPerQuote)
                    {

                        yield return new InvalidQuoteMessage(Result, Strings.ThisQuoteHas + ((ArrayList)oQuote.LineItemMasters).Count
                            + Strings.LineItemMastersThisQuoteCannotBeSavedWithMoreThan + m_oAppObject.AppConfig.MaximumLineItemMastersPerQuote + Strings.DeleteSomeLineItemMastersAndTryAgain, null, null, null);
                        bStuffToSave = false;
                    }
                }

                //Custom lines must be approved before a lead time is generated.
                if (bStuffToSave == true && TargetStatus == QuoteStatus.LeadTimeRequested)
                {
                    // The approval scan is skipped only when
                    // GenerateLeadTimeForNonApprovedCustomlines is on and
                    // LeadTimeSkipNonApprovedCustomProcessLines is off. With the skip setting on,
                    // unapproved lines are listed in a dialog and the save continues. Otherwise
                    // the list is an error that blocks the save.
                    if (!(m_oAppObject.AppConfig.GenerateLeadTimeForNonApprovedCustomlines && !m_oAppObject.AppConfig.LeadTimeSkipNonApprovedCustomProcessLines))
                    {
                        StringBuilder sb = new StringBuilder();
                        foreach (clsLineItemMaster lim in oQuote.LineItemMasters)
                        {
                            foreach (clsLineItem lineitem in lim.LineItems)
                            {
                                // Both special-order tests take
                                // GenerateWorkflowTasksForLineItemChildLines, so whether child
                                // lines count follows that setting.
                                if (lineitem.IsSpecialOrderUnit(m_oAppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines))
                                {
                                    if (lineitem.IsSpecialOrderApproved(m_oAppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines) == false)
                                    {
                                        sb.AppendLine("Line " + lim.NumberForDisplay.ToString() + "-" + lineitem.Number.ToString() + " has not been approved.");
                                    }
                                }
                            }
                        }

                        if (sb.Length > 0)
                        {
                            FormViewMessage fvm;
                            if (m_oAppObject.AppConfig.LeadTimeSkipNonApprovedCustomProcessLines)
                            {
                                sb.Insert(0, Strings.LeadTimeWillNotBeGeneratedForTheFollowingLines + "\n\n");
                                fvm = new FormViewMessage(sb.ToString(), "", FormViewMessage.FVMIcons.None, FormViewMessage.FVMButtons.None);
                            }
                            else
                            {
                                bStuffToSave = false;
                                sb.Insert(0, Strings.AllCustomLinesMustBeApprovedBeforeALeadTimeCanBeGenerated + "\n\n");
                                fvm = new FormViewMessage(sb.ToString(), Strings.Error, FormViewMessage.FVMIcons.Error, FormViewMessage.FVMButtons.OKCancel);
                            }
                            if (m_oAppObject.AppConfig.LeadTimeSkipNonApprovedCustomProcessLines)
                            {
                                fvm.SetButtonVisibility(true);
                            }
                            fvm.ShowDialog(OwningWindow);
                        }
                    }
                }

                if (bStuffToSave == true)
                {
                    bool bValidate = false;

                    // Only InProgress, LeadTimeRequested, SentToManufacturer and Complete set
                    // bValidate for the assessment-stub scan. Quote and every other status skip
                    // it.
                    switch (TargetStatus)
                    {
                        case QuoteStatus.InProgress:
                        case QuoteStatus.LeadTimeRequested:
                        case QuoteStatus.SentToManufacturer:
                        case QuoteStatus.Complete:
                            {
                                bValidate = true;
                                break;
                            }
                        case QuoteStatus.Quote:
                            {
                                break;
                            }
                    }

                    if (bValidate)
                    {
                        //Check for assessment stubs
                        foreach (clsLineItemMaster lim in (ArrayList)oQuote.LineItemMasters)
                        {
                            if (lim.HasAssessmentWithoutConfiguration())
                            {
                                // The first master with an assessment but no configuration yields
                                // one message and ends the scan. The wording is the ordering
                                // variant when the target is Complete.
                                yield return new InvalidQuoteMessage(Result, TargetStatus == QuoteStatus.Complete ? Strings.ActionInvalidForAssessmentStubForOrder : Strings.ActionInvalidForAssessmentStub, ApplicationName, SystemIcons.Error, null);
                                bStuffToSave = false;
                                break;
                            }
                        }

                    }
                }
                // When the target is Complete, an assessment mismatch is a warning with OK/Cancel.
                // The displaying code clears Result.IsValid on Cancel, and the iterator reads it
                // back, so OK lets the save continue and Cancel blocks it.
                if (bStuffToSave == true && TargetStatus == QuoteStatus.Complete)
                {
                    foreach (clsLineItemMaster lim in oQuote.LineItemMasters)
                    {
                        if (lim.TouchQuote != null && lim.TouchQuote.HasAssessmentMismatches())
                        {
                            yield return new InvalidQuoteMessage(Result, Strings.SomeLinesHaveMismatchesBetweenTheAssessmentAndConfiguration, ApplicationName, SystemIcons.Warning, MessageBoxButtons.OKCancel);
                            bStuffToSave = Result.IsValid;
                            break;
                        }
                    }
                }
            }
            finally
            {
                // This runs on normal completion and on early disposal of the enumerator, which
                // foreach performs, so Result ends up holding bStuffToSave either way.
                Result.IsValid = bStuffToSave;
            }
        }

        /// <summary>
        /// Counterpart of ValidQuote for SubmitOrderHelper's message type. Each message goes
        /// through HandleValidationMessage, its bool answer is ignored here, and the shared result
        /// decides.
        /// </summary>
        public bool ValidQuote2(clsQuotation quote, QuoteStatus targetStatus, Form formMain, DirtyStatus isDirty)
        {
            var Result = new SubmitOrderHelper.ValidQuoteResult();
            foreach (var message in ValidQuoteBizLogic2(quote, targetStatus, Result, isDirty))
            {
                HandleValidationMessage(message, formMain);
            }
            return Result.IsValid;
        }

        /// <summary>
        /// Returns whether the prior validation step can continue.
        /// </summary>
        /// <param name="message"></param>
        /// <returns>Whether the prior validation step can continue</returns>
        private bool HandleValidationMessage(SubmitOrderHelper.InvalidQuoteMessage message, Form formMain)
        {
            // A null message is skipped and counts as go-ahead. The caption is the form's text, or
            // Strings.QuoteValidation when no form is given. A short message uses a standard
            // message box; a long one uses a FormViewMessage.
            if (message == null)
            {
                return true;
            }
            var caption = formMain != null ? formMain.Text : Strings.QuoteValidation;
            bool continueResult;

            if (!message.IsLongMessage)
            {
                var buttons = MessageBoxButtons.OK;
                var icon = MessageBoxIcon.None;
                var defaultButton = MessageBoxDefaultButton.Button1;

                // Warnings get OK/Cancel with Cancel as the default button, so pressing Enter
                // declines; only OK continues. Other types get an OK-only box.
                if (message.MessageType == ErrorTypes.Warning)
                {
                    buttons = MessageBoxButtons.OKCancel;
                    icon = MessageBoxIcon.Exclamation;
                    defaultButton = MessageBoxDefaultButton.Button2;
                }

                var result = MessageBox.Show(formMain, message.MessageText, caption, buttons, icon, defaultButton);
                continueResult = result == DialogResult.OK;
            }
            else
            {
                // For long messages, a warning offers OK/Ignore and continues only on Ignore.
                // Other types are shown with no buttons set here.
                FormViewMessage.FVMButtons buttons = FormViewMessage.FVMButtons.None;
                FormViewMessage.FVMIcons icon = FormViewMessage.FVMIcons.None;
                if (message.MessageType == ErrorTypes.Warning)
                {
                    buttons = FormViewMessage.FVMButtons.OKIgnore;
                    icon = FormViewMessage.FVMIcons.Warning;
                }
                using (var formMessage = new FormViewMessage(message.MessageText, caption, icon, buttons))
                {
                    var formResult = formMessage.ShowDialog(formMain);
                    continueResult = formResult == DialogResult.Ignore;
                }
            }
            // A warning continues only on the user's go-ahead and otherwise marks the result
            // invalid. A confirmation always continues and leaves the result alone. Any other
            // type, such as Error, marks the result invalid whatever was pressed.
            switch (message.MessageType)
            {
                case ErrorTypes.Warning:
                    if (continueResult)
                    {
                        return true;
                    }
                    message.Result.IsValid = false;
                    return false;
                case ErrorTypes.Confirmation:
                    return true;

                default:
                    message.Result.IsValid = false;
                    return false;
            }
        }

        /// <summary>
        /// Streams SubmitOrderHelper's checks first. The consumer handles each message before
        /// asking for the next, so by the time result.IsValid is read after the loop it reflects
        /// both the helper's verdict and any decline by the user. The test-PK and project-data
        /// checks follow, each yielding an error; the test-PK one is a long message.
        /// </summary>
        public IEnumerable<SubmitOrderHelper.InvalidQuoteMessage> ValidQuoteBizLogic2(clsQuotation quote, QuoteStatus targetStatus, SubmitOrderHelper.ValidQuoteResult result, DirtyStatus isDirty)
        {
            result.IsValid = true;

            foreach (var message in SubmitOrderHelper.ValidQuoteBizLogic(m_oAppObject, quote, targetStatus, result, isDirty))
            {
                yield return message;
            }
            bool StuffToSave = result.IsValid;

            try
            {
                if (StuffToSave && NoLinesHaveTestPK(quote) == false)
                {
                    StuffToSave = false;
                    var sb = new StringBuilder();
                    sb.Append(Strings.OneOrMoreLinesHasBeenCreatedUsingATestPkVersionThisQuoteCannotBeSavedUnlessTheLinesAreRemoved);
                    sb.Append(Environment.NewLine);
                    sb.Append(Environment.NewLine);
                    sb.Append(GetLinesWithTestPKError(quote));
                    yield return new SubmitOrderHelper.InvalidQuoteMessage(result, sb.ToString(), ErrorTypes.Error, true);
                }

                if (StuffToSave && m_oAppObject.AppConfig.UseProjectLevelData && ValidateAllRequiredProjectDataAnswered(quote.QuotationID) == false)
                {
                    StuffToSave = false;
                    yield return new SubmitOrderHelper.InvalidQuoteMessage(result, Strings.SomeRequiredProjectQuestionsNotYetAnsweredMessage, ErrorTypes.Error, false);
                }
            }
            finally
            {
                // The local flag is written back on completion or disposal, replacing whatever the
                // helper loop left in result.
                result.IsValid = StuffToSave;
            }
        }

        /// <summary>
        /// Delegates the post-update pending-order checks to SubmitOrderHelper with the programming
        /// points, and shows each message the same way ValidQuote2 does.
        /// </summary>
        public bool ValidatePendingOrderAfterUpdateLines(clsQuotation quote, Form formMain)
        {
            var result = new SubmitOrderHelper.ValidQuoteResult();
            foreach (var message in SubmitOrderHelper.ValidatePendingOrderAfterUpdateLines(m_oAppObject, m_oProgrammingpoints, quote, result))
            {
                HandleValidationMessage(message, formMain);
            }
            return result.IsValid;
        }

        /// <summary>
        /// dialogResult starts as OK, so an early failure in AfterValidQuoteOrder leaves it OK with
        /// updatedPK false. Otherwise QuoteOrderCertified supplies both outs.
        /// </summary>
        public bool AfterValidQuote(clsQuotation quote, out DialogResult dialogResult, out bool updatedPK)
        {
            dialogResult = DialogResult.OK;
            if (!AfterValidQuoteOrder(quote))
            {
                updatedPK = false;
                return false;
            }
            return QuoteOrderCertified(quote, out dialogResult, out updatedPK);
        }

        /// <summary>
        /// This logic should be in both Order and Certify process.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <returns></returns>
        public bool AfterValidQuoteOrder(clsQuotation oQuote)
        {
            // The checks run in a fixed order, and the first failure shows its own message and
            // returns false, so the user sees one problem per attempt. Denied engineering lines
            // are checked only when AllowOrderWithDeniedLines is off, and that setting is also
            // passed to the needs-engineering check.
            if (m_oAppObject.AppConfig.AllowOrderWithDeniedLines == false && NoLinesFailedEngineering(oQuote) == false)
            {
                ZALDETIABox.Show(Strings.SomeSpecialOrderLinesCannotBeCreatedTheyNeedToBeDeletedOrReSubmitedToEngineering, Strings.Error);
                return false;
            }
            if (NoLinesNeedEngineering(oQuote, m_oAppObject.AppConfig.AllowOrderWithDeniedLines) == false)
            {
                ZALDETIABox.Show(Strings.SomeLinesRequireEngineeringThisQuoteMustBeSubmittedForEngineeringBeforeItCanBeOrdered, Strings.Error);
                return false;
            }

            // With CheckLineLocked on, the order is refused when AllLinesLockedForProduction
            // returns true.
            if (m_oAppObject.AppConfig.CheckLineLocked && SubmitOrderHelper.AllLinesLockedForProduction(oQuote) == true)
            {
                ZALDETIABox.Show(Strings.AllLinesAreLockedForProductionThisOrderCannotBeReordered, Strings.Error);
                return false;
            }

            // Any flag other than None blocks ordering. So do lines whose configuration status is
            // anything but Valid, and a quote on hold.
            if (oQuote.QuoteFlag != QuoteFlags.None)
            {
                ZALDETIABox.Show(Strings.ThisQuotationHasBeenFlaggedForFollowUpPleaseClearTheFlagBeforeOrdering, Strings.Notification, MessageBoxButtons.OK);
                return false;
            }

            if (!SubmitOrderHelper.NoLinesHaveConfigurationStatusOtherThan(oQuote, ConfigurationStatus.Valid))
            {
                ZALDETIABox.Show(Strings.ThisQuotationHasLinesThatRequireAttentionInCannotBeOrderedUntilTheStatusOfTheseLinesHasChanged, Strings.Notification, MessageBoxButtons.OK);
                return false;
            }

            if (oQuote.Hold)
            {
                ZALDETIABox.Show(Strings.ThisQuotationHasBeenPlacedOnHoldItCannotBeOrderedUntilTheHoldStatusIsRemoved, Strings.Notification, MessageBoxButtons.OK);
                return false;
            }

            // NoLinesOverMaximumQty and CheckRequiresRetention show their own messages before
            // failing.
            if (NoLinesOverMaximumQty(oQuote) == false)
            {
                return false;
            }

            if (this.CheckRequiresRetention(oQuote) == false)
            {
                return false;
            }

            //Prevent Client from order when Client is on Credit Hold
            if (m_oAppObject.User.ValidateSecurity("CanOverrideCreditHold") == false && m_oAppObject.RemoteDataAccess.IsClientOnCreditHold(oQuote.ClientID))
            {
                // A client credit hold blocks the order unless the user holds
                // CanOverrideCreditHold. The message wording differs for manufacturer users.
                string sMessage;
                if (m_oAppObject.User.Manufacturer)
                {
                    sMessage = Strings.ThisClientRecordHasBeenPlacedOnHold;
                }
                else
                {
                    sMessage = Strings.YourClientRecordHasBeenPlacedOnHoldPleaseContactCustomerSupport;
                }
                ZALDETIABox.Show(sMessage, Strings.Error);
                return false;
            }
            return true;

        }

        /// <summary>
        /// Applies only with EnableRetentionAndHeldItems on and retention required by the client or
        /// by the order type. In that case every line item of every master needs at least one
        /// retention that is not deleted and has a percentage above zero. Otherwise the user is
        /// told, and a user holding OverrideRequiresRetention may answer Yes to pass anyway.
        /// </summary>
        private bool CheckRequiresRetention(clsQuotation Quote)
        {
            bool bIsReturnStatus = true;

            if (m_oAppObject.AppConfig.EnableRetentionAndHeldItems)
            {
                bool eRetentionRequired = m_oAppObject.DataAccess.DoesClientRequireRetention(Quote.ClientID);
                bool eOrderTypeRequiresRetention = m_oAppObject.DataAccess.DoesOrderTypeRequireRetention(Quote.OrderType);

                if (eRetentionRequired == true || eOrderTypeRequiresRetention == true)
                {
                    foreach (clsLineItemMaster LIM in (ArrayList)Quote.LineItemMasters)
                    {

                        foreach (clsLineItem item in LIM.LineItems)
                        {
                            // An empty retention list fails at once. A line whose retentions are
                            // one deleted 10% entry and one 0% entry also fails, because neither
                            // counts.
                            if (item.Retentions.Count == 0)
                            {
                                bIsReturnStatus = false;
                                // The break leaves only this line's loop. The outer loop keeps
                                // running, but the result is already false.
                                break;
                            }
                            // if all the retention items are deleted, user still needs to add retention even if the retention type is req
                            bool bHasValidRetention = false;
                            foreach (LineItemRetention retention in item.Retentions)
                            {
                                if (retention.Deleted == false && retention.Percentage > 0)
                                {
                                    bHasValidRetention = true;
                                    break;
                                }
                            }
                            if (bHasValidRetention == false)
                            {
                                bIsReturnStatus = false;
                                break;
                            }
                        }


                    }
                    if (bIsReturnStatus == false)
                    {
                        string strPrompt = Strings.SomeLinesOnThisQuoteDoNotHaveRetention;
                        bool bIsOverride = false;
                        // When both the client and the order type require retention, the client
                        // wording is used.
                        if (eRetentionRequired == true)
                        {
                            strPrompt += Strings.ThisClientRequiresRetentionOnAllLines;
                        }
                        else
                        {
                            strPrompt += Strings.The + m_oAppObject.AppConfig.OrderTypeText + Strings.ForThisQuoteRequiresRetentionOnAllLines;
                        }
                        strPrompt += Strings.PleaseAddRetentionToAnyLinesThatAreMissingIt;
                        if (m_oAppObject.User.ValidateSecurity("OverrideRequiresRetention"))
                        {
                            bIsOverride = true;
                            strPrompt += Strings.WouldYouLikeToOrderTheQuoteAnyway;
                        }
                        if (bIsOverride == false)
                        {
                            ZALDETIABox.Show(strPrompt, Strings.QuoteValidation);
                        }
                        else
                        {
                            if (ZALDETIABox.Show(strPrompt, Strings.QuoteValidation, MessageBoxButtons.YesNo) == DialogResult.Yes)
                            {
                                bIsReturnStatus = true;
                            }
                        }
                    }
                }
            }
            return bIsReturnStatus;
        }



        /// <summary>
        /// Check for certify requirements
        /// </summary>
        /// <param name="quote"></param>
        /// <returns></returns>
        /// Caller - 
        /// HandleOrder
        public bool QuoteOrderCertified(clsQuotation quote, out DialogResult dialogResult, out bool updatedPK)
        {
            // Applies the certification rules before ordering and then runs the price-book and PK
            // steps. The expiry stamped on the quote is today plus 360 days, unless
            // AllowOverrideForQuoteExpirationDateDuringOrdering supplies
            // QuoteExpirationDaysInFutureForOrder; with an override of 30, ordering today expires
            // in 30 days. Dirty state comes from the open-quote record and counts only for open
            // quotes.
            updatedPK = false;

            bool bCurrentQuoteContainsKey = m_oCurrentQuoteDic.ContainsKey(quote.QuotationID);
            CurrentQuote oCurrentQuote = new CurrentQuote();
            dialogResult = DialogResult.OK;
            if (bCurrentQuoteContainsKey)
            {
                oCurrentQuote = m_oCurrentQuoteDic[quote.QuotationID];
            }
            else
            {
                oCurrentQuote.oCurrentOpenQuote = quote;
            }
            DirtyStatus eCurrentIsDirty = oCurrentQuote.eIsDirty;

            int iQuoteExpirationDaysInFutureForOrder = 360; //Default, since two systems are being used.

            //used when creating an order
            if (m_oAppObject.AppConfig.AllowOverrideForQuoteExpirationDateDuringOrdering)
            {
                iQuoteExpirationDaysInFutureForOrder = m_oAppObject.AppConfig.QuoteExpirationDaysInFutureForOrder;
            }
            if (m_oAppObject.AppConfig.CertifyVisible == true)
            {
                // With certification visible, three cases stamp a new expiry and certificate. One
                // is any user allowed to skip certify on a NotSet or Rejected quote. Another is a
                // manufacturer user, with SkipCertifyForInternalQuotes set, on a quote created by
                // an internal user. The last is a manufacturer on a NotSet or Rejected quote in
                // the final branch.
                if (m_oAppObject.AppConfig.AllowAllUserSkipCertify && (quote.Status == QuoteStatus.NotSet || quote.Status == QuoteStatus.Rejected))
                {
                    quote.ExpirationDate = DateTime.Today.AddDays(iQuoteExpirationDaysInFutureForOrder);
                    quote.XMLCertificate = GenerateXMLCertificate(quote);
                }
                else if (m_oAppObject.User.Manufacturer && m_oAppObject.AppConfig.SkipCertifyForInternalQuotes & CreatedByInternalUser(quote))
                {
                    quote.ExpirationDate = DateTime.Today.AddDays(iQuoteExpirationDaysInFutureForOrder);
                    quote.XMLCertificate = GenerateXMLCertificate(quote);
                }
                else
                {
                    // A non-manufacturer may order only a quote that is Certified or already in
                    // one of the listed later statuses. A Certified quote must also not be past
                    // its expiration date.
                    if (quote.Status != QuoteStatus.Certified && m_oAppObject.User.Manufacturer == false && quote.Status != QuoteStatus.Incomplete && quote.Status != QuoteStatus.Complete && quote.Status != QuoteStatus.Invoiced && quote.Status != QuoteStatus.ReadyToShip && quote.Status != QuoteStatus.Shipped && quote.Status != QuoteStatus.Closed)
                    {
                        ZALDETIABox.Show(Strings.ThisQuotationHasNotBeenCertifiedPleaseCertifyTheQuotationBeforeOrdering, Strings.Notification, MessageBoxButtons.OK);
                        return false;
                    }
                    else if (quote.Status == QuoteStatus.Certified && quote.ExpirationDate < DateTime.Today)
                    {
                        ZALDETIABox.Show(Strings.ThisCertifiedQuoteHasExpiredPleaseReCertifyItBeforeOrdering, Strings.Notification, MessageBoxButtons.OK);
                        return false;
                    }
                    if (m_oAppObject.User.Manufacturer && (quote.Status == QuoteStatus.NotSet || quote.Status == QuoteStatus.Rejected))
                    {
                        quote.ExpirationDate = DateTime.Today.AddDays(iQuoteExpirationDaysInFutureForOrder);
                        quote.XMLCertificate = GenerateXMLCertificate(quote);
                    }
                }

                // An open Certified quote with unsaved changes is refused here.
                if (bCurrentQuoteContainsKey && eCurrentIsDirty == DirtyStatus.Dirty && quote.Status == QuoteStatus.Certified)
                {
                    ZALDETIABox.Show(Strings.ThisCertifiedQuotationHasBeenModifiedItCannotBeOrderedWithTheModificationsItMustBeReCertified, Strings.Notification, MessageBoxButtons.OK);
                    return false;
                }
            }

            // With certification hidden, every order stamps a fresh expiry and certificate.
            if (m_oAppObject.AppConfig.CertifyVisible == false)
            {
                quote.ExpirationDate = DateTime.Today.AddDays(iQuoteExpirationDaysInFutureForOrder);
                quote.XMLCertificate = GenerateXMLCertificate(quote);
            }

            //Next Step to check for update PK?
            bool bOrderResult;
            // The price-book and PK steps run when certification is hidden or the status is
            // NotSet, Incomplete, Complete, Invoiced, ReadyToShip or Shipped. A Certified quote
            // with certification visible skips them and reports OK. VerifyPriceBook is called in
            // order-flow mode.
            if (m_oAppObject.AppConfig.CertifyVisible == false || quote.Status == QuoteStatus.NotSet || quote.Status == QuoteStatus.Incomplete || quote.Status == QuoteStatus.Complete || quote.Status == QuoteStatus.Invoiced || quote.Status == QuoteStatus.ReadyToShip || quote.Status == QuoteStatus.Shipped)
            {
                if (VerifyPriceBook(quote, false, true) == false)
                {
                    return false;
                }
                dialogResult = OnOrderUpdatePK(quote, out updatedPK, out bOrderResult);
                // Only bOrderResult decides this method's result; the dialog result is handed back
                // for the caller to test.
                if (bOrderResult == false)
                {
                    return false;
                }
            }
            else
            {
                dialogResult = DialogResult.OK;
            }
            return true;
        }

        /// <summary>
        /// Re-worked for Centerpoint CP-1921
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="bUpdatedPK"></param>
        /// <returns></returns>
        public DialogResult OnOrderUpdatePK(clsQuotation oQuote, out bool bUpdatedPK, out bool bOrderResult)
        {
            // Asks the host whether PK is out of date and acts on the answer. OK re-checks the
            // stop types, No marks an open quote dirty and refreshes it, and any other answer is
            // passed straight through.
            bool bCurrentQuoteContainsKey = m_oCurrentQuoteDic.ContainsKey(oQuote.QuotationID);
            CurrentQuote oCurrentQuote = new CurrentQuote();
            if (bCurrentQuoteContainsKey)
            {
                oCurrentQuote = m_oCurrentQuoteDic[oQuote.QuotationID];
            }
            else
            {
                oCurrentQuote.oCurrentOpenQuote = oQuote;
            }

            DialogResult dialogResult = CheckForQuoteOutOfDatePK(oQuote, UpdateLocations.OrderQuote, out bUpdatedPK);

            bOrderResult = true;
            if (dialogResult == DialogResult.OK)
            {
                StopTypeAllowableAction eAllowReview = SubmitOrderHelper.DetermineAllowableSendInActionsFromLIMStopTypes(oQuote);
                // Fails when either the CanApprove or the CanOrder bit is missing, refreshing the
                // open form. The returned result is still OK, so bOrderResult is what stops the
                // order.
                if ((eAllowReview & StopTypeAllowableAction.CanApprove) == 0 || (eAllowReview & StopTypeAllowableAction.CanOrder) == 0)
                {
                    if (bCurrentQuoteContainsKey)
                    {
                        CurrentUpdateToolbarButtons(oQuote);
                        RefreshLines(oQuote);
                    }
                    bOrderResult = false;
                    return dialogResult;
                }
            }
            else if (dialogResult == DialogResult.No)
            {
                if (bCurrentQuoteContainsKey)//New dirty check and refreshing tabs.
                {
                    // The modified record is written back into the shared dictionary under the
                    // quote's ID.
                    oCurrentQuote.eIsDirty = DirtyStatus.Dirty;
                    m_oCurrentQuoteDic[oQuote.QuotationID] = oCurrentQuote;
                    CurrentUpdateToolbarButtons(oQuote);
                    RefreshLines(oQuote);
                }
            }

            // When PK was not updated and UpdateLinesOnOrder is set, lines are updated keeping
            // custom dealer and customer prices and using the update-PK configurator function.
            // That update's result replaces the returned dialog result.
            if (dialogResult == DialogResult.OK && !bUpdatedPK && m_oAppObject.AppConfig.UpdateLinesOnOrder)
            {
                dialogResult = PerformUpdateLineItems(oQuote, true, false, true, true, false, false, false, null, CultureInfo.InvariantCulture.LCID);
            }
            return dialogResult;
        }

        public bool VerifyPriceBook(clsQuotation Quote)
        {
            // The shorter overloads default serviceRequest and isInOrderFlow to false.
            return VerifyPriceBook(Quote, false);
        }

        public bool VerifyPriceBook(clsQuotation Quote, bool serviceRequest)
        {
            return VerifyPriceBook(Quote, serviceRequest, false);
        }

        public bool VerifyPriceBook(clsQuotation Quote, bool serviceRequest, bool isInOrderFlow)
        {
            // Acts only when EnablePriceBooks is on, with the price date taken from the
            // programming points. Outside the order flow an Incomplete quote is not checked and
            // passes.
            bool returnValue = true;
            if (m_oAppObject.AppConfig.EnablePriceBooks)
            {
                bool validQuote = true;
                DateTime priceDate = m_oProgrammingpoints.GetPriceBookEffectiveDate(new GetPriceBookEffectiveDateParams(this.m_oAppObject, Quote, isInOrderFlow));
                if (isInOrderFlow || Quote.Status != QuoteStatus.Incomplete)
                {
                    if (Quote.PriceBook != 0)
                    {
                        clsPriceBook priceBook = this.m_oAppObject.DataAccess.GetPriceBookObject(Quote.PriceBook);
                        // Both bounds are inclusive on the date part. For a book valid 1 January
                        // to 30 June, a price date of 1 July is invalid and 30 June is valid.
                        if (priceBook.StartDate > priceDate.Date || priceBook.EndDate < priceDate.Date)
                        {
                            validQuote = false;
                        }
                    }
                    else if (Quote.TouchQuote.QuoteType == TabletQuoteType.TabletQuote || Quote.TouchQuote.QuoteType == TabletQuoteType.CreateConfig || Quote.TouchQuote.QuoteType == TabletQuoteType.Express)
                    {
                        // With no price book set, only the TabletQuote, CreateConfig and Express
                        // tablet quote types pass. TouchQuote is read on this path, so it must be
                        // set whenever PriceBook is 0.
                        validQuote = true;
                    }
                    else
                    {
                        validQuote = false;
                    }
                }
                if (!validQuote)
                {
                    String messageText;
                    bool updatePricingClick = false;
                    // When the user may choose a book and this is not a service request, the user
                    // is told to choose one. Otherwise the first book from GetPriceBooks for the
                    // client and price date is applied automatically, with
                    // ReturnValidOnlyPriceBook set to false.
                    if (m_oAppObject.AppConfig.AllowPriceBookSelection && !serviceRequest)
                    {
                        messageText = (Quote.PriceBook == 0) ? Strings.YouMustSelectAPriceBookBeforeContinuing : Strings.TheCurrentPriceBookIsInvalidPleaseSelectANewPriceBookForThisQuote;
                    }
                    else
                    {
                        var priceBookList = this.m_oAppObject.DataAccess.GetPriceBooks(ReturnValidOnlyPriceBook: false, clientID: Quote.ClientID, priceDate: priceDate);
                        if (priceBookList != null && priceBookList.Count > 0)
                        {
                            clsPriceBook priceBook = priceBookList[0];
                            Quote.PriceBook = priceBook.ID;
                            Quote.PriceBookBackendName = priceBook.BackendName;
                            messageText = Strings.ThePriceBookForTheQuoteWasInvalidPricingWillNowBeUpdated;
                            updatePricingClick = true;
                        }
                        else
                        {
                            messageText = Strings.ThePriceBookForTheQuoteIsInvalidAndThereAreNoPriceBooksAvailableContactYourSystemAdministrator;
                        }
                    }
                    MessageBox.Show(messageText, Strings.ValidationUnsuccessful, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    // After an automatic replacement the lines are repriced through
                    // PerformUpdateLineItems. The method still returns false, so the current
                    // attempt stops and has to be repeated.
                    if (updatePricingClick)
                    {
                        this.PerformUpdateLineItems(Quote, true, false, true, false, false, false, false, null, CultureInfo.InvariantCulture.LCID);
                    }
                    returnValue = false;
                }
            }
            return returnValue;
        }

        /// <summary>
        /// Checks that no line is restricted by its product group configuration, pricing or dates.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <returns></returns>
        public bool ValidateProductUseablity(clsQuotation oQuote, bool AllowToContinue)
        {
            // Runs only under UseProductGroupDates. A master contributes a line when it is not
            // fully canceled or deleted, has lines, and has a UseablePermission of Configuration,
            // Price or StartStopDate. Its description is used, falling back to its first line's
            // description.
            if (m_oAppObject.AppConfig.UseProductGroupDates == false)
            {
                return true;
            }
            string strPrompt = "";
            string strDescription;

            foreach (clsLineItemMaster LIM in (ArrayList)oQuote.LineItemMasters)
            {

                if (!LIM.AllLinesCanceledOrDeleted() && LIM.LineItems.Count > 0)
                {
                    strDescription = "";
                    if (LIM.Description.Length > 0)
                    {
                        strDescription = LIM.Description;
                    }
                    else
                    {
                        strDescription = LIM.LineItems[0].Description;
                    }
                    if (LIM.UseablePermission == UseablePermissions.Configuration)
                    {
                        strPrompt += Strings.Line + LIM.NumberForDisplay + ": " + strDescription + Strings.HasAnInvalidConfigurationAndMustBeRemovedOrEdited + Environment.NewLine;
                        // The override hook receives the whole prompt built so far. If it returns
                        // true, its Message replaces all of that prompt, including the lines added
                        // for earlier masters.
                        OverrideProductGroupFailMessageParamInfo opgfmpi = new OverrideProductGroupFailMessageParamInfo(strPrompt, LIM);
                        if (m_oProgrammingpoints.OverrideProductGroupFailMessage(opgfmpi) == true)
                        {
                            strPrompt = opgfmpi.Message;
                        }
                    }
                    else if (LIM.UseablePermission == UseablePermissions.Price)
                    {
                        strPrompt += Strings.Line + LIM.NumberForDisplay + ": " + strDescription + Strings.HasInvalidPricingAndMustBeRemovedOrEdited + Environment.NewLine;
                    }
                    else if (LIM.UseablePermission == UseablePermissions.StartStopDate)
                    {
                        strPrompt += "line " + LIM.NumberForDisplay + ": " + strDescription + Strings.HasInvalidStartStopDatesAndMustBeRemoved + Environment.NewLine;
                    }
                }
            }
            if (strPrompt.Length > 0)
            {
                // The same choice as in ValidateShipDates: a Yes/No prompt that fails only on No,
                // or an OK-only notice that always fails.
                if (AllowToContinue)
                {
                    if (MessageBox.Show(Strings.TheFollowingItemSAreNotAvailableBecauseOfRestrictions + strPrompt + "\n " + Strings.WouldYouLikeToContinue2, Strings.InvalidConfiguration, MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
                    {
                        return false;
                    }
                }
                else
                {
                    MessageBox.Show(Strings.TheFollowingItemSAreNotAvailableBecauseOfRestrictions + strPrompt + "\n " + Strings.TheOrderCannotBePlacedUntilTheseLinesAreRemoved, Strings.InvalidConfiguration, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }
            }
            return true;
        }

        public static void DisplayHardStopErrorMessage()
        {
            // Fixed text only; the caller refreshes an open form so the highlighted lines become
            // visible.
            ZALDETIABox.Show(Strings.SomeLinesHighlightedInRedHaveInvalidConfigurationsPleaseChangeTheseLinesToAProperConfigurationAndTryAgain, Strings.ValidationError);
        }

        public static bool HasHardStopType(clsQuotation Quote)
        {
            return SubmitOrderHelper.HasHardStopType(Quote);
        }

        /// <summary>
        /// Don't allow order if current date is not within the start and stop ship date of any lines.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="AllowToContinue"></param>
        /// <returns></returns>
        public bool ValidateOrderDates(clsQuotation oQuote, bool AllowToContinue)
        {
            // Compares today, not the ship date, with each line's order window. A line with a PO
            // line is skipped when its first status code matches neither the EN nor the RV code.
            // The status list is fetched on the first PO line and reused.
            POLineItemStatusCode oStatus1 = null;
            POLineItemStatusCode oStatus2 = null;

            POLineItemStatusCodeList oPOStatusList = null;

            if (m_oAppObject.AppConfig.UseProductGroupDates == false && m_oAppObject.AppConfig.EnforceLineItemDates == false)
            {
                return true;
            }
            string strPrompt = "";
            foreach (clsLineItemMaster LIM in (ArrayList)oQuote.LineItemMasters)
            {
                if (LIM.AllLinesCanceledOrDeleted() == false)
                {
                    foreach (clsLineItem LI in LIM.LineItems)
                    {
                        if (LI.POLineItem != null)
                        {
                            // If either code is missing from the list, the lookup is repeated on
                            // each PO line against the cached list, and no line is skipped.
                            if (oStatus1 == null || oStatus2 == null)
                            {
                                if (oPOStatusList == null)
                                {
                                    oPOStatusList = m_oAppObject.DataAccess.GetPOHeaderStatusCodes();
                                }
                                oStatus1 = oPOStatusList.FindStatusCode("EN");
                                oStatus2 = oPOStatusList.FindStatusCode("RV");
                            }
                            if (oStatus1 != null && oStatus2 != null && LI.POLineItem.StatusCode1 != oStatus1.ID && LI.POLineItem.StatusCode1 != oStatus2.ID)
                            {
                                continue;
                            }
                        }
                        // MinValue means the date is unset. With a start order date of 1 May and
                        // today 30 April, the line is listed as too early. With a stop order date
                        // of 1 May and today 1 May, it is listed too, because the stop date is
                        // exclusive.
                        if (LI.StartOrderDate != DateTime.MinValue && DateTime.Today < LI.StartOrderDate)
                        {
                            strPrompt += "line " + LIM.NumberForDisplay + "-" + LI.Number + ": " + LI.Description + " start order date " + LI.StartOrderDate.ToShortDateString() + "\n";
                        }
                        else if (LI.StopOrderDate != DateTime.MinValue && DateTime.Today >= LI.StopOrderDate)
                        {
                            strPrompt += "line " + LIM.NumberForDisplay + "-" + LI.Number + ": " + LI.Description + " stop order date " + LI.StopOrderDate.ToShortDateString() + "\n";
                        }
                    }
                }
            }
            if (strPrompt.Length > 0)
            {
                if (AllowToContinue)
                {
                    if (MessageBox.Show(Strings.TheFollowingItemSAreNotAvailableBecauseOfOrderDateRestrictions + "\n\n" + strPrompt + Strings.WouldYouLikeToContinue, Strings.InvalidOrderDate, MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
                    {
                        return false;
                    }
                }
                else
                {
                    MessageBox.Show(Strings.TheFollowingItemSAreNotAvailableBecauseOfOrderDateRestrictions + "\n\n" + strPrompt + "\n " + Strings.TheOrderCannotBePlacedUntilTheseLinesAreRemoved, Strings.InvalidOrderDate, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// logic for determine if the client credit limit is breached.   (the way this method signaturue is constructed.   It means that this method is INCLUSIVE.)
        /// 
        /// Bug Fix for CP-4117
        /// This method will show credit hold message only when the credit limit is 'smaller' than paradigm minimum.
        /// Paradigm minimum is: $10 if credit limit >=10,000; $5 if credit limit <10,000
        /// </summary>
        /// <param name="Context">The credit check context.</param>
        /// <param name="Quote">The quote.</param>
        /// <returns></returns>
        public bool PerformCreditCheck(CreditCheckContext Context, clsQuotation Quote)
        {
            // The context picks the order or certify variant of every setting. Manufacturer users
            // query the SQL access directly. Others go through remote access, where any return
            // code other than OperationComplete shows a server error and fails the check.
            bool bQuoteOrder = Context == CreditCheckContext.OrderQuote;
            if (bQuoteOrder ? m_oAppObject.AppConfig.CheckCreditLimitAtOrder : m_oAppObject.AppConfig.CheckCreditLimitAtCertify)
            {
                bool OverLimitChecked = false;
                if (m_oAppObject.User.Manufacturer)
                {
                    OverLimitChecked = m_oAppObject.RemoteDataAccessSQL.WillQuoteExceedClientCreditLimit(
                                            Quote.ClientID,
                                            Quote.QuotationID,
                                            Quote.GetTotalDealerPrice(m_oAppObject.AppConfig.PackingChargeIncludedInHandling, m_oAppObject.AppConfig.PackingChargeIncludeQuantity),
                                            Quote.CashDepositsTotal(),
                                            false,
                                            m_oAppObject.AppConfig.CheckOutstandingQuotesInCreditLimitChecks,
                                            m_oAppObject.AppConfig.DeductCashDepositsInCreditCheck,
                                            m_oAppObject.AppConfig.DeductCreditMemosInCreditCheck,
                                            m_oAppObject.AppConfig.PackingChargeIncludedInHandling,
                                            m_oAppObject.AppConfig.PackingChargeIncludeQuantity); //Dev Note:  This method was missing report credit memo argument
                }
                else
                {
                    if (m_oAppObject.RemoteDataAccess.WillQuoteExceedClientCreditLimit(
                                            Quote.ClientID,
                                            Quote.QuotationID,
                                            Quote.GetTotalDealerPrice(m_oAppObject.AppConfig.PackingChargeIncludedInHandling, m_oAppObject.AppConfig.PackingChargeIncludeQuantity),
                                            Quote.CashDepositsTotal(),
                                            false,
                                            m_oAppObject.AppConfig.CheckOutstandingQuotesInCreditLimitChecks,
                                            m_oAppObject.AppConfig.DeductCashDepositsInCreditCheck,
                                            m_oAppObject.AppConfig.DeductCreditMemosInCreditCheck,
                                            out OverLimitChecked,
                                            m_oAppObject.AppConfig.PackingChargeIncludedInHandling,
                                            m_oAppObject.AppConfig.PackingChargeIncludeQuantity) != WebCommon.ReturnCodes.OperationComplete) //Dev Note: This method was missing report credit memo argument
                    {
                        MessageBox.Show(Strings.ThereWasAnErrorTryingToContactTheServer, Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return false;
                    }
                }
                if (OverLimitChecked)
                {
                    //Bug Fix 4117 - This method will show credit hold message only when the credit limit is "smaller" than paradigm minimum.
                    //Paradigm minimum is: $10 if credit limit >=10,000; $5 if credit limit <10,000
                    decimal minValue = 10M;
                    // When the client is over limit, the hold message is suppressed only when the
                    // limit equals the minimum for its band: 10 for limits of 10,000 or more, and
                    // 5 below that. A limit of 5 gives a minimum of 5, so there is no message and
                    // the check passes. A limit of 10 gives a minimum of 5, so the message
                    // appears, as it does for 20,000.
                    decimal limit = m_oAppObject.DataAccess.GetClientCreditLimit(Quote.ClientID);
                    if (limit < 10000M)
                    {
                        minValue = 5M;
                    }
                    bool showCreditHold = !(limit == minValue);

                    if (showCreditHold)
                    {
                        // The configured message has #CLIENT# replaced by the client name, or by a
                        // fixed placeholder when the name is empty.
                        string creditLimitCheckMessage = (bQuoteOrder ? m_oAppObject.AppConfig.OrderCreditLimitCheckMessage : m_oAppObject.AppConfig.CertifyCreditLimitCheckMessage);
                        string clientName = m_oAppObject.DataAccess.GetClientName(Quote.ClientID);
                        if (clientName.Length == 0)
                        {
                            clientName = "NO CLIENT NAME SPECIFIED";
                        }
                        creditLimitCheckMessage = creditLimitCheckMessage.Replace("#CLIENT#", clientName);
                        string formText = (bQuoteOrder ? "Quote Order" : "Quote Certify");
                        // Proceeding is allowed when the config setting or the matching security
                        // key permits it, and then Yes/No decides. Otherwise the message is shown
                        // as an error and the check fails.
                        bool bShowMessage = (bQuoteOrder ? m_oAppObject.AppConfig.AllowToProceedWhenOverCreditLimitAtOrder : m_oAppObject.AppConfig.AllowToProceedWhenOverCreditLimitAtCertify);
                        if (!bShowMessage)
                        {
                            bShowMessage = m_oAppObject.User.ValidateSecurity(bQuoteOrder ? "AllowToProceedWhenOverCreditLimitAtOrder" : "AllowToProceedWhenOverCreditLimitAtCertify");
                        }
                        if (bShowMessage)
                        {
                            creditLimitCheckMessage += Environment.NewLine + Environment.NewLine + "Would you like to proceed?";
                            if (MessageBox.Show(creditLimitCheckMessage, formText, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.No)
                            {
                                return false;
                            }
                        }
                        else
                        {
                            MessageBox.Show(creditLimitCheckMessage, formText, MessageBoxButtons.OK, MessageBoxIcon.Error);
                            return false;
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Generates the XML certificate for the quote.
        /// </summary>
        /// <param name="oQuote"></param>
        public string GenerateXMLCertificate(clsQuotation oQuote)
        {
            // Delegates certificate creation to SubmitOrderHelper; QuoteOrderCertified stores the
            // result on the quote.
            return SubmitOrderHelper.GenerateXMLCertificate(oQuote);
        }

        public bool SaveQuoteReadOnlyProperties(ref clsQuotation oQuote, clsQuotation oQuoteCopy)
        {
            // Starts from a clone of oQuoteCopy and copies in only ship dates at every line depth,
            // plus each master's reorder flag and details. A null oQuoteCopy returns false and
            // leaves oQuote unchanged. Masters and lines are paired by position. If anything
            // differed, the clone takes the current PO status codes and replaces oQuote through
            // the ref parameter; the return value says whether that happened.
            clsQuotation oQuoteCopy1 = new clsQuotation();
            if (oQuoteCopy != null)
            {
                oQuoteCopy1 = oQuoteCopy.SmartClone(true, false, null, null, false, false, true);
            }
            else
            {
                return false;
            }
            //UNDO Changes for ReadOnlyProperties

            oQuoteCopy1.QuotationID = oQuote.QuotationID;
            // The clone takes the current quote's number, client and last server update so it
            // stands in for the same record.
            oQuoteCopy1.QuoteNumber = oQuote.QuoteNumber;
            oQuoteCopy1.ClientID = oQuote.ClientID;
            oQuoteCopy1.LastServerUpdate = oQuote.LastServerUpdate;

            bool bSetDirtyIsNecessary = false;
            if (oQuoteCopy1.ShipDate != oQuote.ShipDate)
            {
                oQuoteCopy1.ShipDate = oQuote.ShipDate;
                bSetDirtyIsNecessary = true;
            }
            // Masters are matched by index, and a pair is skipped when either entry is null.
            for (int i = 0; i <= oQuoteCopy1.LineItemMasters.Count - 1; i++)
            {
                if (oQuoteCopy1.LineItemMasters[i] != null && oQuote.LineItemMasters[i] != null)
                {
                    clsLineItemMaster oLIMOQuoteCopy1 = oQuoteCopy1.LineItemMasters[i];
                    clsLineItemMaster oLIMOCurrentQuote = oQuote.LineItemMasters[i];
                    for (int j = 0; j <= oLIMOQuoteCopy1.LineItems.Count - 1; j++)
                    {
                        if (oLIMOQuoteCopy1.LineItems[j] != null && oLIMOCurrentQuote.LineItems[j] != null)
                        {
                            if (oLIMOQuoteCopy1.LineItems[j].ShipDate != oLIMOCurrentQuote.LineItems[j].ShipDate)
                            {
                                oLIMOQuoteCopy1.LineItems[j].ShipDate = oLIMOCurrentQuote.LineItems[j].ShipDate;
                                bSetDirtyIsNecessary = true;
                            }
                            if (setLineItemShipDatesToMatch(oLIMOQuoteCopy1.LineItems[j], oLIMOCurrentQuote.LineItems[j]))
                            {
                                bSetDirtyIsNecessary = true;
                            }
                        }
                    }
                    // Reorder changes are copied into the clone and mark the quote dirty.
                    if (oLIMOCurrentQuote.ReorderFlag != oLIMOQuoteCopy1.ReorderFlag || (oLIMOCurrentQuote.ReorderDetails != null && oLIMOCurrentQuote.ReorderDetails.CompareReorderDetails(oLIMOQuoteCopy1.ReorderDetails)))
                    {
                        // The reorder flag and details are copied when the flag differs or
                        // CompareReorderDetails returns true.
                        oLIMOQuoteCopy1.ReorderFlag = oLIMOCurrentQuote.ReorderFlag;
                        oLIMOQuoteCopy1.ReorderDetails = oLIMOCurrentQuote.ReorderDetails;
                        bSetDirtyIsNecessary = true;
                    }
                }
            }

            if (bSetDirtyIsNecessary)
            {
                oQuoteCopy1.ReadOnly = false;//Set for GetChanges
                oQuoteCopy1.POStatusCode = oQuote.POStatusCode; //This is really specific as POS Code Li level - savequote() does not catch this.
                //GetChanges does not detect these changes
                CopyQuotePOLineItemStatuses(oQuoteCopy1, oQuote);
                oQuote = oQuoteCopy1;
            }
            return bSetDirtyIsNecessary;
        }

        /// <summary>
        /// Walks the child lines of both items in parallel by index and copies ship dates from
        /// oLIToMatch into oLIToChange at every depth. Returns true if any date changed.
        /// </summary>
        private bool setLineItemShipDatesToMatch(clsLineItem oLIToChange, clsLineItem oLIToMatch)
        {
            bool bMakeEdits = false;

            for (int i = 0; i <= oLIToChange.LineItems.Count - 1; i++)
            {
                if (oLIToChange.LineItems[i] != null && oLIToMatch.LineItems[i] != null)
                {
                    clsLineItem oNewSubLI = oLIToChange.LineItems[i];
                    clsLineItem oOldSubLI = oLIToMatch.LineItems[i];
                    if (oNewSubLI.ShipDate != oOldSubLI.ShipDate)
                    {
                        oNewSubLI.ShipDate = oOldSubLI.ShipDate;
                        bMakeEdits = true;
                    }
                    if (setLineItemShipDatesToMatch(oNewSubLI, oOldSubLI)) bMakeEdits = true;
                }
            }
            return bMakeEdits;
        }

        private void CopyQuotePOLineItemStatuses(clsQuotation oOldQuote, clsQuotation oNewQuote)
        {

            // oOldQuote is the clone receiving values, and oNewQuote is the current quote. Both PO
            // status codes are copied at the top line level and then through all child lines.
            for (int i = 0; i <= oOldQuote.LineItemMasters.Count - 1; i++)
            {
                if (oOldQuote.LineItemMasters[i] != null && oNewQuote.LineItemMasters[i] != null)
                {
                    clsLineItemMaster oLIMOQuoteCopy1 = oOldQuote.LineItemMasters[i];
                    clsLineItemMaster oLIMOCurrentQuote = oNewQuote.LineItemMasters[i];
                    for (int j = 0; j <= oLIMOQuoteCopy1.LineItems.Count - 1; j++)
                    {
                        if (oLIMOQuoteCopy1.LineItems[j] != null && oLIMOCurrentQuote.LineItems[j] != null)
                        {
                            if (oLIMOQuoteCopy1.LineItems[j].POLineItem != null && oLIMOCurrentQuote.LineItems[j].POLineItem != null)
                            {
                                oLIMOQuoteCopy1.LineItems[j].POLineItem.StatusCode1 = oLIMOCurrentQuote.LineItems[j].POLineItem.StatusCode1; //These represents POStatusCode per LineItem
                                oLIMOQuoteCopy1.LineItems[j].POLineItem.StatusCode2 = oLIMOCurrentQuote.LineItems[j].POLineItem.StatusCode2; //These represents ShipStatus per LineItem
                            }
                            setLineItemPOStatusCodesToMatch(oLIMOCurrentQuote.LineItems[j], oLIMOQuoteCopy1.LineItems[j]);
                        }
                    }
                }
            }
        }

        private void setLineItemPOStatusCodesToMatch(clsLineItem oLIToMatch, clsLineItem oLIToChange)
        {
            // The parameter order is reversed from setLineItemShipDatesToMatch: the source comes
            // first and the target second. The recursion keeps that order.
            for (int i = 0; i <= oLIToChange.LineItems.Count - 1; i++)
            {
                if (oLIToChange.LineItems[i] != null && oLIToMatch.LineItems[i] != null)
                {
                    clsLineItem oChangingLI = oLIToChange.LineItems[i];
                    clsLineItem oMatchingLI = oLIToMatch.LineItems[i];
                    if (oChangingLI.POLineItem != null && oMatchingLI.POLineItem != null)
                    {
                        oChangingLI.POLineItem.StatusCode1 = oMatchingLI.POLineItem.StatusCode1; //These represents POStatusCode per LineItem
                        oChangingLI.POLineItem.StatusCode2 = oMatchingLI.POLineItem.StatusCode2; //This represents ShipStatus code per LineItem
                    }
                    setLineItemPOStatusCodesToMatch(oMatchingLI, oChangingLI);
                }
            }
        }

        public string GetLinesWithTestPKError(clsQuotation oQuote)
        {
            // Gives one text line per master whose PK type is Test, or an empty string when there
            // are none.
            StringBuilder sb = new StringBuilder();
            foreach (clsLineItemMaster LIM in (ArrayList)oQuote.LineItemMasters)
            {
                PKTypes ePKType = GetPKType(LIM.ProductKnowledgeVer, LIM.ConfiguratorID);
                if (ePKType == PKTypes.Test)
                {
                    sb.Append("Line " + LIM.NumberForDisplay.ToString() + " was created with test PK Version " + LIM.ProductKnowledgeVer.ToString());
                    sb.Append(Environment.NewLine);
                }
            }
            return sb.ToString();
        }

        public bool NoLinesHaveTestPK(clsQuotation oQuote)
        {
            // Stops at the first Test master. The lookups go through the GetPKType cache, so
            // repeated checks do not query again.
            bool bReturnValue = true;
            foreach (clsLineItemMaster LIM in (ArrayList)oQuote.LineItemMasters)
            {
                PKTypes ePKType = GetPKType(LIM.ProductKnowledgeVer, LIM.ConfiguratorID);
                if (ePKType == PKTypes.Test)
                {
                    bReturnValue = false;
                    break;
                }
            }
            return bReturnValue;
        }

        private PKTypes GetPKType(int PKVersion, Guid ConfiguratorID)
        {
            // The cache key is the version text followed by the GUID text, so version 12 gives
            // "12" followed by the GUID string. On a miss, the type comes from remote SQL access
            // for manufacturer users and from local data access otherwise, and it is cached
            // whatever it is. Both paths replace the LWS starting value.
            PKTypes ePKType = PKTypes.LWS;
            if (m_alPKTypes.ContainsKey(PKVersion.ToString() + ConfiguratorID.ToString()))
            {
                PKTypeWrapper oPKType = (PKTypeWrapper)m_alPKTypes[PKVersion.ToString() + ConfiguratorID.ToString()];
                ePKType = oPKType.PKType;
            }
            else
            {
                if (m_oAppObject.User.Manufacturer)
                {
                    ePKType = m_oAppObject.RemoteDataAccessSQL.GetPKType(PKVersion, ConfiguratorID);
                }
                else
                {
                    ePKType = m_oAppObject.LocalDataAccess.GetPKType(PKVersion, ConfiguratorID);
                }
                PKTypeWrapper oPKType = new PKTypeWrapper();
                oPKType.PKType = ePKType;
                oPKType.PKVersion = PKVersion;
                m_alPKTypes.Add(PKVersion.ToString() + ConfiguratorID.ToString(), oPKType);
            }
            return ePKType;
        }

        /// <summary>
        /// If the variable DONOTALLOWORDERWITHDENIEDLINES is set and there is a denied line, return false
        /// </summary>
        /// <param name="Quote"></param>
        /// <returns></returns>
        public bool NoLinesFailedEngineering(clsQuotation Quote)
        {
            // Delegates to SubmitOrderHelper with the application configuration.
            return SubmitOrderHelper.NoLinesFailedEngineering(m_oAppObject.AppConfig, Quote);
        }
        /// <summary>
        /// If there is a line that requires engineering and cannot be ordered,
        /// return false
        /// </summary>
        /// <param name="Quote"></param>
        /// <returns></returns>
        public bool NoLinesNeedEngineering(clsQuotation Quote, bool DeniedLinesAreOK)
        {
            // DeniedLinesAreOK is passed straight to SubmitOrderHelper with the configuration.
            return SubmitOrderHelper.NoLinesNeedEngineering(m_oAppObject.AppConfig, Quote, DeniedLinesAreOK);
        }

        /// <summary>
        /// Return false if any line has maximums enabled and the current quantity is
        /// greater than the intended maximum quantity.  Tell the user, too, so they
        /// know what happened.
        /// </summary>
        /// <param name="Quote">The Quote to search for maximums</param>
        /// <returns>True if all lines are within bounds</returns>
        public bool NoLinesOverMaximumQty(clsQuotation Quote)
        {
            // A line is over only when both its master and the line enable maximums and the
            // quantity exceeds MaximumQty. With a maximum of 10, a quantity of 11 fails and 10
            // passes. Only the first offending line is reported.
            bool Return = true;
            foreach (clsLineItemMaster LIM in ((ArrayList)Quote.LineItemMasters))
            {
                if (LIM.MaximumQtyEnabled)
                {
                    foreach (clsLineItem LI in LIM.LineItems)
                    {
                        if (LI.MaximumQtyEnabled && LI.MaximumQty < LI.Quantity)
                        {
                            ZALDETIABox.Show(Strings.TheMaximumQuantityAllowedForLine + LIM.NumberForDisplay + Strings.Is + LI.MaximumQty.ToString() + Strings.PleaseChangeTheQuantityToAValidValue, Strings.QuoteValidation);
                            Return = false;
                            break;
                        }
                    }
                    if (Return == false) { break; }
                }
            }
            return (Return);
        }

        public bool CreatedByInternalUser(clsQuotation oQuote)
        {
            // Asks remote SQL access whether the user recorded in PIT.gUserID is a manufacturer
            // user.
            return m_oAppObject.RemoteDataAccessSQL.UserIsManufacturer(oQuote.PIT.gUserID);
        }
    }
}
