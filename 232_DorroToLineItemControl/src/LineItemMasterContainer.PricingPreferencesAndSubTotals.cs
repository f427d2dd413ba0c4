/*
 * Handles the pricing side of the line item container. It checks requested markup changes against
 * allowed ranges and writes changed pricing values into the quote's preferences. It also works out
 * subtotals for a multi-line selection on a BackgroundWorker, and lays out the top and bottom
 * panels from flags, preferences and permissions. Finally, it switches between the standard quote
 * view and a purchase-order control that is loaded by reflection. A selection change flows through
 * CalculateAndDisplaySubTotals to m_oSubTotalsWorker_DoWork, which stores results in
 * m_oQuoteSubTotals and m_fSubtotalExtendedQty. m_oSubTotalsWorker_RunWorkerCompleted then reads
 * those fields on the UI thread. SetupBackgroundWorker must wire the worker before any selection
 * starts a run.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Xml;
using System.Xml.Schema;
using System.Windows.Forms;
using System.IO;

using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;

namespace DorroTo.LineItemControl
{
    public partial class LineItemMasterContainer : UserControl
    {

        // Set when a new selection arrives while the subtotal worker is still running.
        private bool m_bSubTotalsRecalcPending = false;

        #region Public Methods
        /// <summary>
        /// Asks the pricing worksheet to build a PriceChanges. Only when BuildPriceChanges returns
        /// true is the private overload applied, so a false result leaves the quote preferences
        /// untouched.
        /// </summary>
        public void UpdateQuotePricingPreferences()
        {
            PriceChanges oPriceChanges;

            if (pricingWorksheetControl.BuildPriceChanges(out oPriceChanges))
            {
                UpdateQuotePricingPreferences(oPriceChanges);
            }
        }

        /// <summary>
        /// Each icon is loaded only while its field is still null and the file exists, so repeated
        /// calls do not reload it. A missing file leaves the field null, and DrawPictures then
        /// assigns that null image. The path is joined by plain concatenation, so m_sImagesDir must
        /// already end with a directory separator.
        /// </summary>
        private void InitializePictures()
        {
            if (m_imageEye == null && File.Exists(m_sImagesDir + "XPPricing.ico"))
            {
                m_imageEye = Image.FromFile(m_sImagesDir + "XPPricing.ico");
            }
            if (m_imageX == null && File.Exists(m_sImagesDir + "XPNoPricing.ico"))
            {
                m_imageX = Image.FromFile(m_sImagesDir + "XPNoPricing.ico");
            }
        }
        
        
        /// <summary>
        /// Does post line-item-master .AddLinesToMaster() actions.
        /// </summary>
        /// <param name="lineItemMaster"></param>
        public void AfterUpdateQuotePricingPreferences(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster)
        {
            pricingWorksheetControl.AfterUpdateQuotePricingPreferences(lineItemMaster);
        }
        
        /// <summary>
        /// Sets up and configures the BackgroundWorker to calculate the Sub-Total value.
        /// </summary>
        private void SetupBackgroundWorker()
        {
            // Subtotal:
            m_oSubTotalsWorker.WorkerSupportsCancellation = true;
            // DoWork runs on a thread-pool thread, and RunWorkerCompleted comes back on the UI
            // thread when the run is started from it. Calling this method twice would attach each
            // handler twice, and each run would then do its work twice.
            m_oSubTotalsWorker.DoWork += new DoWorkEventHandler(m_oSubTotalsWorker_DoWork);
            m_oSubTotalsWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(m_oSubTotalsWorker_RunWorkerCompleted);
        }

        /// <summary>
        /// Unwire all events from the background worker.
        /// </summary>
        private void UnwireBackgroundWorker()
        {
            // Subtotal:
            if (m_oSubTotalsWorker != null)
            {
                // Removing a handler that was never attached is a no-op in C#, so this is harmless
                // even if SetupBackgroundWorker did not run. Each call removes one attachment of
                // each handler.
                m_oSubTotalsWorker.DoWork -= m_oSubTotalsWorker_DoWork;
                m_oSubTotalsWorker.RunWorkerCompleted -= m_oSubTotalsWorker_RunWorkerCompleted;
            }
        }

        /// <summary>
        /// Loads the PO Control and sets up initial configuration.
        /// </summary>
        /// <param name="assemblyName">Name of the purchasing assembly.</param>
        /// <param name="className">Name of the purchasing class.</param>
        private void LoadPOControl(string assemblyName, string className, string assemblyPath)
        {
            // The control is created once and reused on later calls. CreatePOControl leaves it
            // null when either name is empty, so the next block is skipped in that case.
            if (this.lineItemControlPOControl == null)
            {
                CreatePOControl(assemblyName, className, assemblyPath);
            }

            if (this.lineItemControlPOControl != null)
            {
                // The control is added hidden and fills the host panel. SetLineItemView later
                // makes it visible when the purchase view radio button is checked.
                this.panelLineItemHost.Controls.Add(this.lineItemControlPOControl);

                this.lineItemControlPOControl.Dock = System.Windows.Forms.DockStyle.Fill;
                this.lineItemControlPOControl.Location = new System.Drawing.Point(0, 0);
                this.lineItemControlPOControl.Name = "lineItemControlPO1";
                this.lineItemControlPOControl.Size = new System.Drawing.Size(704, 307);
                this.lineItemControlPOControl.TabIndex = 3;
                this.lineItemControlPOControl.Visible = false;
            }
        }

        /// <summary>
        /// Instantiates the PO Estimation Application, verifies it, and pushes its data into the
        /// embedded PO Control.
        /// </summary>
        /// <param name="assemblyName">Name of the purchasing assembly.</param>
        /// <param name="className">Name of the purchasing class.</param>
        private void CreatePOControl(string assemblyName, string className, string assemblyPath)
        {
            // Both names must be non-null and non-empty. Otherwise nothing is created, and the
            // existing interface and control fields are left as they were.
            if (assemblyName != null && className != null && assemblyName.Length > 0 && className.Length > 0)
            {
                Assembly opossessed = null;
                // Assembly.Load resolves the assembly by its display name and throws if it cannot
                // be found, rather than returning null.
                opossessed = Assembly.Load(assemblyName);

                if (opossessed != null)
                {
                    // CreateInstance is called with ignoreCase set to true and returns null when
                    // no type of that name exists. The cast to IPOControl throws if the created
                    // type does not implement that interface.
                    lineItemControlPOInterface = (IPOControl)opossessed.CreateInstance(className, true);
                }

                // Verify the PO application.
                if (lineItemControlPOInterface == null)
                {
                    // A null instance means the class name was not found in the loaded assembly.
                    // The error text names it as assembly.class.
                    throw new ApplicationException("Could not create PO line item control " + assemblyName + "." + className);
                }

                // Create a casted object that allows the PO Control to be embedded in the visual container.
                lineItemControlPOControl = (System.Windows.Forms.Control)lineItemControlPOInterface;
            }
        }

        /// <summary>
        /// Determines the sizes of the Bottom controls before they
        /// are shown on the main container.
        /// </summary>
        private void ResizeBottomControl()
        {
            
            // When the totals are not shown on the line items tab, the customer groups are hidden.
            // Exactly one of three layouts is then chosen. The container's own Settings flag is
            // checked first, then the user's application preference. Only when neither hides
            // customer pricing is the total group shown.
            if (!this.m_bShowPricingTotalsOnLineItemsTab)
            {
                this.gbxCustomer.Visible = false;
                this.gbCustomerSubTotals.Visible = false;

                if (this.wpfLineItemControl1.LineItemContainer.Settings != null && this.wpfLineItemControl1.LineItemContainer.Settings.HideCustomerPricing)
                {
                    this.gbSubtotalsTotals.Visible = false;
                    this.gbxTotalPrice.Visible = false;
                    this.gbxTotalPrice.Height = 0;
                }
                else if (this.m_oAppObject != null && this.m_oAppObject.User.ApplicationPreferences.HideCustomerPricing)
                {
                    this.gbxTotalPrice.Visible = false;
                    this.gbxTotalPrice.Height = 0;
                    this.gbSubtotalsTotals.Visible = false;
                }
                else
                {
                    this.gbxTotalPrice.Visible = true;
                    this.pnlTotalCustomerPrice.Visible = false;
                    this.gbSubtotalsTotals.Visible = true;
                    // The height comes from the scale factor recorded by ScaleControl, so it
                    // follows the form's scaling rather than a fixed pixel count.
                    this.gbxTotalPrice.Height = UIHelper.ScaleHeight(40, this.m_sFactor);
                }

                
            } // m_bShowPricingTotalsOnLineItemsTab == false

            // The summary height is the total-price group height, plus a 16 pixel margin, plus the
            // subtotals panel only while expanded. For example, a 40 high group and a 100 high
            // subtotals panel give 156 when expanded and 56 when collapsed. With the group hidden
            // at height 0 and the panel collapsed, it gives 16.
            this.m_pnlSummary.Height = gbxTotalPrice.Height + 16 + (this.m_bSubTotalsExpanded ? this.pnlSubTotals.Height : 0);
        }

        protected override void ScaleControl(SizeF factor, BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);
            // Only the factor passed to the latest call is kept, and later ScaleHeight calls in
            // the resize methods use it.
            m_sFactor = factor;
        }
        
        /// <summary>
        /// Determines the sizes of the Top controls before they are shown
        /// on the main container.
        /// </summary>
        private void ResizeTopControl()
        {
            // PO
            if (this.m_bEnablePOFunctionality)
            {
                this.panelTopButtons.Visible = true;
                // The toggle row starts visible at a scaled height of 29. The next check collapses
                // it again when no purchase-view permission exists at all or the quote view is not
                // allowed, since switching then has no second view to offer.
                this.panelTopButtons.Height = UIHelper.ScaleHeight(29, this.m_sFactor);

                if(!(m_bPOViewAllowed || m_bPOViewAllowedLimited || m_bShowPOViewAdmin || m_bShowPOViewImmediate) || !m_bQuoteViewAllowed)
                {
                    this.panelTopButtons.Visible = false;
                    this.panelTopButtons.Height = 0;
                }

                // The quote view is preferred whenever it is allowed. Otherwise the purchase view
                // is chosen when any permission other than m_bPOViewAllowedLimited is set. If
                // neither branch applies, no button is checked here. Changing Checked raises
                // CheckedChanged, which runs SetLineItemView.
                if (this.m_bQuoteViewAllowed)
                {
                    this.radioButtonQuoteView.Checked = true;
                }
                else if (m_bPOViewAllowed || m_bShowPOViewAdmin || m_bShowPOViewImmediate)
                {
                    this.radioButtonPurchaseView.Checked = true;
                }
            }
            else
            {
                // Without PO functionality the quote view is forced and the toggle row takes no
                // space.
                this.radioButtonQuoteView.Checked = true;
                this.panelTopButtons.Visible = false;
                this.panelTopButtons.Height = 0;
            }
        }

        private void ReSizeCustomDealer()
        {
            // The dealer group height builds up from a top margin of 16. Each visible custom text
            // box adds its own height plus 4, and 2 more are added at the end. For example, with
            // freight and tax shown and every box 20 high, the total is 16 + 4 × 24 = 112, and the
            // group becomes 114.
            int iTopValue = 16;

            if (this.m_bShowDealerCustomFreight)
            {
                iTopValue = iTopValue + this.txtTotalDlrSH.Height + 4;

                iTopValue = iTopValue + this.txtTotalDlrH.Height + 4;
            }

            if (this.m_bShowDealerCustomMisc)
            {
                iTopValue = iTopValue + this.txtTotalDlrMiscl.Height + 4;
            }

            if (this.m_bShowDealerCustomTax)
            {
                iTopValue = iTopValue + this.txtTotalDlrTax1.Height + 4;

                iTopValue = iTopValue + this.txtTotalDlrTax2.Height + 4;
            }

            // m_oAppObject must be set before this runs. The group is hidden when the user has
            // this security right, but its height is still assigned below.
            if (this.m_oAppObject.User.ValidateSecurity("HideDealerPricing"))
            {
                this.gbxDealer.Visible = false;
            }

            this.gbxDealer.Height = iTopValue + 2;
        }

        private void DrawPictures()
        {
            // Shows the eye icon while dealer prices are visible and the crossed icon otherwise.
            // Both images come from InitializePictures.
            if (this.m_bShowHideTotalDlrPrice)
            {
                this.pcxShowHideTotalDlrPrice.Image = this.m_imageEye;
            }
            else
            {
                this.pcxShowHideTotalDlrPrice.Image = this.m_imageX;
            }
        }

        /// <summary>
        /// Returns false when the given masters hold no line items at all, even if no markup was
        /// requested. Otherwise it starts as true and turns false if either range check fails. Both
        /// checks run, so the user can see two messages in a row. The min and max values filled in
        /// by each check are shown in its message.
        /// </summary>
        public bool CheckMarginsValid(LineItemMasterList alLinesToUpdate, PriceChanges oPriceChanges)
        {
            bool bValid = false;
            float fMarginRangeMin = 0f;
            float fMarginRangeMax = 0f;
            float fMarginPctRangeMin = 0f;
            float fMarginPctRangeMax = 0f;

            // Grab the selected lines.
            List<IPriceFields> oLinesToUpdate = new List<IPriceFields>();

            // Line items of every master are flattened into one list so that the range checks see
            // each priced line.
            foreach (clsLineItemMaster master in alLinesToUpdate)
            {
                foreach (clsLineItem oLI in master.LineItems)
                {
                    // Grab each line item in the lineitemmaster:
                    oLinesToUpdate.Add(oLI);
                }
            }

            // Make sure some lines are selected to price.
            if (oLinesToUpdate.Count > 0)
            {
                bValid = true;

                string sMarkupAbbrev = this.m_oAppObject.AppConfig.SystemNameCustomerPriceSingular;
                // True for a SalePrice markup type, or for a two-step quote whose markup type is
                // not Discount, or when discount type is not allowed for two-step quotes. For
                // example, a two-step quote with a Discount markup and that option enabled gives
                // false. The value picks markup or discount wording in the messages and is also
                // passed into both range checks.
                bool AllowTwoStepDiscount = (m_oQuote.MarkupType == MarkupTypes.SalePrice) || ((m_oQuote.QuoteType == QuoteTypes.TwoStep) && (m_oQuote.MarkupType != MarkupTypes.Discount || Pricing.AllowDiscountTypeForTwoStepQuotes == false));

                // Only an amount actually supplied in PriceChanges is range-checked. A null amount
                // skips this check.
                if (oPriceChanges.MarkupAmt != null)
                {
                    if (!ParadigmPlus.PricingShared.CheckMarginAmtRange(m_oQuote.ClientID, m_oQuote.TwoStepCompanyID, oPriceChanges.MarkupAmt.Value,
                        out fMarginRangeMin, out fMarginRangeMax, m_oAppObject.DataAccess, oLinesToUpdate, true, AllowTwoStepDiscount))
                    {
                        if (AllowTwoStepDiscount)
                        {
                            MessageBox.Show(LineItemControlResources.Strings.The + sMarkupAbbrev + LineItemControlResources.Strings.MarkupAmountMustBeBetween + fMarginRangeMin.ToString() + " and $" + fMarginRangeMax.ToString() + ".", LineItemControlResources.Strings.MarkupRangeExceeded, MessageBoxButtons.OK);
                        }
                        else
                        {
                            ZALDETIABox.Show(LineItemControlResources.Strings.The + sMarkupAbbrev + LineItemControlResources.Strings.DiscountAmountMustBeBetween + fMarginRangeMin.ToString() + " and $" + fMarginRangeMax.ToString() + ".", LineItemControlResources.Strings.DiscountRangeExceeded, MessageBoxButtons.OK);
                        }
                        bValid = false;
                    }
                }

                // The percentage is checked on its own, with separate min and max values, so an
                // amount and a percentage in the same change are each validated.
                if (oPriceChanges.MarkupPercentage != null)
                {
                    if (!ParadigmPlus.PricingShared.CheckMarginPctRange(m_oQuote.ClientID, m_oQuote.TwoStepCompanyID, oPriceChanges.MarkupPercentage.Value,
                        out fMarginPctRangeMin, out fMarginPctRangeMax, m_oAppObject.DataAccess, oLinesToUpdate, true, AllowTwoStepDiscount))
                    {
                        if (AllowTwoStepDiscount)
                        {
                            ZALDETIABox.Show(LineItemControlResources.Strings.The + sMarkupAbbrev + LineItemControlResources.Strings.MarkupPercentageMustBeBetween + fMarginPctRangeMin.ToString() + "%" + LineItemControlResources.Strings.And + fMarginPctRangeMax.ToString() + "%.", LineItemControlResources.Strings.MarkupRangeExceeded, MessageBoxButtons.OK);
                        }
                        else
                        {
                            ZALDETIABox.Show(LineItemControlResources.Strings.The + sMarkupAbbrev + LineItemControlResources.Strings.DiscountPercentageMustBeBetween + fMarginPctRangeMin.ToString() + "%" + LineItemControlResources.Strings.And + fMarginPctRangeMax.ToString() + "%.", LineItemControlResources.Strings.DiscountRangeExceeded, MessageBoxButtons.OK);
                        }
                        bValid = false;
                    }
                }
            }

            return bValid;
        }

        /// <summary>
        /// Update the quote pricing preferences on the quotehedaer if necessary.
        /// </summary>
        /// <param name="oPriceChanges">A PriceChanges object that contians data about what needs updating.</param>
        private void UpdateQuotePricingPreferences(PriceChanges oPriceChanges)
        {
            // Initialize and grab the current margins and freight preferences.
            QuotingPreferences quotePrefs = QuotePreferencesHelper.GetCurrentQuotePreferences(m_oQuote);
            // The profile is read before any edits so that its markup type can be compared with
            // the quote's at the end.
            PricingProfile oPricingProfile = (PricingProfile)m_oQuote.PricingProfile;

            // The preferences are saved only when this flag is set. A PriceChanges with every
            // field null, or with values equal to the current ones, writes nothing.
            bool bPreferenceChanged = false;

            // Now check to see if we need to change them.
            if (oPriceChanges.MarkupAmt != null)
            {
                // We need the non-null part of the nullable datatype (singleN).
                if (oPriceChanges.MarkupAmt.Value != quotePrefs.MarginAmt)
                {
                    // Each field follows the same rule. A null in PriceChanges means leave the
                    // value as it is, and a supplied value replaces the current one only when it
                    // differs.
                    quotePrefs.MarginAmt = oPriceChanges.MarkupAmt.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.MarkupPercentage != null)
            {
                // We need the non-null part of the nullable datatype (singleN).                
                if (oPriceChanges.MarkupPercentage.Value != quotePrefs.MarginPct)
                {
                    quotePrefs.MarginPct = oPriceChanges.MarkupPercentage.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }
                        
            // Now check to see if we need to change them.
            if (oPriceChanges.FreightAmt != null)
            {
                // We need the non-null part of the nullable datatype (singleN).
                
                if (oPriceChanges.FreightAmt.Value != quotePrefs.FreightAmt)
                {
                    // The amount is compared in its PriceChanges type and stored after
                    // Convert.ToSingle. Labor amount below is handled the same way.
                    quotePrefs.FreightAmt = Convert.ToSingle(oPriceChanges.FreightAmt.Value);
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.FreightTaxable != null)
            {
                // We need the non-null part of the nullable datatype (boolN).                
                if (oPriceChanges.FreightTaxable.Value != quotePrefs.FreightTaxable)
                {
                    // Taxable flags follow the same rule with a nullable bool. A supplied false
                    // still overwrites a current true.
                    quotePrefs.FreightTaxable = oPriceChanges.FreightTaxable.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.FreightPct != null)
            {
                // We need the non-null part of the nullable datatype (singleN).                
                if (oPriceChanges.FreightPct.Value != quotePrefs.FreightPct)
                {
                    quotePrefs.FreightPct = oPriceChanges.FreightPct.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.LaborAmt != null)
            {
                // We need the non-null part of the nullable datatype (singleN).
                if (oPriceChanges.LaborAmt.Value != quotePrefs.LaborAmt)
                {
                    quotePrefs.LaborAmt = Convert.ToSingle(oPriceChanges.LaborAmt.Value);
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.LaborTaxable != null)
            {
                // We need the non-null part of the nullable datatype (boolN).
                if (oPriceChanges.LaborTaxable.Value != quotePrefs.LaborTaxable)
                {
                    quotePrefs.LaborTaxable = oPriceChanges.LaborTaxable.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.LaborPct != null)
            {
                // We need the non-null part of the nullable datatype (singleN).
                if (oPriceChanges.LaborPct.Value != quotePrefs.LaborPct)
                {
                    quotePrefs.LaborPct = oPriceChanges.LaborPct.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.TwoStepMarkupAmt != null)
            {
                // We need the non-null part of the nullable datatype (decimalN).
                if (oPriceChanges.TwoStepMarkupAmt.Value != quotePrefs.TwoStepMarkupAmt)
                {
                    // Two-step markup amount and percentage are written to their own preference
                    // fields, separate from the normal margin amount and percentage.
                    quotePrefs.TwoStepMarkupAmt = oPriceChanges.TwoStepMarkupAmt.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.TwoStepMarkupPercentage != null)
            {
                // We need the non-null part of the nullable datatype (singleN).
                if (oPriceChanges.TwoStepMarkupPercentage.Value != quotePrefs.TwoStepMarkupPct)
                {
                    quotePrefs.TwoStepMarkupPct = oPriceChanges.TwoStepMarkupPercentage.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.Tax1 != null)
            {
                // We need the non-null part of the nullable datatype (decimalN).
                if (oPriceChanges.Tax1.Value != quotePrefs.Tax1)
                {
                    // Tax1 and Tax2 are updated independently, so supplying only one leaves the
                    // other unchanged.
                    quotePrefs.Tax1 = oPriceChanges.Tax1.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // Now check to see if we need to change them.
            if (oPriceChanges.Tax2 != null)
            {
                // We need the non-null part of the nullable datatype (decimalN).
                if (oPriceChanges.Tax2.Value != quotePrefs.Tax2)
                {
                    quotePrefs.Tax2 = oPriceChanges.Tax2.Value;
                    // Mark it as having changed.
                    bPreferenceChanged = true;
                }
            }

            // A profile whose markup type no longer matches the quote's is dropped by passing
            // null. This forces a save even when no other field changed.
            if (m_oQuote.PricingProfile != null)
            {
                if (oPricingProfile.MarkupType != m_oQuote.MarkupType)
                {
                    oPricingProfile = null;
                    bPreferenceChanged = true;
                }
            }

            if (bPreferenceChanged)
            {
                // Writes the merged preferences and the profile, possibly null, back into the
                // quote through the helper.
                QuotePreferencesHelper.SetQuotePreferencesXml(this.m_oQuote, quotePrefs, oPricingProfile);
            }
        }

        #endregion

        #region Event handlers
        private void pnlExpander_Resize(object sender, EventArgs e)
        {
        }

        // CTR-2 - Calculate Customer Pricing.
        private void buttonCustomerQuoteDiscounts_Click(object sender, System.EventArgs e)
        {
            // This event and the ones in the next handlers are raised only when something is
            // subscribed. The sender is this container and the args are empty.
            if (this.QuoteDiscountCtrPrice != null)
            {                    
                this.QuoteDiscountCtrPrice(this, new EventArgs());
            }
        }

        // CTR-1 - Calculate Dealer Pricing.
        private void buttonDealerQuoteDiscounts_Click(object sender, System.EventArgs e)
        {
            if (this.QuoteDiscountDlrPrice != null)
            {
                this.QuoteDiscountDlrPrice(this, new EventArgs());
            }
        }

        private void OnClick_TotalDealerPrice(object sender, System.EventArgs e)
        {
            // The total dealer, total customer, cash deposit and calculate cost clicks each do
            // nothing but forward to their matching event.
            if (this.TotalDlrCustomPrice != null)
            {
                this.TotalDlrCustomPrice(this, new EventArgs());
            }
        }

        private void OnClick_TotalCustomerPrice(object sender, System.EventArgs e)
        {
            if (this.TotalCtrCustomPrice != null)
            {
                this.TotalCtrCustomPrice(this, new EventArgs());
            }
        }

        private void OnClick_CashDeposit(object sender, System.EventArgs e)
        {
            if (this.CashDeposit != null)
            {
                this.CashDeposit(this, new EventArgs());
            }
        }

        private void OnClick_CalculateCost(object sender, System.EventArgs e)
        {
            if (this.CalculateCost != null)
            {
                this.CalculateCost(this, new EventArgs());
            }
        }

        private void OnLineItemSelected(clsLineItemMaster lineitemMaster, clsLineItem lineItem)
        {
            // The pricing worksheet is disabled whenever more than one line is selected. With zero
            // or one line it stays enabled, so two selected lines disable it and one re-enables
            // it.
            var selectedIDs = wpfLineItemControl1.LineItemContainer.SelectedLineItemIDs;
            
            pricingWorksheetControl.Enabled = selectedIDs.Count > 1 ? false : true;

            // Subtotals are recalculated on selection only when this option is on. Otherwise the
            // subtotal panel keeps whatever it last showed.
            if (m_bRunPricingOnSelectionChange)
            {
                CalculateAndDisplaySubTotals();
            }
        }

        private void CalculateAndDisplaySubTotals()
        {
            var selectedIDs = wpfLineItemControl1.LineItemContainer.SelectedLineItemIDs;

            // Stop the worker if its running if another line item was arleady selected previously
            if (m_oSubTotalsWorker.IsBusy)
            {
                // CancelAsync only requests a stop, which DoWork notices at its next
                // CancellationPending check. IsBusy stays true until the completed handler runs,
                // so the branch below sets the pending flag instead of starting a second run.
                // Starting a second run would throw while the worker is busy.
                m_oSubTotalsWorker.CancelAsync();
            }


                // Yes, I wanted to get Attribute Pricing to screen when this preference
                // is enabled. This will basically get Attribute Pricing from the Quote Header,
                // which would have only been saved when the Quote Header is saved.
                if(this.m_oAppObject.AppConfig.AllowQtyDiscounts && !string.IsNullOrEmpty(this.m_oQuote.QuoteHeader.QuoteHeaderXML))
                {
                    XmlDocument quoteXML = new XmlDocument();
                    quoteXML.LoadXml(this.m_oQuote.QuoteHeader.QuoteHeaderXML);
                    // The path is evaluated relative to the document element, so the header XML
                    // must have this nesting under its root.
                    XmlNode attribute = quoteXML.DocumentElement.SelectSingleNode("QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader/AttributePricing");

                    if(attribute != null && attribute.InnerText.Length > 0)
                    {
                        bool.TryParse(attribute.InnerText, out m_bAttributePricingSelected);
                    }
                }


                // Subtotals are only calculated for a multi-line selection. Selecting one line or
                // none collapses the subtotal panel instead.
                if (selectedIDs.Count > 1)
                {
                    if (m_oSubTotalsWorker.IsBusy)
                    {
                        // A run is still going, or is still winding down after the cancel above.
                        // The completed handler sees this flag and restarts with the current
                        // selection.
                        m_bSubTotalsRecalcPending = true;
                    }
                    else
                    {
                        // The selection is passed as the worker argument, and DoWork casts it back
                        // to List<Guid>.
                        m_oSubTotalsWorker.RunWorkerAsync(selectedIDs);
                    }
                }
                else
                {

                    // Collapsing happens only when the panel was expanded, and ResizeBottomControl
                    // then drops the subtotals height from the summary.
                    if (m_bSubTotalsExpanded)
                    {
                        m_bSubTotalsExpanded = false;
                        this.pnlSubTotals.Visible = false;
                        this.ResizeBottomControl();
                    }
                }
        }

        /// <summary>
        /// Checks CancellationPending between each step, so a newer selection stops stale work
        /// early and the run ends with e.Cancel set. Every master whose ID is not in the selection
        /// goes into the exclusion list, so GetQuoteTotals totals only the selected ones. Results
        /// go into fields rather than e.Result, and the completed handler reads them from there.
        /// </summary>
        private void m_oSubTotalsWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // Selected know we have >1, cancel if we should need to.
            if (m_oSubTotalsWorker.CancellationPending == true)
            {
                e.Cancel = true;
                return;
            }

            // Get the selected rows' ID's
            List<Guid> selectedIDs = (List<Guid>)e.Argument;

            if (m_oSubTotalsWorker.CancellationPending == true)
            {
                e.Cancel = true;
                return;
            }

            // Gather board parameters
            var param = m_oAppObject.GetQuotePricingParams(m_oQuote);
            if (m_oSubTotalsWorker.CancellationPending == true)
            {
                e.Cancel = true;
                return;
            }
            // A fresh exclusion list is used for each run, so masters excluded in an earlier run
            // do not carry over.
            param.ExludedLIMList = new List<Guid>();

            // The shared Pricing.BackgroundWorkerEventArgs is set for the duration of the totals
            // call. Each return after this point clears it again.
            Pricing.BackgroundWorkerEventArgs = e;

            if (m_oSubTotalsWorker.CancellationPending == true)
            {
                e.Cancel = true;
                Pricing.BackgroundWorkerEventArgs = null;
                return;
            }

            foreach (clsLineItemMaster line in m_oQuote.LineItemMasters)
            {
                if (m_oSubTotalsWorker.CancellationPending == true)
                {
                    e.Cancel = true;
                    Pricing.BackgroundWorkerEventArgs = null;
                    return;
                }

                // IDs from the selection are matched against each master's LineItemMasterID. The
                // Contains check keeps a repeated master ID from being added twice.
                if (!selectedIDs.Contains(line.LineItemMasterID))
                {
                    if (!param.ExludedLIMList.Contains(line.LineItemMasterID))
                    {
                        param.ExludedLIMList.Add(line.LineItemMasterID);
                    }
                }
            }

            // Calculate the subtotals based on the selected line items
            m_oQuoteSubTotals = Pricing.GetQuoteTotals(m_oQuote, param);
            Pricing.BackgroundWorkerEventArgs = null;
            
            if (m_oSubTotalsWorker.CancellationPending == true)
            {
                e.Cancel = true;
                return;
            }

            int loopIter = m_oQuote.LineItemMasterCount();

            // The quantity is reset each run and summed from the last master back to the first.
            // For example, masters with quantities 2, 5 and 3, where the first and third are
            // selected, give 5.
            m_fSubtotalExtendedQty = 0;

            // Calculate the Total Extended Qty
            for (; !m_oSubTotalsWorker.CancellationPending && loopIter > 0; loopIter--)
            {
                clsLineItemMaster lineMaster = m_oQuote.LineItemMasters[loopIter - 1];
                if (selectedIDs.Contains(lineMaster.LineItemMasterID))
                {
                    // Calculate Base Qty
                    m_fSubtotalExtendedQty += lineMaster.Quantity;
                }
            }

            // A cancel during the quantity loop stops it early with a partial sum. Setting
            // e.Cancel here keeps that partial value from being displayed.
            if (m_oSubTotalsWorker.CancellationPending == true)
            {
                e.Cancel = true;
                return;
            }
        }

        /// <summary>
        /// Runs on the UI thread. When a newer selection arrived during the run, the subtotals are
        /// calculated again for it and this run's results are not shown. A cancelled run leaves
        /// the previous display unchanged.
        /// </summary>
        private void m_oSubTotalsWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // The pending flag is cleared before restarting. The worker is no longer busy inside
            // this handler, so CalculateAndDisplaySubTotals can start a fresh run for the newest
            // selection.
            if (m_bSubTotalsRecalcPending)
            {
                m_bSubTotalsRecalcPending = false;
                CalculateAndDisplaySubTotals();
                return;
            }

            if (e.Cancelled == false)
            {
                this.txtSubQty.Text = m_fSubtotalExtendedQty.ToString();
                // Shows the selected count over the total line count, such as "3/12" for three of
                // twelve. Both counts are read now, not when the run started.
                this.txtSubQtyOfTotalQty.Text = wpfLineItemControl1.LineItemContainer.SelectedLineItemIDs.Count.ToString() + "/" + wpfLineItemControl1.LineItemContainer.LineItemCollection.Count.ToString();

                        // Display the pcing with the parameters
                        PricingDisplayControlParameters parms = new PricingDisplayControlParameters(this.m_oAppObject, this.m_oQuote)
                        {
                            IntendedPriceToDisplay = this.m_oQuoteSubTotals.CustomerSubTotalExtended.ToString("C"),
                            LineItem = null,
                            LineItemMaster = null,
                            PricingDisplayLocation = PricingDisplayLocations.TotalsPanel,
                            PricingDisplayType = PricingDisplayTypes.CustomerSubTotalExtPrice
                        };

                        // Each of the six values below follows the same pattern. The intended text
                        // is the amount formatted as currency for the current culture. A
                        // programming point may replace it by returning true and filling
                        // OveriddenPriceToDisplay. The same parms object is reused, with only the
                        // display type and intended text changed, and overriden is reset to false
                        // before each call.
                        bool overriden = false;
                        if (m_oProgrammingPoints != null)
                        {
                            overriden = m_oProgrammingPoints.OverridePricingDisplay(parms);
                        }
                        this.txtSubSubTotalCustomerPrice.Text = overriden ? parms.OveriddenPriceToDisplay : parms.IntendedPriceToDisplay;

                        // The dealer subtotal goes through the same override check under its own
                        // display type.
                        parms.PricingDisplayType = PricingDisplayTypes.DealerSubTotalPrice;
                        parms.IntendedPriceToDisplay = this.m_oQuoteSubTotals.DealerSubTotal.ToString("C");

                        overriden = false;
                        if (m_oProgrammingPoints != null)
                        {
                            overriden = m_oProgrammingPoints.OverridePricingDisplay(parms);
                        }
                        this.txtSubSubTotalDealerPrice.Text = overriden ? parms.OveriddenPriceToDisplay : parms.IntendedPriceToDisplay;

                        // The manufacturer price is shown in txtSubTotalManufacturerPrice. The
                        // customer and dealer values above go to the txtSubSubTotal fields.
                        parms.PricingDisplayType = PricingDisplayTypes.SubTotalManufacturerPrice;
                        parms.IntendedPriceToDisplay = this.m_oQuoteSubTotals.TotalManufacturerPrice.ToString("C");
                        overriden = false;
                        if (m_oProgrammingPoints != null)
                        {
                            overriden = m_oProgrammingPoints.OverridePricingDisplay(parms);
                        }
                        txtSubTotalManufacturerPrice.Text = overriden ? parms.OveriddenPriceToDisplay : parms.IntendedPriceToDisplay;


                        // Freight, labor and sales tax each use a customer-side display type.
                        // Their values come from the same subtotal result.
                        parms.PricingDisplayType = PricingDisplayTypes.TotalFreightSubCust;
                        parms.IntendedPriceToDisplay = this.m_oQuoteSubTotals.CustomerTotalFreightCharge.ToString("C");

                        overriden = false;
                        if (m_oProgrammingPoints != null)
                        {
                            overriden = m_oProgrammingPoints.OverridePricingDisplay(parms);
                        }
                        this.txtTotalFreightSubCust.Text = overriden ? parms.OveriddenPriceToDisplay : parms.IntendedPriceToDisplay;

                        parms.PricingDisplayType = PricingDisplayTypes.TotalLaborSubCust;
                        parms.IntendedPriceToDisplay = this.m_oQuoteSubTotals.CustomerTotalLaborCharge.ToString("C");

                        overriden = false;
                        if (m_oProgrammingPoints != null)
                        {
                            overriden = m_oProgrammingPoints.OverridePricingDisplay(parms);
                        }
                        this.txtTotalLaborSubCust.Text = overriden ? parms.OveriddenPriceToDisplay : parms.IntendedPriceToDisplay;

                        parms.PricingDisplayType = PricingDisplayTypes.TotalTaxSubCust;
                        parms.IntendedPriceToDisplay = this.m_oQuoteSubTotals.CustomerTotalSalesTax.ToString("C");

                        overriden = false;
                        if (m_oProgrammingPoints != null)
                        {
                            overriden = m_oProgrammingPoints.OverridePricingDisplay(parms);
                        }
                        this.txtTotalTaxSubCust.Text = overriden ? parms.OveriddenPriceToDisplay : parms.IntendedPriceToDisplay;

                // Show attribute pricing warning.
                this.lblAttributePricingWarning.Visible = m_bAttributePricingSelected;
                
                // Calculate and Fill Line Pricing Values
                if (!m_bSubTotalsExpanded)
                {
                    // The panel is expanded only on its first successful result.
                    // ResizeBottomControl then grows the summary panel to include the subtotals
                    // height.
                    m_bSubTotalsExpanded = true;
                    this.pnlSubTotals.Visible = true;
                    this.ResizeBottomControl();
                }
            }
        }
        #endregion

        #region "Button events"

        private void OnClick_ShowHideTotalDlrPrice(object sender, System.EventArgs e)
        {
            // Toggles dealer price visibility and swaps the icon. The quote discount panel also
            // needs AllowQuoteDiscounts, and the custom dealer button follows only when custom
            // dealer price is enabled. Hiding dealer prices also hides the worksheet's pricing
            // setting, but showing them again does not restore it.
            m_bShowHideTotalDlrPrice = !m_bShowHideTotalDlrPrice;
            DrawPictures();

            lblSubTotalDealerPrice.Visible = m_bShowHideTotalDlrPrice;
            txtSubTotalDealerPrice.Visible = m_bShowHideTotalDlrPrice;
            lblTotalDealerPrice.Visible = m_bShowHideTotalDlrPrice;
            txtTotalDealerPrice.Visible = m_bShowHideTotalDlrPrice;
            pnlSubSubTotalDealerPrice.Visible = m_bShowHideTotalDlrPrice;

            if (m_oAppObject != null && m_oAppObject.AppConfig != null)
            {
                this.panelDealerQuoteDiscounts.Visible = m_bShowHideTotalDlrPrice && this.m_oAppObject.AppConfig.AllowQuoteDiscounts;
            }

            if (this.m_bShowCustomDealerPrice)
            {
                this.btnTotalDealerPrice.Visible = m_bShowHideTotalDlrPrice;
            }
            if (this.ShowHideTotalDlrPrice != null)
            {
                // The event is raised after all local controls are updated, so subscribers see the
                // new state.
                this.ShowHideTotalDlrPrice(this, new EventArgs());
            }

            if (this.m_bShowDealerCustomPricing && !m_bTwoStepUser)
            {
                // The dealer custom pricing summary follows the toggle only for users who are not
                // two-step users.
                this.m_pnlSummary3.Visible = m_bShowHideTotalDlrPrice;
            }

            if (!m_bShowHideTotalDlrPrice)
            {
                this.pricingWorksheetControl.ShowHidePricingSetting(false);
            }
        }

        private void radioButtonQuoteView_CheckedChanged(object sender, EventArgs e)
        {
            // Both radio buttons route here. SetLineItemView reads the current Checked state
            // rather than the sender.
            SetLineItemView();
        }

        private void radioButtonPurchaseView_CheckedChanged(object sender, EventArgs e)
        {
            SetLineItemView();
        }
        
        private void SetLineItemView()
        {
            // With PO functionality on, only one of the two line item views is visible at a time.
            // The choice is stored in the quote header as "PurchaseViewVisible". After
            // LineItemViewChanged, the programming points are notified, so m_oProgrammingPoints
            // must be set here. Without PO functionality, the standard view is always shown and no
            // header data is written.
            if (this.m_bEnablePOFunctionality)
            {
                if (radioButtonPurchaseView.Checked)
                {
                    wpfLineItemControl1.Visible = false;
                    if (lineItemControlPOControl != null)
                    {
                        this.lineItemControlPOControl.Visible = true;
                    }

                    // The central location we have to store this preference at
                    // the moment is in the Quote Header.
                    m_oQuote.SetSpecialHeaderData("PurchaseViewVisible", "true");
                    LineItemViewChanged();
                }
                else
                {
                    if (lineItemControlPOControl != null)
                    {
                        this.lineItemControlPOControl.Visible = false;
                    }
                    wpfLineItemControl1.Visible = true;

                    // The central location we have to store this preference at
                    // the moment is in the Quote Header.
                    m_oQuote.SetSpecialHeaderData("PurchaseViewVisible", "false");
                    LineItemViewChanged();
                }

                // Maps the checked button to the view setting passed to the programming point,
                // with PurchaseView only when the purchase button is checked.
                LineItemViewSetting viewSetting = (this.radioButtonPurchaseView.Checked) ? LineItemViewSetting.PurchaseView : LineItemViewSetting.Standard;
                OnLineItemViewChangeParameters parameters = new OnLineItemViewChangeParameters(m_oQuote.QuotationID, viewSetting);
                m_oProgrammingPoints.OnLineItemViewChange(parameters);
            }
            else
            {
                wpfLineItemControl1.Visible = true;
                LineItemViewChanged();
            }
        }


        private void btnHidePricingSummary_Click(object sender, System.EventArgs e)
        {
            // The toggled value is saved to the user's preferences at once, before the layout is
            // updated.
            m_bShowPricingSummary = !m_bShowPricingSummary;

            this.m_oAppObject.User.ApplicationPreferences.ShowPricingSummaryInLineItemControl = m_bShowPricingSummary;
            this.m_oAppObject.User.ApplicationPreferences.Save();

            this.ShowHidePricingSummary();
        }

        public void ShowHidePricingSummaryFromSetting()
        {
            if (this.m_oAppObject != null)
            {
                // The saved preference replaces the current flag only when AppConfig says to keep
                // it in preferences. Otherwise the flag's current value is applied. Nothing
                // happens without an application object.
                if (this.m_oAppObject.AppConfig.KeepShowPricingSummarySettingInPreferences)
                {
                    m_bShowPricingSummary = this.m_oAppObject.User.ApplicationPreferences.ShowPricingSummaryInLineItemControl;
                }

                this.ShowHidePricingSummary();
            }
        }

        private void ShowHidePricingSummary()
        {
            // Image index 1 and the hide text are used while the summary is shown, and index 0
            // with the show text while it is hidden.
            this.btnHidePricingSummary.ImageIndex = m_bShowPricingSummary ? 1 : 0;
            this.btnHidePricingSummary.Text =
                m_bShowPricingSummary
                ? LineItemControlResources.Strings.HideTotals
                : LineItemControlResources.Strings.ShowTotals;

            // The splitter and summary panel are shown and hidden together, so a hidden summary
            // leaves no splitter behind.
            m_sptHorizontal.Visible = m_bShowPricingSummary;
            m_pnlSummary.Visible =	m_bShowPricingSummary;
            
        }
        private void btnCustom_Click(object sender, System.EventArgs e)
        {
            // The button data carries the app object, the quote and this expander-panel location
            // to the custom logic, which requires m_oProgrammingPoints to be set.
            RunCustomButtonData RCBData = new RunCustomButtonData(this.m_oAppObject, this.m_oQuote, CustomButtonLocation.LineItemMasterContainerExpanderPanel);

            m_oProgrammingPoints.RunCustomButtonLogic(RCBData);

            // PricingUpdated is raised only when the custom logic reported a pricing change and
            // something is subscribed.
            if (RCBData.PricingUpdated && this.PricingUpdated != null)
            {
                this.PricingUpdated();
            }
        }

        #endregion

        #region public method Show/Hide price/msrp buttons on the Pricing Toolbar
        public void ShowHidePricingSetting(object oValue)
        {
            // Forwards the value unchanged to the pricing worksheet, which decides how the price
            // and MSRP buttons on the toolbar react.
            pricingWorksheetControl.ShowHidePricingSetting(oValue);
        }
        #endregion

    }
}
