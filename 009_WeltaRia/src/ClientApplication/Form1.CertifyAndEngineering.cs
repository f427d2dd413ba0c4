/*
 * Carries a quote through certification: security and consistency checks, stop-type, read-only,
 * impersonation and effective-date gates, a programming-point veto, a credit check and price-book
 * verification, an out-of-date PK check and line update, a report or dealer terms, engineering,
 * header and certify validation, then the certify call, a save, printing and closing. DoCertify
 * calls the price-book and promotion helpers to warn when certification would outlast pricing, and
 * keeps the open-quote state in m_oCQ in step with the quote. The bulk copy section asks each
 * dealer vendor's remote system to copy its quotes and merges the results back into the dealer
 * quote. The remaining helpers reset engineering approvals, check line types, decide the
 * verification-queue flag and forward line updates to RunUpdatePK.
 */
using System;
using System.IO;
using System.Linq;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using ZALDETIA.IDataAccess;
using WeltaRia.ClientApplication;
using WeltaRia.DisplayCertifyReport;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.QuoteManagement;
using ZALDETIA.User;
using ZALDETIA.CenterpointUI;

namespace WeltaRia.ClientApplication
{
    /// <summary>
    /// Summary description for Form1.
    /// </summary>
    public partial class Form1 : System.Windows.Forms.Form
    {
        #region Quote Certify

