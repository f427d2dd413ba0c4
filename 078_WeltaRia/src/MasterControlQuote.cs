/*
 * Hosts a quote's line items in a WinForms control and connects them to the quote held in
 * m_oQuote, AppObject settings and the m_oProgrammingPoints hooks. Configurator menu clicks create
 * or insert lines. Customer custom-pricing edits run margin recalculation between the
 * before-margin and after-margin hooks, then redisplay the quote or refresh its totals.
 * Renumbering checks, vendor pricing resets, favorites and quote preferences act on the selected
 * line item master. Performance records go to a static performance-data object when one exists.
 * Handlers for the line controls receive events only after CallInitializeLineItemControl has
 * subscribed them; most outward notices leave through the public events declared here.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.Reflection;
using ZALDETIA;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CenterpointUI;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;
using System.Data.SqlClient;
using DorroTo.LineItemControl;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace WeltaRia
{
    /// <summary>
    /// UserControl housing the line items.
    /// </summary>
    public partial class MasterControlQoute : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Handlers return the quote through the ref parameter rather than through a return value,
        /// so the caller reads Quote after raising the event.
        /// </summary>
        public delegate void OnGetParentQuoteHandler(Guid QuoteID, ref clsQuotation Quote);
        /// <summary>
        /// The ref AnyChanges parameter lets the handler report how the assessment form finished
        /// back to whoever raised the event.
        /// </summary>
        public delegate void OnOpenAssessmentForm(Guid QuoteID, bool IsReadOnly, float CustomerDiscount, ref AssessmentFormFinishStatus AnyChanges);
        public delegate void OnOpenMyBuildForm(Guid quoteId);
        /// <summary>
        /// Returns a bool, so a caller raising it receives the result of the last subscriber in the
        /// invocation list.
        /// </summary>
        public delegate bool OnUpdateLineItemMasterHandler2(List<Guid> LineItemMasterID, bool KeepCustomPrices);
        public delegate void OnLineItemEditedHandler(Guid LineItemMasterID);
        public delegate void OnLineItemDeletedHandler(Guid LineItemMasterID);
        public delegate void OnLineItemAddedHandler(Guid LineItemMasterID);
        public delegate void OnLineItemAddedValueAddHandler(Guid LineItemMasterID);
        public delegate void OnLineItemQtyChangedHandler(Guid LineItemMasterID);
        public delegate void OnQuoteMarkupTypeEditedHandler(MarkupTypes mt);
        public delegate bool OnUpdateAllLineItemsHandler(bool KeepCustomPrices);
        public delegate void OnVendorLineEditRequestHandler(QuoteInputData InputData);
        public delegate void OnVendorNewLineRequestHandler(int VendorID);
        /// <summary>
        /// Also returns a bool, so with several subscribers only the last one's result reaches the
        /// caller.
        /// </summary>
        public delegate bool OnVendorCopyLineRequestHandler(Guid vendorQuoteID, QuoteCopyOptions Options, int vendorID);
        public delegate void OnOrderTypeChanged();
        public delegate void DisplayReturnFormCallbackDelegate(Guid quoteID);
        public delegate void OnQuoteSetDirtyHandler(bool fHeavy, clsQuotation oQuote);
        public delegate void LineItemCancelledStatusChange(clsLineItemMaster affectedLIM, CanceledStatus status);
        public delegate void OnLaunchTrackingHandler(string quoteNumber, string workOrderNumber);
        public delegate void OnUpdateServiceOrderHandler();
        /// <summary>
        /// The ref isValid flag carries the handler's verdict on the cash deposit back to the
        /// raiser.
        /// </summary>
        public delegate void OnAddCashDepositHandler(ref bool isValid);

        // The events MasterControl subscribes to (the pieces raise them).
        public event OnLineItemAddedHandler LineItemAdded;
        public event OnLineItemAddedValueAddHandler LineItemAddedValueAdd;
        public event OnLineItemDeletedHandler LineItemDeleted;
        public event OnLineItemEditedHandler LineItemEdited;
        public event OnLineItemQtyChangedHandler LineItemQtyChanged;
        public event OnUpdateAllLineItemsHandler UpdateAllLineItems;
        public event OnUpdateLineItemMasterHandler2 UpdateLineItemMasters;
        public event OnOrderTypeChanged OrderTypeChanged;
        public event OnLaunchTrackingHandler LaunchTracking;
        public event OnQuoteMarkupTypeEditedHandler QuoteMarkupTypeEdited;
        public event OnVendorLineEditRequestHandler VendorLineEditRequest;
        public event OnVendorNewLineRequestHandler VendorNewLineRequest;
        public event OnVendorCopyLineRequestHandler VendorCopyLineRequest;
        /// <summary>
        /// These two events use delegate types declared outside this file; the second is re-raised
        /// by lineItemMasterContainer_VendorPricingGlobalChanges.
        /// </summary>
        public event VendorQuotePricingPreferencesChangedRequest OnVendorQuotePricingPreferencesChangedRequest;
        public event LineItemMasterContainer.VendorPricingGlobalChangesRequest OnVendorPricingGlobalChangesRequest;
        public event SetFocusToThisProcess OnSetFocusToThisProcess;
        public event OnUpdateServiceOrderHandler UpdateServiceOrder;
        public event OnGetParentQuoteHandler GetParentQuote;
        public event EventHandler<SaveQuoteEventArgs> SaveQuote;
        public event OnAddCashDepositHandler CashDeposit;
        public event LineItemCancelledStatusChange ChangeLineItemCancelledStatus;
        public event OnOpenAssessmentForm OpenAssessmentForm;
        public event OnOpenMyBuildForm OpenMyBuildForm;
        // Static as in MasterControl and QuoteHeaderControl: 009's Form1 subscribes to it on the class.
        public static event OnQuoteSetDirtyHandler QuoteSetDirty;
        /// <summary>
        /// A public delegate field, not an event, so any code holding the control can replace or
        /// invoke it directly.
        /// </summary>
        public DisplayReturnFormCallbackDelegate DisplayReturnFormCallback;

        #region Performance Data Methods

        /// <summary>
        /// Builds up to three preference-usage entries for one line item master: product
        /// preferences averaged over its material lines, a count of quote-level pricing
        /// preferences, and a 0-or-1 flag for a matching pricing profile group.
        /// </summary>
        private PreferenceTotalsInfoList GetPreferenceTotalsInfoList(clsLineItemMaster LIM)
        {
            PreferenceTotalsInfoList oPTIL = new PreferenceTotalsInfoList();

            // Only lines whose ConfiguratorType is Material count toward the divisor; other direct
            // lines and nested sub-lines are not counted.
            int nNumMaterialLines = 0;
            foreach (clsLineItem oLine in LIM.LineItems)
            {
                if (oLine.ConfiguratorType == ConfiguratorTypes.Material)
                {
                    nNumMaterialLines++;
                }
            }
            // Grille, window and wrap preference counts are summed into one product total.
            int nLineItemPreferences = LIM.GrillePrefsUsed + LIM.WindowPrefsUsed + LIM.WrapPrefsUsed;

            double dLineItemPrefsAvgPerLine = 0.0;
            // Guards the division. For example 6 preferences over 4 material lines gives 1.5; with
            // no material lines the average stays 0, yet the entry is still added later because
            // that check uses the total, not the average.
            if (nNumMaterialLines > 0)
            {
                dLineItemPrefsAvgPerLine = (double)nLineItemPreferences / nNumMaterialLines;
            }

            PreferenceTotalsInfo oLIPTI = new PreferenceTotalsInfo();
            oLIPTI.Preference = ZALDETIA.CommonLibrary.PerformanceData.PreferenceTypes.Product;
            oLIPTI.AvgPerLine = dLineItemPrefsAvgPerLine;

            // Each check below that finds a positive quote preference value adds one to this
            // count.
            int nNumberOfQuotePrefsBeingUsed = 0;
            if (m_oQuote.MarginAmtPreference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.MarginPctPreference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.Tax1Preference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.Tax2Preference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.FreightPctPreference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.FreightAmtPreference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.LaborPctPreference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.LaborAmtPreference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.FreightAmtPreference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.TwoStepMarginPctPreference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }
            if (m_oQuote.TwoStepMarginAmtPreference > 0)
            {
                nNumberOfQuotePrefsBeingUsed++;
            }

            PreferenceTotalsInfo oQuotePrefsInfo = new PreferenceTotalsInfo();
            oQuotePrefsInfo.Preference = ZALDETIA.CommonLibrary.PerformanceData.PreferenceTypes.Pricing;
            // AvgPerLine holds the raw count here, not a per-line average.
            oQuotePrefsInfo.AvgPerLine = nNumberOfQuotePrefsBeingUsed;

            PreferenceTotalsInfo oPricingProfilePrefsInfo = new PreferenceTotalsInfo();
            oPricingProfilePrefsInfo.Preference = ZALDETIA.CommonLibrary.PerformanceData.PreferenceTypes.PricingProfile;
            // Starts at 0 so the entry is dropped below unless a profile group matches.
            oPricingProfilePrefsInfo.AvgPerLine = 0;

            // Becomes 1 only when the quote has a pricing profile whose preference groups contain
            // the master's BrandID; a null profile or null group table leaves it 0.
            if (m_oQuote.PricingProfile != null
                && m_oQuote.PricingProfile.ProfilePreferenceGroups != null
                && m_oQuote.PricingProfile.ProfilePreferenceGroups.ContainsKey(LIM.BrandID))
            {
                oPricingProfilePrefsInfo.AvgPerLine = 1;
            }

            // Zero-valued entries are left out, so the list can be empty; when present they come
            // in product, pricing, pricing-profile order.
            if (nLineItemPreferences > 0)
            {
                oPTIL.Add(oLIPTI);
            }
            if (nNumberOfQuotePrefsBeingUsed > 0)
            {
                oPTIL.Add(oQuotePrefsInfo);
            }
            if (oPricingProfilePrefsInfo.AvgPerLine > 0)
            {
                oPTIL.Add(oPricingProfilePrefsInfo);
            }

            return oPTIL;
        }

        #endregion

        /// <summary>
        /// Creates a configurator and a new line for a new or insert line configurator.
        /// It then adds it the quote and updates pricing on the new line.
        /// </summary>
        /// <param name="SourceMenuItem">The menu item that was clicked.</param>
        /// <param name="IsInsert">If this is an insert configurator instead of a regular add new</param>
        private void CreateLineFromConfiguratorMenuOption(object SourceMenuItem, bool IsInsert)
        {
            // The sender must be a ToolStripMenuItem whose Tag holds a ConfiguratorChoice, or the
            // casts here and in the NewItem call throw InvalidCastException.
            ToolStripMenuItem oTSMI = (ToolStripMenuItem)SourceMenuItem;

            // Change focus so we know when it is closed then can advance to
            // focus of the newly added item.
            toolStripLineItems.Focus();
            ConfigurationSessionPerformanceInfo oCspi = null;
            bool bConfigurationFinished;
            // The first argument is true only for an insert on a quote that already has masters,
            // so an insert on an empty quote is handled like a plain add; the second reports
            // whether any vendor definitions are loaded.
            bConfigurationFinished = NewItem(
                IsInsert ? m_oQuote.LineItemMasterCount() > 0 : false,  // master line item
                AppObject.VendorDefinitionList.Count > 0,
                (ConfiguratorChoice)oTSMI.Tag,
                out oCspi);

            // Runs whether or not configuration finished, so the progress dialog is closed and the
            // toolbar state refreshed after a cancel too.
            CloseQuoteOpenProgressDialog();

            UpdateToolbarButtons();

            // Check to see if the user configured an item.
            if (bConfigurationFinished && oCspi != null
                && oCspi.ConfigurationFinishedTime != DateTime.MinValue
                && AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                // Measures from the moment configuration finished to now, so the record covers
                // adding and pricing the line after the configurator closed. A
                // ConfigurationFinishedTime of DateTime.MinValue means it was never set, and no
                // record is written.
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
                    oCspi.ConfigurationFinishedTime,
                    DateTime.Now,
                    TimedInfoOperation.CreateNewLine,
                    true,
                    oCspi.ConfiguratorType,
                    string.Empty,
                    oCspi.ConfigurationSessionID,
                    oCspi.UseUXConfigurator,
                    oCspi.BrandID);
            }
        }

        #region Event Handlers for New and Insert Toolbar Button Menu Items

        /// <summary>
        /// Toolbar or File -> New -> "Configurator Name" menu clicked.
        /// Create a new line item with a configurator.
        /// </summary>
        private void NewItem_Click(object obj, EventArgs args)
        {
            CreateLineFromConfiguratorMenuOption(obj, false);
        }

        /// <summary>
        /// Copy -> Insert -> "Configurator Name" menu or toolbar insert clicked.
        /// Create a new line item with a configurator.
        /// </summary>
        private void InsertItem_Click(object obj, EventArgs args)
        {
            CreateLineFromConfiguratorMenuOption(obj, true);
        }

        #endregion

        #region MasterControlQoute_Paint
        /// <summary>
        /// This is needed to account for the control being made visible ahead of loading
        /// data which can lead to premature exception triggering.   
        /// </summary>
        /// <param name="sender">Object that triggered this event</param>
        /// <param name="e">Paint event details</param>
        private void MasterControlQoute_Paint(object sender, PaintEventArgs e)
        {
            UserControl uc = (UserControl)sender;

            // Paint fires on every repaint, so this call runs each time the visible control is
            // redrawn, not only once after loading.
            if (uc.Visible)
            {
                AutoCreateLineForEmptyQuoteIfAppropriate();
            }
        }

        #endregion

        #region Event Handlers for Copy Toolbar Button Menu Items

        private void tsmiGlobalRenumber_Click(object sender, System.EventArgs e)
        {
            // The dialog gets the quote together with the start number, seed and maximum master
            // line number from AppConfig.
            FormGlobalRenumber frmRenum = new FormGlobalRenumber(m_oQuote, 
                AppConfig.LineItemStartNumber, AppConfig.LineNumberSeed, AppConfig.MaximumMasterLineNumber, AppConfig.ApplicationIconActual);
            // The quote is redisplayed only when the dialog returns OK; a cancel leaves the grid
            // as it is.
            if (frmRenum.ShowDialog(this) == DialogResult.OK)
            {
                DisplayQuote();
            }
        }

        #endregion

        /// <summary>
        /// Pairs with RestoreSelectedPOViewCells; both do nothing when the container or its PO
        /// control is null.
        /// </summary>
        public void SaveSelectedPOViewCells()
        {
            if (lineItemMasterContainer != null && lineItemMasterContainer.LineItemControlPO != null)
            {
                lineItemMasterContainer.LineItemControlPO.SaveSelectedCells();
            }
        }

        public void RestoreSelectedPOViewCells()
        {
            if (lineItemMasterContainer != null && lineItemMasterContainer.LineItemControlPO != null)
            {
                lineItemMasterContainer.LineItemControlPO.RestoreSelectedCells();
            }
        }

        /// <summary>
        /// Checks if the quote can be renumbered.
        /// This is only needed if the preference to disable renumbering for special orders is enabled.
        /// All lines must:
        /// 1) not have it's EngineeringDate turned on
        /// 2) have a quote status of None (an open quote)
        /// 3) not line be involved in a special order
        /// </summary>
        /// <returns></returns>
        private bool QuoteCanBeRenumbered()
        {
            // Stays true when DisableLineRenumberingForSpecialOrder is off, so no line is examined
            // in that case.
            bool fCanBeRenumbered = true;
            if (AppConfig.DisableLineRenumberingForSpecialOrder)
            {
                // Any engineering date, any status other than None, or an empty quote blocks
                // renumbering outright, before the lines are examined.
                if (m_oQuote.EngineeringDate > DateTime.MinValue
                    || m_oQuote.Status != QuoteStatus.None
                    || m_oQuote.LineItemMasterCount() == 0 )
                {
                    // If we have a master line and are in a special order we cannot renumber the quote.
                    fCanBeRenumbered = false;
                }
                else
                {
                    // The nested loops stop at the first line that fails; for example, if the
                    // second line of the first master is blocked, no later master is visited and
                    // false is returned.
                    foreach (clsLineItemMaster lim in m_oQuote.LineItemMasters)
                    {
                        foreach (clsLineItem line in lim.LineItems)
                        {
                            // Only each master's direct lines are visited here;
                            // LineCanBeRenumbered recurses into their sub-lines.
                            fCanBeRenumbered = LineCanBeRenumbered(line);
                            if (!fCanBeRenumbered)
                                break;
                        }

                        if (!fCanBeRenumbered)
                            break;
                    }
                }
            }
            return fCanBeRenumbered;
        }

        /// <summary>
        /// Checks the line and the line's children for whether it can be renumbered.
        /// </summary>
        /// <param name="lineItem"></param>
        /// <returns></returns>
        private bool LineCanBeRenumbered(clsLineItem lineItem)
        {
            bool fCanBeRenumbered = true;
            // Blocks only when both flags are set; a special-order unit whose special-order
            // process is not complete still allows renumbering.
            if (lineItem.SpecialOrderUnit && lineItem.SpecialOrderProcessComplete)
            {
                fCanBeRenumbered = false;
            }
            if (fCanBeRenumbered)
            {
                // Depth-first recursion through sub-lines, stopping at the first one that cannot
                // be renumbered.
                foreach (clsLineItem subLine in lineItem.LineItems)
                {
                    fCanBeRenumbered = LineCanBeRenumbered(subLine);
                    if (!fCanBeRenumbered)
                        break;
                }
            }
            return fCanBeRenumbered;
        }

        /// <summary>
        /// EditCustomerCustomPricing for the line.
        /// </summary>
        /// <param name="lineItem">Line Item.</param>
        /// <param name="lineItemMaster">Line Item Master.</param>
        /// <returns>Value indicating whether or not it was saved out.</returns>
        private bool EditCustomerCustomPricing(clsLineItem lineItem, clsLineItemMaster lineItemMaster)
        {
            CtrCustomPricing frmCustPricing = null;

            // Margins and discounts are ignored for contract-adjustment masters and for dealer
            // vendor lines that do not use vendor-independent pricing.
            bool fIgnoreMarginsAndDiscounts = (lineItemMaster.ContractAdjustment || (lineItemMaster.IsDealerVendorLine && !lineItemMaster.VendorIndependentPricing));

            // oDataAccess is used when set; otherwise the form is given oLocalDataAccess.
            if (oDataAccess == null)
            {
                frmCustPricing = new CtrCustomPricing(lineItem, oLocalDataAccess, m_oQuote, userObject, AppConfig.UseCustomerListPrice, bUseCustomerListPriceCodes, AppObject, fIgnoreMarginsAndDiscounts, m_oProgrammingPoints);
            }
            else
            {
                frmCustPricing = new CtrCustomPricing(lineItem, oDataAccess, m_oQuote, userObject, AppConfig.UseCustomerListPrice, bUseCustomerListPriceCodes, AppObject, fIgnoreMarginsAndDiscounts, m_oProgrammingPoints);
            }

            // Vendor program may need to do this to bring the user back to the custom
            // pricing window in a different manner than it's usually accustomed to.
            if (AppObject.VendorMode && OnSetFocusToThisProcess != null)
            {
                OnSetFocusToThisProcess();
            }


            // Shown without an owner window, so modality is application-wide rather than tied to
            // this control's form.
            DialogResult dr = frmCustPricing.ShowDialog();

            // Built for every result, but passed to AfterCustomerCustomPricingForm only on the
            // accepted path below.
            AfterCustomerCustomPricingFormInfo plusProgrammingParameters =
                new AfterCustomerCustomPricingFormInfo(AppObject, m_oQuote, lineItem, lineItemMaster, OnRefreshLines,
                    CalculateSetupCharges, m_dRefreshSetupCharges);

            // Nothing is recalculated unless the user pressed OK and the form reports the total
            // cost changed; any other outcome returns false with the quote untouched by this
            // method.
            if (dr == DialogResult.OK && frmCustPricing.TotalCostDirty)
            {
                BeforeUpdateMarginParameters beforeUpdateMarginParameters =
                    new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.CtrCustomPricing,
                        m_oQuote, lineItemMaster, lineItem, AppObject);
                // The before-margin hook runs ahead of both pricing paths below.
                m_oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParameters);                

                var tieredPricingExistForBrandParameters = new DoesTieredPricingExistForBrandParameters(m_oQuote,
                    lineItemMaster.BrandID);

                // Without tiered pricing for the brand or on this line, only this line's margin is
                // recomputed; otherwise every master GetLineItemMastersToReprice returns for the
                // brand is repriced together. Either way the line's extended price is rebuilt from
                // quantity and customer price.
                if (!this.m_oProgrammingPoints.DoesTieredPricingExistForBrand(tieredPricingExistForBrandParameters)
                     && !lineItem.DoesTieredPricingExist())
                {
                    // Fix the pricing (GM)
                    AppObject.UpdateMarginFromQuote(lineItemMaster, lineItem, m_oQuote, true, false, bUseCustomerListPriceCodes);
                    double extendedPrice = Pricing.ComputeExtendedPrice(lineItem.Quantity, lineItem.CustomerPrice);
                    lineItem.CustomerExtendedPrice = extendedPrice;

                    AfterUpdateMarginParameters afterUpdateMarginParameters =
                        new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.CtrCustomPricing,
                            m_oQuote, lineItemMaster, lineItem, AppObject);
                    // The after-margin hook runs only on the non-tiered path; the tiered path does
                    // not call it here.
                    m_oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParameters);
                }
                else
                {
                    LineItemMasterList lineItemMastersToReprice = m_oQuote.GetLineItemMastersToReprice(lineItemMaster.BrandID);
                    PricingHelper.UpdateMarginWithTieredPromotion(
                        this.m_oProgrammingPoints, this.m_oQuote, this.AppObject, bUseCustomerListPriceCodes, 
                        lineItemMastersToReprice, lineItemMaster.BrandID, true);
                    double extendedPrice = Pricing.ComputeExtendedPrice(lineItem.Quantity, lineItem.CustomerPrice);
                    lineItem.CustomerExtendedPrice = extendedPrice;
                }
                
                // Line-level edit processing comes first, then quote-level totals are updated
                // using fCustomerDiscount.
                m_oEditItemShared.OnLineItemEdit(m_oQuote, lineItemMaster.LineItemMasterID);
                m_oEditItemShared.UpdateQuoteAfterLineChanges(m_oQuote, fCustomerDiscount);

                LineItemEdited(lineItemMaster.LineItemMasterID);

                plusProgrammingParameters.Accepted = true;
                // Accepted is set before the hook runs so the programming point sees that the form
                // was confirmed.
                m_oProgrammingPoints.AfterCustomerCustomPricingForm(plusProgrammingParameters);

                // The form's refresh flag wins over the programming points' flag; each flag is
                // cleared before redisplay so a later edit does not repeat it. With neither set
                // only the pricing totals are refreshed.
                if (frmCustPricing.RefreshQuote)
                {
                    frmCustPricing.RefreshQuote = false;
                    DisplayQuote();
                }
                else if (m_oProgrammingPoints.RefreshQuote)
                {
                    m_oProgrammingPoints.RefreshQuote = false;
                    DisplayQuote(m_bOpenFromOrderHoldForm);
                }
                else
                {
                    UpdatePricingTotals();
                }

                // Marks the quote dirty with fHeavy true after any accepted pricing change.
                QuoteSetDirty(true, m_oQuote);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Each call adds every handler below again, so calling it more than once makes each event
        /// run its handler more than once.
        /// </summary>
        public void CallInitializeLineItemControl()
        {
            InitializeLineItemContol();
            // Turns off direct editing of the freight, labor and sales tax totals in the
            // container.
            lineItemMasterContainer.EditTotalFreightCharges = false;
            lineItemMasterContainer.EditTotalLaborCost = false;
            lineItemMasterContainer.EditTotalSalesTax = false;


            // hackery to get the newer line control to display above the old one for now...
            lineItemMasterContainer.BringToFront();

            // Normal event wire-up for new line control.
            wpfLineItemControl.LineItemContainer.LineItemDataEdited += new LineItemEditEventHandler(wpfLineItemControl_DataEdited);
            // These subscriptions route selection, double-click, drag-in, button, icon, dirty,
            // deferred redisplay and right-click events from the line control to this class.
            wpfLineItemControl.LineItemContainer.LineItemSelected += new LineItemSelectedEventHandler(wpfLineItemControl_LineItemSelected);
            wpfLineItemControl.LineItemContainer.LineItemDoubleClick += new LineItemSelectedEventHandler(wpfLineItemControl_DoubleClick);
            wpfLineItemControl.LineItemContainer.LineItemDragIn += new LineItemSelectedDragEventHandler(LineItemContainer_LineItemDragIn);
            wpfLineItemControl.LineItemContainer.LineItemButtonClick += new LineItemButtonClickEventHandler(LineItemContainer_LineItemButtonClick);
            wpfLineItemControl.LineItemContainer.LineItemIconClick += new LineItemIconClickEventHandler(LineItemContainer_LineItemIconClick);
            wpfLineItemControl.LineItemContainer.LineItemDirty += new LineItemSelectedEventHandler(wpfLineItemControl_LineItemDirty);                        
            wpfLineItemControl.LineItemContainer.PerformDeferredDisplayQuote += new EventHandler(LineItemContainer_PerformDeferredDisplayQuote);
            wpfLineItemControl.LineItemContainer.LineItemRightClick += new LineItemSelectedEventHandler(LineItemContainer_LineItemRightClick);                        
            

            // Need almost all my same old event handlers, but now with the new line control.
            lineItemMasterContainer.TotalPriceDirty += new EventHandler(lineItemMasterContainer_PriceDirty);
            // Container events for totals, custom prices, discounts, cash deposit, view changes
            // and pricing are routed to this class's handlers.
            lineItemMasterContainer.TotalCtrCustomPrice += new EventHandler(lineItemMasterContainer_TotalCtrCustomPrice);
            lineItemMasterContainer.TotalDlrCustomPrice += new EventHandler(lineItemMasterContainer_TotalDlrCustomPrice);
            lineItemMasterContainer.CashDeposit += new EventHandler(lineItemMasterContainer_CashDeposit);
            lineItemMasterContainer.ShowHideTotalDlrPrice += new EventHandler(lineItemMasterContainer_ShowHideTotalDlrPrice);
            lineItemMasterContainer.CalculateCost += new EventHandler(lineItemMasterContainer_CalculatePrices);
            lineItemMasterContainer.DisplayQuote += new LineItemMasterContainer.OnDisplayQuote(lineItemMasterContainer_DisplayQuote);
            lineItemMasterContainer.QuoteDiscountCtrPrice += new EventHandler(lineItemMasterContainer_QuoteDiscountCtrPrice);
            lineItemMasterContainer.QuoteDiscountDlrPrice += new EventHandler(lineItemMasterContainer_QuoteDiscountDlrPrice);
            lineItemMasterContainer.LineItemViewChanged += new LineItemMasterContainer.OnLineItemViewChanged(lineItemMasterContainer_LineItemViewChanged);
            lineItemMasterContainer.PricingUpdated += new LineItemMasterContainer.OnUpdatePricing(lineItemMasterContainer_PricingUpdated);
            lineItemMasterContainer.VendorPricingGlobalChanges += 
                new LineItemMasterContainer.VendorPricingGlobalChangesRequest(lineItemMasterContainer_VendorPricingGlobalChanges);
        }

        /// <summary>
        /// Forwards global vendor pricing changes from the container to outside subscribers; with
        /// none attached the request is dropped.
        /// </summary>
        private void lineItemMasterContainer_VendorPricingGlobalChanges(PricingGlobalChangesParam globalChanges)
        {
            if (OnVendorPricingGlobalChangesRequest != null)
            {
                OnVendorPricingGlobalChangesRequest(globalChanges);
            }
        }

        /// <summary>
        /// Returns the same list unless it is non-null, service orders are allowed and the quote is
        /// a CommercialCentralServiceChild, in which case a "Service Line" entry is appended.
        /// </summary>
        private ConfiguratorStructList CheckForServiceAllowed(ConfiguratorStructList alConfigurators)
        {
            if (alConfigurators != null && HelperClasses.QuoteServiceOrderHelper.AllowServiceOrders(AppObject) && m_oQuote != null && m_oQuote.ChildType == ChildQuoteTypes.CommercialCentralServiceChild)
            {
                ConfiguratorStruct oCS = new ConfiguratorStruct();
                // The service line is a QuoteWizardConfigurator entry with empty assembly and
                // class names, identified only by m_gServiceLineID.
                oCS.ConfiguratorType = (int)ConfiguratorTypes.QuoteWizardConfigurator;
                oCS.ConfiguratorName = "Service Line";
                oCS.AssemblyName = string.Empty;
                oCS.ClassName = string.Empty;
                oCS.ConfiguratorID = m_gServiceLineID;
                // The entry is added to the result of Clone rather than to the list passed in.
                alConfigurators = alConfigurators.Clone();
                alConfigurators.Add(oCS);
            }

            return alConfigurators;
        }

        /// <summary>
        /// If the user presses yes to get the updated products, we update the product and then 
        /// clean up the UOM. Part numbers changed and UOMs changed would be no fun to continue after an update.
        /// </summary>
        /// <param name="lineItemMasterIDs"></param>
        /// <returns></returns>
        private DialogResult RunUpdatePK(List<Guid> lineItemMasterIDs, 
            bool keepDealerCustomPricing, bool keepCustomerCustomPricing, int alternateCultureID)
        {
            // All work is done by the static UpdatePK routine; this wrapper supplies the quote,
            // AppObject, programming points and this control.
            return UpdatePK.UpdatePKStatic.RunUpdatePK(m_oQuote,
                    lineItemMasterIDs, this.AppObject, this.m_oProgrammingPoints,
                    keepDealerCustomPricing, keepCustomerCustomPricing, false, true, alternateCultureID, this);
        }
        #region Event Handlers for Copy Toolbar Button Menu Items

        /// <summary>
        /// Copy or Copy and Insert menu clicked.
        /// Copies the selected line item, optionally at a chosen line number.
        /// </summary>
        private void tsmiCopyOption_Click(object sender, System.EventArgs e)
        {
            // Stays -1 for a plain copy; only the insert path replaces it with a chosen number.
            int nLineNumberForCopyAndInsert = -1;
            // Insert mode is recognised by comparing the clicked item's text with
            // tsmiCopyAndInsert's text.
            bool fInsert = ((ToolStripItem)sender).Text == tsmiCopyAndInsert.Text;
            bool fReadyForNumberSelection = true;

            clsLineItemMaster oLIMToCopy = null;
            clsLineItemMaster oLIM = null;

            if (fInsert)
            {
                oLIMToCopy = FindSelectedLIM();

                FormCopyAndInsertAtLineNumber frmCopyAndInsertAtLine = new FormCopyAndInsertAtLineNumber(AppConfig);
                if (AppConfig.MaximumMasterLineNumber <= 0 || AppConfig.MaximumMasterLineNumber >= oLIMToCopy.Number + 1)
                {
                    frmCopyAndInsertAtLine.CopyLineNewNumber = oLIMToCopy.Number + 1;
                }
                
                // A cancel stops the copy, though the number is still read from the form.
                if (frmCopyAndInsertAtLine.ShowDialog() != DialogResult.OK)
                {
                    fReadyForNumberSelection = false;
                }
                
                nLineNumberForCopyAndInsert = frmCopyAndInsertAtLine.CopyLineNewNumber;
            }

            if (fReadyForNumberSelection)
            {
                // oLIM is passed by ref, so CopyItemAction can hand back the master it worked
                // with.
                CopyItemAction(fInsert, nLineNumberForCopyAndInsert, ref oLIM);
            }
        }

        /// <summary>
        /// Returns null when the user cancels the choice dialog, leaving the master and its lines
        /// unchanged; otherwise applies and returns the chosen option.
        /// </summary>
        private IndependentPricingOptions? CheckResetVendorIndependentPricing(clsLineItemMaster lim)
        {
            var resetVendorPricingOption = IndependentPricingOptions.NoChangesToNeither;
            var resetVendorPricingPref = this.AppObject.User.ApplicationPreferences.ResetVendorPricingPref;

            // A saved ResetVendorPricingPref skips the dialog and is used as it stands.
            if (resetVendorPricingPref.HasValue)
            {
                resetVendorPricingPref = this.AppObject.User.ApplicationPreferences.ResetVendorPricingPref;
                resetVendorPricingOption = resetVendorPricingPref.Value;
            }
            else
            {
                FormVendorIndependentPricingReset frmResetPricingOption = new FormVendorIndependentPricingReset();
                frmResetPricingOption.Initialize(AppObject.AppConfig.SystemNameCustomerPriceSingular);
                if (frmResetPricingOption.ShowDialog() == DialogResult.OK)
                {
                    resetVendorPricingOption = frmResetPricingOption.SelectedOption;
                }
                else
                {
                    return null;
                }
            }

            // Only NoChangesToNeither also clears vendor-independent pricing on the master itself.
            if (resetVendorPricingOption == IndependentPricingOptions.NoChangesToNeither)
            {
                lim.VendorIndependentPricing = false;
            }

            // Every line in the master gets the chosen option's flags.
            foreach (clsLineItem li in lim)
            {
                switch (resetVendorPricingOption)
                {
                    case IndependentPricingOptions.NoChangesToNeither:
                        li.IndependentCustomerPrice = false;
                        li.CustomerListPriceLocked = false;
                        break;
                    // Locks the customer list price, taking the dealer price under Markup and the
                    // list price under List; for other markup types the price is locked without
                    // being changed.
                    case IndependentPricingOptions.UpdateBothPricesToList:
                        li.IndependentCustomerPrice = true;
                        li.CustomerListPriceLocked = true;
                        if (m_oQuote.MarkupType == MarkupTypes.Markup)
                        {
                            li.CustomerListPrice = li.DealerPrice;
                        }
                        else if (m_oQuote.MarkupType == MarkupTypes.List)
                        {
                            li.CustomerListPrice = li.ListPrice;
                        }
                        break;
                    // Clears the same line flags as NoChangesToNeither, but leaves the master's
                    // VendorIndependentPricing as it was.
                    case IndependentPricingOptions.UpdateCustomerPriceToList:
                        li.IndependentCustomerPrice = false;
                        li.CustomerListPriceLocked = false;
                        break;
                    default:
                        break;
                }
            }

            return resetVendorPricingOption;
        }
                      

        private void CloseQuoteOpenProgressDialog()
        {
            // Does nothing when no quote-open progress dialog callback is held.
            if (m_oQuoteOpenProgressDialogCallback != null)
            {
                m_oQuoteOpenProgressDialogCallback.TerminateWithoutDelegate();
            }
        }

        private void SaveFavorite(clsLineItemMaster LIM)
        {
            // Saving a favorite needs the network; offline the user gets a message and nothing is
            // saved.
            if (AppObject.NetworkIsAvailable)
            {
                // The client name is looked up through DataAccess at save time and stored on the
                // favorite along with user, client and master.
                Favorite favorite = new Favorite { UserID = AppObject.User.UserID, ClientID = m_oQuote.ClientID, ClientName = AppObject.DataAccess.GetClientName(m_oQuote.ClientID), LineItemMaster = LIM };

                // The using block disposes the favorites window once its modal dialog closes.
                using (FavoritesWindows frmFavorite = new FavoritesWindows(AppObject, m_oProgrammingPoints, this.ParentForm))
                {
                    frmFavorite.InitializedSaveFavorite(favorite);
                    // Parents the WPF window to the WinForms form so it opens as that form's modal
                    // child.
                    UIHelper.SetWPFWindowWithWinFormsParentWindow(frmFavorite, this.ParentForm);
                    frmFavorite.ShowDialog();
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show(
                    CenterpointQuoteControlsResources.Strings.NetworkConnectionUnavailable,
                    AppObject.AppConfig.MyFavoritesNameSingular,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Hand);
            }
        }

        private void saveAsFavoriteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            clsLineItemMaster oLIM = FindSelectedLIM();

            SaveFavorite(oLIM);
        }

        /// <summary>
        /// Each performance helper below writes nothing when no static performance-data object is
        /// present.
        /// </summary>
        private static bool hasAddPerformanceDataObject()
        {
            return AddPerformanceDataStatic.AddPerformanceDataObject != null;
        }

        private static void ProcessInsertPerformanceRecordOperationTotals(ConfiguratorStruct oCS,
            OperationType operationType, int? BrandID)
        {
            // A null configurator struct skips the record.
            if (oCS != null)
            {
                InsertPerformanceRecordOperationTotalsLineCreated(
                    (ConfiguratorTypes)oCS.ConfiguratorType,
                    operationType,
                    BrandID);
            }
        }

        private static void InsertPerformanceRecordOperationTotalsLineCreated(ConfiguratorTypes ct,
            OperationType operationType, int? BrandID)
        {
            if (hasAddPerformanceDataObject())
            {
                // Records one line-created total for the configurator type and brand; the
                // remaining arguments are fixed.
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(
                    operationType, true, ct, null, false, string.Empty, BrandID);
            }
        }

        private static void ProcessInsertPerformanceRecordTimed(ConfiguratorStruct oCS,
            TimedInfoOperation timedInfoOperation, DateTime dtBeforeOperation, int? BrandID)
        {
            // As above, a null configurator struct means no record.
            if (oCS != null)
            {
                InsertPerformanceRecordTimed((ConfiguratorTypes)oCS.ConfiguratorType,
                        timedInfoOperation, dtBeforeOperation, BrandID);
            }
        }

        private static void InsertPerformanceRecordTimed(ConfiguratorTypes ct,
            TimedInfoOperation timedInfoOperation, DateTime dtBeforeOperation, int? BrandID)
        {
            if (hasAddPerformanceDataObject())
            {
                // The timed span runs from dtBeforeOperation to the current time.
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(
                    dtBeforeOperation,
                    DateTime.Now,
                    timedInfoOperation,
                    true,
                    ct, false, BrandID);
            }
        }

        /// <summary>
        /// This method returns a list of selected LineItemMasters. Each LineItemMaster
        /// represented in the selected lines of the line item control is added once.
        /// </summary>
        /// <returns></returns>
        public List<clsLineItemMaster> GetSelectedLines()
        {
            // Duplicates are dropped with List.Contains, so first-seen order is kept and equality
            // follows the master type's Equals.
            List<clsLineItemMaster> selectedLineItemMasters = new List<clsLineItemMaster>();
            foreach (var selectedLIDD in wpfLineItemControl.LineItemContainer.GetSelectedLines())
            {
                if (!selectedLineItemMasters.Contains(selectedLIDD.LineItemMaster))
                {
                    selectedLineItemMasters.Add(selectedLIDD.LineItemMaster);
                }
            }
            return selectedLineItemMasters;
        }

        #endregion

        #region Context Menu

        private void saveToQuotePreferencesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            clsLineItemMaster oLIM = FindSelectedLIM();

            ProgrammingPoints.SaveToQuotePreferencesParameters programmingPointParameters =
                new ProgrammingPoints.SaveToQuotePreferencesParameters(
                    AppObject, m_oQuote, oLIM);

            // Saving is handed entirely to the programming point with the selected master and
            // quote.
            m_oProgrammingPoints.SaveToQuotePreferences(programmingPointParameters);
        }

        private void contextMenuStripFavorite_Opened(object sender, EventArgs e)
        {
            clsLineItemMaster oLIM = FindSelectedLIM();

            ProgrammingPoints.SaveToQuotePreferencesParameters programmingPointParameters =
                new ProgrammingPoints.SaveToQuotePreferencesParameters(
                    AppObject, m_oQuote, oLIM);

            // Built with the same parameters as the save handler, so the item's enabled state is
            // decided for the same master it would act on.
            this.saveToQuotePreferencesToolStripMenuItem.Enabled = m_oProgrammingPoints.IsEnableSaveToQuotePreferences(
                programmingPointParameters);
        }

        #endregion
    }

    public static class CenterPointQuoteControlsImages
    {
        /// <summary>
        /// Expression-bodied, so each access calls the resource getter again instead of returning a
        /// stored image.
        /// </summary>
        public static Image TouchQuoteAssessmentsIcon => Properties.Resources.XPTouchQuote;
    }
}
