/*
 * Builds the line-item view of a quote inside a Windows Forms user control and keeps its pricing
 * summary current. DisplayQuote is the main path. It waits if a line is still being edited, then
 * clears both the WPF line grid and the purchase-order grid, sets each view's visibility from user
 * security and quote status, reloads every line item master and restores the earlier selection and
 * scroll position. At the end it calls UpdatePricingTotals, which builds tax labels, runs the
 * shared pricing routine and copies the results into the master container. The quote field and the
 * container must be set before either method runs, because neither checks them for null.
 */
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.LineItemControl;
using ZALDETIA.CustomUIFramework;
using WeltaRia.ProgrammingPoints;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace WeltaRia
{
    public partial class MasterControlQoute : UserControl
    {
        #region Variables and Properties

        /// <summary>
        /// Given the current quote on every DisplayQuote when it is not null.
        /// </summary>
        private ZALDETIA.ICustomLineData.ICustomLineData customLineItemData;
        /// <summary>
        /// Passed to the line-message and margin helpers, which use it as their programming-points
        /// hook.
        /// </summary>
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

        // Backing fields of the deferred-request flags (MasterControlQoute.ToolbarButtonStates.cs holds the properties, under m_oDeferredLocker).
        private readonly object m_oDeferredLocker = new object();
        /// <summary>
        /// Set to true when DisplayQuote is called while the line container is in an edit event,
        /// and reset at the start of each DisplayQuote call.
        /// </summary>
        private bool m_bDeferredDisplayQuoteRequired;


        //	Bug # : 61779 , Changes done for Project 268
        //	Bug # : 62424 , Changes done for Project 276
        private bool m_bDeferredOpenFromOrderHoldForm;

        /// <summary>
        /// When the quote is in process, order held or in presentation, this value decides whether
        /// drag-and-drop renumbering is allowed.
        /// </summary>
        private bool bDragNDropInside = false;
        /// <summary>
        /// For quotes that are not booked and not in one of those three states, a true value leaves
        /// the container's renumbering setting as it was instead of forcing it off.
        /// </summary>
        private bool bResetNumberAfterDelete = false;
        /// <summary>
        /// Worked out again on each DisplayQuote from the quote's client. UpdatePricingTotals reads
        /// it, so it stays false until a quote has been displayed.
        /// </summary>
        private bool bUseCustomerListPriceCodes = false;

        /// <summary>
        /// Replaced with a new instance on every UpdatePricingTotals call, holding the
        /// customer-side totals of the latest calculation.
        /// </summary>
        private CtrCustomPrice stCtrCustomPrice;
        /// <summary>
        /// Replaced with a new instance on every UpdatePricingTotals call, holding the dealer-side
        /// totals of the latest calculation.
        /// </summary>
        private DlrCustomPrice stDlrCustomPrice;

        /*********************************************************/
        /**********New WPFLineItem Master*************************/
        /*********************************************************/
        private WPFLineItemControl wpfLineItemControl; //Agregamos Control
        /// <summary>
        /// Hosts the quote and purchase-order views, the pricing summary and the total fields that
        /// UpdatePricingTotals fills in.
        /// </summary>
        private LineItemMasterContainer lineItemMasterContainer;

        private ZALDETIA.IDataAccess.IDataAccess oDataAccess;
        private User.clsUser userObject;
        private ApplicationConfiguration.clsApplicationConfiguration AppConfig;
        private ApplicationObject.clsApplicationObject AppObject;
        private OnRefreshSetupCharges m_dRefreshSetupCharges = null;
        private ToolStripButton tsbtnPriceBook;
        /// <summary>
        /// Saved by DisplayQuote only when the display is not deferred. The OpenFromOrderHoldForm
        /// property also exposes it.
        /// </summary>
        private bool m_bOpenFromOrderHoldForm = false;

        private ToolStripMenuItem tsmiGlobalInstallationCharges;
        private ApplicationObject.LineItemAndLineItemMasterImagesList m_oLineItemAndLineItemMasterImages = null;


        /// <summary>
        /// The quote being shown. DisplayQuote and UpdatePricingTotals use it without a null check.
        /// </summary>
        private CommonLibrary.Quotation.clsQuotation m_oQuote = null;

        /// <summary>
        /// Emptied on each DisplayQuote, but only when the user holds the
        /// ShowSetupChargesAsLineItems right. Otherwise it keeps its earlier contents.
        /// </summary>
        private List<CommonLibrary.Quotation.clsLineItemMaster> m_oSetupChargesAsLIMs;

        /// <summary>
        /// Filled lazily by GetTouchQuoteAssessmentsImage. After the first call it is never null
        /// again.
        /// </summary>
        private Image m_oTouchQuoteAssessmentsImage;

        /// <summary>
        /// Write-only through CustomerDiscount, and passed on to SetLineCancelledStatus for each
        /// line being cancelled.
        /// </summary>
        private float fCustomerDiscount = 0f;
        private double dTax1 = 0.0d;
        private double dTax2 = 0.0d;
        #endregion

        #region Public Methods


        /// <summary>
        /// Takes the tax labels from the quote's client tax code, then takes every total from the
        /// shared pricing routine and pushes them into the container in one batch.
        /// </summary>
        public void UpdatePricingTotals()
        {
            string strGroupOneLabel = "Tax 1:", strGroupTwoLabel = "Tax 2:";

            // A null tax code, or one missing either group name, leaves the default labels "Tax
            // 1:" and "Tax 2:". The same code object, null or not, is still passed to the pricing
            // parameters.
            CommonLibrary.ClientTaxCode oTax = oDataAccess.GetClientTaxCode(m_oQuote.ClientTaxCodeID);
            // Custom labels are used only when both group names exist, the system is not a dealer
            // system and customer-price tax codes are off.
            if (oTax != null && (!string.IsNullOrEmpty(oTax.GroupOneName) && !string.IsNullOrEmpty(oTax.GroupTwoName))
                && !AppConfig.DealerSystem && !AppConfig.UseCustomerPriceForTaxCodes)
            {
                strGroupOneLabel = oTax.GroupOneName + " - " + oTax.GetTotalTaxForGroup(CommonLibrary.ClientTaxCodeGroups.GroupOne).ToString() + "%:";
                strGroupTwoLabel = oTax.GroupTwoName;
                if (oTax.GroupTwoMultiplicative)
                {
                    // A multiplicative group two is compounded on top of group one, so the label
                    // shows the extra rate it adds: (1 + g1 + g2) / (1 + g1) - 1. For fractional
                    // rates g1 = 0.05 and g2 = 0.08, that is 1.13 / 1.05 - 1, about 0.0762, shown
                    // as roughly 7.62%.
                    double dTax2 = (oTax.GetTotalTaxForGroup(CommonLibrary.ClientTaxCodeGroups.GroupTwo) / 100.0 + oTax.GetTotalTaxForGroup(CommonLibrary.ClientTaxCodeGroups.GroupOne) / 100 + 1)
                        / (oTax.GetTotalTaxForGroup(CommonLibrary.ClientTaxCodeGroups.GroupOne) / 100 + 1) - 1;
                    strGroupTwoLabel += " - " + (dTax2 * 100).ToString() + "% (M):";
                }
                else
                    strGroupTwoLabel += " - " + oTax.GetTotalTaxForGroup(CommonLibrary.ClientTaxCodeGroups.GroupTwo).ToString() + "%:";
            }

            lineItemMasterContainer.GroupOneLabel = strGroupOneLabel;
            lineItemMasterContainer.GroupTwoLabel = strGroupTwoLabel;

            // Depends on bUseCustomerListPriceCodes, which DisplayQuote sets, so calling this
            // before any display prices without customer list price codes.
            var params_ = ApplicationObject.clsApplicationObject.GetQuotePricingParams(m_oQuote, userObject, AppConfig, oTax, bUseCustomerListPriceCodes);

            var totals = CommonLibrary.Pricing.ProcessQuoteTotals(m_oQuote, params_);
            
            // The refresh callback runs only when the calculation reports a change in customer
            // insurance and a handler has been assigned.
            if (totals.CustomerInsuranceUpdated && RefreshSetupCharges != null)
            {
                //Refresh Setup Charges
                RefreshSetupCharges();
            }

            //Customer Price

            stCtrCustomPrice = new CtrCustomPrice();
            stCtrCustomPrice.TotalCost = totals.CustomerTotalChargesCost;
            stCtrCustomPrice.TotalSalesTax = totals.CustomerTotalSalesTax;
            stCtrCustomPrice.TotalLaborCharge = totals.CustomerTotalLaborCharge;
            stCtrCustomPrice.TotalFreightCharge = totals.CustomerTotalFreightCharge;
            stCtrCustomPrice.TotalMarkup = totals.CustomerTotalMarkup;
            stCtrCustomPrice.TotalDiscount = totals.CustomerTotalDiscount;
            stCtrCustomPrice.HasDiscount = totals.CustomerHasDiscount;

            //	Bug # : 61744, Changes done for Project 268, 269, 270
            //Dealer Cost
            stDlrCustomPrice = new DlrCustomPrice();
            stDlrCustomPrice.TotalCost = totals.DealerTotalChargesCost;
            stDlrCustomPrice.TotalMiscCharge = totals.DealerTotalMiscCharge;
            stDlrCustomPrice.TotalSalesTax1 = totals.DealerTotalSalesTax1;
            stDlrCustomPrice.TotalSalesTax2 = totals.DealerTotalSalesTax2;
            stDlrCustomPrice.TotalHandlingCharge = totals.DealerTotalHandlingCharge;
            stDlrCustomPrice.TotalFreightCharge = totals.DealerTotalFreightCharge;
            stDlrCustomPrice.TotalSurTax = totals.TotalSurtax;

            //Modified for TQ Performance issue.For TQ each property is invoking an update event and each time repo gets executed.
            //Improvement : Remove repeting updated frequency event from each property and update the event one at the end.
            lineItemMasterContainer.TotalFreight = m_oQuote.TotalFreightCharges;
            lineItemMasterContainer.TotalSalesTax = m_oQuote.TotalSalesTax;
            lineItemMasterContainer.TotalLabor = totals.CustomerTotalLaborCharge;
            lineItemMasterContainer.TotalDealerTax1 = m_oQuote.TotalDealerTax1;
            lineItemMasterContainer.TotalDealerTax2 = m_oQuote.TotalDealerTax2;
            lineItemMasterContainer.TotalDealerSH = m_oQuote.TotalDealerSH;
            lineItemMasterContainer.TotalDealerH = m_oQuote.TotalDealerH;
            lineItemMasterContainer.TotalDealerMiscl = m_oQuote.TotalDealerMisc;
            lineItemMasterContainer.TotalDlrTaxOverRide1 = m_oQuote.TotalDealerTax1OverRide;
            lineItemMasterContainer.TotalDlrTaxOverRide2 = m_oQuote.TotalDealerTax2OverRide;
            lineItemMasterContainer.TotalDlrSHOverRide = m_oQuote.TotalDealerSHOverRide;
            lineItemMasterContainer.TotalDlrHOverRide = m_oQuote.TotalDealerHOverRide;
            lineItemMasterContainer.TotalDlrMiscOverRide =  m_oQuote.TotalDealerMiscOverRide;
            lineItemMasterContainer.TotalSurTaxAmt = m_oQuote.TotalSurtaxAmt;
            lineItemMasterContainer.TotalSurTaxLimit = m_oQuote.TotalSurtaxLimit;
            lineItemMasterContainer.TotalPayments = totals.TotalPayments;

            lineItemMasterContainer.TotalListPrice = totals.TotalListPrice;
            lineItemMasterContainer.TotalManufacturerPrice = totals.TotalManufacturerPrice;

            lineItemMasterContainer.SubTotalCustomerPrice = totals.CustomerSubTotal;
            lineItemMasterContainer.TotalCustomerPrice = totals.CustomerGrandTotal;
            lineItemMasterContainer.PromotionalDiscountAmount = totals.TotalSaving;

            lineItemMasterContainer.SubTotalDealerPrice = totals.DealerSubTotal;
            lineItemMasterContainer.TotalDealerPrice = totals.DealerGrandTotal;

            lineItemMasterContainer.AnyLinesDisplayTBD = totals.AnyLinesDisplayTBD;

            lineItemMasterContainer.TotalCustomerListPrice = totals.TotalCustomerListPrice;

            // Both quote-level discount totals include charges, as the property names of the
            // discount totals show.
            lineItemMasterContainer.TotalCustomerQuoteDiscount = totals.QuoteDiscountTotals.TotalCustomerDiscountWithCharges;
            lineItemMasterContainer.TotalDealerQuoteDiscount = totals.QuoteDiscountTotals.TotalDealerDiscountWithCharges;

            lineItemMasterContainer.UpdateTotalPrices();
        }

        /// <summary>
        /// Parameterless overload for callers that do not come from the order hold form.
        /// </summary>
        private void DisplayQuote()
        {
            DisplayQuote(false);
        }

        /// <summary>
        /// Redraws the whole quote. When the line container is in an edit event, it only records
        /// the request and the hold-form flag so the display can run later.
        /// </summary>
        public void DisplayQuote(bool OpenFromOrderHoldForm)
        {
            // Runs before the WPF control is used, because the next lines dereference it.
            SetupLineItemControl();
            // Cleared first so a display that completes leaves no pending request behind. The
            // deferral branch sets it back to true.
            this.DeferredDisplayQuoteRequired = false;
            if (wpfLineItemControl.LineItemContainer.InEditEvent)
            {
                this.DeferredOpenFromOrderHoldForm = OpenFromOrderHoldForm;
                this.DeferredDisplayQuoteRequired = true;
                return;
            }
            m_bOpenFromOrderHoldForm = OpenFromOrderHoldForm;

            // Saved before the PO grid is cleared so it can be restored once the rows are rebuilt.
            int scrollIndex = 0;
            if ((lineItemMasterContainer != null) && (lineItemMasterContainer.LineItemControlPO != null))
            {
                scrollIndex = lineItemMasterContainer.LineItemControlPO.ScrollingRowIndex;
            }

            // Taken before the containers are emptied so the same master can be selected again
            // after reloading.
            CommonLibrary.Quotation.clsLineItemMaster oSelected = this.FindSelectedLIM(true);

            tsbtnPriceBook.Visible = AppConfig.EnablePriceBooks && (AppConfig.AllowPriceBookSelection || userObject.ValidateSecurity("AllowPriceBookSelection"));

            // Quotes that started as a PO never show their quote lines through this right alone.
            bool bDisplayQuoteMasters = (userObject.ValidateSecurity("DisplayQuoteLineItems") && !(m_oQuote.StartedAsPO));

            // PO lines are shown only for canceled, invoiced, closed or booked quotes, or for
            // quotes that started as a PO.
            bool bDisplayPOMasters = (userObject.ValidateSecurity("DisplayPOLineItems")
                                        && (m_oQuote.Status == CommonLibrary.Quotation.QuoteStatus.Canceled
                                        || m_oQuote.Status == CommonLibrary.Quotation.QuoteStatus.Invoiced
                                        || m_oQuote.StartedAsPO
                                        || m_oQuote.WasBooked
                                        || m_oQuote.Status == CommonLibrary.Quotation.QuoteStatus.Closed));

            bool bIsManufactorStaff = userObject.ValidateSecurity("DisplayPOLineItemsAdmin")
                                        || AppObject.User.Manufacturer;

            bool bDisplayPOMastersLimited = userObject.ValidateSecurity("DisplayPOLineItemsLimted");

            //Fixed Bug 13698
            //Added for system configurationed not to use PO
            if (!AppConfig.EnablePOFunctionality)
            {
                // Without PO functionality the quote view is always enabled, whatever the security
                // result.
                bDisplayQuoteMasters = true;
            }

            wpfLineItemControl.LineItemContainer.ClearAllItems(true);
            lineItemMasterContainer.ClearAllItems();
            wpfLineItemControl.LineItemContainer.SaveStaticOptions();

            // A quote with no client (Guid.Empty) never uses customer list price codes.
            if (m_oQuote.ClientID == Guid.Empty)
            {
                bUseCustomerListPriceCodes = false;
            }
            else
            {
                bUseCustomerListPriceCodes = AppObject.UseCustomerListPriceCodes(m_oQuote.ClientID);
            }

            this.wpfLineItemControl.LineItemContainer.Settings.UseCustomerListPriceCodes = bUseCustomerListPriceCodes;
            this.wpfLineItemControl.LineItemContainer.Settings.AlwaysHideCustomerPriceForQuote = AppObject.HideCustomerPrice(m_oQuote.ClientID, true);

            if ((lineItemMasterContainer != null) && (lineItemMasterContainer.LineItemControlPO != null))
            {
                lineItemMasterContainer.LineItemControlPO.ClearAllItems();
                lineItemMasterContainer.LineItemControlPO.Quote = m_oQuote;
            }

            if (customLineItemData != null )
            {
                customLineItemData.Quote = m_oQuote;
            }

            //Showing/Hiding and enable/disable
            //the buttons depending on the user's security

            if (bIsManufactorStaff)
            {
                // Manufacturer staff, or users with the PO admin right, always get the PO view,
                // whatever the quote status.
                lineItemMasterContainer.ShowPOView = true;
            }
            else
            {
                lineItemMasterContainer.ShowPOView = bDisplayPOMasters;
            }
            lineItemMasterContainer.EnableQuoteView = bDisplayQuoteMasters;

            //If Quote was started as and PO, then lets display it
            if (m_oQuote.StartedAsPO)
            {
                // ShowView(false) selects the PO view. Other quotes keep whichever view the
                // container already has.
                lineItemMasterContainer.ShowView(false);
            }
            else
            {
                lineItemMasterContainer.ShowView(lineItemMasterContainer.QuoteView);
            }

            // Any book date later than DateTime.MinValue marks the quote as booked, and
            // renumbering by drag and drop is then turned off.
            if (m_oQuote.BookDate > DateTime.MinValue)
            {
                wpfLineItemControl.LineItemContainer.AllowDragAndDropReNumbering = false;
            }
            else if (m_oQuote.Status == QuoteStatus.InProcess
               || m_oQuote.Status == QuoteStatus.OrderHeld
               || m_oQuote.Status == QuoteStatus.Presentation)
            {
                wpfLineItemControl.LineItemContainer.AllowDragAndDropReNumbering = bDragNDropInside;
            }
            else
            {
                if (!bResetNumberAfterDelete)
                {
                    wpfLineItemControl.LineItemContainer.AllowDragAndDropReNumbering = false;
                }
            }

            SetLineItemMessages();

            // Columns are removed and created again so the header matches the comment-on-master
            // setting.
            if (AppConfig.DisplayCommentOnMaster)
            {
                wpfLineItemControl.LineItemContainer.LineItemHeaderControl.RemoveColumn();
                wpfLineItemControl.LineItemContainer.LineItemHeaderControl.CreateColumns();
            }
            // Entries that are not line item masters become null after the cast and are skipped.
            // The PO grid gets every valid line, even those hidden from the quote view.
            for (int i = 0; i < ((ArrayList)m_oQuote.LineItemMasters).Count; i++)
            {
                CommonLibrary.Quotation.clsLineItemMaster oLine = m_oQuote.LineItemMasters[i] as CommonLibrary.Quotation.clsLineItemMaster;

                if (oLine != null)
                {
                    // hide package lines in the quoteview if the project view is the default for TouchQuote
                    if (m_oQuote.TouchQuote.QuoteType == CommonLibrary.TabletQuoteType.SpecifierFirst && !AppObject.User.ValidateSecurity("TQShowPackageLinesOnProjectLevel"))
                    {
                        // In specifier-first tablet quotes, the quote view lists only lines whose
                        // tablet information has no line group ID. Lines with no tablet
                        // information are also left out.
                        if (oLine.TouchQuote.TabletInformation != null && oLine.TouchQuote.TabletInformation.QuoteLineGroupID == Guid.Empty)
                        {
                            wpfLineItemControl.LineItemContainer.AddLineItemMaster(oLine);
                        }
                    }
                    else
                    {
                        wpfLineItemControl.LineItemContainer.AddLineItemMaster(oLine);
                    }

                    if (AppConfig.EnablePOFunctionality)
                    {
                        if (lineItemMasterContainer.LineItemControlPO != null)
                        {
                            lineItemMasterContainer.LineItemControlPO.AddLineItemMaster(oLine);
                        }
                    }
                }
            }

            //SetupChargesToDisplayAsLineItems

            if (AppObject.User.ValidateSecurity("ShowSetupChargesAsLineItems"))
            {
                m_oSetupChargesAsLIMs.Clear();
                AddSetupChargesAsLineItems();
            }

            // Runs after all masters are added so the children-visibility setting reaches every
            // loaded line.
            m_oQuote.SetChildLineItemVisible(wpfLineItemControl.LineItemContainer.Settings.ShowLineItemChildren);
            if (AppConfig.EnablePOFunctionality)
            {
                if (lineItemMasterContainer.LineItemControlPO != null)
                {
                    lineItemMasterContainer.LineItemControlPO.AfterLoadLineItemMasters();
                }
            }

            // Toolbar state and totals are recomputed only after the lines and setup charges are
            // in place.
            this.UpdateToolbarButtons();
            this.UpdatePricingTotals();

            if (oSelected != null)
                this.wpfLineItemControl.LineItemContainer.SelectLineItemMaster(oSelected);

            if (lineItemMasterContainer != null && lineItemMasterContainer.LineItemControlPO != null)
            {
                lineItemMasterContainer.LineItemControlPO.RestoreSelectedCells();

                // The saved row index is applied only when it still falls inside the rebuilt grid.
                // For example, an index of 40 is dropped if only 30 rows remain.
                if (scrollIndex >= 0 && scrollIndex < lineItemMasterContainer.LineItemControlPO.RowCount)
                {
                    lineItemMasterContainer.LineItemControlPO.ScrollingRowIndex = scrollIndex;
                }
            }

            // Last step, so custom regions refresh against the fully loaded lines.
            this.wpfLineItemControl.LineItemContainer.NotifyCustomRegionRefreshAllLines(null);
        }

        public void SetFocusToLineItemControl()
        {
            ((Control)this.wpfLineItemControl).Focus();

        }

        private void SetLineItemMessages()
        {
            // When both date settings are off, the messages and the error indicator are left
            // untouched.
            if (AppConfig.UseProductGroupDates || AppConfig.EnforceLineItemDates)
            {
                ZALDETIA.HelperClasses.LineItemMasterHelper.SetLineItemMessages(m_oQuote, AppObject, m_oProgrammingPoints);
                lineItemMasterContainer.QuoteErrorMessageVisible = m_oQuote.HasLineItemControlMessages;
            }
        }

        public void AcquireDirtyData()
        {
            // Asks the WPF container to change focus. Then, when PO functionality is on and a PO
            // control exists, that control's AcquireDirtyData runs too.
            this.wpfLineItemControl.LineItemContainer.ForceFocusChange();

            if (AppConfig.EnablePOFunctionality)
            {
                if (lineItemMasterContainer.LineItemControlPO != null)
                {
                    lineItemMasterContainer.LineItemControlPO.AcquireDirtyData();
                }
            }
        }

        /// <summary>
        /// Sets the customer discount.
        /// </summary>
        public float CustomerDiscount
        {
            // Write-only. The value is used only as the discount passed when cancelling lines.
            set
            {
                fCustomerDiscount = value;
            }
        }

        /// <summary>
        /// Sets the tax 1.
        /// </summary>
        public double Tax1
        {
            set { dTax1 = value; }
        }

        /// <summary>
        /// Sets the tax 2.
        /// </summary>
        public double Tax2
        {
            set { dTax2 = value; }
        }

        /// <summary>
        /// Gets/Sets the method that the programmer wants to perform when the lines are refreshed
        /// </summary>
        public ProgrammingPoints.OnRefreshLinesHander OnRefreshLines { get; set; }

        /// <summary>
        /// Gets/Sets the method that the programmer wants to perform when Recalculate Setup Charges fucntion is called
        /// </summary>
        public ProgrammingPoints.OnCalculateSetupCharges CalculateSetupCharges { get; set; }

        /// <summary>
        /// Gets/Sets the method that the programmer wants to perform when Refresh  is pressed
        /// </summary>
        public ProgrammingPoints.OnRefreshSetupCharges RefreshSetupCharges
        {
            get
            {
                return m_dRefreshSetupCharges;
            }
            set
            {
                m_dRefreshSetupCharges = value;
            }
        }

        /// <summary>
        /// Gets/Sets if to open the quote with the Order Hold form as active
        /// </summary>
        public bool OpenFromOrderHoldForm
        {
            get { return m_bOpenFromOrderHoldForm; }
            set { m_bOpenFromOrderHoldForm = value; }
        }

        /// <summary>
        /// Resets the quote.
        /// </summary>
        public void ResetQuote()
        {
            // Only hides the menu item, for canceled quotes. This method never makes it visible
            // again.
            if ((m_oQuote != null) && (m_oQuote.Status == CommonLibrary.Quotation.QuoteStatus.Canceled))
            {
                tsmiGlobalInstallationCharges.Visible = false;
            }

            lineItemMasterContainer.ShowHidePricingSummaryFromSetting();
            lineItemMasterContainer.ShowHidePricingSetting(null);
        }

        /// <summary>
        /// Set/Get the collection holding line item lines and line item masters masters
        /// </summary>
        public ApplicationObject.LineItemAndLineItemMasterImagesList LineItemAndLineItemMasterImages
        {
            set { m_oLineItemAndLineItemMasterImages = value; }
        }

        /// <summary>
        /// Determines if this control is readonly.  Used on Terms and Conditions tab at Administrative side.
        /// </summary>
        public bool ReadOnly
        {
            get;
            set;
        }

        /// <summary>
        /// Indicates if the Quoteview edit textbox is currently visible
        /// </summary>
        public bool QuoteViewEditTextBoxVisible
        {
            get
            {
                // True only while the quote view is active and its edit textbox is showing.
                return lineItemMasterContainer.QuoteView && lineItemMasterContainer.QuoteViewEditTextBoxVisible;
            }
        }

        /// <summary>
        /// Sets the cancelled field of the line item to the value specified
        /// </summary>
        public bool SetCancelledStatusForLinesOnQuote(CanceledStatus canceledStatus, List<CommonLibrary.Quotation.clsLineItemMaster> linesToProcess, out List<CommonLibrary.Quotation.clsLineItemMaster> updatedLines, out List<CommonLibrary.Quotation.clsLineItemMaster> unchangedLines)
        {
            // Returns true only if every requested line changed, so an empty list returns true and
            // changes nothing.
            bool updatedAllRequestedLines = true;
            updatedLines = new List<CommonLibrary.Quotation.clsLineItemMaster>();
            unchangedLines = new List<CommonLibrary.Quotation.clsLineItemMaster>();

            bool anyCachedServiceLinesCancelled = false;

            foreach (var line in linesToProcess)
            {
                // Failed lines are collected in unchangedLines instead of stopping the loop, so
                // one failure does not block the rest.
                if (this.SetLineCancelledStatus(line, canceledStatus, true, false, fCustomerDiscount))
                    updatedLines.Add(line);
                else
                {
                    unchangedLines.Add(line);
                    updatedAllRequestedLines = false;
                }

                // Looks for a service-information sub-line until one is found on any processed
                // line, whether or not that line's status changed.
                if (!anyCachedServiceLinesCancelled)
                {
                    foreach (var subLine in line)
                    {
                        if (((CommonLibrary.Quotation.clsLineItem)subLine).ConfiguratorType == CommonLibrary.ConfiguratorTypes.ServiceInformation)
                        {
                            anyCachedServiceLinesCancelled = true;
                            break;
                        }
                    }
                }
            }

            // Shows a warning only when the helper reports active appointments tied to the
            // cancelled lines.
            if (ZALDETIA.HelperClasses.CancellationHelper.CheckCanceledLinesForActiveAppointments(m_oQuote, canceledStatus, this.AppObject, linesToProcess, anyCachedServiceLinesCancelled))
            {
                CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.UserMayNeedToCancelApptAfterServiceLineCancelMessage, CenterpointQuoteControlsResources.Strings.UserMayNeedToCancelApptAfterServiceLineCancelHeader, MessageBoxButtons.OK);
            }

            return updatedAllRequestedLines;
        }

        private void CreateLockOutServiceLines(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
        {
            this.CheckForLockOutServiceLineItem(oQuote);
        }

        /// <summary>
        /// Clears the selection with Guid.Empty before telling the container that pricing
        /// preferences changed.
        /// </summary>
        public void AfterUpdateQuotePricingPreferences()
        {
            this.SelectLineItemMaster(Guid.Empty);
            this.lineItemMasterContainer.AfterUpdateQuotePricingPreferences(null);
        }

        public void DisplayAssessmentForm()
        {
            DisplayAssessmentScreen();
        }

        private void UpdateMargin()
        {
            // Recalculates the quote's margin through the pricing helper, passing false for both
            // of its flags.
            HelperClasses.PricingHelper.UpdateMargin(m_oQuote, this.AppObject, this.m_oProgrammingPoints, false, false);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Loads the configured image once from the folder of the executing assembly. If no image
        /// is configured or loading throws, it falls back to the built-in icon. The result is
        /// cached, so a failed load is not tried again.
        /// </summary>
        private Image GetTouchQuoteAssessmentsImage()
        {
            if (m_oTouchQuoteAssessmentsImage == null)
            {
                string touchQuoteAssessmentsImage = this.AppObject.AppConfig.TouchQuoteLineItemsTabButtonImage;
                if (!string.IsNullOrEmpty(touchQuoteAssessmentsImage))
                {
                    // load the image from the customer directory 
                    try
                    {
                        m_oTouchQuoteAssessmentsImage = Image.FromFile(
                            Path.Combine(
                            new System.IO.FileInfo(Assembly.GetExecutingAssembly().Location).Directory.FullName,
                            touchQuoteAssessmentsImage));
                    }
                    catch
                    {
                        m_oTouchQuoteAssessmentsImage = null;
                    }
                }
            }

            if (m_oTouchQuoteAssessmentsImage == null)
            {
                m_oTouchQuoteAssessmentsImage = CenterPointQuoteControlsImages.TouchQuoteAssessmentsIcon;
            }

            return m_oTouchQuoteAssessmentsImage;
        }
        #endregion
    }
}