        /// <summary>
        /// Returns true only when QuoteCertify.DoCertify succeeds. The consistency gate below is
        /// the one failure that returns before the AfterQuoteCertifyAttempt programming point runs.
        /// Every other path ends by running that point once, either at the early stop-type return
        /// inside or at the end.
        /// </summary>
        private bool DoCertify(ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote)
        {
            // The attribute consistency check runs only for users who hold this right. For them a
            // failed check ends certification right away, and a pass records that the check was
            // done.
            if (AppObject.User.ValidateSecurity("ConsistencyCheckCertify"))
            {
                if (!CheckConsistency(Quote, false))
                {
                    return false;
                }

                m_bAttributeConsistencyChecked = true;
            }

            bool IsCertified = false;
            // The null test comes first, so ContainsKey is never reached with a null quote. An
            // open quote is one that already has an entry in m_oCQ.
            bool bThereIsOpenQuote = Quote != null && m_oCQ.ContainsKey(Quote.QuotationID);
            // A quote that is not open still gets a CurrentQuote wrapper, so the later reads of
            // the lock and dirty status work on every path.
            CurrentQuote cqOpen= new CurrentQuote();
            if (bThereIsOpenQuote)
            {
                cqOpen = m_oCQ[Quote.QuotationID];
            }
            else
            {
                cqOpen.oCurrentOpenQuote = Quote;
            }

            // A null quote only gets a message. It then falls through to the attempt programming
            // point and returns false.
            if (Quote == null)
            {
                ZALDETIABox.Show(Strings.PleaseSelectAQuote, Strings.QuoteCertify);
            }
            else if ((SubmitOrderHelper.DetermineAllowableSendInActionsFromLIMStopTypes(Quote) & StopTypeAllowableAction.Certify) != 0)
            {

                bool IsQuoteForceCertifiedOK = false;
                // A quote opened read-only shows a notice, and setting IsQuoteForceCertifiedOK
                // then skips the whole certify path, so the method returns false.
                if (cqOpen.eOpenedLockStatus == ZALDETIA.CommonLibrary.Quotation.OpenedLockStatus.LockedForReadOnly)
                {
                    ZALDETIABox.Show(Strings.ThisQuotationHasBeenOpenedAsReadOnlyNoModificationsWillBeSaved, Strings.Notification, System.Windows.Forms.MessageBoxButtons.OK);
                    IsQuoteForceCertifiedOK = true;
                }

                if (!IsQuoteForceCertifiedOK)
                {
                    if (AppObject.User.ImpersonatedSession)
                    {
                        System.Windows.Forms.MessageBox.Show(Strings.ImpersonateSessionCertifyMessage, Strings.ImpersonateSessionInvalidOperationTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation);
                    }
                    else
                    {
                        // A null result means the quote effective date passed validation. Any text
                        // returned is shown as the reason certification stops.
                        string errorMessage = SubmitOrderHelper.ValidateQuoteEffectiveDate(Quote, AppObject,
                            Strings.QuotesCannotBeCertifiedWithAQuoteEffectiveDate,
                            Strings.QuotesCannotBeCertifiedWithAFutureQuoteEffectiveDate,
                            new object[] { AppObject.AppConfig.RequiredDataTabName });
                        if (errorMessage != null)
                        {
                            ZALDETIABox.Show(errorMessage, Strings.Notification, System.Windows.Forms.MessageBoxButtons.OK);
                        }
                        else
                        {
                            // Dirty data is gathered before the BeforeQuoteCertify programming
                            // point, so that hook sees the quote's current edits. A false return
                            // from the hook vetoes certification.
                            AppObject.GetQuoteDirtyData(Quote);
                            if (m_oProgrammingPoints.BeforeQuoteCertify(Quote, AppObject))
                            {
                                // The credit check runs in the Certify context and may stop the
                                // process. Only after it passes does the developer log mark the
                                // start of certification.
                                if (m_oQuoteBusinessLogic.PerformCreditCheck(CreditCheckContext.Certify, Quote, this))
                                {
                                    if (AppObject.User.ValidateSecurity("Developer"))
                                        AppObject.LogUtility.PostMessage("Begin of CertifyQuote");

                                    if (m_oQuoteBusinessLogic.VerifyPriceBook(Quote, false, false, this))
                                    {
                                        DialogResult dlgResult;
                                        // The dirty status is saved here so it can be put back if
                                        // the user or a validation cancels later on.
                                        DirtyStatus originalDirtyStatus = cqOpen.eIsDirty;
                                        QuoteCertify qC = new QuoteCertify(AppObject);

                                        // Besides the quote-level checks, an open quote pulls
                                        // unsaved edits from the quote control before the
                                        // line-count and PK checks.
                                        if (m_oQuoteBusinessLogic.ValidQuote(Quote, ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Certified, this))
                                        {
                                            if (bThereIsOpenQuote)
                                            {
                                                m_oQuoteControl.AcquireDirtyData(cqOpen.oCurrentOpenQuote.QuotationID);
                                            }

                                            // A quote with no line item masters cannot be
                                            // certified. The message is shown and nothing else
                                            // happens apart from logging and the attempt hook.
                                            if (Quote.LineItemMasterCount() == 0)
                                            {
                                                ZALDETIABox.Show(Strings.ThisQuoteContainsNoItemsAnEmptyQuoteCannotBeCertified, Strings.Notification);
                                            }
                                            else
                                            {
                                                bool pkUpdated;
                                                // The PK check can return OK to go on, or No. On No
                                                // an open quote is marked NeedsToCalculate and
                                                // refreshed, and because dlgResult is not OK the
                                                // rest of certification is skipped. pkUpdated
                                                // reports whether the check already updated the
                                                // lines.
                                                dlgResult = CheckForQuoteOutOfDatePK(Quote, ProgrammingPoints.UpdateLocations.Certify, out pkUpdated);
                                                if (dlgResult == DialogResult.OK)
                                                {
                                                    // Stop types are checked a second time because the
                                                    // PK check may have changed the lines. If certify is
                                                    // no longer allowed, the toolbar and lines are
                                                    // refreshed and the method returns false after the
                                                    // attempt hook.
                                                    if ((SubmitOrderHelper.DetermineAllowableSendInActionsFromLIMStopTypes(Quote) & StopTypeAllowableAction.Certify) == 0)
                                                    {
                                                        if (bThereIsOpenQuote)
                                                        {
                                                            Current_UpdateToolbarButtons(Quote);
                                                            m_oQuoteControl.RefreshLines(Quote);
                                                        }

                                                        this.m_oProgrammingPoints.AfterQuoteCertifyAttempt(Quote, this.AppObject);
                                                        return IsCertified;
                                                    }
                                                }
                                                else if (dlgResult == DialogResult.No)
                                                {
                                                    if (bThereIsOpenQuote)
                                                    {
                                                        cqOpen.eIsDirty = DirtyStatus.NeedsToCalculate;
                                                        // The changed CurrentQuote is stored back into m_oCQ
                                                        // before the toolbar and lines are refreshed from
                                                        // it.
                                                        m_oCQ[Quote.QuotationID] = cqOpen;
                                                        Current_UpdateToolbarButtons(Quote);
                                                        m_oQuoteControl.RefreshLines(Quote);
                                                    }
                                                }

                                                // Lines are updated only when the PK check did not
                                                // already update them and UpdateLinesOnOrder is on.
                                                // The update's result replaces dlgResult, so a
                                                // cancelled or failed update ends certification
                                                // here.
                                                if (dlgResult == DialogResult.OK && !pkUpdated)
                                                {
                                                    if (AppObject.AppConfig.UpdateLinesOnOrder)
                                                    {
                                                        dlgResult = PerformUpdateLineItems(Quote, true, false, true, true, false, false, false, null, CultureInfo.InvariantCulture.LCID);
                                                    }
                                                }

                                                if (dlgResult == DialogResult.OK)
                                                {
                                                    // Pricing is recalculated before any save or report,
                                                    // so both use the updated totals.
                                                    UpdateQuotePricing(Quote);
                                                    DialogResult dialog = DialogResult.OK;
                                                    // Manufacturers save the quote before the report. If
                                                    // that save fails, dialog becomes Cancel, and every
                                                    // later step checks dialog.
                                                    if (this.fIsManufacturer)
                                                    {
                                                        if (!Current_SaveQuote(Quote, false, false, false, false, false, false, false, false, false, false, false, QuoteSaveContext.Certify, false))
                                                        {
                                                            dialog = DialogResult.Cancel;
                                                        }
                                                    }
                                                    // Show dealer terms form here...
                                                    if (AppObject.AppConfig.ShowReportWhenCertify)
                                                    {
                                                        // The certify report is skipped when every top-level
                                                        // line is a manual line. In that case dialog keeps
                                                        // its current value.
                                                        bool allLinesAreNonProcManual = AllLinesOfThisType(Quote, ConfiguratorTypes.ManualLineType);
                                                        if (!allLinesAreNonProcManual)
                                                        {
                                                            DisplayCertifyReport.FormShowReport oReport = new DisplayCertifyReport.FormShowReport(this.Icon, "Certify", AppObject, Quote);
                                                            try
                                                            {
                                                                // OK from the report keeps the value dialog already
                                                                // had, so a Cancel from the failed manufacturer save
                                                                // is not overwritten. Any other result from the
                                                                // report turns dialog into Cancel.
                                                                dialog = (oReport.ShowDialog(this) == DialogResult.OK) ? dialog : DialogResult.Cancel;
                                                            }
                                                            finally
                                                            {
                                                                // The report form is disposed even if ShowDialog
                                                                // throws.
                                                                if (oReport != null) { oReport.Dispose(); }
                                                            }
                                                            //This next line is a large kludge because XtraReport is not freeing up the large number of resources that it allocates.
                                                            System.GC.Collect();
                                                            // Waiting for finalizers and collecting again lets
                                                            // the second pass reclaim objects that were kept
                                                            // alive only until their finalizers ran.
                                                            System.GC.WaitForPendingFinalizers();
                                                            System.GC.Collect();
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Dealer terms come from certifyterms.htm in the
                                                        // application folder and are shown only to
                                                        // non-manufacturers. Their dialog result replaces
                                                        // dialog outright.
                                                        string terms = sAppPath + "\\certifyterms.htm";
                                                        if (File.Exists(terms) && !fIsManufacturer)
                                                        {
                                                            dialog = (new DealerTerms(terms).ShowDialog(this));
                                                        }
                                                    }

                                                    // Lines that still need engineering block
                                                    // certification. The quote must go through
                                                    // engineering first.
                                                    if (dialog == DialogResult.OK && !SubmitOrderHelper.NoLinesNeedEngineering(AppObject.AppConfig, Quote, false))
                                                    {
                                                        ZALDETIABox.Show(Strings.SomeLinesRequireEngineeringThisQuoteMustBeSubmittedForEngineeringBeforeItCanBeCertified, Strings.Error);
                                                        dialog = DialogResult.Cancel;
                                                    }

                                                    if (dialog == DialogResult.OK && bThereIsOpenQuote)
                                                    {
                                                        // For an open quote a failed save validation shows
                                                        // the header errors. Only a Yes answer turns back
                                                        // into OK, and any other answer cancels.
                                                        if (!m_oQuoteControl.ValidateSave(cqOpen.oCurrentOpenQuote.QuotationID))
                                                        {
                                                            dialog = new HeaderErrors(m_oQuoteControl.QuoteHeaderErrors(Quote.QuotationID), this.Icon, Strings.CertificationValidation, Strings.SubmitQuote, AppObject).ShowDialog(this);
                                                            if (dialog != DialogResult.Yes)
                                                            {
                                                                dialog = DialogResult.Cancel;
                                                            }
                                                            else
                                                            {
                                                                dialog = DialogResult.OK;
                                                            }
                                                        }
                                                    }

                                                    // Warn users when certification will expire sooner than the expiration date of the pricebook or 
                                                    // promotion if it has one and where it made a difference.
                                                    if ( dialog == DialogResult.OK && AppObject.AppConfig.CertificationExpiresEarlyIfPricingExpires )
                                                    {
                                                        // Both helpers return DateTime.MaxValue when there
                                                        // is nothing to expire, so a missing price book or
                                                        // promotion never triggers the warning.
                                                        DateTime priceBookExpirationDate = GetPriceBookExpirationDate( Quote );
                                                        DateTime liPromotionExpirationDate = GetEarliestLineItemPromotionExpirationDate( Quote, AppObject.DataAccess ); 
                                                        // For example, with a 30-day setting, a price book
                                                        // ending in 10 days and no promotions, the first
                                                        // branch applies and the user is warned with the
                                                        // price book's date.
                                                        DateTime expirationDate = DateTime.Now.AddDays( AppObject.AppConfig.CertificationExpirationDays );
                                                                                                                    
                                                        // check first if price book fails exp date criteria
                                                        if( priceBookExpirationDate <= liPromotionExpirationDate && priceBookExpirationDate < expirationDate )
                                                        {
                                                            // On a tie between the two dates this branch wins.
                                                            // The user's OK or Cancel becomes the new dialog
                                                            // value.
                                                            dialog = MessageBox.Show( string.Format( Strings.CertifyExpiresEarly, priceBookExpirationDate.ToShortDateString(),
                                                                    Strings.PriceBook.ToLower() ), Strings.Certify, MessageBoxButtons.OKCancel );
                                                        }
                                                        // Check for LI promotion expiration date
                                                        else if ( liPromotionExpirationDate <= priceBookExpirationDate && liPromotionExpirationDate < expirationDate )
                                                        {
                                                            dialog = MessageBox.Show( string.Format( Strings.CertifyExpiresEarly, liPromotionExpirationDate.ToShortDateString(),
                                                                    Strings.Promotion.ToLower() ), Strings.Certify, MessageBoxButtons.OKCancel ); 
                                                        }

                                                    }

                                                    // The quote control's certify validation is the last
                                                    // gate before the quote is stamped and certified.
                                                    if ( dialog == DialogResult.OK
                                                        && !m_oQuoteControl.ValidateCertify( Quote.QuotationID ) )
                                                    {
                                                        dialog = DialogResult.Cancel;
                                                    }
                                                    if (dialog == DialogResult.OK)
                                                    {
                                                        // Stamping LastQuoteHeaderChange here puts the
                                                        // certify time on the header before verification and
                                                        // certify run.
                                                        Quote.LastQuoteHeaderChange = DateTime.Now;
                                                        if (bThereIsOpenQuote)
                                                        {
                                                            // Only open quotes go through the verification-queue
                                                            // prompt. It sets Quote.ForceQuoteVerification
                                                            // before the certify call reads the quote.
                                                            ForceQuoteVerification(Quote, ZALDETIA.CommonLibrary.Quotation.QuoteStatus.Certified, AppObject.User);
                                                        }

                                                        // If QuoteCertify.DoCertify fails, IsCertified stays
                                                        // false, yet AfterQuoteCertify still runs below.
                                                        if (qC.DoCertify(Quote))
                                                        {
                                                            if (this.fIsManufacturer)
                                                            {
                                                                if (bThereIsOpenQuote)
                                                                {
                                                                    // For an open quote the manufacturer path marks it
                                                                    // None (clean), because the quote was already saved before
                                                                    // the report. The dealer path marks it
                                                                    // NeedsToCalculate and saves again after certify.
                                                                    cqOpen.eIsDirty = DirtyStatus.None;
                                                                }

                                                                // The project control is refreshed for this quote so
                                                                // its listing reflects the certification.
                                                                projectControl1.UpdateQuote(Quote.QuotationID);
                                                            }
                                                            else
                                                            {
                                                                if (bThereIsOpenQuote)
                                                                {
                                                                    cqOpen.eIsDirty = DirtyStatus.NeedsToCalculate;
                                                                }

                                                                // The dealer path saves after certify with its own
                                                                // flag set. It then clears the locally stored quote
                                                                // error and resets the local dirty bit to None.
                                                                Current_SaveQuote(Quote, false, false, false, false, false, false, true, false, false, false, false, QuoteSaveContext.Certify, false);
                                                                AppObject.LocalDataAccess.ClearQuoteError(Quote.QuotationID);
                                                                AppObject.LocalDataAccess.UpdateQuoteDirtyBit(Quote.QuotationID, LocalQuoteDirtyBit.None);
                                                            }

                                                            // Printing runs in the Certify context after the
                                                            // save, in both the manufacturer and dealer paths.
                                                            PrintAfterSaveOrSubmit(Quote, ReportPrintingContextFlags.Certify);

                                                            if (bThereIsOpenQuote)
                                                            {
                                                                // A certified open quote is closed and unselected in
                                                                // the project control.
                                                                Current_CloseQuote(false, false, Quote);
                                                                projectControl1.UnSelectQuote();
                                                            }

                                                            IsCertified = true;
                                                        }

                                                        m_oProgrammingPoints.AfterQuoteCertify(Quote, AppObject);
                                                    }
                                                    else if (bThereIsOpenQuote)
                                                    {
                                                        // Any cancel after pricing puts back the dirty
                                                        // status captured before validation.
                                                        cqOpen.eIsDirty = originalDirtyStatus;
                                                    }
                                                }

                                            }
                                        }

                                        if (AppObject.User.ValidateSecurity("Developer"))
                                            AppObject.LogUtility.PostMessage("End of CertifyQuote");

                                        // The possibly changed cqOpen is written back only while
                                        // m_oCQ still holds the entry. The guard means a quote
                                        // whose entry is gone is not added again.
                                        if (bThereIsOpenQuote && m_oCQ.ContainsKey(cqOpen.oCurrentOpenQuote.QuotationID))
                                        {
                                            m_oCQ[Quote.QuotationID] = cqOpen;
                                        }
                                    }                                        
                                }
                            }
                        }
                    }
                }
            }

            // Reached on every path that did not return early, whether or not certification
            // succeeded.
            this.m_oProgrammingPoints.AfterQuoteCertifyAttempt(Quote, this.AppObject);
            return IsCertified;
        }

        /// <summary>
        /// Returns the end date of the quote's price book, or DateTime.MaxValue in these cases:
        /// price books disabled, quote PriceBook of 0, no price book object found, or an end date
        /// of DateTime.MinValue. The MaxValue result keeps the price book out of the expiration
        /// comparison in DoCertify.
        /// </summary>
        private System.DateTime GetPriceBookExpirationDate( ZALDETIA.CommonLibrary.Quotation.clsQuotation quote )
        {
            DateTime priceBookExpirationDate = DateTime.MaxValue;
            if ( AppObject.AppConfig.EnablePriceBooks && quote.PriceBook != 0 )
            {
                clsPriceBook priceBook = AppObject.DataAccess.GetPriceBookObject(quote.PriceBook);
                if(priceBook != null
                    && priceBook.EndDate != DateTime.MinValue)
                    priceBookExpirationDate = priceBook.EndDate;
            }

            return priceBookExpirationDate;
        }
        /// <summary>
        /// Walks every top-level line of every master, using the vendor data access picked by the
        /// master's BrandID. It stops at the first line item whose subtree reports a deleted
        /// promotion, so lines after that one are not visited.
        /// </summary>
        private bool HaveDeletedLineItemPromotion( ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.IDataAccess.IDataAccess dataAccess )
        {
            bool foundDeleted = false;

            foreach ( clsLineItemMaster lim in quote.LineItemMasters )
            {
                ZALDETIA.IDataAccess.IDataAccess vendorDataAccess = HelperFunctions.GetVendorDataAccessFromBrandID(lim.BrandID, dataAccess);
                foreach ( clsLineItem li in lim.LineItems )
                {
                    foundDeleted = this.HaveDeletedLineItemPromotion( li, vendorDataAccess );
                    if ( foundDeleted )
                    {
                        break;
                    }
                }

                if ( foundDeleted )
                {
                    break;
                }
            }

            return foundDeleted;
        }
        /// <summary>
        /// Drops applied promotions whose promotion record is marked Deleted. Removal happens after
        /// the loop, so the collection is not changed while it is enumerated. A promotion that
        /// cannot be found is kept.
        /// </summary>
        private bool HaveDeletedLineItemPromotion( ZALDETIA.CommonLibrary.Quotation.clsLineItem li, ZALDETIA.IDataAccess.IDataAccess dataAccess )
        {
            bool foundDeleted = false;
            List<AppliedPromotion> deletedAppliedPromos = new List<AppliedPromotion>();
            foreach ( AppliedPromotion promo in li.AppliedPromotions )
            {
                ZALDETIA.CommonLibrary.Promotion aPromo = dataAccess.GetPromotion( promo.PromotionID );
                if ( aPromo != null && aPromo.Deleted )
                {
                    foundDeleted = true;
                    deletedAppliedPromos.Add( promo );
                }
            }

            if ( deletedAppliedPromos.Count > 0 )
            {
                foreach ( AppliedPromotion aPromo in deletedAppliedPromos )
                {
                    li.AppliedPromotions.Remove( aPromo );
                }
            }
            // Child lines are searched only when this line had no deleted promotion. foundDeleted
            // is placed after the call, so every child is still visited, and cleaned, once one
            // returns true.
            if ( !foundDeleted )
            {
                foreach ( clsLineItem aLi in li.LineItems )
                {
                    foundDeleted = this.HaveDeletedLineItemPromotion( aLi, dataAccess ) || foundDeleted;
                }
            }
            return foundDeleted;
        }

        // Get the earliest promotion stop date comparing all LI promos for all LIMs in the given quote
        // call from above when determining earliest expiration of promotion, price book or certification
        private DateTime GetEarliestLineItemPromotionExpirationDate( ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.IDataAccess.IDataAccess dataAccess )
        {
            DateTime promoExpirationDate = DateTime.MaxValue;

            foreach ( clsLineItemMaster lim in quote.LineItemMasters )
            {
                ZALDETIA.IDataAccess.IDataAccess vendorDataAccess = HelperFunctions.GetVendorDataAccessFromBrandID(lim.BrandID, dataAccess);
                foreach ( clsLineItem li in lim.LineItems )
                {
                    DateTime liPromoExpDate = this.GetEarliestPromoStopDate( li, vendorDataAccess );
                    if( liPromoExpDate < promoExpirationDate )
                    {
                        promoExpirationDate = liPromoExpDate;
                    }
                }
            }

            return promoExpirationDate;
        }

        /// <summary>
        /// Returns the earliest stop date among this line's promotions that can be found and are
        /// not deleted, and those of all its child lines at any depth. For example, a line with a
        /// promotion stopping in June whose child has one stopping in March returns the March date.
        /// </summary>
        private DateTime GetEarliestPromoStopDate( ZALDETIA.CommonLibrary.Quotation.clsLineItem li, ZALDETIA.IDataAccess.IDataAccess dataAccess )
        {
            DateTime promoExpirationDate = DateTime.MaxValue;

            foreach ( AppliedPromotion promo in li.AppliedPromotions )
            {
                ZALDETIA.CommonLibrary.Promotion aPromo = dataAccess.GetPromotion( promo.PromotionID );
                if ( aPromo != null && !aPromo.Deleted && aPromo.StopDate < promoExpirationDate )
                {
                    promoExpirationDate = aPromo.StopDate;
                }
            }

            DateTime liPromoExpirationDate;

            foreach( clsLineItem childLi in li.LineItems )
            {
                liPromoExpirationDate = this.GetEarliestPromoStopDate( childLi, dataAccess );
                if( liPromoExpirationDate < promoExpirationDate )
                {
                    promoExpirationDate = liPromoExpirationDate;
                }
            }

            return promoExpirationDate;
        }

        #endregion
        #region BulkOperations Copy/Update Quotes

        private void CopyDealerVendorQuotes(clsQuotation oQuote, bool CopyAllLines)
        {
            // A single options object is shared across all vendor quotes. In partial copies its
            // lists are rebuilt for each vendor quote, so one vendor's selected lines do not carry
            // over to the next.
            QuoteCopyOptions qco = new QuoteCopyOptions();
            DealerVendorMessageList alErrors = new DealerVendorMessageList();

            // First grab a list of our current quotes vendor quote guids before we remove them so they can be re-created.
            DealerVendorQuoteList oVendors = oQuote.DealerVendors.Clone();

            // Remove our current vendor quote objects since they will be re-created after we do the copy on each vendor
            oQuote.DealerVendors.Clear();

            // Iteration runs over the clone taken before Clear. Each vendor's quotes are looked up
            // by its process ID, and new DealerVendorQuote entries are added to
            // oQuote.DealerVendors during the loop.
            foreach (DealerVendorQuote oDVQ in oVendors.GetVendorList())
            {
                DealerVendorProcessList oDealerVendorProcessList = (DealerVendorProcessList)this.AppObject.VendorProcessList;
                DealerVendorProcess oDealerVendorProcess = oDealerVendorProcessList.GetVendor(oDVQ.VendorID);

                foreach (DealerVendorQuote oDVQHelper in oVendors.GetQuoteList(oDealerVendorProcess.ID))
                {
                    if (!CopyAllLines)
                    {
                        // Lists the dealer quote's lines that belong to this vendor quote. When
                        // not copying all lines, only these lines and their quantities go into the
                        // copy request.
                        List<clsLineItemMaster> alLIMs = oQuote.GetVendorLinesForQuote(oDVQHelper);

                        // If we are not copying all the lines, make sure only to copy the vendor quotes that have checked LIMs
                        if (alLIMs.Count == 0)
                        {
                            continue;
                        }

                        // Build our lists of LIMs to copy and required qty's
                        qco.LIMsToCopy = new List<Guid>();
                        qco.NewLIMQuantities = new Dictionary<Guid, float>();
                        foreach (clsLineItemMaster oLIM in alLIMs)
                        {
                            // Line IDs and quantities are keyed by OriginalLineItemMasterID, the
                            // ID the vendor's copy of the line is known by. A repeated ID would
                            // make the dictionary Add throw.
                            qco.LIMsToCopy.Add(oLIM.OriginalLineItemMasterID);
                            qco.NewLIMQuantities.Add(oLIM.OriginalLineItemMasterID, oLIM.Quantity);
                        }
                    }

                    bool fSuccess = false;
                    bool fRemoteSystemError = true;
                    DealerVendorRemoteDataAccessInputParameter oInput = new DealerVendorRemoteDataAccessInputParameter();
                    oInput.QuoteInputData = new QuoteInputData(RunFunctionAction.CopyQuote);
                    oInput.QuoteInputData.QuoteID = oDVQHelper.QuoteID;
                    oInput.QuoteInputData.QuoteCopyOptions = qco;

                    DealerVendorRemoteDataAccessOutputParameter oOut = new DealerVendorRemoteDataAccessOutputParameter();

                    // Runs the CopyQuote action on the vendor's remote system. The results are
                    // examined only when the call sets fRemoteSystemError to true. In that case a
                    // false fSuccess gathers the vendor's error messages, and a true one merges
                    // the returned quote.
                    fSuccess = oDealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(this.AppObject.AppConfig, oDealerVendorProcess, RunFunctionAction.CopyQuote, oInput, out oOut, out fRemoteSystemError);
                    if (fRemoteSystemError)
                    {
                        if (!fSuccess)
                        {
                            // Build our alErrors list....
                            alErrors.AddRange(this.CreateDealerVendorMessages(oDealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages, oDealerVendorProcess.Name, oDVQHelper.Quote));
                        }
                        else
                        {
                            // Re-create data on our current quote
                            if (oOut.SerializedQuoteXML != null)
                            {
                                // When no serialized quote is returned, no new DealerVendorQuote
                                // is added for this vendor quote.
                                DealerVendorHelperFunctions dvh = new DealerVendorHelperFunctions(oDealerVendorProcess.ID);

                                // Reload our vendors quote to get our new clsQuotation object
                                clsQuotation oQuoteVendor = new clsQuotation();
                                oQuoteVendor.LoadSerialization(oOut.SerializedQuoteXML);

                                // Create a new DVQ
                                DealerVendorQuote oDVQNew = oQuote.DealerVendors.AddVendor(oDealerVendorProcess.ID, oQuoteVendor.QuotationID);

                                // Merge our new quote with the current data
                                float fPctGenCtrt = this.AppObject.DataAccess.GetDefaultRetentionPct(oQuote.ClientID);
                                dvh.MergeQuoteNewVendorQuote(oQuote, oQuoteVendor, oDVQNew, fPctGenCtrt, true, oDVQHelper);

                                // Now merge in each of our copied lines
                                // update - don't merge the pricing when copying bulk ops. They actually want options handled.
                                bool bMergePricing = true;
                                // Pricing is not merged into the copied lines when
                                // AllowVendorIndependentPricingChanges is set to Always.
                                if(this.AppObject.AppConfig.AllowVendorIndependentPricingChanges == CommonLibrary.Quotation.AllowVendorIndependentPricingChanges.Always)
                                    bMergePricing = false;
                                List<clsLineItemMaster> alLIMs = oQuote.GetVendorLinesForQuote(oDVQHelper);
                                foreach (clsLineItemMaster oLIM in alLIMs)
                                {
                                    dvh.MergeDealerDataToCopiedLine(oQuote, oLIM, this.AppObject.User.UserContext, true, bMergePricing);
                                }
                            }

                            //make P++ the foreground
                            this.SetFocusToOurProcess();

                        }

                    }

                }

            }

            // remove all quote lines with no matching quote...
            oQuote.RemoveDealerVendorLinesWithNoMatchingQuote();

            // Reset our LIM numbers after copy
            oQuote.ResetLineItemMasterNumber();
                        
            // Display any error messages...
            this.DisplayRemoteSystemErrorMessages(alErrors);

            // Save all vendor quotes, any that have new data will be saved to the database and sent to the CHS system...
            this.SaveVendorQuotes(oQuote);
        }

        /// <summary>
        /// Brings the application's main form to the front. It falls back to the process's main
        /// window handle when no Form1 is open.
        /// </summary>
        private void SetFocusToOurProcess()
        {
            // Grab the main exe form handle so we can bring it to the top.
            System.Windows.Forms.Form oMain = GetMainForm();
            if (oMain != null)
            {
                ZALDETIA.CommonLibrary.UIHelper.SetForegroundWindow(oMain.Handle);
            }
            else
            {
                ZALDETIA.CommonLibrary.UIHelper.SetForegroundWindow(Process.GetCurrentProcess().MainWindowHandle);
            }
        }

        private static System.Windows.Forms.Form GetMainForm()
        {
            System.Windows.Forms.Form oResult = null;
            // Returns the first open Form1, or null when none is open.
            foreach (System.Windows.Forms.Form i_oForm in System.Windows.Forms.Application.OpenForms)
            {
                if (i_oForm is WeltaRia.ClientApplication.Form1)
                {
                    oResult = i_oForm;
                    break;
                }
            }

            return oResult;
        }

        /// <summary>
        /// Builds one message tying a text to a vendor name and quote.
        /// </summary>
        private DealerVendorMessage CreateDealerVendorMessage(String Message, String VendorName, clsQuotation quote)
        {
            DealerVendorMessage item = new DealerVendorMessage();
            item.Message = Message;
            item.DealerVendorName = VendorName;
            item.Quote = quote;

            return item;
        }

        /// <summary>
        /// Builds one message for each remote error, all tagged with the same vendor name and
        /// quote. An empty error list gives an empty result.
        /// </summary>
        private DealerVendorMessageList CreateDealerVendorMessages(RemoteErrorMessageList alErrorList, String VendorName, clsQuotation quote)
        {
            DealerVendorMessageList alErrors = new DealerVendorMessageList();

            foreach (RemoteErrorMessage oRE in alErrorList)
            {
                DealerVendorMessage item = new DealerVendorMessage();
                item.Message = oRE.Message;
                item.DealerVendorName = VendorName;
                item.Quote = quote;
                alErrors.Add(item);
            }

            return alErrors;
        }

        /// <summary>
        /// The dialog is shown modally over this form, and only when the list has at least one
        /// entry. The overload below does the same for dealer vendor messages.
        /// </summary>
        private void DisplayRemoteSystemErrorMessages(RemoteErrorMessageList alErrorList)
        {
            if (alErrorList.Count > 0)
            {
                DisplayRemoteSystemErrorMessages oDRSEM = new DisplayRemoteSystemErrorMessages(this.Icon, alErrorList);
                oDRSEM.ShowDialog(this);
            }
        }
        private void DisplayRemoteSystemErrorMessages(DealerVendorMessageList alErrorList)
        {
            if (alErrorList.Count > 0)
            {
                DisplayRemoteSystemErrorMessages oDRSEM = new DisplayRemoteSystemErrorMessages(this.Icon, alErrorList);
                oDRSEM.ShowDialog(this);
            }
        }
        #endregion
        #region Certify Tools


        /// <summary>
        /// Checks only the top-level line items of each master, not nested children. A quote with
        /// no lines returns true. The inner break ends the scan of one master, and the result stays
        /// false once any line has a different configurator type.
        /// </summary>
        private bool AllLinesOfThisType( clsQuotation oQuote, ConfiguratorTypes type )
        {
            bool allAreManual = true;
            foreach ( clsLineItemMaster liM in oQuote.LineItemMasters )
            {
                foreach ( clsLineItem li in liM.LineItems )
                {
                    if ( li.ConfiguratorType != type )
                    {
                        allAreManual = false;
                        break;
                    }
                }
            }

            return allAreManual;
        }
        #endregion
        /// <summary>
        /// Sets Quote.ForceQuoteVerification on every path. It is true only when the verification
        /// queue is enabled, verification is required for this quote and user type, the user holds
        /// DoesNotNeedToVerifyQuotes, one of the client or manufacturer conditions holds, and the
        /// user answers Yes. Every other outcome sets false.
        /// </summary>
        private void ForceQuoteVerification(clsQuotation Quote, QuoteStatus PendingAction, clsUser User)
        {
            //this function will ask the user only if quote certification can lead into quote verification
            if (AppObject.AppConfig.EnableQuoteVerificationQueue && (m_oQVH.QuoteVerificationRequiredForInternalExternalUser(Quote, PendingAction, User.Manufacturer) &&
                User.ValidateSecurity("DoesNotNeedToVerifyQuotes")))
            {
                // The prompt is shown in two cases. A non-manufacturer qualifies when neither the
                // global setting nor the client's setting requires verification. A manufacturer
                // qualifies when internal users may create verifications for external quotes, or
                // the quote's user is flagged as a manufacturer. When neither holds, the flag is
                // set to false without asking.
                if ((!User.Manufacturer && !AppObject.AppConfig.RequireQuoteVerificationForAllClients &&
                    !AppObject.DataAccess.IsQuoteVerificationRequiredForClient(Quote.ClientID)) ||
                    (User.Manufacturer && (AppObject.AppConfig.AllowVerificationCreationByInternalUsersForExternalQuotes == true ||
                    AppObject.RemoteDataAccessSQL.GetUserManufacturerFlag(Quote.PIT.gUserID) == true)))
                {
                    if (ZALDETIABox.Show(Strings.WouldYouLikeToSendThisQuoteToTheVerificationQueue, Strings.QuoteVerification, MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        Quote.ForceQuoteVerification = true;
                        return;
                    }
                }
                else
                {
                    Quote.ForceQuoteVerification = false;
                    return;
                }
            }
            Quote.ForceQuoteVerification = false;

        }
        #region Engineering Support
        /// <summary>
        /// Asks the special-order helper whether the quote control's current quote has engineering
        /// lines. The false argument matches the one passed to NoLinesNeedEngineering in DoCertify.
        /// </summary>
        private bool QuoteHasEngineeringLines()
        {
            return SpecialOrderHelper.QuoteHasEngineeringLines(m_oQuoteControl.CurrentQuote, false);
        }
        /// <summary>
        /// Resets engineering approval on the quote currently shown in the quote control.
        /// </summary>
        private void QuoteEngineeringResetApproval()
        {
            QuoteEngineeringResetApproval(m_oQuoteControl.CurrentQuote);
        }
        /// <summary>
        /// Assigns the special order back to its owner, then resets the lines of every master.
        /// </summary>
        private void QuoteEngineeringResetApproval(clsQuotation Quote)
        {
            Quote.SpecialOrderAssignedToUserID = Quote.SpecialOrderOwnerUserID;
            foreach (clsLineItemMaster liM in Quote.LineItemMasters)
            {
                QuoteEngineeringResetApproval(liM.LineItems.OfType<clsLineItem>());
            }
        }
        /// <summary>
        /// Resets approval, process completion and status only on lines marked SpecialOrderUnit.
        /// The status becomes the configured default for line items when dynamic statuses are in
        /// use, and 0 otherwise.
        /// </summary>
        private void QuoteEngineeringResetApproval(IEnumerable<clsLineItem> lineItems)
        {
            foreach (clsLineItem li in lineItems)
            {
                if (li.SpecialOrderUnit)
                {
                    li.SpecialOrderApproval = false;
                    li.SpecialOrderProcessComplete = false;
                    if (AppObject.AppConfig.UseDynamicSpecialOrderStatus)
                    {
                        li.SpecialOrderStatusID = AppObject.SpecialOrderStatuses.DefaultStatusID(SpecialOrderTypes.LineItem);
                    }
                    else
                    {
                        li.SpecialOrderStatusID = 0;
                    }
                }
                // The recursion into child lines happens for every line, special order or not, but
                // only when workflow tasks are generated for child lines.
                if (AppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines)
                {
                    QuoteEngineeringResetApproval(li.LineItems);
                }
            }
        }
        #endregion


        /// <summary>
        /// Forwards a PK conversion to RunUpdatePK without a list of line item master IDs. Screens
        /// are required when the quote's ScreensRequired header flag is set. The alternate culture
        /// is the invariant culture's LCID and the UI culture is the current culture's.
        /// </summary>
        private DialogResult PerformUpdatePKConversion(clsQuotation Quote, bool KeepCustomDealerPrice, bool UseCurrentPKVersion, bool WarnIfPricingChange,
            bool KeepCustomCustomerPrice, UpdateLocations Location, bool ShowUpdateLinesOnly, bool UseTestPK, LineItemsOutOfDateReason Reason, out bool HadFatalErrors)
        {
            return RunUpdatePK(Quote,
                               null,
                               KeepCustomDealerPrice,
                               KeepCustomCustomerPrice,
                               Quote.GetSpecialHeaderDataBool("ScreensRequired"),
                               true,
                               UseCurrentPKVersion,
                               false,
                               true,
                               false,
                               UseTestPK,
                               CultureInfo.InvariantCulture.LCID,
                               Location,
                               Reason,
                               ShowUpdateLinesOnly,
                               out HadFatalErrors,
                               true,
                               false,
                               false,
                               CultureInfo.CurrentCulture.LCID);
        }

        /// <summary>
        /// Perform an Update of the Lines in the current quote
        /// </summary>
        /// <param name="oQuote">Current Quote</param>
        /// <param name="KeepCustomDealerPrice">Keep Custom Dealer Prices</param>
        /// <param name="ScreensRequried">Update Screens</param>
        /// <param name="KeepCustomCustomerPrice">Keep Custom Customer Prices </param>
        /// <param name="UseUpdatePKConfiguratorFunction">Use Update PK Conversion Function</param>
        /// <param name="UseLatestPK">Use Latest PK</param>
        /// <param name="ChangeLIIDs">Building CHS Quote</param>
        /// <param name="CalculateCosting">Calculate costing</param>
        /// <param name="LineItemMasterIDs">List of Line Item Master ID's to update</param>
        private DialogResult PerformUpdateLineItems(clsQuotation oQuote, bool KeepCustomDealerPrice, bool ScreensRequired,
                                                     bool KeepCustomCustomerPrice, bool UseUpdatePKConfiguratorFunction,
                                                     bool UseLatestPK, bool ChangeLIIDs, bool CalculateCosting,
                                                     List<Guid> LineItemMasterIDs, int AlternateCultureID)
        {
            // Forwards to the full overload as a non-copy update on a quote that is not read-only,
            // using the current UI culture.
            return PerformUpdateLineItems( oQuote, KeepCustomDealerPrice, ScreensRequired,
                                                     KeepCustomCustomerPrice, UseUpdatePKConfiguratorFunction, 
                                                     UseLatestPK, ChangeLIIDs, CalculateCosting,
                                                     LineItemMasterIDs, AlternateCultureID, false, false, CultureInfo.CurrentCulture.LCID );
        }
        /// <summary>
        /// Perform an update of the lines in a quote after copy, cuts from customer quote (customer), cuts from self, cuts from another quote
        /// </summary>
        /// <param name="forCopy">Coming from copy, which as of 09/20/2012 only came from operations manager and is more restrictive than a normal PKConversion</param>
        private DialogResult PerformUpdateLineItems( clsQuotation oQuote, bool KeepCustomDealerPrice, bool ScreensRequired,
                                                     bool KeepCustomCustomerPrice, bool UseUpdatePKConfiguratorFunction,
                                                     bool UseLatestPK, bool ChangeLIIDs, bool CalculateCosting,
                                                     List<Guid> LineItemMasterIDs, int AlternateCultureID, 
                                                     bool forCopy, bool readOnlyQuote, int uiCultureID )
        {

            // UseLatestPK goes to RunUpdatePK both as is and, negated, as UseCurrentPKVersion, so
            // exactly one of the two is always true.
            bool UseCurrentPKVersion = !UseLatestPK;

            bool HadFatalErrors;
            // The update uses the General location and the Update reason, with the test PK turned
            // off. HadFatalErrors is received but not passed on to the caller.
            return RunUpdatePK(oQuote,
                               LineItemMasterIDs,
                               KeepCustomDealerPrice,
                               KeepCustomCustomerPrice,
                               ScreensRequired,
                               UseLatestPK,
                               UseCurrentPKVersion,
                               ChangeLIIDs,
                               UseUpdatePKConfiguratorFunction,
                               CalculateCosting,
                               false,
                               AlternateCultureID,
                               ProgrammingPoints.UpdateLocations.General,
                               ProgrammingPoints.LineItemsOutOfDateReason.Update,
                               false,
                               out HadFatalErrors,
                               false,
                               forCopy,
                               readOnlyQuote,
                               uiCultureID);
        }

    }
}
