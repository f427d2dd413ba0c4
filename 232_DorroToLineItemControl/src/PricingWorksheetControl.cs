/*
 * Drives a pricing worksheet control that shows the markup, gross margin or multiplier, freight,
 * labor, tax, two-step and retention values of a quote's line items, and turns the user's edits
 * into a PriceChanges object. Initialize stores the quote, the application object and the
 * programming-point hook, then InitializeGeneralPricing decides which panels show and fills the
 * boxes either from the quote's pricing preferences or by comparing every line item. A box whose
 * lines disagree gets gray italic Differ text and joins a shared list that the focus handlers use
 * to restore the marker when the box is left blank. The percent box and the gross-margin or
 * multiplier box are kept in step through a cached markup fraction and a markup-or-discount mode
 * flag. BuildPriceChanges reads the boxes back, skips any still marked Differ, and passes the
 * result through a programming point before the parent reacts to the ApplyPricing event.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;
using ZALDETIA.ApplicationObject;
using DorroTo.LineItemControl.Properties;

namespace DorroTo.LineItemControl
{
    public partial class PricingWorksheetControl : UserControl
    {
        /// <summary>
        /// Quote being priced; it is read for markup type, quote type, preferences and line items,
        /// so most methods assume Initialize has set it.
        /// </summary>
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Hook object whose methods can adjust worksheet settings, displayed margin values and the
        /// built PriceChanges; it is called without a null check everywhere except
        /// TwoStepMarkupFieldsShouldBeVisible.
        /// </summary>
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Boxes currently showing the Differ marker because the line items disagree;
        /// OnLeavePricingWorksheetTextBox puts the marker back in a listed box left empty. The list
        /// is only created in InitializeGeneralPricing after the hidden-worksheet early return, and
        /// the methods that clear it return first when the worksheet is hidden.
        /// </summary>
        private List<TextBox> m_alDifferTextBoxes;
        private bool m_bShowGeneralPricing;
        /// <summary>
        /// Holds the visibility that the next btnShowAdvancedPricing_Click will apply to the
        /// advanced panel, not the current one; the handler flips it after applying it.
        /// </summary>
        private bool m_bShowAdvancedPricing;
        /// <summary>
        /// True when the worksheet works in markup mode (percent plus gross margin), false in
        /// discount mode (percent plus multiplier); set by InitializeGeneralPricingMarkupType and
        /// used to choose the conversion in every handler.
        /// </summary>
        private bool m_bUseMarkups;
        /// <summary>
        /// Cached markup fraction in markup form, e.g. 0.25 for 25%, used to spot real changes in
        /// the leave handlers and to derive the multiplier as 1 minus this value. It starts as NaN,
        /// and NaN compares unequal to every number, so the first comparison always counts as a
        /// change.
        /// </summary>
        private double m_dMarkupPct;
        private bool m_bUseCustomerListPriceCodes;
        private bool m_bIncludeSetupCharges;
        /// <summary>
        /// Height of the general pricing panel without a horizontal scroll bar;
        /// pnlGeneralPricing_Resize adds the scroll bar height back only while the bar is shown.
        /// </summary>
        private int? m_iGeneralPricingPanelStartingHeight = null;
        /// <summary>
        /// Whether the markup fields panel is expanded; loaded from or saved to the user settings
        /// by ShowHidePricingSetting.
        /// </summary>
        private bool m_bShowGeneralPricingFields;
        private bool m_bTwoStepUser;

        /// <summary>
        /// Returns the value indicating whether to apply the change to all quotes
        /// </summary>
        public bool ApplyToAll
        {
            get
            {
                return chkApplyAll.Checked;
            }
        }

        /// <summary>
        /// Reads the quote-preference checkbox; chkApplyAll_CheckedChanged copies the apply-to-all
        /// state into it, so the two start in step until the user changes this one.
        /// </summary>
        public bool SaveAsQuotePreference
        {
            get
            {
                return chkSaveAsQuotePreference.Checked;
            }
        }

        /// <summary>
        /// Returns the property GeneralPricing.IncludeSetupCharges
        /// </summary>
        public bool IncludeSetupCharges
        {
            get
            {
                return chkIncludeSetupCharges.Checked;
            }
        }

        public PricingWorksheetControl()
        {
            InitializeComponent();
            // Records the designed panel height; if a horizontal scroll bar already shows, its
            // height is subtracted so the stored value always means the height without the bar.
            this.m_iGeneralPricingPanelStartingHeight = new int?(this.pnlGeneralPricing.Height);
            if (this.pnlGeneralPricing.HorizontalScroll.Visible)
            {
                PricingWorksheetControl pricingWorksheetControl = this;
                int? pnlGeneralPricingPanelStartingHeight = this.m_iGeneralPricingPanelStartingHeight;
                int horizontalScrollBarHeight = SystemInformation.HorizontalScrollBarHeight;
                int? nullable;
                if (!pnlGeneralPricingPanelStartingHeight.HasValue)
                {
                    nullable = new int?();
                }
                else
                {
                    nullable = new int?(pnlGeneralPricingPanelStartingHeight.GetValueOrDefault() - horizontalScrollBarHeight);
                }
                pricingWorksheetControl.m_iGeneralPricingPanelStartingHeight = nullable;
            }
            // Both flags start false; Initialize's call to btnShowAdvancedPricing_Click therefore
            // hides the advanced panel and flips the flag to true, so the first user click shows
            // it.
            this.m_bShowGeneralPricing = false;
            this.m_bShowAdvancedPricing = false;
            this.m_bUseMarkups = true;
            // NaN makes the first markup comparison in the leave handlers always count as a
            // change.
            this.m_dMarkupPct = Double.NaN;
        }

        /// <summary>
        /// Initializes the General Pricing form based on user and corp settings.
        /// </summary>
        public void Initialize(clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints programmingPoints, bool showApplyPricingButton, bool isTwoStepUser, bool useCustomerListPriceCodes)
        {
            m_oQuote = quote;
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
            m_bTwoStepUser = isTwoStepUser;
            m_bUseCustomerListPriceCodes = useCustomerListPriceCodes;
            // The include-setup-charges choice comes from saved user settings, while the checkbox
            // only shows when the application's config enables setup charges.
            m_bIncludeSetupCharges = Settings.Default.IncludeSetupCharges;
            chkIncludeSetupCharges.Checked = m_bIncludeSetupCharges;
            chkIncludeSetupCharges.Visible = (m_oAppObject != null && m_oAppObject.AppConfig.SetupCharges);
            // The worksheet shows only for users granted the worksheet right who do not also have
            // the hide-customer-price right; the block below can still turn it off, and
            // InitializeGeneralPricing lets the programming point decide last.
            m_bShowGeneralPricing = m_oAppObject.User.ValidateSecurity("ShowCustomPricingWorksheet") && !m_oAppObject.User.ValidateSecurity("HideCustomerPriceButton");
            // For quotes that are not StandardToConvert (or when there is no quote), a user
            // holding both the contractor security setting and the two-step right gets the
            // worksheet hidden.
            if (m_oQuote == null || m_oQuote.QuoteType != QuoteTypes.StandardToConvert)
            {
                //If it is a two step dealer and they haven't created the quote yet, or they aren't the two step dealer, but their contractor is.
                //Let em' use the customer pricing worksheet.
                if (m_oAppObject.User.ValidateSecurity(m_oAppObject.AppConfig.ContractorSecuritySetting) &&
                     m_oAppObject.User.ValidateSecurity("TwoStep"))
                {
                    //This customer is actually hidden.
                    m_bShowGeneralPricing = false;
                }
            }
            // Order matters: InitializeGeneralPricing sets panel visibility first, then the
            // simulated click hides the advanced panel and sizes the control, so the worksheet
            // always opens with advanced options collapsed.
            InitializeGeneralPricing();
            btnShowAdvancedPricing_Click(null, null);
            btnApplyPricing.Visible = showApplyPricingButton;
            chkSaveAsQuotePreference.Visible = (m_oAppObject != null && !m_oAppObject.AppConfig.HideSaveAsQuotePreference);
        }

        /// <summary>
        /// Refreshes the worksheet after the quote's pricing preferences change: the markup mode
        /// and labels are recomputed first, then a null master reloads from the preferences, and
        /// any other master shows its first line's values.
        /// </summary>
        public void AfterUpdateQuotePricingPreferences(clsLineItemMaster lineItemMaster)
        {
            if (m_bShowGeneralPricing == false)
            {
                return;
            }

            InitializeGeneralPricingMarkupType();
            if (lineItemMaster == null)
            {
                InitializeWorksheetValues();
                return;
            }
            UpdatePricingWorksheet(lineItemMaster);
        }

        /// <summary>
        /// Sets whether the markup fields show. A null value loads the saved setting, a bool sets
        /// it directly, and any other object (the button passed as sender on a click) toggles it
        /// and stores the new state; the settings are saved in every case.
        /// </summary>
        public void ShowHidePricingSetting(object oValue)
        {
            if (oValue == null)
            {
                m_bShowGeneralPricingFields = Settings.Default.ShowGeneralPricingFields;
            }
            else if (oValue is bool)
            {
                m_bShowGeneralPricingFields = (bool)oValue;
            }
            else
            {
                m_bShowGeneralPricingFields = !m_bShowGeneralPricingFields;
                Settings.Default.ShowGeneralPricingFields = m_bShowGeneralPricingFields;
            }

            pnlGeneralPricingFields.Visible = m_bShowGeneralPricingFields;

            // The button text offers the opposite action, e.g. Hide Pricing while the fields are
            // visible.
            btnHideGeneralPricing.Text = m_bShowGeneralPricingFields ? DorroTo.LineItemControl.LineItemControlResources.Strings.HidePricing : DorroTo.LineItemControl.LineItemControlResources.Strings.ShowPricing;
            Settings.Default.Save();
        }

        /// <summary>
        /// Turns the worksheet boxes into a PriceChanges object and returns whether every entered
        /// value parsed and was in range. When the worksheet is hidden it returns false with an
        /// empty object and no programming-point call; otherwise the object is built field by field
        /// and then handed to the AfterBuildPriceChanges hook, whose result replaces it.
        /// </summary>
        public bool BuildPriceChanges(out PriceChanges oPriceChanges)
        {
            oPriceChanges = new PriceChanges();
            if (m_bShowGeneralPricing == false)
            {
                return false;
            }

            bool bFormVerified = true;

            // Clearing the list means a box the user empties after this call is no longer given
            // the Differ marker back on leave.
            m_alDifferTextBoxes.Clear();

            string sMarkupPct = txtMarkupPct.Text;
            string sMarkupAmt = txtMarkupAmt.Text;
            string sFreightPct = txtFreightPct.Text;
            string sFreightAmt = txtFreightAmt.Text;
            string sLaborPct = txtLaborPct.Text;
            string sLaborAmt = txtLaborAmt.Text;
            string sRetentionPct = txtRetentionPct.Text;
            string sTax1 = txtTax1.Text;
            string sTax2 = txtTax2.Text;
            string sTwoStepPct = txtTwoStepPercent.Text;
            string sTwoStepAmt = txtTwoStepAmt.Text;

            // Blank boxes are read as zero, so an empty field becomes an explicit 0 in the price
            // changes instead of being skipped; only boxes containing the Differ marker are left
            // out.
            if (string.IsNullOrEmpty(sMarkupPct))
            {
                sMarkupPct = "0";
            }

            if (string.IsNullOrEmpty(sMarkupAmt))
            {
                sMarkupAmt = "0";
            }

            if (string.IsNullOrEmpty(sFreightPct))
            {
                sFreightPct = "0";
            }

            if (string.IsNullOrEmpty(sFreightAmt))
            {
                sFreightAmt = "0";
            }

            if (string.IsNullOrEmpty(sLaborPct))
            {
                sLaborPct = "0";
            }

            if (string.IsNullOrEmpty(sLaborAmt))
            {
                sLaborAmt = "0";
            }

            if (string.IsNullOrEmpty(sRetentionPct))
            {
                sRetentionPct = "0";
            }

            if (string.IsNullOrEmpty(sTax1))
            {
                sTax1 = "0";
            }

            if (string.IsNullOrEmpty(sTax2))
            {
                sTax2 = "0";
            }

            if (string.IsNullOrEmpty(sTwoStepPct))
            {
                sTwoStepPct = "0";
            }

            if (string.IsNullOrEmpty(sTwoStepAmt))
            {
                sTwoStepAmt = "0";
            }

            // Markup percent is applied only when the dealer-point markup type is Markup or the
            // quote's markup type equals the dealer-point type; otherwise the box is ignored.
            if (string.IsNullOrEmpty(sMarkupPct) == false && sMarkupPct.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                if (m_oQuote.MarkupTypeFromDealerPoint == MarkupTypes.Markup || m_oQuote.MarkupType == m_oQuote.MarkupTypeFromDealerPoint)
                {
                    try
                    {
                        // The box holds a percent, e.g. 25 becomes 0.25. For a Discount display
                        // type a positive value is stored as its complement rounded to 4 places,
                        // so an entered 20 becomes 1 - 0.2 = 0.8; zero or negative stays as
                        // entered.
                        float fValue = float.Parse(sMarkupPct) / 100;
                        if ((m_oAppObject.User.MarkupDisplayType == ZALDETIA.User.MarkupDisplayTypes.Discount) && (fValue > 0))
                        {
                            fValue = Convert.ToSingle(Math.Round((double)(1 - fValue), 4));
                        }
                        //For now, we are going to assume that if someone is using the worksheet we will be using the 
                        //Percentage. Later it would be nice to somehow check what the customer has.
                        oPriceChanges.CustomerPricingOption = CustomerPricingOptions.PercentageWithAmount;
                        oPriceChanges.MarkupPercentage = fValue;
                    }
                    catch
                    {
                        bFormVerified = false;
                    }
                }
            }

            if (string.IsNullOrEmpty(sMarkupAmt) == false && sMarkupAmt.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                if (m_oQuote.MarkupTypeFromDealerPoint == MarkupTypes.Markup || m_oQuote.MarkupType == m_oQuote.MarkupTypeFromDealerPoint)
                {
                    try
                    {
                        //For now, we are going to assume that if someone is using the worksheet we will be using the 
                        //Percentage. Later it would be nice to somehow check what the customer has.
                        oPriceChanges.CustomerPricingOption = CustomerPricingOptions.PercentageWithAmount;
                        // Markup amount is stored as entered, not divided by 100, and sets the
                        // same pricing option as the percent does.
                        oPriceChanges.MarkupAmt = float.Parse(sMarkupAmt);
                    }
                    catch
                    {
                        bFormVerified = false;
                    }
                }
            }

            // Two-step values are read only when TwoStepMarkupFieldsShouldBeVisible allows the
            // two-step panel, so hidden two-step boxes never reach the price changes.
            if (this.TwoStepMarkupFieldsShouldBeVisible() == true && string.IsNullOrEmpty(sTwoStepPct) == false && sTwoStepPct.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                try
                {
                    oPriceChanges.TwoStepMarkupPercentage = float.Parse(sTwoStepPct) / 100;
                }
                catch
                {
                    bFormVerified = false;
                }
            }

            if (this.TwoStepMarkupFieldsShouldBeVisible() && string.IsNullOrEmpty(sTwoStepAmt) == false && sTwoStepAmt.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                try
                {
                    oPriceChanges.TwoStepMarkupAmt = float.Parse(sTwoStepAmt);
                }
                catch
                {
                    bFormVerified = false;
                }
            }

            /// Make sure a value is assigned even if its not a number.
            if (string.IsNullOrEmpty(sFreightPct) == false && sFreightPct.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false) //Atleast its not "Diff" then we know they didn't touch it.
            {
                try
                {
                    // Percent boxes (freight, labor, taxes, two-step) are divided by 100, e.g. 7.5
                    // becomes 0.075; amount boxes are parsed as entered.
                    oPriceChanges.FreightPct = float.Parse(sFreightPct) / 100;
                }
                catch
                {
                    bFormVerified = false;
                }
            }

            if (string.IsNullOrEmpty(sFreightAmt) == false && sFreightAmt.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                try
                {
                    oPriceChanges.FreightAmt = double.Parse(sFreightAmt);
                }
                catch
                {
                    bFormVerified = false;
                }
            }

            if (string.IsNullOrEmpty(sTax1) == false && sTax1.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                try
                {
                    double tax1 = double.Parse(sTax1) / 100;
                    oPriceChanges.Tax1 = tax1;
                }
                catch
                {
                    bFormVerified = false;
                }
            }

            if (string.IsNullOrEmpty(sTax2) == false && sTax2.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                try
                {
                    oPriceChanges.Tax2 = double.Parse(sTax2) / 100;
                }
                catch
                {
                    bFormVerified = false;
                }
            }

            if (string.IsNullOrEmpty(sLaborAmt) == false && sLaborAmt.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                try
                {
                    oPriceChanges.LaborAmt = double.Parse(sLaborAmt);
                }
                catch
                {
                    bFormVerified = false;
                }
            }

            if (string.IsNullOrEmpty(sLaborPct) == false && sLaborPct.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                try
                {
                    oPriceChanges.LaborPct = float.Parse(sLaborPct) / 100;
                }
                catch
                {
                    bFormVerified = false;
                }
            }

            // Retention Pct is separated because it doesn't have to be looked at
            // to see if it differs or not, it's already saved in the quote.
            if (string.IsNullOrEmpty(sRetentionPct) == false)
            {
                try
                {
                    // Retention is read even when marked Differ; the marker text fails to parse
                    // and then counts as a validation failure. The accepted range is 0 to 1 after
                    // dividing by 100, i.e. 0 to 100 entered; 150 shows the range message, leaves
                    // RetentionPct unset and fails the form.
                    float retentionPct = float.Parse(sRetentionPct) / 100;
                    if ((retentionPct < 0) || (retentionPct > 1))
                    {
                        ZALDETIABox.Show(DorroTo.LineItemControl.LineItemControlResources.Strings.TheRetentionPercentageBetween0And100, DorroTo.LineItemControl.LineItemControlResources.Strings.InvalidRetention, MessageBoxButtons.OK);
                        bFormVerified = false;
                    }
                    else
                    {
                        oPriceChanges.RetentionPct = retentionPct;
                    }
                }
                catch
                {
                    bFormVerified = false;
                }
            }

            // The taxable combos hold blank, No and Yes at indexes 0, 1 and 2. Index 0 leaves the
            // value unchanged; otherwise index minus one converts to the flag, so 1 gives false
            // and 2 gives true.
            if (comboLaborTaxable.SelectedIndex != 0)
            {
                oPriceChanges.LaborTaxable = Convert.ToBoolean(comboLaborTaxable.SelectedIndex - 1);
            }

            if (comboFreightTaxable.SelectedIndex != 0)
            {
                oPriceChanges.FreightTaxable = Convert.ToBoolean(comboFreightTaxable.SelectedIndex - 1);
            }

            // Index 1 converts to false and sets CustomerIsTaxable to Yes, index 2 converts to
            // true and sets it to No, which matches UpdatePricingWorksheet showing index 1 for a
            // taxable line.
            if (comboBoxTaxExempt.SelectedIndex != 0)
            {
                if (Convert.ToBoolean(comboBoxTaxExempt.SelectedIndex - 1) == true)
                {
                    oPriceChanges.CustomerIsTaxable = TaxExemptChanges.No;
                }
                else
                {
                    oPriceChanges.CustomerIsTaxable = TaxExemptChanges.Yes;
                }
            }

            // A single summary message is shown for all parse failures; a bad retention value has
            // already shown its own message, so it produces two.
            if (bFormVerified == false)
            {
                ZALDETIABox.Show(DorroTo.LineItemControl.LineItemControlResources.Strings.GlobalChangesMustBeValidNumbersPleaseCorrectAndTryAgain, DorroTo.LineItemControl.LineItemControlResources.Strings.Error, MessageBoxButtons.OK);
            }

            /// Send Up to a programming point if they want to create more entries in the Price Change Object

            AfterBuildPriceChangesParameters oParameters = new AfterBuildPriceChangesParameters();
            oParameters.Quote = this.m_oQuote;
            oParameters.PriceChanges = oPriceChanges;
            oParameters.TwoStepUser = this.m_bTwoStepUser;

            // The hook runs even when validation failed, and the object it returns becomes the
            // caller's output; the return value is what tells the caller whether to use it.
            AfterBuildPriceChangesResults oResults = m_oProgrammingPoints.AfterBuildPriceChanges(oParameters);
            oPriceChanges = oResults.PriceChanges;

            return bFormVerified;
        }

        /// <summary>
        /// Forwards the Apply Pricing click to whoever subscribed to ApplyPricing, passing this
        /// control as sender; nothing happens without a subscriber.
        /// </summary>
        private void btnApplyPricing_Click(object sender, EventArgs e)
        {
            // Raise click event to parent control
            if (ApplyPricing != null)
            {
                ApplyPricing(this, e);
            }
        }

        /// <summary>
        /// On entering a box that shows the Differ marker, the marker is cleared and the font reset
        /// so the user types into an empty box instead of after the marker text.
        /// </summary>
        private void OnEnterPricingWorksheetTextBox(object sender, EventArgs e)
        {
            // Change the text box to be in regular font if the text is still the difference message
            TextBox txtBox = sender as TextBox;
            if (txtBox.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ))
            {
                SetPricingTextDiffer(txtBox, false);
            }
        }

        /// <summary>
        /// On leaving, a box that was marked Differ and is still empty gets the marker back, so
        /// BuildPriceChanges keeps skipping it and the lines keep their separate values.
        /// </summary>
        private void OnLeavePricingWorksheetTextBox(object sender, EventArgs e)
        {
            // Change the text box to show the Differ message if it's empty
            // and should be showing the Differ message
            TextBox txtBox = sender as TextBox;
            if (m_alDifferTextBoxes.Contains(txtBox) && string.IsNullOrEmpty(txtBox.Text))
            {
                SetPricingTextDiffer(txtBox, true);
            }
        }

        /// <summary>
        /// Keeps the gross-margin or multiplier box in step after the percent box loses focus. The
        /// text is captured before OnLeavePricingWorksheetTextBox may put the Differ marker back,
        /// and any parse failure turns the percent box yellow instead of throwing.
        /// </summary>
        private void txtMarkupPct_Leave(object sender, EventArgs e)
        {
            try
            {
                string sMarkupPct = txtMarkupPct.Text;

                if (string.IsNullOrEmpty(sMarkupPct))
                {
                    sMarkupPct = "0";
                }

                OnLeavePricingWorksheetTextBox(sender, e);

                if (string.IsNullOrEmpty(sMarkupPct) == false && sMarkupPct.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                {
                    if (m_bUseMarkups)
                    {
                        // Markup mode: the gross margin is recomputed from the markup percent when
                        // it is empty or no longer converts back to the entered percent, so
                        // matching pairs are not rewritten and lose no precision.
                        if (string.IsNullOrEmpty(txtGMPctOrMultiplier.Text) || (string.IsNullOrEmpty(txtGMPctOrMultiplier.Text) == false && txtMarkupPct.Text != ZALDETIA.CommonLibrary.Pricing.GrossMarginToMarkupPct(txtGMPctOrMultiplier.Text)))
                        {
                            if (m_bShowGeneralPricing == true)
                            {
                                SetPricingTextDiffer(txtGMPctOrMultiplier, false);
                            }
                            txtGMPctOrMultiplier.Text = ZALDETIA.CommonLibrary.Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text);
                        }
                    }
                    else
                    {
                        // Discount mode: the entered percent is rounded to 4 places and written
                        // back, then turned into a markup fraction. With a Markup display 25
                        // becomes 0.25; with a Discount display a positive 25 becomes 1 - 0.25 =
                        // 0.75, and zero or less becomes 0.
                        double dTempMarkupPct = double.Parse(txtMarkupPct.Text);
                        bool bOriginalGMPctTxtHadDifferInIt = (txtGMPctOrMultiplier.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ));
                        dTempMarkupPct = Math.Round(dTempMarkupPct, 4);
                        txtMarkupPct.Text = dTempMarkupPct.ToString();
                        txtMarkupPct.BackColor = Color.Empty;
                        if (m_oAppObject.User.MarkupDisplayType == MarkupDisplayTypes.Markup)
                        {
                            dTempMarkupPct = dTempMarkupPct / 100;
                        }
                        else  // must be display type Discount
                        {
                            if (dTempMarkupPct / 100 > 0)
                            {
                                dTempMarkupPct = Math.Round(1 - (dTempMarkupPct / 100), 4);
                            }
                            else
                            {
                                dTempMarkupPct = 0;
                            }
                        }
                        // The multiplier is refreshed only on a real change or when the multiplier
                        // box still held the Differ marker; UpdateMultiplier is called only for
                        // Discount-type quotes, e.g. a cached 0.75 gives a multiplier of 0.25.
                        if ((m_dMarkupPct != dTempMarkupPct) || (bOriginalGMPctTxtHadDifferInIt))
                        {
                            if (m_bShowGeneralPricing == true)
                            {
                                SetPricingTextDiffer(txtGMPctOrMultiplier, false);
                            }
                            m_dMarkupPct = dTempMarkupPct;
                            if (m_oQuote.MarkupType == ZALDETIA.CommonLibrary.Quotation.MarkupTypes.Discount)
                            {
                                UpdateMultiplier();
                            }
                        }
                    }
                }
            }
            catch
            {
                txtMarkupPct.BackColor = Color.Yellow;
            }
        }

        /// <summary>
        /// Mirror of txtMarkupPct_Leave for the gross-margin or multiplier box: in markup mode it
        /// rewrites the markup percent from the gross margin, in discount mode it derives the
        /// discount percent from the multiplier.
        /// </summary>
        private void txtGMPct_Leave(object sender, EventArgs e)
        {
            string sGMPct = txtGMPctOrMultiplier.Text;

            if (string.IsNullOrEmpty(sGMPct))
            {
                sGMPct = "0";
            }

            OnLeavePricingWorksheetTextBox(sender, e);

            if (string.IsNullOrEmpty(sGMPct) == false && sGMPct.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
            {
                if (m_bUseMarkups)
                {
                    // The markup percent is rewritten only when it is empty or its gross-margin
                    // conversion differs from this box, avoiding a round trip that could change a
                    // value the user did not touch.
                    if (string.IsNullOrEmpty(txtMarkupPct.Text) || (string.IsNullOrEmpty(txtMarkupPct.Text) == false && txtGMPctOrMultiplier.Text != ZALDETIA.CommonLibrary.Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text)))
                    {
                        if (m_bShowGeneralPricing == true)
                        {
                            SetPricingTextDiffer(txtMarkupPct, false);
                        }
                        txtMarkupPct.Text = ZALDETIA.CommonLibrary.Pricing.GrossMarginToMarkupPct(txtGMPctOrMultiplier.Text);
                    }
                    return;
                }
                else
                {
                    try
                    {
                        double dTempMarkupPct = 0;
                        // The multiplier is rounded to 4 places and written back, and the markup
                        // fraction is 1 minus it, e.g. 0.75 gives 0.25; a value that fails to
                        // parse marks this box yellow.
                        double markupInput = double.Parse(sGMPct);
                        bool bOriginalMarkupTxtHadDifferInIt = (txtGMPctOrMultiplier.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ));
                        markupInput = Math.Round(markupInput, 4);
                        txtGMPctOrMultiplier.Text = markupInput.ToString();
                        txtGMPctOrMultiplier.BackColor = Color.Empty;
                        dTempMarkupPct = Math.Round(1 - markupInput, 4);

                        // Only a real change, or a box that held the Differ marker, updates the
                        // cached fraction and rewrites the percent box through
                        // UpdateDiscountPercent.
                        if ((m_dMarkupPct != dTempMarkupPct) || (bOriginalMarkupTxtHadDifferInIt))
                        {
                            if (m_bShowGeneralPricing == true)
                            {
                                SetPricingTextDiffer(txtMarkupPct, false);
                            }
                            m_dMarkupPct = dTempMarkupPct;
                            UpdateDiscountPercent();
                        }
                    }
                    catch
                    {
                        txtGMPctOrMultiplier.BackColor = Color.Yellow;
                    }
                }
            }
        }

        private void chkIncludeSetupCharges_CheckedChanged(object sender, EventArgs e)
        {
            // The checkbox state is kept in the field and in the user settings, which are saved at
            // once so it carries over to the next Initialize.
            m_bIncludeSetupCharges = Settings.Default.IncludeSetupCharges = chkIncludeSetupCharges.Checked;
            Settings.Default.Save();
        }

        /// <summary>
        /// Applies the stored flag to the advanced panel and then flips it, so each click
        /// alternates between hiding and showing. The button image moves to (index + 1) % 2,
        /// alternating between images 0 and 1, and the control height is the general panel plus the
        /// advanced panel only while that panel shows.
        /// </summary>
        private void btnShowAdvancedPricing_Click(object sender, EventArgs e)
        {
            pnlGeneralPricingAdvanced.Visible = m_bShowAdvancedPricing;
            m_bShowAdvancedPricing = !m_bShowAdvancedPricing;
            btnShowAdvancedPricing.ImageIndex = (btnShowAdvancedPricing.ImageIndex + 1) % 2;
            if (pnlGeneralPricingAdvanced.Visible)
            {
                Height = pnlGeneralPricing.Height + pnlGeneralPricingAdvanced.Height;
            }
            else
            {
                Height = pnlGeneralPricing.Height;
            }
        }

        private void btnToggleGeneralPricingVisibility_Click(object sender, EventArgs e)
        {
            // The button itself is passed as the setting value, which ShowHidePricingSetting
            // treats as a toggle request; InitializeGeneralPricing passes null instead to load the
            // saved state.
            ShowHidePricingSetting(sender);
        }

        /// <summary>
        /// Holds the general panel at its recorded height, plus the scroll bar height while a
        /// horizontal bar shows, e.g. a recorded 60 with a 17-pixel bar gives 77. The control then
        /// resizes to the panel, plus the advanced panel while it shows.
        /// </summary>
        private void pnlGeneralPricing_Resize(object sender, EventArgs e)
        {
            if (m_iGeneralPricingPanelStartingHeight.HasValue)
            {
                if (pnlGeneralPricing.HorizontalScroll.Visible)
                {
                    pnlGeneralPricing.Height = m_iGeneralPricingPanelStartingHeight.Value + SystemInformation.HorizontalScrollBarHeight;
                }
                else
                {
                    pnlGeneralPricing.Height = m_iGeneralPricingPanelStartingHeight.Value;
                }
            }
            // Turning AutoScroll off, hiding the vertical bar and turning AutoScroll back on
            // suppresses the vertical scroll bar while keeping horizontal scrolling.
            pnlGeneralPricing.AutoScroll = false;
            pnlGeneralPricing.VerticalScroll.Visible = false;
            pnlGeneralPricing.AutoScroll = true;

            if (!pnlGeneralPricingAdvanced.Visible)
            {
                Height = pnlGeneralPricing.Height;
            }
            else
            {
                Height = pnlGeneralPricing.Height + pnlGeneralPricingAdvanced.Height;
            }
        }

        /// <summary>
        /// Sets up the worksheet in order: the markup mode first, because the settings object is
        /// built from it, then programming-point visibility settings, panel layout, retention and
        /// combo defaults, field locking, and finally the values.
        /// </summary>
        private void InitializeGeneralPricing()
        {
            InitializeGeneralPricingMarkupType();

            /// Check the PW Settings for visibility options. 
            UpdatePricingWorksheetSettingsParameters oParameters = new UpdatePricingWorksheetSettingsParameters(this.m_oAppObject);
            oParameters.PricingWorksheetSettings = new PricingWorksheetSettings(m_bUseMarkups);
            oParameters.PricingWorksheetSettings.HideGeneralPricing = !m_bShowGeneralPricing;
            // The programming point may change any visibility flag, including overriding the
            // hidden state computed in Initialize; the field is reset from its answer.
            m_oProgrammingPoints.UpdatePricingWorksheetSettings(oParameters);
            PricingWorksheetSettings oSettings = oParameters.PricingWorksheetSettings;
            m_bShowGeneralPricing = !oSettings.HideGeneralPricing;
            // A hidden worksheet hides the whole control and returns before the Differ list is
            // created, so the methods that use that list must keep their hidden-worksheet early
            // returns.
            if (m_bShowGeneralPricing == false)
            {
                pnlGeneralPricing.Visible = false;
                pnlGeneralPricingAdvanced.Visible = false;
                Visible = false;
                return;
            }

            // The button panel is moved left by the widths of the hidden field panels, e.g. hiding
            // a 100-wide percent panel and an 80-wide amount panel moves it 180 pixels left,
            // closing the gap.
            int hiddenFieldsWidth = oSettings.HidePricingPercent ? pnlPricingPercent.Width : 0;
            hiddenFieldsWidth += oSettings.HideGrossMarginMultiplier ? pnlGMPct.Width : 0;
            hiddenFieldsWidth += oSettings.HidePricingAmount ? pnlPricingAmount.Width : 0;
            pnlButtons.Left -= hiddenFieldsWidth;

            pnlPricingPercent.Visible = !oSettings.HidePricingPercent;
            pnlPricingAmount.Visible = !oSettings.HidePricingAmount;
            pnlGMPct.Visible = !oSettings.HideGrossMarginMultiplier;

            // With all three field panels hidden there is nothing to expand, so the fields panel
            // and its show/hide button are hidden too; otherwise the saved expand state is applied
            // through the toggle handler with a null sender.
            if (oSettings.HidePricingPercent && oSettings.HidePricingAmount && oSettings.HideGrossMarginMultiplier)
            {
                pnlGeneralPricingFields.Visible = false;
                pnlHidePricingButton.Visible = false;
            }
            else
            {
                btnToggleGeneralPricingVisibility_Click(null, null);
                pnlHidePricingButton.Visible = !oSettings.HideHidePricingButton;
            }

            pnlApplyToAll.Visible = !oSettings.HideApplyToAll;
            pnlAdvancedOptionsButton.Visible = !oSettings.HideAdvancedPricingButton;
            // The advanced panel is shown here only when its button is allowed, but Initialize's
            // simulated click right afterwards hides it again until the user clicks.
            pnlGeneralPricingAdvanced.Visible = !oSettings.HideAdvancedPricingButton;
            // When the two-step fields are not allowed, their panel is hidden and the advanced
            // panel shrinks by its height so no blank gap remains.
            if (!TwoStepMarkupFieldsShouldBeVisible())
            {
                pnlTwoStep.Visible = false;
                //subtract panel height.
                pnlGeneralPricingAdvanced.Height -= pnlTwoStep.Height;
            }

            // With retention enabled, the warning is kept only for contract quoting on a quote
            // created from a template; otherwise the warning is hidden and the control shrinks by
            // its height. With retention disabled both retention panels are hidden.
            if (m_oAppObject.AppConfig.EnableRetentionAndHeldItems)
            {
                if (m_oAppObject.AppConfig.EnableContractQuoting == false || m_oQuote.WasCreatedFromTemplate == false)
                {
                    pnlRetentionWarning.Visible = false;
                    Height -= pnlRetentionWarning.Height;
                }
            }
            else
            {
                pnlRetention.Visible = false;
                pnlRetentionWarning.Visible = false;
            }

            //These labels are not localized in the control directly since they can be configured via config.
            labelTaxExempt.Text = m_oAppObject.AppConfig.TaxExemptDisplayName;

            comboBoxTaxExempt.SelectedIndex = 0;    //Text values, always start with a blank
            comboFreightTaxable.SelectedIndex = 0; //Text values
            comboLaborTaxable.SelectedIndex = 0;    //Text values

            // Customer list price codes or the lock-customer-price right disable the three markup
            // boxes, so the worksheet cannot change the customer price.
            if (m_bUseCustomerListPriceCodes == true || m_oAppObject.User.ValidateSecurity("LockCustomerPrice"))
            {
                txtMarkupAmt.Enabled = false;
                txtMarkupPct.Enabled = false;
                txtGMPctOrMultiplier.Enabled = false;
            }

            m_alDifferTextBoxes = new List<TextBox>();

            // If any line master has lines, the boxes come from comparing every line; otherwise
            // they come from the quote's pricing preferences. Without a quote neither runs and the
            // boxes keep their designer text.
            bool bQuoteLinesHaveContent = false;
            if (m_oQuote != null)
            {
                foreach (clsLineItemMaster lineItemMaster in m_oQuote.LineItemMasters)
                {
                    if (lineItemMaster.LineItemCount() > 0)
                    {
                        bQuoteLinesHaveContent = true;
                        break;
                    }
                }

                if (bQuoteLinesHaveContent)
                {
                    UpdatePricingWorksheet();
                }
                else
                {
                    InitializeWorksheetValues();
                }
            }
        }

        /// <summary>
        /// Markup mode is used when the quote's markup type is not set, or for a StandardToConvert
        /// quote unless it is a Discount quote and the pricing library allows discounts on two-step
        /// quotes; every other case uses discount mode with multiplier labels.
        /// </summary>
        private void InitializeGeneralPricingMarkupType()
        {
            if (m_oQuote.MarkupType == MarkupTypes.NotSet ||
                (m_oQuote.QuoteType == QuoteTypes.StandardToConvert &&
                 (m_oQuote.MarkupType != MarkupTypes.Discount || !ZALDETIA.CommonLibrary.Pricing.AllowDiscountTypeForTwoStepQuotes)))
            {
                m_bUseMarkups = true;
                lblMarkupAmt.Text = DorroTo.LineItemControl.LineItemControlResources.Strings.MarkupAmountLabel;
                lblMarkupPct.Text = DorroTo.LineItemControl.LineItemControlResources.Strings.MarkupPercentLabel;
                lblGMPct.Text = DorroTo.LineItemControl.LineItemControlResources.Strings.GrossMarginLabel;
            }
            else
            {
                m_bUseMarkups = false;
                lblMarkupAmt.Text = DorroTo.LineItemControl.LineItemControlResources.Strings.DiscountAmountLabel;
                lblMarkupPct.Text = DorroTo.LineItemControl.LineItemControlResources.Strings.DiscountPercentLabel;
                lblGMPct.Text = DorroTo.LineItemControl.LineItemControlResources.Strings.MultiplierLabel;
            }
        }

        /// <summary>
        /// Determines whether the TwoStep Markup Fields should be visible. If the user is a twoStep user, then they need
        /// to control the quotes first markups. However, if converting a quote (Non-clean room) or they have a preference value,
        /// they are allowed to see/edit the fields.
        /// </summary>
        /// <returns></returns>
        private bool TwoStepMarkupFieldsShouldBeVisible()
        {
            // True only for users who are not two-step users, on a StandardToConvert quote or one
            // with a positive two-step margin preference, and when there is no programming-point
            // object or it enables the two-step fields.
            return (!m_bTwoStepUser) && (this.m_oQuote.QuoteType == QuoteTypes.StandardToConvert || this.m_oQuote.TwoStepMarginAmtPreference > 0 || this.m_oQuote.TwoStepMarginPctPreference > 0) && ( this.m_oProgrammingPoints == null || this.m_oProgrammingPoints.EnableTwoStepFields());
        }

        /// <summary>
        /// Fills the boxes from the quote's pricing preferences, used when no line items exist or
        /// after a preference refresh. Stored fractions are shown as percents and zeros as empty
        /// boxes.
        /// </summary>
        private void InitializeWorksheetValues()
        {
            QuotingPreferences oPricingPreferences = m_oQuote.GetPricingPreferences();

            int iMarkupType = (int)oPricingPreferences.MarkupType;
            float fMarginAmt = oPricingPreferences.MarginAmt;
            float fMarginPct = oPricingPreferences.MarginPct;
            double dTax1Pct = oPricingPreferences.Tax1;
            double dTax2Pct = oPricingPreferences.Tax2;
            float fFreightPct = oPricingPreferences.FreightPct;
            float fFreiteAmt = oPricingPreferences.FreightAmt;
            float fLaborAmt = oPricingPreferences.LaborAmt;
            float fLaborPct = oPricingPreferences.LaborPct;
            bool bFreightTaxable = oPricingPreferences.FreightTaxable;
            bool bLaborTaxable = oPricingPreferences.LaborTaxable;
            float fTwoStepMarkupAmt = oPricingPreferences.TwoStepMarkupAmt;
            float fTwoStepMarkupPct = oPricingPreferences.TwoStepMarkupPct;
            float fCPCMarkupAmt = oPricingPreferences.CPCMarkupAmt;
            float fCPCMarkupPct = oPricingPreferences.CPCMarkupPct;


            const string programCPCKeyName = "CPCUser";
            const string programAccountKeyName = "CorporateAccountUser";

            // Contract users (the CPC right or the configured contractor right) and, when the
            // config allows it, corporate account users see the CPC markup values instead of the
            // margin values.
            bool bContract = this.m_oAppObject.User.ValidateSecurity(programCPCKeyName) || this.m_oAppObject.User.ValidateSecurity(this.m_oAppObject.AppConfig.ContractorSecuritySetting);

            bool bAccount = this.m_oAppObject.AppConfig.AllowCorporateAccountMarkupEdit && this.m_oAppObject.User.ValidateSecurity(programAccountKeyName);

            BeforeSetPricingWorksheetMarginValueParameters oParameters = new BeforeSetPricingWorksheetMarginValueParameters()
            {
                Quote = m_oQuote,
                AppObject = m_oAppObject,
                MarginAmt = fMarginAmt,
                MarginPct = fMarginPct,
                TwoStepAmt = fTwoStepMarkupAmt,
                TwoStepPct = fTwoStepMarkupPct,
                TwoStepUser = m_bTwoStepUser
            };
            // The hook may adjust the margin and two-step values before display; the CPC values
            // shown to contract and account users are not passed through it.
            BeforeSetPricingWorksheetMarginValueResults oResults = m_oProgrammingPoints.BeforeSetPricingWorksheetMarginValue(oParameters);
            fMarginAmt = oResults.MarginAmt;
            fMarginPct = oResults.MarginPct;
            fTwoStepMarkupAmt = oResults.TwoStepAmt;
            fTwoStepMarkupPct = oResults.TwoStepPct;

            if (bContract || bAccount)
            {
                txtMarkupAmt.Text = fCPCMarkupAmt != 0 ? fCPCMarkupAmt.ToString() : string.Empty;
            }
            else
            {
                txtMarkupAmt.Text = fMarginAmt != 0 ? fMarginAmt.ToString() : string.Empty;
            }

            float fTempVar = 0;

            // In a Discount display a positive stored fraction is shown as its complement, e.g.
            // 0.8 becomes 80 and then 100 - 80 = 20; in a Markup display 0.25 is shown as 25.
            if (bContract || bAccount)
            {
                if (m_oAppObject.User.MarkupDisplayType == MarkupDisplayTypes.Markup)
                {
                    fTempVar = fCPCMarkupPct * 100;
                }
                else // must be display type Discount
                {
                    fTempVar = fCPCMarkupPct * 100;
                    if (fTempVar > 0)
                    {
                        fTempVar = 100 - fTempVar;
                    }
                }
            }
            else
            {
                if (m_oAppObject.User.MarkupDisplayType == MarkupDisplayTypes.Markup)
                {
                    fTempVar = fMarginPct * 100;
                }
                else // must be display type Discount
                {
                    fTempVar = fMarginPct * 100;
                    if (fTempVar > 0)
                    {
                        fTempVar = 100 - fTempVar;
                    }
                }
            }


            txtMarkupPct.Text = fTempVar != 0 ? fTempVar.ToString() : string.Empty;

            txtTwoStepAmt.Text = fTwoStepMarkupAmt != 0 ? fTwoStepMarkupAmt.ToString() : string.Empty;

            fTempVar = fTwoStepMarkupPct * 100;
            txtTwoStepPercent.Text = fTempVar != 0 ? fTempVar.ToString() : string.Empty;

            double dTempVar = dTax1Pct * 100;
            txtTax1.Text = dTempVar != 0 ? dTempVar.ToString() : string.Empty;

            dTempVar = dTax2Pct * 100;
            txtTax2.Text = dTempVar != 0 ? dTempVar.ToString() : string.Empty;

            fTempVar = fFreightPct * 100;
            txtFreightPct.Text = fTempVar != 0 ? fTempVar.ToString() : string.Empty;

            fTempVar = fFreiteAmt;
            txtFreightAmt.Text = fTempVar != 0 ? fTempVar.ToString() : string.Empty;

            fTempVar = fLaborAmt;
            txtLaborAmt.Text = fTempVar != 0 ? fTempVar.ToString() : string.Empty;

            fTempVar = fLaborPct * 100;
            txtLaborPct.Text = fTempVar != 0 ? fTempVar.ToString() : string.Empty;

            // Selecting by the Yes/No strings picks index 2 or 1, the same items BuildPriceChanges
            // maps back to true and false; the tax exempt combo is not set here and keeps its
            // blank first item.
            comboFreightTaxable.SelectedItem = bFreightTaxable ? DorroTo.LineItemControl.LineItemControlResources.Strings.Yes : DorroTo.LineItemControl.LineItemControlResources.Strings.No;

            comboLaborTaxable.SelectedItem = bLaborTaxable ? DorroTo.LineItemControl.LineItemControlResources.Strings.Yes : DorroTo.LineItemControl.LineItemControlResources.Strings.No;

            // In markup mode the gross margin is derived from the displayed percent text; in
            // discount mode the cached fraction is rounded to 4 places and the multiplier is 1
            // minus it, e.g. 0.3 gives 0.7.
            if (m_bUseMarkups)
            {
                txtGMPctOrMultiplier.Text = ZALDETIA.CommonLibrary.Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text);
            }
            else
            {
                m_dMarkupPct = Math.Round((bContract || bAccount) ? fCPCMarkupPct : fMarginPct, 4);
                UpdateMultiplier();
            }
        }

        /// <summary>
        /// Shows the values of the given master's first line without comparing lines, so no box is
        /// marked Differ; a null master falls back to comparing every line in the quote.
        /// </summary>
        public void UpdatePricingWorksheet(clsLineItemMaster lineItemMaster)
        {
            if (m_bShowGeneralPricing == false)
            {
                return;
            }
            // Resetting every box to empty regular text first removes Differ markers left by an
            // earlier fill before the first line's values are written.
            m_alDifferTextBoxes.Clear();

            if (lineItemMaster != null)
            {
                int iNumLineItems = lineItemMaster.LineItemCount();
                if (iNumLineItems > 0)
                {
                    // Change all of the values to be empty and in regular font
                    // We'll be changing tags in the foreach and don't want to show a difference
                    SetPricingTextDiffer(txtFreightAmt, false);
                    SetPricingTextDiffer(txtFreightPct, false);
                    SetPricingTextDiffer(txtLaborAmt, false);
                    SetPricingTextDiffer(txtLaborPct, false);
                    SetPricingTextDiffer(txtMarkupAmt, false);
                    SetPricingTextDiffer(txtMarkupPct, false);
                    SetPricingTextDiffer(txtTax1, false);
                    SetPricingTextDiffer(txtTax2, false);
                    SetPricingTextDiffer(txtTwoStepAmt, false);
                    SetPricingTextDiffer(txtTwoStepPercent, false);
                    SetPricingTextDiffer(txtRetentionPct, false);

                    SetPricingTextDiffer(txtGMPctOrMultiplier, false);

                    clsLineItem oLineItem = (clsLineItem)lineItemMaster.LineItems[0];
                    float fMarkupAmt = (float)oLineItem.MarkupAmt;
                    float fMarkupPct = (float)oLineItem.MarkupPct;
                    float fTwoStepAmt = oLineItem.TwoStepMarkupAmt;
                    float fTwoStepPct = oLineItem.TwoStepMarkupPct;

                    BeforeSetPricingWorksheetMarginValueParameters oParameters = new BeforeSetPricingWorksheetMarginValueParameters()
                    {
                        Quote = m_oQuote,
                        AppObject = m_oAppObject,
                        MarginAmt = fMarkupAmt,
                        MarginPct = fMarkupPct,
                        TwoStepAmt = fTwoStepAmt,
                        TwoStepPct = fTwoStepPct,
                        TwoStepUser = m_bTwoStepUser
                    };
                    // The hook may adjust the markup and two-step values; freight, labor, taxes
                    // and retention are shown straight from the line.
                    BeforeSetPricingWorksheetMarginValueResults oResults = m_oProgrammingPoints.BeforeSetPricingWorksheetMarginValue( oParameters );
                    fMarkupAmt = oResults.MarginAmt;
                    fMarkupPct = oResults.MarginPct;
                    fTwoStepAmt = oResults.TwoStepAmt;
                    fTwoStepPct = oResults.TwoStepPct;
                    /// Set the Top line markup amounts.
                    txtFreightAmt.Text = oLineItem.FreightCharge != 0 ? oLineItem.FreightCharge.ToString() : string.Empty;
                    txtFreightPct.Text = oLineItem.FreightPct != 0 ? (oLineItem.FreightPct * 100).ToString() : string.Empty;
                    txtLaborAmt.Text = oLineItem.LaborBucketAmt != 0 ? oLineItem.LaborBucketAmt.ToString() : string.Empty;
                    txtLaborPct.Text = oLineItem.LaborBucketPct != 0 ? (oLineItem.LaborBucketPct * 100).ToString() : string.Empty;
                    txtMarkupAmt.Text = fMarkupAmt != 0 ? fMarkupAmt.ToString() : string.Empty;
                    txtMarkupPct.Text = fMarkupPct != 0 ? Math.Round(fMarkupPct * 100, 4).ToString() : string.Empty;
                    txtTax1.Text = oLineItem.Tax1 != 0 ? (oLineItem.Tax1 * 100).ToString() : string.Empty;
                    txtTax2.Text = oLineItem.Tax2 != 0 ? (oLineItem.Tax2 * 100).ToString() : string.Empty;
                    txtTwoStepAmt.Text = fTwoStepAmt != 0 ? fTwoStepAmt.ToString() : string.Empty;
                    txtTwoStepPercent.Text = fTwoStepPct != 0 ? (fTwoStepPct * 100).ToString() : string.Empty;

                    // Index 1 means taxable for the tax exempt combo, while the labor and freight
                    // combos use 2 for Yes and 1 for No.
                    comboBoxTaxExempt.SelectedIndex = (oLineItem.CustomerIsTaxable == true) ? 1 : 2;
                    comboLaborTaxable.SelectedIndex = (oLineItem.LaborTaxable == true) ? 2 : 1;
                    comboFreightTaxable.SelectedIndex = (oLineItem.FreightTaxable == true) ? 2 : 1;

                    float fRetentionPct;
                    oLineItem.GetRetentionPercentage(out fRetentionPct);
                    // Retention is rounded to 6 places before scaling, e.g. 0.05 is shown as 5;
                    // unlike the other boxes, a zero is shown as 0 rather than left empty.
                    fRetentionPct = (float)Math.Round(fRetentionPct, 6) * 100;
                    txtRetentionPct.Text = fRetentionPct.ToString();

                    // Save the fMarkupPct to the form level variable for optimization in one of the event handlers
                    m_dMarkupPct = Math.Round(oLineItem.MarkupPct, 4);

                    // The cached fraction comes from the line's own MarkupPct rather than the
                    // hook-adjusted value; the second box is then filled as a gross margin in
                    // markup mode or as the multiplier in discount mode.
                    if (m_bUseMarkups)
                    {
                        txtGMPctOrMultiplier.Text = ZALDETIA.CommonLibrary.Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text);
                    }
                    else
                    {
                        UpdateMultiplier();
                    }
                }
            }
            else
            {
                UpdatePricingWorksheet();
            }
        }

        /// <summary>
        /// Fills the boxes by comparing every line item in the quote with the first one. A field
        /// that matches shows the first line's value; a field that differs on any line shows the
        /// Differ marker, and its box is added to the Differ list.
        /// </summary>
        private void UpdatePricingWorksheet()
        {
            if (m_bShowGeneralPricing == false)
            {
                return;
            }
            m_alDifferTextBoxes.Clear();

            // Lines from every master are gathered into one list, so the comparison spans the
            // whole quote.
            ArrayList alLineItems = new ArrayList();

            foreach (clsLineItemMaster oLineItemMaster in m_oQuote.LineItemMasters)
            {
                alLineItems.AddRange(oLineItemMaster.LineItems);
            }

            int iNumLineItems = alLineItems.Count;

            if (iNumLineItems > 0)
            {
                // Compare all of the values and set the pricing worksheet values
                clsLineItem oLineItem = (clsLineItem)alLineItems[0];
                float fMarkupAmt = (float)oLineItem.MarkupAmt;
                float fMarkupPct = (float)oLineItem.MarkupPct;
                float fTwoStepAmt = oLineItem.TwoStepMarkupAmt;
                float fTwoStepPct = oLineItem.TwoStepMarkupPct;
                float fRetentionPct;
                oLineItem.GetRetentionPercentage(out fRetentionPct);

                // A single line is compared with itself, so the loop still fills every box.
                for (int i = (iNumLineItems == 1) ? 0 : 1; i < iNumLineItems; i++)
                {
                    clsLineItem oTempLineItem = (clsLineItem)alLineItems[i];
                    float fTempMarkupAmt = (float)oTempLineItem.MarkupAmt;
                    float fTempMarkupPct = (float)oTempLineItem.MarkupPct;
                    float fTempTwoStepAmt = oTempLineItem.TwoStepMarkupAmt;
                    float fTempTwoStepPct = oTempLineItem.TwoStepMarkupPct;

                    BeforeSetPricingWorksheetMarginValueParameters oParameters = new BeforeSetPricingWorksheetMarginValueParameters()
                    {
                        Quote = m_oQuote,
                        AppObject = m_oAppObject,
                        MarginAmt = fTempMarkupAmt,
                        MarginPct = fTempMarkupPct,
                        TwoStepAmt = fTempTwoStepAmt,
                        TwoStepPct = fTempTwoStepPct,
                        TwoStepUser = m_bTwoStepUser,
                        FirstLineMarginAmt = fMarkupAmt,
                        FirstLineMarginPct = fMarkupPct,
                        FirstLineTwoStepAmt = fTwoStepAmt,
                        FirstLineTwoStepPct = fTwoStepPct
                    };
                    // The hook is called once per compared line with both that line's values and
                    // the current first-line values, and both sets are taken from its result, so
                    // the baseline used for later lines can be changed by it.
                    BeforeSetPricingWorksheetMarginValueResults oResults = m_oProgrammingPoints.BeforeSetPricingWorksheetMarginValue(oParameters);
                    fMarkupAmt = oResults.FirstLineMarginAmt;
                    fMarkupPct = oResults.FirstLineMarginPct;
                    fTwoStepAmt = oResults.FirstLineTwoStepAmt;
                    fTwoStepPct = oResults.FirstLineTwoStepPct;
                    fTempMarkupAmt = oResults.MarginAmt;
                    fTempMarkupPct = oResults.MarginPct;
                    fTempTwoStepAmt = oResults.TwoStepAmt;
                    fTempTwoStepPct = oResults.TwoStepPct;
                    // A field is marked Differ as soon as one line disagrees; later matching lines
                    // do not overwrite it because the else branch skips boxes already holding the
                    // marker. E.g. freight amounts 10, 10 and 12 give 10 after the second line and
                    // Differ after the third.
                    if (oLineItem.FreightCharge != oTempLineItem.FreightCharge)
                    {
                        // Show the difference message
                        SetPricingTextDiffer(txtFreightAmt, true);

                        // Add the text box to the list of box that we will need to clear out if the user selects custom 
                        // and leaves the value empty
                        m_alDifferTextBoxes.Add(txtFreightAmt);
                    }
                    else if (txtFreightAmt.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        // Set the value from the quote
                        txtFreightAmt.Text = oLineItem.FreightCharge != 0 ? oLineItem.FreightCharge.ToString() : string.Empty;
                    }

                    // then freight pct
                    if (oLineItem.FreightPct != oTempLineItem.FreightPct)
                    {
                        SetPricingTextDiffer(txtFreightPct, true);
                        m_alDifferTextBoxes.Add(txtFreightPct);
                    }
                    else if (txtFreightPct.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        txtFreightPct.Text = oLineItem.FreightPct != 0 ? (oLineItem.FreightPct * 100).ToString() : string.Empty;
                    }

                    // final cost amt
                    if (oLineItem.LaborBucketAmt != oTempLineItem.LaborBucketAmt)
                    {
                        SetPricingTextDiffer(txtLaborAmt, true);
                        m_alDifferTextBoxes.Add(txtLaborAmt);
                    }
                    else if (txtLaborAmt.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        txtLaborAmt.Text = oLineItem.LaborBucketAmt != 0 ? oLineItem.LaborBucketAmt.ToString() : string.Empty; ;
                    }

                    // then final cost pct
                    if (oLineItem.LaborBucketPct != oTempLineItem.LaborBucketPct)
                    {
                        SetPricingTextDiffer(txtLaborPct, true);
                        m_alDifferTextBoxes.Add(txtLaborPct);
                    }
                    else if (txtLaborPct.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        txtLaborPct.Text = oLineItem.LaborBucketPct != 0 ? (oLineItem.LaborBucketPct * 100).ToString() : string.Empty;
                    }

                    //  initial cost amt
                    if (fMarkupAmt != fTempMarkupAmt)
                    {
                        SetPricingTextDiffer(txtMarkupAmt, true);
                        m_alDifferTextBoxes.Add(txtMarkupAmt);
                    }
                    else if (txtMarkupAmt.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        txtMarkupAmt.Text = fMarkupAmt != 0 ? fMarkupAmt.ToString() : string.Empty;
                    }

                    // then initial cost pct
                    if (fMarkupPct != fTempMarkupPct)
                    {
                        SetPricingTextDiffer(txtMarkupPct, true);
                        m_alDifferTextBoxes.Add(txtMarkupPct);
                        // Set the gross margin percent worksheet text box as well
                        SetPricingTextDiffer(txtGMPctOrMultiplier, true);
                        m_alDifferTextBoxes.Add(txtGMPctOrMultiplier);
                    }
                    else if (txtMarkupPct.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        // On a match the cached fraction and the second box are refreshed from the
                        // first line, the same way the single-master fill does it.
                        txtMarkupPct.Text = Math.Round(fMarkupPct * 100, 4).ToString();

                        // Save the fMarkupPct to the form level variable for optimization in one of the event handlers
                        m_dMarkupPct = Math.Round(fMarkupPct, 4);

                        if (m_bUseMarkups)
                        {
                            txtGMPctOrMultiplier.Text = ZALDETIA.CommonLibrary.Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text);
                        }
                        else
                        {
                            UpdateMultiplier();
                        }
                    }

                    // first tax
                    if (oLineItem.Tax1 != oTempLineItem.Tax1)
                    {
                        SetPricingTextDiffer(txtTax1, true);
                        m_alDifferTextBoxes.Add(txtTax1);
                    }
                    else if (txtTax1.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        txtTax1.Text = oLineItem.Tax1 != 0 ? (oLineItem.Tax1 * 100).ToString() : string.Empty;
                    }

                    // second tax
                    if (oLineItem.Tax2 != oTempLineItem.Tax2)
                    {
                        SetPricingTextDiffer(txtTax2, true);
                        m_alDifferTextBoxes.Add(txtTax2);
                    }
                    else if (txtTax2.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        txtTax2.Text = oLineItem.Tax2 != 0 ? (oLineItem.Tax2 * 100).ToString() : string.Empty;
                    }

                    //This is not entirely correct. Some customers do care if the two step markup amount is the same, and not use the %.
                    if (fTwoStepAmt != fTempTwoStepAmt)
                    {
                        SetPricingTextDiffer(txtTwoStepAmt, true);
                        m_alDifferTextBoxes.Add(txtTwoStepAmt);
                    }
                    else if (txtTwoStepAmt.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        txtTwoStepAmt.Text = fTwoStepAmt != 0 ? fTwoStepAmt.ToString() : string.Empty;
                    }
                    //This is not entirely correct. Some customers do care if the two step markup pct is the same, and not use the %.
                    if (fTwoStepPct != fTempTwoStepPct)
                    {
                        SetPricingTextDiffer(txtTwoStepPercent, true);
                        m_alDifferTextBoxes.Add(txtTwoStepPercent);
                    }
                    else if (txtTwoStepPercent.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        txtTwoStepPercent.Text = fTwoStepPct != 0 ? (fTwoStepPct * 100).ToString() : string.Empty;
                    }

                    // retention
                    float fTempRetentionPct;
                    // Retention is compared on the raw fractions; the display value is rounded to
                    // 6 places and scaled to a percent, and a zero leaves the box empty.
                    oTempLineItem.GetRetentionPercentage(out fTempRetentionPct);
                    if (fRetentionPct != fTempRetentionPct)
                    {
                        SetPricingTextDiffer(txtRetentionPct, true);
                        m_alDifferTextBoxes.Add(txtRetentionPct);
                    }
                    else if (txtRetentionPct.Text.Contains(DorroTo.LineItemControl.LineItemControlResources.Strings.Differ) == false)
                    {
                        float fDisplayRetentionPct = (float)Math.Round(fRetentionPct, 6) * 100;
                        txtRetentionPct.Text = fDisplayRetentionPct != 0 ? fDisplayRetentionPct.ToString() : string.Empty;
                    }
                }
            }
        }

        /// <summary>
        /// Switches a box between the Differ state (gray italic marker text followed by a space)
        /// and the normal state (black regular, empty). Callers detect the state with Contains on
        /// the marker, so the trailing space does not matter.
        /// </summary>
        private void SetPricingTextDiffer(TextBox txtBox, bool valuesDiffer)
        {
            if (valuesDiffer)
            {
                txtBox.ForeColor = Color.Gray;
                txtBox.Font = new Font(txtBox.Font, FontStyle.Italic);
                txtBox.Text = DorroTo.LineItemControl.LineItemControlResources.Strings.Differ + " ";
            }
            else
            {
                txtBox.ForeColor = Color.Black;
                txtBox.Font = new Font(txtBox.Font, FontStyle.Regular);
                txtBox.Text = string.Empty;
            }
        }

        /// <summary>
        /// The multiplier is 1 minus the cached markup fraction, e.g. 0.25 gives 0.75; the yellow
        /// error background is cleared since the value is now computed.
        /// </summary>
        private void UpdateMultiplier()
        {
            double newMultiplier = System.Convert.ToDouble(1);
            newMultiplier = newMultiplier - m_dMarkupPct;
            txtGMPctOrMultiplier.Text = newMultiplier.ToString();
            txtGMPctOrMultiplier.BackColor = Color.Empty;
        }

        /// <summary>
        /// Rewrites the percent box from the cached fraction: a Markup display shows it directly
        /// and a Discount display shows its complement, e.g. 0.25 shows as 25 or as 75.
        /// </summary>
        private void UpdateDiscountPercent()
        {
            double dTempMarkupPct = 0;

            if (m_oAppObject.User.MarkupDisplayType == MarkupDisplayTypes.Markup)
            {
                dTempMarkupPct = m_dMarkupPct;
            }
            else  // must be display type Discount
            {
                dTempMarkupPct = 1 - m_dMarkupPct;
            }

            dTempMarkupPct = dTempMarkupPct * 100;
            txtMarkupPct.Text = dTempMarkupPct.ToString();
            txtMarkupPct.BackColor = Color.Empty;
        }

        /// <summary>
        /// Copies the apply-to-all state into the save-as-preference checkbox on every change; the
        /// user can still change that checkbox afterwards.
        /// </summary>
        private void chkApplyAll_CheckedChanged(object sender, EventArgs e)
        {
            //All lines uses the quote markup preferences, so by default apply to all is also checked.
            chkSaveAsQuotePreference.Checked = chkApplyAll.Checked;
        }
    }
}
