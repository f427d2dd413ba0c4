/*
 * Handles the line-item work of the quote control. It applies global price changes to one line
 * item master, builds the configured custom line data object through reflection, and adds, deletes
 * or cancels masters in the WPF line grid. It also finds the selected line or master in either the
 * quote grid or the PO view, opens the configurator for a row, and shows the line discounts form.
 * Deletes, cancels, configurator edits and discount updates go through m_oEditItemShared, and most
 * of them pass its results to UpdatesAfterNewOrEdit. Programming-point hooks run before and after
 * pricing, margin and discount steps. All of this shares m_oQuote, fCustomerDiscount,
 * wpfLineItemControl and lineItemMasterContainer.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Contacts;
using DorroTo.LineItemControl;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using ZALDETIA.ICustomLineData;
using ZALDETIA.INewQuote;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.PriceMods;
using ZALDETIA.StockUnitConfigurator;
using ZALDETIA.UpdatePK;
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using System.Windows;
using System.Linq;
using System.Security.Principal;

namespace WeltaRia
{
    public partial class MasterControlQoute : UserControl
    {
        #region Private Members

        /// <summary>
        /// Applies priceChanges to those lines of limCollection.lim whose IDs are listed in
        /// limCollection.limcLineItems. It returns true only when the Before hook allows it and
        /// priceChanges has changes; only then is the master written back to the quote. The After
        /// hook runs in every case, even when the Before hook refused, and it receives the result.
        /// When a locked line is unlocked and its configurator type needs a pricing update, the
        /// master's ID is added to lineItemMastersNeedRePricing.
        /// </summary>
        private bool ApplyGlobalPricingChangesToLIM(PriceChanges priceChanges, ZALDETIA.CommonLibrary.Quotation.LineItemMasterCollection limCollection,
                                                ref List<System.Guid> lineItemMastersNeedRePricing, bool applyDiscountsEvenThoughHasPriceEmbedded, bool applyToCustInstall, 
                                                bool applyToDlrInstall, bool flipMarkupType)            
        {
            // Stays false when the Before hook refuses or there are no changes, so
            // EditLineItemMaster below is skipped.
            bool result = false;
            // need to store lim object and then retrieve, EditItem looses the reference
            clsLineItemMaster lim = limCollection.lim;

            // The third argument is null here, and the hook's return value decides whether any
            // change is applied.
            GlobalPricingChangesInfo parameters = new GlobalPricingChangesInfo(AppObject, m_oQuote, null);
            parameters.AffectedLineItemMaster = lim;

            if (m_oProgrammingPoints.BeforeApplyGlobalPricingChangesToLIM(parameters))
            {
                // determine if the Manufacturing Prices are locked
                List<int> brandIds = new List<int>();
                // A single-brand list, used only by the product knowledge version check in the
                // lock condition below.
                brandIds.Add(lim.BrandID);

                if (priceChanges.HaveChanges())
                {

                    result = true;
                    // Set before the loop because the dealer-vendor test inside it reads
                    // VendorIndependentPricing.
                    lim.SetVendorIndependentPricing(AppConfig.AllowVendorIndependentPricingChanges);

                    // has someone locked the Manuf. Prices/need to delete them.
                    foreach (clsLineItem li in lim.LineItems)
                    {
                        // Lines not selected in limCollection are left alone, and a
                        // contract-adjustment master gets no line changes at all, though result is
                        // still true.
                        if (limCollection.limcLineItems.Contains(li.LineItemID) == true && !lim.ContractAdjustment)
                        {
                            // A dealer vendor line is skipped unless vendor independent pricing is
                            // on for the master.
                            if (!(lim.IsDealerVendorLine && !lim.VendorIndependentPricing))
                            {
                                // Locking is touched only when a lock change was requested, the
                                // configurator type allows locking, and the product knowledge
                                // version check passes for the master's configurator and brand.
                                if ((priceChanges.LockPrices != LockPricesTypes.NoChange) &&
                                    (AllowPriceLock(li.ConfiguratorType)) &&
                                    (AppObject.LocalDataAccess.CheckForPKVersion(lim.ConfiguratorID, lim.ProductKnowledgeVer, false, false, brandIds )))
                                {
                                    // A previously locked line being unlocked queues its master
                                    // for repricing; the Contains check keeps the ID from being
                                    // added twice when several lines of one master qualify.
                                    if (li.ManufacturerPricingLocked && priceChanges.LockPrices == LockPricesTypes.No && LockPricingHelpers.UpdatePricingFor(li.ConfiguratorType))
                                    {
                                        if (!lineItemMastersNeedRePricing.Contains(limCollection.lim.LineItemMasterID))
                                        {
                                            lineItemMastersNeedRePricing.Add(limCollection.lim.LineItemMasterID);
                                        }
                                    }
                                    // LockPrices is Yes or No here, because NoChange was excluded
                                    // above.
                                    li.SetManufacturingPriceLocked(priceChanges.LockPrices == LockPricesTypes.Yes, AppConfig.PriceLockingLocksAllPrices);
                                }

                                // Handle the case where the Line is not MarkupAllFromList (Detail) but a Markup has been changed - in this case, update the Manufacturer Price so that it 
                                // matches the new markup. 
                                PriceChanges updatedPriceChanges = priceChanges;
                                // updatedPriceChanges starts as the same object as priceChanges,
                                // so it is cloned before any edit to leave the caller's markups
                                // intact for later lines.
                                if ((priceChanges.MarkupAmt != null) || (priceChanges.MarkupPercentage != null))
                                {
                                    if (li.Discountable == false)
                                    {
                                        // Non-discountable lines get the customer changes without
                                        // any markup change.
                                        updatedPriceChanges = priceChanges.Clone();
                                        updatedPriceChanges.MarkupAmt = null;
                                        updatedPriceChanges.MarkupPercentage = null;
                                    }
                                    else
                                    {
                                        // These markups passed in the price mods from MarkupMode form is based on current quote's Markup type.
                                        // Flip the markup type is needed for Flat Fee markup line where markup type is Percent
                                        if (flipMarkupType)
                                        {
                                            updatedPriceChanges = priceChanges.Clone();
                                            MarkupTypes toMarkupType = MarkupTypes.Percentage;

                                            // The target type is the opposite of the quote's type;
                                            // a quote type that is neither Percentage nor Flat
                                            // leaves the target at Percentage.
                                            if (m_oQuote.MarkupType == MarkupTypes.Percentage)
                                                toMarkupType = MarkupTypes.Flat;
                                            else if (m_oQuote.MarkupType == MarkupTypes.Flat)
                                                toMarkupType = MarkupTypes.Percentage;

                                            // Round trip: the line's current markups are converted
                                            // from the quote type into the other type, the
                                            // requested values replace them, and both are
                                            // converted back into the quote type, so the stored
                                            // change matches this line's own markup type.
                                            double markupAmt = li.MarkupAmt;
                                            double markupPct = li.MarkupPct;

                                            // Get line's markup of input markup type where 2nd param is current quote's markup type, 3rd param is where it need to convert to.
                                            clsLineItem.ConvertLineItemMarkups(li, m_oQuote.MarkupType, toMarkupType, 
                                                                                            ref markupPct, ref markupAmt);
                                            // The values pass through ToString and Parse to move
                                            // between the float fields and the double locals.
                                            if (updatedPriceChanges.MarkupPercentage.HasValue)
                                                markupPct = double.Parse(updatedPriceChanges.MarkupPercentage.Value.ToString());
                                            if (updatedPriceChanges.MarkupAmt.HasValue)
                                                markupAmt = double.Parse(updatedPriceChanges.MarkupAmt.Value.ToString());

                                            clsLineItem.ConvertLineItemMarkups(li, toMarkupType, m_oQuote.MarkupType, 
                                                                                            ref markupPct, ref markupAmt);
                                            // Only the markups that were requested are written
                                            // back; a null field stays null.
                                            if (updatedPriceChanges.MarkupPercentage.HasValue)
                                                updatedPriceChanges.MarkupPercentage = float.Parse(markupPct.ToString());
                                            if (updatedPriceChanges.MarkupAmt.HasValue)
                                                updatedPriceChanges.MarkupAmt = float.Parse(markupAmt.ToString());
                                        }
                                    }
                                }

                                // Customer changes use the possibly adjusted copy, while the
                                // charge, retention and dealer changes below use the original
                                // priceChanges.
                                updatedPriceChanges.ApplyCustomerPriceChanges(li);

                                if (applyToCustInstall == true)
                                {
                                    // Customer changes reach the installation charges only when
                                    // applyToCustInstall is set.
                                    priceChanges.ApplyCustomerPriceChangesToCharges(li.InstallationCharges, AppObject.User.UserContext, m_oQuote.MarkupType, true);
                                }

                                if (priceChanges.RetentionPct != null)
                                {
                                    // The nullable retention value is applied only when it was
                                    // supplied.
                                    li.SetRetentionPercentage((float)priceChanges.RetentionPct);
                                }

                                if (applyToDlrInstall == true)
                                {
                                    priceChanges.ApplyDealerPriceChangesToCharges(li.InstallationCharges, AppObject.User.UserContext, m_oQuote.MarkupType, true);
                                }



                                // When the dealer fields change and this line is recorded in
                                // LIsWithDealerPriceChange, its margin is recomputed from the
                                // quote, with the BeforeUpdateMargin and AfterUpdateMargin hooks
                                // wrapped around it.
                                if (priceChanges.ApplyChangesToDealerFields(li, m_oQuote.MarkupType, true,
                                                                            applyDiscountsEvenThoughHasPriceEmbedded,
                                                                            PriceModOverrideType.Customer, fCustomerDiscount,
                                                                            PricingHelper.CanUpdateQuoteDiscount(fCustomerDiscount, m_oQuote, AppObject, bReOrderQuote),
                                                                            AppConfig.DiscountUserEnteredParts))
                                {
                                    if (priceChanges.LIsWithDealerPriceChange.Contains(li))
                                    {
                                        BeforeUpdateMarginParameters beforeUpdateMarginParams = new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.GlobalPricingChanges, m_oQuote, lim, li, AppObject);
                                        m_oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParams);
                                        AppObject.UpdateMarginFromQuote(lim, li, m_oQuote, true, false, bUseCustomerListPriceCodes);
                                        AfterUpdateMarginParameters afterUpdateMarginParams = new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.GlobalPricingChanges, m_oQuote, lim, li, AppObject);
                                        m_oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParams);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            
            if (result && this.m_oQuote != null)
            {
                // Writes the stored master back into the quote, and only after every line has been
                // processed.
                m_oQuote.EditLineItemMaster(lim);
            }

            // A fresh parameters object carries the final result to the After hook.
            parameters = new GlobalPricingChangesInfo(AppObject, m_oQuote, null);
            parameters.AffectedLineItemMaster = lim;
            parameters.CurrentResult = result;
            m_oProgrammingPoints.AfterApplyGlobalPricingChangesToLIM(parameters);

            return result;            
        }
        
        #region customdata routines
        /// <summary>
        /// Loads the assembly named in AppConfig and creates the configured class by name, ignoring
        /// case. It returns null when no assembly name is configured. It throws
        /// ApplicationException when the instance cannot be created. Otherwise it hooks
        /// QuoteSetDirtyCustom to the object's QuoteSetDirty event so the custom data can mark the
        /// quote dirty.
        /// </summary>
        private ZALDETIA.ICustomLineData.ICustomLineData CreateLineItemCustomData()
        {
            string oAssemblyName, oClassName;
            ZALDETIA.ICustomLineData.ICustomLineData oCustomLineItem = null;

            oAssemblyName = AppConfig.CustomLineItemControlAssembly;
            oClassName = AppConfig.CustomLineItemControlClass;

            if (oAssemblyName.Length > 0)
            {
                Assembly oAssembly = Assembly.Load(oAssemblyName);

                if (oAssembly != null)
                {
                    // The true argument makes the class-name lookup case-insensitive.
                    oCustomLineItem = (ZALDETIA.ICustomLineData.ICustomLineData)oAssembly.CreateInstance(oClassName, true);
                    if (oCustomLineItem == null)
                        throw new ApplicationException("Could not create Custom Line Item Data object " + oAssemblyName + "." + oClassName);
                }

                oCustomLineItem.QuoteSetDirty += new ZALDETIA.ICustomLineData.OnQuoteSetDirtyHandler(QuoteSetDirtyCustom);
            }

            return oCustomLineItem;
        }
        #endregion
        #region CreateLineItem routines
        /// <summary>
        /// Shows a line item master in the WPF grid. A null master is ignored. When the master is
        /// already shown, it is only reselected if AlwaysUpdateActiveLIM is set, and its messages
        /// are not recomputed. A new master gets its messages, is added and selected, is added to
        /// the PO view when that is enabled, and may cause a full redisplay when the brand icon
        /// column changes.
        /// </summary>
        private void AddLineItem(clsLineItemMaster oLIM, bool AlwaysUpdateActiveLIM)
        {
            if (oLIM == null)
                return;
            if (wpfLineItemControl.LineItemContainer.LineItemCollection.ContainsLIM(oLIM.LineItemMasterID))
            {
                if (AlwaysUpdateActiveLIM)
                    wpfLineItemControl.LineItemContainer.SelectLineItemMaster(oLIM);
                return;
            }


            // Messages are set before the next line reads HasLineItemControlMessages, so the quote
            // error indicator includes the new line.
            LineItemMasterHelper.SetLineItemMessages(m_oQuote, oLIM, AppObject, m_oProgrammingPoints);

            lineItemMasterContainer.QuoteErrorMessageVisible = m_oQuote.HasLineItemControlMessages;
            wpfLineItemControl.LineItemContainer.AddLineItemMaster(oLIM);
            wpfLineItemControl.LineItemContainer.SelectLineItemMaster(oLIM);

            if (AppConfig.EnablePOFunctionality)
            {
                lineItemMasterContainer.LineItemControlPO.AddLineItemMaster(oLIM);
            }

            if (AppConfig.ShowPublishVersion && AppConfig.ShowBrandsIcon)
            {
                // A full quote redisplay happens only when the brand icon column reports a change.
                if (wpfLineItemControl.LineItemContainer.UpdateBrandIconColumn(oLIM))
                    lineItemMasterContainer_DisplayQuote();
            }
        }
        #endregion
        #region DeleteItem routine
        /// <summary>
        /// Removes a master through the shared edit logic and refreshes the screen. If nothing is
        /// selected afterwards, it tries to select a master that sat above the removed row.
        /// </summary>
        private void DeleteItem(clsLineItemMaster oLIM)
        {
            HideChildControls(oLIM);
            // Captured before the delete, because deletion changes the grid rows.
            int nCurrentRowIndex = wpfLineItemControl.LineItemContainer.SelectedIndex;

            //  Create parent quote to be used to delete SOs on the Order Hold Form.  If this is not done, the original SO's are deleted.
            clsQuotation e_oParentQuote = null;
            // The parent quote is loaded only for credit lines that return a previous line and
            // have a source master; otherwise null is passed.
            if (oLIM.ReturnLIM == ReturnLIMTypes.CreditLineReturningPrevious && oLIM.SourceLineItemMaster != Guid.Empty)
                GetParentQuote(m_oQuote.QuotationID, ref e_oParentQuote);

            EditItemSharedResults eidR;
            m_oEditItemShared.DeleteItem(m_oQuote, oLIM, e_oParentQuote, fCustomerDiscount, out eidR);
            UpdatesAfterNewOrEdit(eidR);

            // if nothing is selected, try to set it a valid line item master.
            if (GetSelectedLIMIDs().Count == 0 && nCurrentRowIndex > 1)
            {
                bool foundLim = false;
                // Walks upward from the old row to the nearest master row. For example, starting
                // at index 5 it checks 4, then 3, and so on, and stops at the first master. It can
                // check index 0, and if no master is found the selection stays empty. An old index
                // of 0 or 1 skips the search entirely.
                while (foundLim == false && nCurrentRowIndex > 0)
                {
                    nCurrentRowIndex--;
                    if (wpfLineItemControl.LineItemContainer.LineItemCollection[nCurrentRowIndex].IsLineItemMaster)
                    {
                        foundLim = true;
                        wpfLineItemControl.LineItemContainer.SelectedIndex = nCurrentRowIndex;
                    }

                }
            }
        }
        #endregion DeleteItem

        #region SetLineCancelledStatus routine
        /// <summary>
        /// Delegates the cancel-status change to the shared edit logic, refreshes through
        /// UpdatesAfterNewOrEdit, and returns the shared result.
        /// </summary>
        private bool SetLineCancelledStatus(clsLineItemMaster oLIM, CanceledStatus CancelledStatus, bool SuppressUI,
                                              bool customerCancel, float customerDiscount)
        {
            EditItemSharedResults eidR;
            bool rtn = m_oEditItemShared.SetLineCancelledStatus(m_oQuote, oLIM, CancelledStatus, 
                                                                SuppressUI, customerCancel, customerDiscount, out eidR);
            UpdatesAfterNewOrEdit(eidR);
            return rtn;
        }
        #endregion SetLineCancelledStatus routine
        #endregion
        #region Public Methods

        /// <summary>
        /// Reads only the quote grid and never returns a dummy line.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.clsLineItem FindSelectedLI()
        {
            return FindSelectedLI(false, false);
        }

        /// <summary>
        /// The PO view is used when bConsiderPOView is set, the container is not in quote view, and
        /// a PO control exists. There, bAlwaysGiveDummyLine returns the first line of the selected
        /// master; otherwise the PO selection's IDs are looked up in the quote. Outside the PO
        /// view, the grid's selected line is returned, or null if any link in the chain is missing.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.clsLineItem FindSelectedLI(bool bConsiderPOView, bool bAlwaysGiveDummyLine)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItem oLI = null;

            if (bConsiderPOView && !lineItemMasterContainer.QuoteView && lineItemMasterContainer.LineItemControlPO != null)
            {
                if (bAlwaysGiveDummyLine)
                {
                    // FindSelectedLIM(true) repeats the PO view test and resolves the master from
                    // the PO selection.
                    ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM = FindSelectedLIM(true);
                    if (oLIM != null)
                        oLI = (clsLineItem)oLIM.LineItems[0];
                }
                else
                {
                    oLI = FindLI(lineItemMasterContainer.LineItemControlPO.SelectedLineItemMasterID,
                             lineItemMasterContainer.LineItemControlPO.SelectedLineItemID);
                }
            }
            else
            {
                if (wpfLineItemControl != null)
                {
                    if (wpfLineItemControl.LineItemContainer != null)
                        if (wpfLineItemControl.LineItemContainer.SelectedLineItem != null)
                            if (wpfLineItemControl.LineItemContainer.SelectedLineItem.LineItem != null)
                                oLI = wpfLineItemControl.LineItemContainer.SelectedLineItem.LineItem;
                }
            }

            return oLI;
        }
        /// <summary>
        /// Unlike FindSelectedLI(), this overload does consider the PO view.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster FindSelectedLIM()
        {
            return FindSelectedLIM(true);
        }

        /// <summary>
        /// Reads the WPF grid selection only, not the PO view; DeleteItem uses it to detect an
        /// empty selection.
        /// </summary>
        public List<Guid> GetSelectedLIMIDs()
        {
            return wpfLineItemControl.LineItemContainer.SelectedLineItemIDs;
        }

        public ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster FindSelectedLIM(bool bConsiderPOView)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM = null;

            if (bConsiderPOView && !lineItemMasterContainer.QuoteView && lineItemMasterContainer.LineItemControlPO != null)
            {
                oLIM = FindLIM(lineItemMasterContainer.LineItemControlPO.SelectedLineItemMasterID);
            }
            else
            {
                if (wpfLineItemControl != null)
                {
                    if (wpfLineItemControl.LineItemContainer != null)
                        if (wpfLineItemControl.LineItemContainer.SelectedLineItem != null)
                            oLIM = wpfLineItemControl.LineItemContainer.SelectedLineItem.LineItemMaster;
                }
            }

            return oLIM;
        }

        /// <summary>
        /// Linear search of the quote's masters. It returns the first match, or null when there is
        /// no quote or no master has that ID.
        /// </summary>
        private clsLineItemMaster FindLIM(Guid gID)
        {
            if (m_oQuote == null)
                return null;
            clsLineItemMaster oLIM = null;

            foreach (clsLineItemMaster tmpLIM in m_oQuote.LineItemMasters)
            {
                if (tmpLIM.LineItemMasterID == gID)
                {
                    oLIM = tmpLIM;
                    break;
                }
            }
            return oLIM;
        }

        /// <summary>
        /// Enumerates the master itself for its lines, and returns null when either ID is not
        /// found.
        /// </summary>
        private clsLineItem FindLI(Guid LineItemMasterID, Guid LineItemID)
        {
            clsLineItem oLI = null;
            clsLineItemMaster oLIM = FindLIM(LineItemMasterID);
            if (oLIM != null)
            {
                foreach (clsLineItem tmpLI in oLIM)
                {
                    if (tmpLI.LineItemID == LineItemID)
                    {
                        oLI = tmpLI;
                        break;
                    }
                }
            }
            return oLI;
        }
        #endregion
        #region Private "global" Routines
        #region LaunchConfigurator
        /// <summary>
        /// row is the zero-based position of the master in the quote's LineItemMasters. It returns
        /// false without doing anything when quote is not this control's current quote. Otherwise
        /// it edits the master's first line item with the current time and
        /// m_bConfigDrivenGlobalChanges, then refreshes from the edit results.
        /// </summary>
        private bool LaunchConfigurator(int row, clsQuotation quote)
        {
            if (quote != m_oQuote)
                return false;

            clsLineItemMaster oLIM = null;
            int nIndex = -1;
            clsLineItem oLI;
            EditItemSharedResults eidR;

            // Counts masters until the count reaches row.
            foreach (clsLineItemMaster tmpLIM in m_oQuote.LineItemMasters)
            {
                nIndex++;
                if (row == nIndex)
                {
                    oLIM = tmpLIM;
                    break;
                }
            }

            oLI = (clsLineItem)oLIM.LineItems[0];
            bool rtn = m_oEditItemShared.EditItem(m_oQuote, oLIM, oLI, DateTime.Now, true, fCustomerDiscount, false, false,
                                                  m_bConfigDrivenGlobalChanges, false, out eidR);
            UpdatesAfterNewOrEdit(eidR);
            return rtn;
        }
        #endregion
        #region IsOKtoLaunchConfig
        #endregion

        #region ShowLineItemDiscounts
        /// <summary>
        /// Returns early when any input is null or the BeforeLIMDiscounts hook refuses. After the
        /// discounts form closes, nothing more happens unless it reports a line, quote or margin
        /// update. In that case the After hook may still cancel; otherwise the line is marked
        /// edited, the quote totals are recalculated, the screen is refreshed, and the quote is
        /// marked dirty.
        /// </summary>
        private void ShowLineItemDiscounts(clsLineItem oLI, clsLineItemMaster oLIM)
        {
            if (oLIM == null || oLI == null || m_oQuote == null)
                return;

            // Runs before the hook and the form.
            AppObject.GetQuoteDirtyData(m_oQuote);

            if (!m_oProgrammingPoints.BeforeLIMDiscounts(m_oQuote, oLIM, AppObject))
                return;

            bool bLineDiscountsPriceChanges;
            bool updateMargin, updateLine, updateQuote;

            LineItemDiscountsShared.DisplayLineItemDiscountsForm(oLIM, oLI, m_oQuote, this.fCustomerDiscount, AppObject, m_oProgrammingPoints,
                                            this.ParentForm.Icon, this, bUseCustomerListPriceCodes, LineItemDiscountsFormContext.LineDiscountsForm,
                                            out updateLine, out bLineDiscountsPriceChanges, out updateMargin, out updateQuote);

            if (updateLine || updateQuote || updateMargin)
            {
                if (!(m_oProgrammingPoints.AfterLIMDiscounts(m_oQuote, oLIM, AppObject)))
                    return;

                m_oEditItemShared.OnLineItemEdit(m_oQuote, oLIM.LineItemMasterID);  // need to call OnLineItemEdit before local display update, otherwise, error is thrown by lineItemMasterContainer DisplayLineItem routine that OnLineItemEdited haven't evaluated
                m_oEditItemShared.UpdateQuoteAfterLineChanges(m_oQuote, fCustomerDiscount);

                // Update the reference in screen.
                LineItemEdited(oLIM.LineItemMasterID);

                // RefreshQuote is a one-shot request: it is cleared before the full redisplay, and
                // when it is not set, only the pricing totals are updated.
                if (m_oProgrammingPoints.RefreshQuote)
                {
                    m_oProgrammingPoints.RefreshQuote = false;
                    DisplayQuote(m_bOpenFromOrderHoldForm);
                }
                else
                {
                    UpdatePricingTotals();
                }
                QuoteSetDirty(true, m_oQuote);
            }

        }
        #endregion
        #region QuoteFrame_Leave

        #endregion
        #region MasterControlQuote_GotFocus
        #endregion

        #region Misc

        /// <summary>
        /// Only the right button clears the control's context menu; other buttons do nothing.
        /// </summary>
        private void toolStripLineItems_MouseDown(object sender, MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                // for some reason, the context menu strip is being displayed twice. So, this is the work around.
                this.ContextMenuStrip = null;
            }
        }
        
        /// <summary>
        /// Hides the master's child lines first in the data, then in its grid display row, which is
        /// found by ID; DeleteItem calls this before deleting.
        /// </summary>
        private void HideChildControls(clsLineItemMaster oLIM)
        {
            DorroTo.LineItemControl.LineItemDisplayData ldd = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItemMaster(oLIM.LineItemMasterID);
            oLIM.SetChildLineItemVisible(false);

            ldd.ChangeChildLineVisibilty();
        }
        #endregion
        #endregion
    }
}
