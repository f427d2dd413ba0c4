/*
 * Edits the customer pricing of one quote line item in a modal Windows Forms dialog and keeps a
 * running total cost and discount on screen. The fields it covers are markup or discount, two-step
 * markup, freight, labor, two tax rates, taxability, retention and the pricing-profile option. The
 * constructor copies the line item's values into member fields, lets an optional programming-point
 * hook adjust the margins, and hides panels that do not apply, shrinking the form by each hidden
 * panel's height. FillData then writes those fields into the controls. Each text box's LostFocus
 * or Leave handler, and each combo's SelectedIndexChanged handler, parses its input, stores the
 * rounded value, sets m_bTotalCostDirty and calls CalculateTotalCost. On Accept, pending edits are
 * committed, yellow-flagged text boxes block saving, the margin is validated, and
 * BuildPriceChanges produces a PriceChanges object that is applied to the line item, every nested
 * line item and the user's installation charges.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace WeltaRia

{
	/// <summary>
	///  This dialog is displayed when the user selected the customer pricing button.
	/// </summary>
	public class CtrCustomPricing : System.Windows.Forms.Form
	{
        /// <summary>
        /// Created in the constructor and bound to the form, so the title-bar help button opens the
        /// topic below in the help file.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Customer_Custom_Price_Form.htm";
        #region Member Variables
        /// <summary>
        /// Results of CalculateTotalCost. m_dTotalCost and m_dTotalDiscount are also exposed
        /// through the TotalCost and TotalDiscount properties for the caller to read after the
        /// dialog closes.
        /// </summary>
        private double           m_dTotalCost, m_dTotalDiscount, m_dTotalMarkup, m_dTotalFreight, m_dTotalLabor, m_dTotalTax;
        /// <summary>
        /// Working copies of the line item's values. Amounts are rounded to 2 places and
        /// percentages to 6 places when loaded. Percentages are kept as fractions (0.25 for 25%),
        /// while the text boxes show them multiplied by 100.
        /// </summary>
        private double           m_dMarkupAmt, m_dMarkupPct, m_dFreightAmt, m_dLaborAmt,
                                 m_dTax1, m_dTax2, m_dTwoStepAmt, m_dTwoStepPct;
        /// <summary>
        /// Float percentages, also kept as fractions. ParseFloat divides the typed value by 100
        /// before storing it here.
        /// </summary>
        private float            m_fFreightPct, m_fLaborPct, m_fRetentionPct;

        /// <summary>
        /// m_bTotalCostDirty is set by every handler whose value actually changes; btnAccept_Click
        /// only validates and applies changes when it is true. m_bMarkupsAlwaysDisabled keeps the
        /// markup boxes read-only and also skips margin validation on Accept.
        /// </summary>
        private bool             m_bFreightTaxable, m_bLaborTaxable, m_bCustomerIsTaxable,
                                 m_bTotalCostDirty, m_bTwoStepUser, m_bTwoStep, m_UseCustomerListPrice, 
                                 m_UseCustomerListPriceCodes, m_bMultipleRetentions, m_bRetentionOnly, m_bUseMarkups, 
                                 m_bMarkupsAlwaysDisabled, m_bIgnoreProfilePreferences;

	    /// <summary>
	    /// May be null. In that case nothing is loaded, FillData is not called, and every working
	    /// field keeps its default of zero or false.
	    /// </summary>
	    private ZALDETIA.CommonLibrary.Quotation.IPriceFields m_oLineItem;		// The line item that we are editing customer pricing for
		
	    private ZALDETIA.IDataAccess.IDataAccess m_oDataAccess;			 // data access object to get validation parameters etc..
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;			 // quotation object...
		private ZALDETIA.User.clsUser m_oUser;					 // user object...
		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;	 // application object...
        /// <summary>
        /// Set in the constructor only when the matching quote line has installation charges.
        /// btnAccept_Click reassigns it from m_oLineItem. In retention-only mode, a non-null value
        /// tells the constructor that the installation panel was shown and its height added.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsLineItem m_oLI;  // standard lineitem needed for Installation charges
        /// <summary>
        /// Only read and written through the RefreshQuote property; nothing in this class changes
        /// it.
        /// </summary>
        private bool m_bRefreshQuote;
        /// <summary>
        /// True in vendor mode when the quote's dealer-point markup type is set and differs from
        /// the quote's own type. Markups are then converted to the dealer-point type for display
        /// and converted back in BuildPriceChanges.
        /// </summary>
        private bool m_bFlipMarkupType;
        /// <summary>
        /// The markup type the form edits in: the dealer-point type when flipped, otherwise the
        /// quote's type. DisplayAsMarkup, the multiplier and CalculateTotalCost all key off this
        /// value.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.MarkupTypes m_eDisplayedMarkupType;

        // Enables the calling app to clear dependent price list numbers dependent on this change:
        #region Programming Points
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
        #endregion
        /// <summary>
        /// Container created by InitializeComponent for the tooltip and disposed in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
        #endregion

        #region Constructors...
        /// <summary>
        ///  Constructor to initialize the controls and also pass the required parameters for validation.
        /// </summary>
        /// <param name="oLI">The line item on which the custom pricing will be done.</param>
        /// <param name="oDA">Dataaccess object</param>
        /// <param name="oQ">Quotation</param>
        /// <param name="oUser">User</param>
        public CtrCustomPricing(ZALDETIA.CommonLibrary.Quotation.IPriceFields oLI, ZALDETIA.IDataAccess.IDataAccess oDA,
            ZALDETIA.CommonLibrary.Quotation.clsQuotation oQ, clsUser oUser, bool UseCustomerListPrice,
            bool UseCustomerListPriceCodes, ZALDETIA.ApplicationObject.clsApplicationObject appObject)
            : this(oLI, oDA, oQ, oUser, UseCustomerListPrice, UseCustomerListPriceCodes, appObject, false, null)
        { 
        
        }
        /// <summary>
        ///  Constructor to initialize the controls and also pass the required parameters for validation.
        /// </summary>
        /// <param name="oLI">The line item on which the custom pricing will be done.</param>
        /// <param name="oDA">Dataaccess object</param>
        /// <param name="oQ">Quotation</param>
        /// <param name="oUser">User</param>
        /// <param name="programmingPoints">programming points for the UI.  Note:  do not pass in the APIs programming points here.</param>
        public CtrCustomPricing(ZALDETIA.CommonLibrary.Quotation.IPriceFields oLI, ZALDETIA.IDataAccess.IDataAccess oDA,
			ZALDETIA.CommonLibrary.Quotation.clsQuotation oQ, clsUser oUser, bool UseCustomerListPrice, 
            bool UseCustomerListPriceCodes, ZALDETIA.ApplicationObject.clsApplicationObject appObject, 
            bool retentionOnly, AProgrammingPoints programmingPoints)
		{
			// Must run first, because every following step reads or hides controls that
			// InitializeComponent creates.
			InitializeComponent();

            // Points the help button at a fixed topic in the help file and opens it by topic, not
            // by index or search.
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

			// Keeps the caller's objects by reference; BuildPriceChanges and btnAccept_Click later
			// write changes straight into m_oLineItem and its charges.
			m_oLineItem = oLI;
			m_oDataAccess = oDA;
			m_oQuote = oQ;
			m_oUser = oUser;
            m_oAppObject = appObject;
            m_oProgrammingPoints = programmingPoints;
			m_UseCustomerListPrice = UseCustomerListPrice;
		    // List price codes are honoured only for a real clsLineItem whose configurator type is
		    // Discounted or CategoryMarkup. Otherwise this is false even when the caller passes
		    // true.
		    m_UseCustomerListPriceCodes = UseCustomerListPriceCodes && oLI != null && oLI is clsLineItem &&
		                                  (oLI.ConfiguratorType == ConfiguratorTypes.Discounted ||
		                                   oLI.ConfiguratorType == ConfiguratorTypes.CategoryMarkup);
            m_bRetentionOnly = retentionOnly;
			// Security rights read once. Either two-step right hides the two-step panel and is
			// passed into every price calculation.
			m_bTwoStep = m_oUser.ValidateSecurity( "TwoStep" );
			m_bTwoStepUser = m_oUser.ValidateSecurity( "TwoStepUser" );

            // Example: in vendor mode, with the quote type set to Discount and the dealer-point
            // type set to Markup, the flag is true and the form shows and edits values as Markup.
            m_bFlipMarkupType = (m_oAppObject.VendorMode) && m_oQuote.MarkupTypeFromDealerPoint != MarkupTypes.Neither && m_oQuote.MarkupType != m_oQuote.MarkupTypeFromDealerPoint;
            m_eDisplayedMarkupType = (m_bFlipMarkupType) ? m_oQuote.MarkupTypeFromDealerPoint : m_oQuote.MarkupType;

            // If three step is active, lock two step markup fields
            // If all three step pricing are false, lock fields.
            bool bTwoStepShown = true;
            // Because && binds tighter than ||, the panel is hidden in three cases: the user holds
            // either two-step right; a non-dealer quote has no positive two-step margin
            // preference; or a programming point exists and returns false from
            // EnableTwoStepFields.
            if (m_bTwoStepUser || m_bTwoStep || (m_oQuote.QuoteType != QuoteTypes.DealerQuote && 
                m_oQuote.TwoStepMarginAmtPreference <= 0 &&
                m_oQuote.TwoStepMarginPctPreference <= 0)
                || m_oProgrammingPoints != null && !m_oProgrammingPoints.EnableTwoStepFields())
            {
                this.pnlTwoStep.Visible = false;
                bTwoStepShown = false;
                // Each hidden panel's height is subtracted so the fixed dialog does not leave a
                // gap. bTwoStepShown records this so the retention-only block does not subtract
                // the same height twice.
                this.Height -= this.pnlTwoStep.Height;
            }

            // Display either Markup or Discount:
		    if (DisplayAsMarkup())
		    {
		        // In markup mode, the discount total and the multiplier have no meaning, so both
		        // panels are hidden and the form shrinks by both heights.
		        this.pnlDiscount.Visible = false;
		        this.Height -= this.pnlDiscount.Height;
		        this.pnlMultiplier.Visible = false;
		        this.Height -= this.pnlMultiplier.Height;
                m_bUseMarkups = true;
            }
            else
            {
                // In discount mode, the markup boxes are reused for the discount by relabelling
                // them, and the gross-margin panel is hidden.
                this.lblMarkupAmt.Text = "Discount amount ($):";
                this.lblMarkupPct.Text = "Discount (%):";
                this.pnlGrossMarginPct.Visible = false;
                m_bUseMarkups = false;
            }

            // With retention enabled, the retention box stays visible. The warning panel remains
            // only when contract quoting is on and the quote was created from a template.
            if (m_oAppObject.AppConfig.EnableRetentionAndHeldItems)
            {
                // Retention Enabled but not a Retained Quote
                if (!m_oAppObject.AppConfig.EnableContractQuoting || !oQ.WasCreatedFromTemplate)
                {
                    this.pnlRetentionWarning.Visible = false;
                    this.Height -= this.pnlRetentionWarning.Height;
                }
            }
            // Retention Not Enabled
            else
            {
                // With retention disabled, both the retention box and its warning are removed, and
                // the form shrinks by both heights.
                this.pnlRetention.Visible = false;
                this.pnlRetentionWarning.Visible = false;

                this.Height -= this.pnlRetention.Height;
                this.Height -= this.pnlRetentionWarning.Height;
            }

            // Without pricing profiles, the "ignore profile" choice is meaningless, so its panel
            // is removed.
            if (!m_oAppObject.AppConfig.EnablePricingProfiles)
            {
                this.pnlPricingOption.Visible = false;
                this.Height -= this.pnlPricingOption.Height;
            }

		    // The title comes from a resource format string filled with the configured singular
		    // name for customer price.
		    this.Text = String.Format(CenterpointQuoteControlsResources.Strings.SpecifiedCustomPriceTitle, m_oAppObject.AppConfig.SystemNameCustomerPriceSingular);
			labelTaxExempt.Text = m_oAppObject.AppConfig.TaxExemptDisplayName;

            // Everything that reads line-item values is guarded here; with no line item, the form
            // opens with empty boxes.
            if (m_oLineItem != null)
            {
                m_dTotalCost = 0;
                m_dTotalDiscount = 0;
                m_dTotalMarkup = 0;
                m_dTotalFreight = 0;
                m_dTotalLabor = 0;
                m_dTotalTax = 0;
                // Loading is not an edit. The flag starts false and is only set by later handler
                // calls that change a value.
                m_bTotalCostDirty = false;

                m_bFreightTaxable = m_oLineItem.FreightTaxable;
                m_bLaborTaxable = m_oLineItem.LaborTaxable;
                m_bCustomerIsTaxable = m_oLineItem.CustomerIsTaxable;
                // The customer-taxable combo is disabled when the line locks its customer
                // taxability; freight and labor taxability stay editable.
                this.comboBoxTaxExempt.Enabled = !m_oLineItem.CustomerTaxableLocked;

                // Amounts are rounded to cents and percentages to 6 places. ParseDouble and the
                // other handlers compare typed input against these rounded values, so unchanged
                // input does not mark the form dirty.
                m_dMarkupAmt = Math.Round(m_oLineItem.MarkupAmt, 2);
                m_dFreightAmt = Math.Round(m_oLineItem.FreightCharge, 2);
                m_dLaborAmt = Math.Round(m_oLineItem.LaborBucketAmt, 2);
                m_dTwoStepAmt = Math.Round((double)m_oLineItem.TwoStepMarkupAmt, 2);
                m_dTwoStepPct = Math.Round((double)m_oLineItem.TwoStepMarkupPct, 6);
                m_dMarkupPct = Math.Round(m_oLineItem.MarkupPct, 6);
                m_fFreightPct = (float)Math.Round((double)m_oLineItem.FreightPct, 6);
                m_fLaborPct = (float)Math.Round((double)m_oLineItem.LaborBucketPct, 6);
                m_dTax1 = Math.Round(m_oLineItem.Tax1, 6);
                m_dTax2 = Math.Round(m_oLineItem.Tax2, 6);

                // Returns true when the line carries several retention percentages; the out value
                // is then shown as a net figure and FillData stars its label.
                m_bMultipleRetentions = m_oLineItem.GetRetentionPercentage(out m_fRetentionPct);
                m_fRetentionPct = (float)Math.Round((double)m_fRetentionPct, 6);

                // Ignoring profiles is only possible for a clsLineItem whose CustomerPricingOption
                // has the IgnorePricingOptions bit set; any other IPriceFields starts as not
                // ignoring.
                m_bIgnoreProfilePreferences = oLI is clsLineItem && (((clsLineItem)oLI).CustomerPricingOption & CustomerPricingOptions.IgnorePricingOptions) == CustomerPricingOptions.IgnorePricingOptions;

                // Converts the loaded markup percentage and amount, in place, from the quote's
                // type to the dealer-point type. BuildPriceChanges performs the reverse conversion
                // before saving.
                if (m_bFlipMarkupType)
                {
                    clsLineItem.ConvertLineItemMarkups(m_oLineItem, 
                            m_oQuote.MarkupType, m_oQuote.MarkupTypeFromDealerPoint, ref m_dMarkupPct, ref m_dMarkupAmt);
                }

                // The hook receives the margins as floats and may return new ones. Its results are
                // rounded back to the same precision as the loaded values: 2 places for amounts, 6
                // for percentages.
                if (m_oProgrammingPoints != null)
                {
                    AfterInitializePricingMarginParameters oParams = new WeltaRia.ProgrammingPoints.AfterInitializePricingMarginParameters();
                    //  Populate the ProgrammingPointParameter Data Member
                    oParams.Quote = m_oQuote;

                    //  Populate the data member values for the ProgrammingPoints.PricingMarginInfo Object
                    
                    oParams.MarginAmt = (float)m_dMarkupAmt;
                    oParams.MarginPct = (float)m_dMarkupPct;
                    oParams.TwoStepAmt = (float)m_dTwoStepAmt;
                    oParams.TwoStepPct = (float)m_dTwoStepPct;
                    oParams.TwoStepUser = m_bTwoStepUser;
                    
                    WeltaRia.ProgrammingPoints.AfterInitializePricingMarginResults oResults = m_oProgrammingPoints.AfterInitializePricingMargin(oParams);

                    //  Apply the results of the Programming points to the Local values used within this dialog
                    m_dMarkupAmt = Math.Round((double)oResults.MarginAmt, 2);
                    m_dMarkupPct = Math.Round((double)oResults.MarginPct, 6);
                    m_dTwoStepAmt = Math.Round((double)oResults.TwoStepAmt, 2);
                    m_dTwoStepPct = Math.Round((double)oResults.TwoStepPct, 6);
                }

                // Runs only after all working fields and any hook results are in place, because it
                // formats those fields into the controls and computes the first total.
                this.FillData();
            }

            // The markup boxes are locked in three cases: list price codes apply, the user holds
            // LockCustomerPrice, or a non-discountable line is shown in discount mode.
            m_bMarkupsAlwaysDisabled = m_UseCustomerListPriceCodes ||
                                       oUser.ValidateSecurity("LockCustomerPrice") ||
                                       (m_oLineItem != null && !m_oLineItem.Discountable && !DisplayAsMarkup());
            // Called after m_bMarkupsAlwaysDisabled is known. The pricing-option handler calls it
            // during FillData, before this flag is computed, and this call fixes the read-only
            // state.
            SetMarkupDiscountReadOnly();

                    // Finds the edited line among the quote's top-level line items to decide
                    // whether the installation-charge panel is shown. If no line matches, neither
                    // branch runs, and the panel and form height stay as set at design time.
                    foreach ( clsLineItemMaster oLineItemMaster in m_oQuote.LineItemMasters )
                    {
                        foreach ( clsLineItem oLineItem in oLineItemMaster )
                        {
                            if ( Object.Equals( oLineItem, m_oLineItem ) )
                            {
                                if ( oLineItem.InstallationCharges != null && oLineItem.InstallationCharges.HasCharges() )
                                { 
                                // The panel is shown, and the height is added back below. The
                                // checkbox starts unchecked and is checked only if one of the
                                // current user's live charges already applies markups.
                                pnlInstallationCharges.Visible = true;
                                m_oLI = oLineItem;
                                chkApplyToInstallCharges.Checked = false;
                                foreach ( Charge charge in m_oLI.InstallationCharges )
                                {
                                    if ( !charge.Deleted && charge.UserContext == m_oAppObject.User.UserContext && charge.ApplyMarkups )
                                    { 
                                        // Setting Checked to true raises CheckedChanged, which
                                        // sets m_bTotalCostDirty. Loading is no edit, so the flag
                                        // is cleared again.
                                        chkApplyToInstallCharges.Checked = true;
                                        m_bTotalCostDirty = false;
                                        break;
                                    }
                                }
                                // Grows the form for the panel just shown. The retention-only
                                // block below relies on m_oLI being set here to know there is
                                // height to take back.
                                this.Height += this.pnlInstallationCharges.Height; 
								}
                                else
                                {                                
                                // The matching line has no charges, so the panel is hidden and its
                                // height removed.
                                pnlInstallationCharges.Visible = false;
                                this.Height -= this.pnlInstallationCharges.Height;
                                }
                }
            }
                    }

            // Retention-only mode leaves just the retention entry. Every other panel still visible
            // is hidden, and its height is removed.
            if (m_bRetentionOnly)
            {
                pnlGeneral.Visible = false;
                this.Height -= this.pnlGeneral.Height;

                pnlCost.Visible = false;
                this.Height -= this.pnlCost.Height;

                if (bTwoStepShown)
                {
                    pnlTwoStep.Visible = false;
                    this.Height -= this.pnlTwoStep.Height;
                }

                // In markup mode the discount panel was already hidden and its height removed, so
                // it is only removed here in discount mode.
                if (!DisplayAsMarkup())
                {
                    pnlDiscount.Visible = false;
                    this.Height -= this.pnlDiscount.Height;
                }

                // A non-null m_oLI means the installation panel was made visible above, so it is
                // safe to subtract its height once.
                if (m_oLI != null)
                {
                    pnlInstallationCharges.Visible = false;
                    this.Height -= this.pnlInstallationCharges.Height;
                }
            }
            // The checkbox caption uses the configured installation charge label in lower case,
            // e.g. "Apply to install charges".
            string chargeLabel = m_oAppObject.AppConfig.InstallationChargeLabel;
            chkApplyToInstallCharges.Text = "Apply to " + chargeLabel.ToLower() + " charges";
        
            // Set the visibility of the Total Cost field based on the Contractor Security setting   
       
            if(m_oUser.ValidateSecurity(m_oAppObject.AppConfig.ContractorSecuritySetting))
            {
                // Users matching the configured contractor security setting do not see the total
                // cost box or its label.
                txtTotalCost.Visible = false;
                lblTotalCost.Visible = false;
            }
        }

        /// <summary>
        /// Example: a dealer quote whose displayed type is Discount shows as markup when discounts
        /// are not allowed for two-step quotes. A non-dealer quote shows as markup only when the
        /// displayed type is Markup.
        /// </summary>
        private bool DisplayAsMarkup()
        {
            return (m_eDisplayedMarkupType == MarkupTypes.Markup || 
                    (m_oQuote.QuoteType == QuoteTypes.DealerQuote &&
                      (m_eDisplayedMarkupType != MarkupTypes.Discount || !Pricing.AllowDiscountTypeForTwoStepQuotes)));
        }
        #endregion

        #region Properties...
        /// <summary>
        /// Read by the caller after the dialog closes to decide whether the line's prices need
        /// recalculating.
        /// </summary>
        public bool TotalCostDirty { get { return m_bTotalCostDirty; } }
        public double TotalDiscount { get { return m_dTotalDiscount; } set { m_dTotalDiscount = value; } }
		public double TotalCost { get { return m_dTotalCost; } set { m_dTotalCost = value; } }

        public bool RefreshQuote 
        {
            get { return m_bRefreshQuote; }
            set { m_bRefreshQuote = value; }
        }
        #endregion

        #region Methods

        #region Private Methods
        /// <summary>
        /// Fills textboxes and dropdownlists with values from business objects.
        /// </summary>
        private void FillData()
        {
            // Without a line item there is nothing to show, and CalculateTotalCost would
            // dereference it.
            if (m_oLineItem == null) return;

            // Only the No and Yes entries are added. No is selected when profiles are honoured and
            // Yes when ignored. Each selection raises cboPricingOption_SelectedIndexChanged, but
            // it derives the same flag, so nothing is marked dirty.
            foreach (EnumUIWrapper<GeneralYesNoChanges> wrapper in EnumUIWrapper<GeneralYesNoChanges>.GetValues(CommonLibraryResources.Strings.ResourceManager))
            {
                if (wrapper.Value == GeneralYesNoChanges.No)
                {
                    cboPricingOption.Items.Add(wrapper);
                    if (!m_bIgnoreProfilePreferences)
                    {
                        cboPricingOption.SelectedItem = wrapper;
                    }
                }
                else if (wrapper.Value == GeneralYesNoChanges.Yes)
                {
                    cboPricingOption.Items.Add(wrapper);
                    if (m_bIgnoreProfilePreferences)
                    {
                        cboPricingOption.SelectedItem = wrapper;
                    }
                }
            }

            // The markup boxes are left blank for framework lines, and for non-discountable lines
            // shown in discount mode.
            if (m_oLineItem.Discountable || DisplayAsMarkup())
            {
                if (m_oLineItem.ConfiguratorType != ConfiguratorTypes.FrameWorkLine)
                {
                    txtMarkupAmt.Text = m_dMarkupAmt.ToString();
                    // With the Markup display type, the stored fraction is shown as a percentage
                    // (0.25 shows 25). Otherwise its complement is shown (0.25 shows 75), and any
                    // non-positive value shows 0.
                    if (m_oUser.MarkupDisplayType == MarkupDisplayTypes.Markup)
                    {
                        txtMarkupPct.Text = (m_dMarkupPct * 100).ToString();
                    }
                    else
                    {
                        double dtmp = m_dMarkupPct * 100;
                        if (dtmp > 0)
                        {
                            dtmp = 100 - dtmp;
                            txtMarkupPct.Text = dtmp.ToString();
                        }
                        else
						{
                            txtMarkupPct.Text = "0";
                        }						
                    }
                }
            }

            // The multiplier is shown only for discount pricing without list price codes;
            // UpdateMultiplier turns 0.4 into 0.6.
            if (!m_UseCustomerListPriceCodes && m_eDisplayedMarkupType == MarkupTypes.Discount)
			{
                UpdateMultiplier();
            }

            if (m_bUseMarkups)
            {
                // Derived from the text just written, so the two boxes start in step with each
                // other.
                txtGrossMarginPct.Text = Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text);
            }

            textTwoStepAmt.Text = m_dTwoStepAmt.ToString();
			textTwoStepPercent.Text = (m_dTwoStepPct * 100).ToString();
            txtFreightAmt.Text = m_dFreightAmt.ToString();
			txtFreightPct.Text = (m_fFreightPct * 100).ToString();
			
			// For the freight and labor combos, index 0 means taxable and index 1 means not
			// taxable. Setting the index raises their handlers, but those act only when the index
			// disagrees with the field, so loading does not mark the form dirty.
			if (m_bFreightTaxable)
            {
				cbxFreightTaxable.SelectedIndex = 0;
            }
            else
			{
				cbxFreightTaxable.SelectedIndex = 1;
            }

            txtLaborAmt.Text = m_dLaborAmt.ToString();
			txtLaborPct.Text = (m_fLaborPct * 100).ToString();
            if (m_bLaborTaxable)
			{
                cbxLaborTaxable.SelectedIndex = 0;
			}
			else
			{
                cbxLaborTaxable.SelectedIndex = 1;
			}

			// The tax-exempt combo is reversed: index 1 means the customer is taxable and index 0
			// means exempt.
			if (m_bCustomerIsTaxable)
				comboBoxTaxExempt.SelectedIndex = 1;
			else
				comboBoxTaxExempt.SelectedIndex = 0;

            // Tax rates are stored as fractions and shown as percentages, e.g. 0.0625 shows 6.25.
            txtTax1.Text = (m_dTax1 * 100).ToString();
            txtTax2.Text = (m_dTax2 * 100).ToString();

            txtRetentionPct.Text = (m_fRetentionPct * 100).ToString();
            if (m_bMultipleRetentions)
            {
                // The asterisk marks a net figure when the line has several retention percentages.
                this.lblRetentionPct.Text = "*Net retention %:";
            }
			
            // Computes the starting totals from the loaded values. The cost is rounded to cents
            // only for display and storage here, since CalculateTotalCost leaves it unrounded.
            CalculateTotalCost();
            m_dTotalCost = Math.Round(m_dTotalCost, 2);
            txtTotalCost.Text = m_dTotalCost.ToString();
        }

        /// <summary>
        /// Calculates the total cost of the line by adding up all the markups, freights, labors and tax.
        /// any change in the chkbox(freight, labor or tax) triggers this method.
        /// </summary>
        private void CalculateTotalCost()
        {
            // GetCustomerMarkup decides through this ref flag whether the markup adds to the cost
            // or is shown as a discount.
            bool bAdditive = true;
            double dCustomerPrice;

            // An overridden price, or a line that may be priced by the quote's profile, keeps its
            // stored customer price, so markup edits do not move the totals. Otherwise the price
            // is recomputed from the current markup fields.
            if (m_oLineItem.OverrideCustomerPrice || LineMayAttemptProfilePricing())
            {
                dCustomerPrice = m_oLineItem.CustomerPrice;
            }
            else
            {
                dCustomerPrice = ZALDETIA.CommonLibrary.Pricing.ComputeCustomerPrice(m_oLineItem, m_dMarkupAmt, m_dMarkupPct, m_bTwoStepUser, m_bTwoStep, m_eDisplayedMarkupType, 
                    m_oQuote.QuoteType, m_UseCustomerListPrice||m_UseCustomerListPriceCodes, m_oAppObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, m_oQuote.TwoStepCompanyMarkupPriceType);
            }

            m_dTotalMarkup = ZALDETIA.CommonLibrary.Pricing.GetCustomerMarkup(m_oLineItem, dCustomerPrice, ref bAdditive, m_bTwoStepUser, m_bTwoStep, m_eDisplayedMarkupType, 
                m_oQuote.QuoteType, m_UseCustomerListPrice||m_UseCustomerListPriceCodes, m_oQuote.TwoStepCompanyMarkupPriceType);

            // Freight and labor are each a percentage of the customer price plus a flat amount.
            // Example: price 1000, freight 5% and 20 gives 70.
            m_dTotalFreight = (m_fFreightPct * dCustomerPrice) + m_dFreightAmt;
            m_dTotalLabor = (m_fLaborPct * dCustomerPrice) + m_dLaborAmt;

            double dTotalTax1 = 0, dTotalTax2 = 0;
            // The customer price is taxed only for a taxable customer, but freight and labor are
            // taxed by their own flags. Example: price 1000 taxable, freight 70 taxable, taxes 6%
            // and 1% gives 60 + 10 + 4.2 + 0.7 = 74.9.
            if (m_bCustomerIsTaxable)
			{
                dTotalTax1 = m_dTax1 * dCustomerPrice;
                dTotalTax2 = m_dTax2 * dCustomerPrice;
			}

            if (m_bFreightTaxable)
            {
                dTotalTax1 += m_dTax1 * m_dTotalFreight;
                dTotalTax2 += m_dTax2 * m_dTotalFreight;
            }

            if (m_bLaborTaxable)
            {
                dTotalTax1 += m_dTax1 * m_dTotalLabor;
                dTotalTax2 += m_dTax2 * m_dTotalLabor;
            }
            // The rounding goes through decimal with AwayFromZero, so a half cent always rounds up
            // in size, e.g. 74.905 becomes 74.91.
            m_dTotalTax = (double)Math.Round((decimal)(dTotalTax1 + dTotalTax2), 2, MidpointRounding.AwayFromZero);

            // Additive: the markup is part of the cost and the discount is zero. Otherwise the
            // markup amount is reported as the discount and left out of the cost.
            if (bAdditive)
            {
                m_dTotalCost = m_dTotalMarkup + m_dTotalFreight + m_dTotalLabor + m_dTotalTax;
                m_dTotalDiscount = 0;
			}
			else
			{
                m_dTotalDiscount = m_dTotalMarkup;
                m_dTotalCost = m_dTotalFreight + m_dTotalLabor + m_dTotalTax;
            }
            // Only the discount is rounded and displayed here; every caller rounds and displays
            // m_dTotalCost itself.
            m_dTotalDiscount = Math.Round(m_dTotalDiscount, 2);
            textTotalDiscount.Text = m_dTotalDiscount.ToString();

        }

        /// <summary>
        /// Determines if the line item is in a quote with a pricing profile set and the line won't ignore the profile.
        /// </summary>
        /// <returns>True if the line might use the profile, false otherwise.</returns>
        private bool LineMayAttemptProfilePricing()
        {
            // True only for a clsLineItem in a quote with a pricing profile while the user has not
            // chosen to ignore it. CalculateTotalCost then keeps the line's stored customer price.
            return m_oLineItem is clsLineItem && m_oQuote != null && m_oQuote.PricingProfile != null && !m_bIgnoreProfilePreferences;
        }

        private void SetMarkupDiscountReadOnly()
        {
            // The markup, multiplier and gross-margin boxes are read-only while a profile is in
            // force (profiles enabled and not ignored), or when markups are always disabled.
            bool bLockPricingValues = m_oAppObject.AppConfig.EnablePricingProfiles && !m_bIgnoreProfilePreferences;
            bool bReadOnly = m_bMarkupsAlwaysDisabled || bLockPricingValues;

            this.txtGrossMarginPct.ReadOnly = bReadOnly;
            this.txtMultiplier.ReadOnly = bReadOnly;
            this.txtMarkupPct.ReadOnly = bReadOnly;
            this.txtMarkupAmt.ReadOnly = bReadOnly;
        }
        #endregion

        #region Text Box Validations
        /// <summary>
		/// Ensure a double value is typed into text box - if so calls that value dSource.
		/// any change in the chkbox(freight, labor or tax) triggers this method.
        /// </summary>
        /// <param name="txtBox">textBox that holds the double value.</param>
        /// <param name="dSource">dSource that will be assigned the double value of the resp. textBox </param>
        private void ParseDouble(ref TextBox txtBox, ref double dSource)
		{
			// Shared by the amount boxes; the ref TextBox lets one method serve each of them. A
			// parse failure colours the box yellow, and HasInvalidData later refuses to save while
			// it stays yellow.
			try
			{
				txtBox.BackColor = Color.Empty;
				double dTmp = double.Parse(txtBox.Text);
                // Rounded to cents and written back, so the box shows what is stored. Example:
                // "12.3456" becomes 12.35.
                dTmp = Math.Round(dTmp, 2);
                txtBox.Text = dTmp.ToString();

                // Totals are recomputed and the form marked dirty only on a real change, so
                // tabbing through a box leaves the dirty flag alone.
                if (dSource != dTmp)
                {
                    dSource = dTmp;
                    m_bTotalCostDirty = true;
                    CalculateTotalCost();
                    m_dTotalCost = Math.Round(m_dTotalCost, 2);
                    txtTotalCost.Text = m_dTotalCost.ToString();
                }
			}
			catch
			{
				// The working field keeps its previous value; only the colour records the bad
				// input.
				txtBox.BackColor = Color.Yellow;
			}
		}
		
        /// <summary>
        /// Ensure a float value is typed into text box - if so calls that value fSource.
        /// any change in the chkbox(freight, labor or tax) triggers this method.
        /// </summary>
        /// <param name="txtBox">textBox that holds the float value.</param>
        /// <param name="fSource">fSource will be that will be assigned the double value of the resp. textBox</param>
		private void ParseFloat(ref TextBox txtBox, ref float fSource)
		{
			// Used for percentage boxes whose fields are floats. The typed percentage is rounded
			// to 4 places for display, then divided by 100 for storage, e.g. "5" stores 0.05.
			try
			{
				txtBox.BackColor = Color.Empty;
				float fTmp = float.Parse(txtBox.Text);
                fTmp = (float)Math.Round((double)fTmp, 4);
                txtBox.Text = fTmp.ToString();
                fTmp = fTmp / 100;

                if (fSource != fTmp)
                {
                    fSource = fTmp;
                    m_bTotalCostDirty = true;
                    CalculateTotalCost();
                    m_dTotalCost = Math.Round(m_dTotalCost, 2);
                    txtTotalCost.Text = m_dTotalCost.ToString();
                }

			}
			catch
			{
				// As in ParseDouble, the field is left unchanged and the yellow colour marks the
				// box as invalid.
				txtBox.BackColor = Color.Yellow;
			}
        }
        #endregion

        #region misc
        private bool HasInvalidData()
        {
            // Searches two levels only: the panels inside pnlMain and their direct children. Only
            // exact TextBox instances are checked, and the first yellow one gets focus so the user
            // lands on it.
            foreach (Control ctr in this.pnlMain.Controls)
            {
                foreach (Control childCtrl in ctr.Controls)
                {
                    if (childCtrl.GetType() == typeof(TextBox) && 
                        ((TextBox)childCtrl).BackColor == Color.Yellow)
                    {
                        childCtrl.Focus();
    			        return true;
                    }
                }
            }
            return false;
        }

        private void UpdateMultiplier()
        {
            // Multiplier = 1 − discount fraction, e.g. a discount of 0.4 shows a multiplier of
            // 0.6. Showing it clears any yellow colour left from an earlier bad entry.
            double dMultiplier = 1.0;

            dMultiplier -= m_dMarkupPct;
            txtMultiplier.Text = dMultiplier.ToString();
            txtMultiplier.BackColor = Color.Empty;
        }

        private void UpdateDiscountPercent()
        {
            // Reverse of txtMultiplier_Leave. With the Markup display type the fraction shows as
            // itself × 100 (0.35 shows 35); otherwise as its complement (0.35 shows 65).
            double dDiscount = 0;

            if (m_oAppObject.User.MarkupDisplayType == MarkupDisplayTypes.Markup)
            {
                dDiscount = m_dMarkupPct;
            }
            else
            {
                dDiscount = 1 - m_dMarkupPct;
            }
            dDiscount = dDiscount * 100;

            txtMarkupPct.Text = dDiscount.ToString();
            txtMarkupPct.BackColor = Color.Empty;
        }
        #endregion

        #region Button Methods
        /// <summary>
        /// Validates the entered values and applies the customer price changes to the line item.
        /// </summary>
        /// <param name="sender">not used</param>
        /// <param name="e">not used</param>
        private void btnAccept_Click( object sender, EventArgs e )
        {
            // hack to make sure data committed to underlying objects - the 
            // focus move tells all textfields to update their underlying objects...
            if ( btnAccept.ContainsFocus == false )
            {
                // Moving focus to the button raises LostFocus or Leave on the box being edited, so
                // its value is parsed and stored before the checks below. A failure to move focus
                // is ignored.
                try
                {
                    btnAccept.Focus();
                }
                catch { }
            }

            //	check to see if any field have a yellow back ground - if so dont call okay
            if ( this.HasInvalidData() )
            {
				// OK returns to the form so the user can correct the yellow boxes; Cancel closes
				// it without applying anything.
				const MessageBoxButtons BUTTONS = MessageBoxButtons.OKCancel;

				if ( MessageBox.Show( this, 
                    CenterpointQuoteControlsResources.Strings.ThereIsInvalidDataPresentOnTheFormClickOKToFixTheDataCancelToCloseTheFormWithoutSaving, 
                    this.Text, 
                    BUTTONS ) == DialogResult.OK )
				{
                    return;
				}
				else
				{
					this.Close();
					return;
				}
            }

            //		ok - if data check to make sur eall fields have been blurred (ie. gotten focus and then lost it!) so the text fields can update ...
            bool bOkay	= true;

            // When no value changed, the else branch only closes with OK and leaves the line item
            // untouched.
            if ( m_bTotalCostDirty )
            {
				
				// First Validate the Margin
				// --------------------------

                // only if the user is actually able to change those settings...
                if ( !m_bMarkupsAlwaysDisabled )
				{
					// The margin is checked against the quote's client and two-step company. The
					// error text comes back through err_message and is shown before the dialog
					// stays open.
					string err_message = String.Empty;
					if ( ( bOkay = PricingShared.ValidateMargin( m_oQuote.ClientID, m_oQuote.TwoStepCompanyID, m_oDataAccess,
                        m_oLineItem, true, m_oQuote.MarkupType, m_dMarkupPct, m_dMarkupAmt,
						out err_message, m_oQuote.MarkupTypeFromDealerPoint ) ) == false )
					{
						// One of the two markups is below minimum margin
						// so show an error message

						MessageBox.Show( this, err_message, this.Text, MessageBoxButtons.OK );
					}
				}

                // bOkay stays true when markups are locked, since validation was skipped.
                if (bOkay)
                {                                  
                    // BuildPriceChanges converts the markup fields back to the quote's type in
                    // place when flipped, so the installation-charge code below uses the converted
                    // values.
                    PriceChanges oPriceChanges = BuildPriceChanges();

                    // Enable calling code to clear any dependent price list values as they may have changed:
                    if ( m_oProgrammingPoints != null )
                    {
                        // The hook receives the built changes and may return a replacement object,
                        // which is what gets applied.
                        AfterBuildPriceChangesParameters oParams = 
                            new WeltaRia.ProgrammingPoints.AfterBuildPriceChangesParameters();
                        oParams.Quote = m_oQuote;
                        oParams.PriceChanges = oPriceChanges;
                        oParams.TwoStepUser = m_bTwoStepUser || m_bTwoStep;

                        oPriceChanges = m_oProgrammingPoints.AfterBuildPriceChanges(oParams).PriceChanges;
                    }

                    // The changes go to the edited line and then to every nested line item, at any
                    // depth. An explicit stack replaces recursion: each popped item's children are
                    // pushed in turn.
                    oPriceChanges.ApplyCustomerPriceChanges(m_oLineItem);
                    if (m_oLineItem is clsLineItem)
                    {
                        m_oLI = (clsLineItem)m_oLineItem;
                        if (m_oLI.LineItems != null && m_oLI.LineItems.Count > 0)
                        {
                            Stack<clsLineItem> oStack = new Stack<clsLineItem>(m_oLI.LineItems);
                            while (oStack.Count > 0)
                            {
                                clsLineItem oLI = oStack.Pop();
                                oPriceChanges.ApplyCustomerPriceChanges(oLI);
                                if (oLI.LineItems != null && oLI.LineItems.Count > 0)
                                {
                                    oLI.LineItems.ForEach(oStack.Push);
                                }
                            }
                        }

                        // Only live charges belonging to the current user context are updated.
                        // Discount quotes store the markup negated, e.g. a 0.1 discount is written
                        // as −0.1.
                        if (m_oLI.InstallationCharges != null)
                        {
                            foreach (Charge charge in m_oLI.InstallationCharges)
                            {
                                if (charge.Deleted == false && charge.UserContext == m_oAppObject.User.UserContext)	// don't bother updating deleted charges - they are not actuall in the FPTAO
                                {
                                    int multiplier;
                                    if (m_oQuote.MarkupType == MarkupTypes.Discount)
                                        multiplier = -1;
                                    else
                                        multiplier = 1;

                                    // The charge applies markups exactly when the checkbox is
                                    // checked; its markup values are overwritten either way.
                                    charge.ApplyMarkups = chkApplyToInstallCharges.Checked ? true : false;
                                    charge.MarkupAmt = m_dMarkupAmt * multiplier;
                                    charge.MarkupPct = m_dMarkupPct * multiplier;

                                    // Tax rates are copied only to taxable charges. Each touched
                                    // charge is flagged dirty so the change is picked up.
                                    if (charge.CustomerIsTaxable)
                                    {
                                        charge.Tax1 = m_dTax1;
                                        charge.Tax2 = m_dTax2;
                                    }
                                
                                    charge.Dirty = true;
                                }
                            }
                        }
                    }


                    // If we got this far, close the window...
                    DialogResult = DialogResult.OK;
                }
				else
				{ 
                    // A failed margin check leaves the dialog open and returns the user to the
                    // markup percentage.
                    txtMarkupPct.Focus();
				}
            }
            else
			{
				// Don't do anything...
				this.DialogResult = DialogResult.OK;
			}
        }

        private PriceChanges BuildPriceChanges()
        {
            // The object starts from its own defaults. The two-step fields are filled only when
            // they differ from the line's current values.
            PriceChanges oPriceChanges = new PriceChanges();

            // Converts the markup fields back from the displayed dealer-point type in place.
            // Another call would convert them again, so this runs once per Accept.
            if (m_bFlipMarkupType)
            {
                clsLineItem.ConvertLineItemMarkups(m_oLineItem, 
                    m_oQuote.MarkupTypeFromDealerPoint, m_oQuote.MarkupType, ref m_dMarkupPct, ref m_dMarkupAmt);
            }

            // Double values reach the float properties by formatting them and parsing the text
            // back.
            oPriceChanges.MarkupAmt = float.Parse(m_dMarkupAmt.ToString());
            oPriceChanges.MarkupPercentage = float.Parse(m_dMarkupPct.ToString());
            oPriceChanges.FreightAmt = m_dFreightAmt;
            oPriceChanges.FreightPct = m_fFreightPct;
            oPriceChanges.LaborAmt = m_dLaborAmt;
            oPriceChanges.LaborPct = m_fLaborPct;
            oPriceChanges.Tax1 = m_dTax1;
            oPriceChanges.Tax2 = m_dTax2;
            oPriceChanges.FreightTaxable = m_bFreightTaxable;
            oPriceChanges.LaborTaxable = m_bLaborTaxable;
            oPriceChanges.RetentionPct = m_fRetentionPct;
            oPriceChanges.CustomerIsTaxable = m_bCustomerIsTaxable ? TaxExemptChanges.Yes : TaxExemptChanges.No;
            // Two-step amount and percentage are only sent when they differ from the line's stored
            // float rounded to 2 places. Example: stored 10.5 and field 10.5 match, so the amount
            // is left unset.
            if (!FloatAndDoubleAreEqual(m_oLineItem.TwoStepMarkupAmt, m_dTwoStepAmt, 2))
                oPriceChanges.TwoStepMarkupAmt = float.Parse(m_dTwoStepAmt.ToString());
            if (!FloatAndDoubleAreEqual(m_oLineItem.TwoStepMarkupPct, m_dTwoStepPct, 2))
                oPriceChanges.TwoStepMarkupPercentage = float.Parse(m_dTwoStepPct.ToString());

            // UsePricingOptions is always present, with IgnorePricingOptions added when the user
            // chose to ignore the profile.
            oPriceChanges.CustomerPricingOption = CustomerPricingOptions.UsePricingOptions;
            if (m_bIgnoreProfilePreferences)
                oPriceChanges.CustomerPricingOption |= CustomerPricingOptions.IgnorePricingOptions;

            return oPriceChanges;
        }

        /// <summary>
        /// Used to handle float contained within a double or otherwise
        /// </summary>
        /// <param name="floatValue">float value</param>
        /// <param name="doubleValue">double value</param>
        /// <param name="decimalPlaces">rounded to decimal places</param>
        /// <returns>return true if float is the same as double</returns>
        private bool FloatAndDoubleAreEqual( float floatValue, double doubleValue, int decimalPlaces)
        {
            // Only the float side is rounded before comparing; the double is compared exactly as
            // given.
            return (Math.Round( (double)floatValue, decimalPlaces ) == doubleValue);
        }

        /// <summary>
        /// close the dialog...
        /// </summary>
        /// <param name="sender">not used</param>
        /// <param name="e">not used</param>
        private void btnCancel_Click( object sender, System.EventArgs e )
        {
            // Sets the Cancel result before closing so the caller sees that nothing was applied.
            DialogResult = DialogResult.Cancel;
            Close();
        }
		#endregion
		#endregion

        #region Event Notifications
        /// <summary>
        /// Loses focus on markup percentage and checks the user's data isn't wrong.
        /// </summary>
        private void OnLostFocus_MarkupPct(object sender, System.EventArgs e)
        {
            // Converts the typed markup or discount percentage to the stored fraction. With the
            // Markup display type, "25" stores 0.25. Otherwise the text is the complement: "75"
            // stores 0.25, and zero or negative input stores 0.
            try
            {
                txtMarkupPct.BackColor = Color.Empty;

                // In markup mode, the gross-margin box is refilled from the markup percentage
                // whenever it is empty or no longer matches, keeping the two views in step.
                if (m_bUseMarkups)
                {
                    if ((String.IsNullOrEmpty(txtGrossMarginPct.Text)) ||
                        (!String.IsNullOrEmpty(txtGrossMarginPct.Text) && (txtMarkupPct.Text != Pricing.GrossMarginToMarkupPct(txtGrossMarginPct.Text))))
                    {
                        txtGrossMarginPct.Text = Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text);
                    }
                }

                double dMarkupPct = double.Parse(txtMarkupPct.Text);
                dMarkupPct = Math.Round(dMarkupPct, 4);
                // The text is rewritten with the 4-place rounding so the box shows exactly what is
                // stored.
                txtMarkupPct.Text = dMarkupPct.ToString(); // reset what was entered in case of rounding...
                if (m_oUser.MarkupDisplayType == MarkupDisplayTypes.Markup)
                {
                    dMarkupPct = dMarkupPct / 100;
                }
                else
                {
                    if ((dMarkupPct / 100) > 0) // Prevent zero division error
                    {
                        // The complement is rounded again to 4 places so the comparison below does
                        // not see float noise as a change.
                        dMarkupPct = Math.Round(1 - (dMarkupPct / 100), 4);
                    }
                    else
                    {
                        dMarkupPct = 0; // Divide by zero not allowed
                    }
                }
                // Only a real change marks the form dirty. In discount mode it also refreshes the
                // multiplier, and it recomputes the totals.
                if (m_dMarkupPct != dMarkupPct)
                {
                    m_dMarkupPct = dMarkupPct;
                    m_bTotalCostDirty = true;
                    if (m_eDisplayedMarkupType == MarkupTypes.Discount)
                    {
                        UpdateMultiplier();
                    }
                    CalculateTotalCost();
                    m_dTotalCost = Math.Round(m_dTotalCost, 2);
                    txtTotalCost.Text = m_dTotalCost.ToString();
                }
            }
            catch
			{
                // A bad number leaves m_dMarkupPct as it was and marks the box yellow for
                // HasInvalidData.
                txtMarkupPct.BackColor = Color.Yellow;
			}
        }

        private void txtGrossMarginPct_Leave(object sender, System.EventArgs e)
        {
            try
            {
                // Inverse of OnLostFocus_MarkupPct: an edited gross margin rewrites the markup
                // percentage text first, then that text is converted with the same display-type
                // rules.
                txtGrossMarginPct.BackColor = Color.Empty;

                if (!String.IsNullOrEmpty(txtGrossMarginPct.Text))
                {
                    if ((String.IsNullOrEmpty(txtMarkupPct.Text)) ||
                        (!String.IsNullOrEmpty(txtMarkupPct.Text) && (txtGrossMarginPct.Text != Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text))))
                    {
                        txtMarkupPct.Text = Pricing.GrossMarginToMarkupPct(txtGrossMarginPct.Text);
                    }
                }

                // Parses the markup box rather than the margin box, so a margin that converts to
                // unparsable text turns the margin box yellow.
                double dMarkupPct = double.Parse(txtMarkupPct.Text);
                dMarkupPct = Math.Round(dMarkupPct, 4);

                if (m_oUser.MarkupDisplayType == MarkupDisplayTypes.Markup)
                {
                    dMarkupPct = dMarkupPct / 100;
                }
                else
                {
                    if ((dMarkupPct / 100) > 0) // Prevent zero division error
                    {
                        dMarkupPct = Math.Round(1 - (dMarkupPct / 100), 4);
                    }
                    else
                    {
                        dMarkupPct = 0; // Divide by zero not allowed
                    }
                }
                // A change marks the form dirty and recomputes the totals; the markup text itself
                // is not rounded or rewritten here.
                if (m_dMarkupPct != dMarkupPct)
                {
                    m_dMarkupPct = dMarkupPct;
                    m_bTotalCostDirty = true;
                    CalculateTotalCost();
                    m_dTotalCost = Math.Round(m_dTotalCost, 2);
                    txtTotalCost.Text = m_dTotalCost.ToString();
                }
            }
            catch
            {
                txtGrossMarginPct.BackColor = Color.Yellow;
            }
        }

        /// <summary>
        /// Loses focus on two step markup amount and checks the user's data is correct.
        /// </summary>
        private void OnLostFocus_TwoStepMarkupAmt(object sender, System.EventArgs e)
        {
            // The two-step amount is rounded to cents and stored through the shared double parser.
            ParseDouble(ref textTwoStepAmt, ref m_dTwoStepAmt);
        }

        /// <summary>
        /// Loses focus on two step markup percentage and checks the user's data is correct.
        /// </summary>
        private void OnLostFocus_TwoStepMarkupPct(object sender, System.EventArgs e)
        {
            // The two-step percentage always takes the typed value as a plain percentage, whatever
            // the user's display type, e.g. "12.5" stores 0.125.
            try
            {
                textTwoStepPercent.BackColor = Color.Empty;
                double dMarkupPct = double.Parse(textTwoStepPercent.Text);
                dMarkupPct = Math.Round(dMarkupPct, 4);
                textTwoStepPercent.Text = dMarkupPct.ToString();	// round what you tell the user about...
                dMarkupPct = dMarkupPct / 100;
                if (m_dTwoStepPct != dMarkupPct)
                {
                    m_dTwoStepPct = dMarkupPct;
                    m_bTotalCostDirty = true;
                    CalculateTotalCost();
                    m_dTotalCost = Math.Round(m_dTotalCost, 2);
                    txtTotalCost.Text = m_dTotalCost.ToString();
                }
            }
            catch
            {
                textTwoStepPercent.BackColor = Color.Yellow;
            }
        }

        /// <summary>
        /// Loses focus on markup amount and checks the user's data is correct.
        /// </summary>
        private void OnLostFocus_MarkupAmt(object sender, System.EventArgs e)
        {
            ParseDouble(ref txtMarkupAmt, ref m_dMarkupAmt);
        }

        /// <summary>
        /// Loses focus on freight percentage and checks the user's data is correct.
        /// </summary>
        private void OnLostFocus_FreightPct(object sender, System.EventArgs e)
        {
            ParseFloat(ref txtFreightPct, ref m_fFreightPct);
        }

        /// <summary>
        /// Loses focus on freight amount and checks the user's data is correct.
        /// </summary>
        private void OnLostFocus_FreightAmt(object sender, System.EventArgs e)
        {
            ParseDouble(ref txtFreightAmt, ref m_dFreightAmt);
        }

        /// <summary>
        /// Loses focus on labor percentage and checks the user's data is correct.
        /// </summary>
        private void OnLostFocus_LaborPct(object sender, System.EventArgs e)
        {
            ParseFloat(ref txtLaborPct, ref m_fLaborPct);
        }

        /// <summary>
        /// Loses focus on labor amount and checks the user's data is correct.
        /// </summary>
        private void OnLostFocus_LaborAmt(object sender, System.EventArgs e)
        {
            ParseDouble(ref txtLaborAmt, ref m_dLaborAmt);
        }

        /// <summary>
        /// Loses focus on tax1 and checks the user's data is correct.
        /// </summary>
		private void OnLostFocus_Tax1(object sender, System.EventArgs e)
		{
			// The typed tax percentage is rounded to 4 places, shown, then stored as a fraction,
			// e.g. "6.25" stores 0.0625.
			try
			{
				txtTax1.BackColor = Color.Empty;
				double dTax1 = double.Parse(txtTax1.Text);
                dTax1 = Math.Round(dTax1, 4);
                txtTax1.Text = dTax1.ToString();	// round what you tell the user about...
                dTax1 = dTax1 / 100;

                // Only a real change recomputes the tax total and marks the form dirty.
                if (m_dTax1 != dTax1)
                {
                    m_dTax1 = dTax1;
                    m_bTotalCostDirty = true;
                    CalculateTotalCost();
                    m_dTotalCost = Math.Round(m_dTotalCost, 2);
                    txtTotalCost.Text = m_dTotalCost.ToString();
                }
			}
            catch
			{
                txtTax1.BackColor = Color.Yellow;
			}

				
		}

        /// <summary>
        /// Loses focus on tax2 and checks the user's data is correct.
        /// </summary>
		private void OnLostFocus_Tax2(object sender, System.EventArgs e)
		{
			// Same handling as Tax1, applied to the second rate.
			try
			{
				txtTax2.BackColor = Color.Empty;
				double dTax2 = double.Parse(txtTax2.Text);
                dTax2 = Math.Round(dTax2, 4);
                txtTax2.Text = dTax2.ToString();	// round what you tell the user about...
                dTax2 = dTax2 / 100;

                if (m_dTax2 != dTax2)
                {
                    m_dTax2 = dTax2;
                    m_bTotalCostDirty = true;
                    CalculateTotalCost();
                    m_dTotalCost = Math.Round(m_dTotalCost, 2);
                    txtTotalCost.Text = m_dTotalCost.ToString();
                }
			}
            catch
			{
                txtTax2.BackColor = Color.Yellow;
			}
		}

        private void OnLostFocus_RetentionPct(object sender, System.EventArgs e)
        {
            // ParseFloat stores the value first, then the result is clamped to 0–100%. Example:
            // "150" becomes 1 and shows 100, and "-5" becomes 0. Retention does not enter
            // CalculateTotalCost, so no recalculation is needed after clamping.
            ParseFloat(ref txtRetentionPct, ref m_fRetentionPct);

            double dRetentionPct;
            if (Double.TryParse(this.txtRetentionPct.Text, out dRetentionPct))
            {
                if (dRetentionPct > 100)
                {
                    this.m_fRetentionPct = (float)1;
                    this.txtRetentionPct.Text = (m_fRetentionPct * 100).ToString();
                }
                else if (dRetentionPct < 0)
                {
                    this.m_fRetentionPct = (float)0;
                    this.txtRetentionPct.Text = (m_fRetentionPct * 100).ToString();
                }
            }
        }

        private void cbxFreightTaxable_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Acts only when the chosen index disagrees with the stored flag, so setting the same
            // index in FillData changes nothing.
            if (cbxFreightTaxable.SelectedIndex == 0 && m_bFreightTaxable == false)
            {
                m_bFreightTaxable = true;
                m_bTotalCostDirty = true;
                CalculateTotalCost();
                m_dTotalCost = Math.Round(m_dTotalCost, 2);
                txtTotalCost.Text = m_dTotalCost.ToString();
            } 
            else if (cbxFreightTaxable.SelectedIndex == 1 && m_bFreightTaxable)
            {
                m_bFreightTaxable = false;
                m_bTotalCostDirty = true;
                CalculateTotalCost();
                m_dTotalCost = Math.Round(m_dTotalCost, 2);
                txtTotalCost.Text = m_dTotalCost.ToString();
            }
        }

        private void cbxLaborTaxable_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Same pattern as freight: index 0 is taxable, and only a real change recomputes.
            if (cbxLaborTaxable.SelectedIndex == 0 && m_bLaborTaxable == false)
            {
                m_bLaborTaxable = true;
                m_bTotalCostDirty = true;
                CalculateTotalCost();
                m_dTotalCost = Math.Round(m_dTotalCost, 2);
                txtTotalCost.Text = m_dTotalCost.ToString();
            } 
            else if ( cbxLaborTaxable.SelectedIndex == 1 && m_bLaborTaxable )
            {
                m_bLaborTaxable = false;
                m_bTotalCostDirty = true;
                CalculateTotalCost();
                m_dTotalCost = Math.Round(m_dTotalCost, 2);
                txtTotalCost.Text = m_dTotalCost.ToString();
            }
        }

        private void comboBoxTaxExempt_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Index 1 means the customer is taxable. Switching to it adds tax on the customer
            // price; switching to 0 leaves only freight and labor tax.
            if ( comboBoxTaxExempt.SelectedIndex == 1 && m_bCustomerIsTaxable == false )
            {
                m_bCustomerIsTaxable = true;
                m_bTotalCostDirty = true;
                CalculateTotalCost();
                m_dTotalCost = Math.Round(m_dTotalCost, 2);
                txtTotalCost.Text = m_dTotalCost.ToString();
            } 
            else if ( comboBoxTaxExempt.SelectedIndex == 0 && m_bCustomerIsTaxable )
            {
                m_bCustomerIsTaxable = false;
                m_bTotalCostDirty = true;
                CalculateTotalCost();
                m_dTotalCost = Math.Round(m_dTotalCost, 2);
                txtTotalCost.Text = m_dTotalCost.ToString();
            }
        }

        private void txtMultiplier_Leave(object sender, EventArgs e)
        {
            try
            {
                // The typed multiplier sets the discount fraction as its complement. Example: 0.65
                // stores 0.35, and UpdateDiscountPercent then rewrites the percentage box.
                double dMarkupPctValue = 0;
                double dMultiplierValue = double.Parse(txtMultiplier.Text);
                dMultiplierValue = Math.Round(dMultiplierValue, 4);
                txtMultiplier.Text = dMultiplierValue.ToString();
                txtMultiplier.BackColor = Color.Empty;

                dMarkupPctValue = Math.Round(1 - dMultiplierValue, 4);
                if (m_dMarkupPct != dMarkupPctValue)
                {
                    m_dMarkupPct = dMarkupPctValue;
                    m_bTotalCostDirty = true;
                    UpdateDiscountPercent();
                    CalculateTotalCost();
                    m_dTotalCost = Math.Round(m_dTotalCost, 2);
                    txtTotalCost.Text = m_dTotalCost.ToString();
                }
            }
            catch
            {
                // A bad multiplier leaves the discount unchanged and marks the box yellow.
                txtMultiplier.BackColor = Color.Yellow;
            }
		}

        private void chkApplyToInstallCharges_CheckedChanged(object sender, System.EventArgs e)
        {
                    // Any toggle counts as an edit so Accept rewrites the installation charges.
                    // The constructor clears the flag after its own programmatic check.
                    m_bTotalCostDirty = true;
			}

        private void cboPricingOption_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Guards against events raised while the selection is empty.
            if (cboPricingOption.SelectedItem == null)
            {
                return;
            }

            bool wasIgnoring = m_bIgnoreProfilePreferences;
            // Yes means the profile is ignored, which unlocks the markup boxes through
            // SetMarkupDiscountReadOnly and lets CalculateTotalCost recompute the price from the
            // markup fields.
            m_bIgnoreProfilePreferences = ((EnumUIWrapper<GeneralYesNoChanges>)cboPricingOption.SelectedItem).Value == GeneralYesNoChanges.Yes;
            SetMarkupDiscountReadOnly();

            // Only a real change of choice marks the form dirty and recomputes the totals.
            if (m_bIgnoreProfilePreferences != wasIgnoring)
            {
                m_bTotalCostDirty = true;
                CalculateTotalCost();
            }
        }

        #endregion
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // The designer container, which holds the tooltip, is disposed only on explicit
            // disposal, never from the finalizer path.
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }
        
		
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CtrCustomPricing));
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.pnlInstallationCharges = new System.Windows.Forms.Panel();
            this.chkApplyToInstallCharges = new System.Windows.Forms.CheckBox();
            this.pnlDiscount = new System.Windows.Forms.Panel();
            this.textTotalDiscount = new System.Windows.Forms.TextBox();
            this.lblTotalDiscount = new System.Windows.Forms.Label();
            this.pnlCost = new System.Windows.Forms.Panel();
            this.lblTotalCost = new System.Windows.Forms.Label();
            this.txtTotalCost = new System.Windows.Forms.TextBox();
            this.pnlRetentionWarning = new System.Windows.Forms.Panel();
            this.lblRetentionWarning = new System.Windows.Forms.Label();
            this.pnlRetention = new System.Windows.Forms.Panel();
            this.lblRetentionPct = new System.Windows.Forms.Label();
            this.txtRetentionPct = new System.Windows.Forms.TextBox();
            this.pnlTwoStep = new System.Windows.Forms.Panel();
            this.lblTwoStepPct = new System.Windows.Forms.Label();
            this.textTwoStepPercent = new System.Windows.Forms.TextBox();
            this.lblTwoStepAmt = new System.Windows.Forms.Label();
            this.textTwoStepAmt = new System.Windows.Forms.TextBox();
            this.pnlGeneral = new System.Windows.Forms.Panel();
            this.lblMarkupPct = new System.Windows.Forms.Label();
            this.txtMarkupPct = new System.Windows.Forms.TextBox();
            this.lblMarkupAmt = new System.Windows.Forms.Label();
            this.txtMarkupAmt = new System.Windows.Forms.TextBox();
            this.lblFreight = new System.Windows.Forms.Label();
            this.comboBoxTaxExempt = new System.Windows.Forms.ComboBox();
            this.txtFreightPct = new System.Windows.Forms.TextBox();
            this.labelTaxExempt = new System.Windows.Forms.Label();
            this.lblFreightAmt = new System.Windows.Forms.Label();
            this.txtFreightAmt = new System.Windows.Forms.TextBox();
            this.lblFreightTaxable = new System.Windows.Forms.Label();
            this.cbxFreightTaxable = new System.Windows.Forms.ComboBox();
            this.lblLaborPct = new System.Windows.Forms.Label();
            this.txtLaborPct = new System.Windows.Forms.TextBox();
            this.lblLaborAmt = new System.Windows.Forms.Label();
            this.txtTax2 = new System.Windows.Forms.TextBox();
            this.txtLaborAmt = new System.Windows.Forms.TextBox();
            this.lblTax2 = new System.Windows.Forms.Label();
            this.lblLaborTaxable = new System.Windows.Forms.Label();
            this.txtTax1 = new System.Windows.Forms.TextBox();
            this.cbxLaborTaxable = new System.Windows.Forms.ComboBox();
            this.lblTax1 = new System.Windows.Forms.Label();
            this.pnlMultiplier = new System.Windows.Forms.Panel();
            this.txtMultiplier = new System.Windows.Forms.TextBox();
            this.lblMultiplier = new System.Windows.Forms.Label();
            this.pnlGrossMarginPct = new System.Windows.Forms.Panel();
            this.txtGrossMarginPct = new System.Windows.Forms.TextBox();
            this.lblGrossMarginPct = new System.Windows.Forms.Label();
            this.pnlPricingOption = new System.Windows.Forms.Panel();
            this.lblPricingOption = new System.Windows.Forms.Label();
            this.cboPricingOption = new System.Windows.Forms.ComboBox();
            this.ttpCustomerPricing = new System.Windows.Forms.ToolTip(this.components);
            this.pnlButtons.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.pnlInstallationCharges.SuspendLayout();
            this.pnlDiscount.SuspendLayout();
            this.pnlCost.SuspendLayout();
            this.pnlRetentionWarning.SuspendLayout();
            this.pnlRetention.SuspendLayout();
            this.pnlTwoStep.SuspendLayout();
            this.pnlGeneral.SuspendLayout();
            this.pnlMultiplier.SuspendLayout();
            this.pnlGrossMarginPct.SuspendLayout();
            this.pnlPricingOption.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnAccept);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlMain
            // 
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Controls.Add(this.pnlInstallationCharges);
            this.pnlMain.Controls.Add(this.pnlDiscount);
            this.pnlMain.Controls.Add(this.pnlCost);
            this.pnlMain.Controls.Add(this.pnlRetentionWarning);
            this.pnlMain.Controls.Add(this.pnlRetention);
            this.pnlMain.Controls.Add(this.pnlTwoStep);
            this.pnlMain.Controls.Add(this.pnlGeneral);
            this.pnlMain.Controls.Add(this.pnlMultiplier);
            this.pnlMain.Controls.Add(this.pnlGrossMarginPct);
            this.pnlMain.Name = "pnlMain";
            // 
            // pnlInstallationCharges
            // 
            this.pnlInstallationCharges.Controls.Add(this.chkApplyToInstallCharges);
            resources.ApplyResources(this.pnlInstallationCharges, "pnlInstallationCharges");
            this.pnlInstallationCharges.Name = "pnlInstallationCharges";
            // 
            // chkApplyToInstallCharges
            // 
            resources.ApplyResources(this.chkApplyToInstallCharges, "chkApplyToInstallCharges");
            this.chkApplyToInstallCharges.Name = "chkApplyToInstallCharges";
            this.chkApplyToInstallCharges.UseVisualStyleBackColor = true;
            this.chkApplyToInstallCharges.CheckedChanged += new System.EventHandler(this.chkApplyToInstallCharges_CheckedChanged);
            // 
            // pnlDiscount
            // 
            this.pnlDiscount.Controls.Add(this.textTotalDiscount);
            this.pnlDiscount.Controls.Add(this.lblTotalDiscount);
            resources.ApplyResources(this.pnlDiscount, "pnlDiscount");
            this.pnlDiscount.Name = "pnlDiscount";
            // 
            // textTotalDiscount
            // 
            resources.ApplyResources(this.textTotalDiscount, "textTotalDiscount");
            this.textTotalDiscount.Name = "textTotalDiscount";
            this.textTotalDiscount.ReadOnly = true;
            this.textTotalDiscount.TabStop = false;
            // 
            // lblTotalDiscount
            // 
            resources.ApplyResources(this.lblTotalDiscount, "lblTotalDiscount");
            this.lblTotalDiscount.Name = "lblTotalDiscount";
            // 
            // pnlCost
            // 
            this.pnlCost.Controls.Add(this.lblTotalCost);
            this.pnlCost.Controls.Add(this.txtTotalCost);
            resources.ApplyResources(this.pnlCost, "pnlCost");
            this.pnlCost.Name = "pnlCost";
            // 
            // lblTotalCost
            // 
            resources.ApplyResources(this.lblTotalCost, "lblTotalCost");
            this.lblTotalCost.Name = "lblTotalCost";
            // 
            // txtTotalCost
            // 
            resources.ApplyResources(this.txtTotalCost, "txtTotalCost");
            this.txtTotalCost.Name = "txtTotalCost";
            this.txtTotalCost.ReadOnly = true;
            this.txtTotalCost.TabStop = false;
            // 
            // pnlRetentionWarning
            // 
            this.pnlRetentionWarning.Controls.Add(this.lblRetentionWarning);
            resources.ApplyResources(this.pnlRetentionWarning, "pnlRetentionWarning");
            this.pnlRetentionWarning.Name = "pnlRetentionWarning";
            // 
            // lblRetentionWarning
            // 
            resources.ApplyResources(this.lblRetentionWarning, "lblRetentionWarning");
            this.lblRetentionWarning.Name = "lblRetentionWarning";
            // 
            // pnlRetention
            // 
            this.pnlRetention.Controls.Add(this.lblRetentionPct);
            this.pnlRetention.Controls.Add(this.txtRetentionPct);
            resources.ApplyResources(this.pnlRetention, "pnlRetention");
            this.pnlRetention.Name = "pnlRetention";
            // 
            // lblRetentionPct
            // 
            resources.ApplyResources(this.lblRetentionPct, "lblRetentionPct");
            this.lblRetentionPct.Name = "lblRetentionPct";
            // 
            // txtRetentionPct
            // 
            resources.ApplyResources(this.txtRetentionPct, "txtRetentionPct");
            this.txtRetentionPct.Name = "txtRetentionPct";
            this.txtRetentionPct.LostFocus += new System.EventHandler(this.OnLostFocus_RetentionPct);
            // 
            // pnlTwoStep
            // 
            this.pnlTwoStep.Controls.Add(this.lblTwoStepPct);
            this.pnlTwoStep.Controls.Add(this.textTwoStepPercent);
            this.pnlTwoStep.Controls.Add(this.lblTwoStepAmt);
            this.pnlTwoStep.Controls.Add(this.textTwoStepAmt);
            resources.ApplyResources(this.pnlTwoStep, "pnlTwoStep");
            this.pnlTwoStep.Name = "pnlTwoStep";
            // 
            // lblTwoStepPct
            // 
            resources.ApplyResources(this.lblTwoStepPct, "lblTwoStepPct");
            this.lblTwoStepPct.Name = "lblTwoStepPct";
            // 
            // textTwoStepPercent
            // 
            resources.ApplyResources(this.textTwoStepPercent, "textTwoStepPercent");
            this.textTwoStepPercent.Name = "textTwoStepPercent";
            this.textTwoStepPercent.LostFocus += new System.EventHandler(this.OnLostFocus_TwoStepMarkupPct);
            // 
            // lblTwoStepAmt
            // 
            resources.ApplyResources(this.lblTwoStepAmt, "lblTwoStepAmt");
            this.lblTwoStepAmt.Name = "lblTwoStepAmt";
            // 
            // textTwoStepAmt
            // 
            resources.ApplyResources(this.textTwoStepAmt, "textTwoStepAmt");
            this.textTwoStepAmt.Name = "textTwoStepAmt";
            this.textTwoStepAmt.LostFocus += new System.EventHandler(this.OnLostFocus_TwoStepMarkupAmt);
            // 
            // pnlGeneral
            // 
            this.pnlGeneral.Controls.Add(this.lblMarkupPct);
            this.pnlGeneral.Controls.Add(this.txtMarkupPct);
            this.pnlGeneral.Controls.Add(this.lblMarkupAmt);
            this.pnlGeneral.Controls.Add(this.txtMarkupAmt);
            this.pnlGeneral.Controls.Add(this.lblFreight);
            this.pnlGeneral.Controls.Add(this.comboBoxTaxExempt);
            this.pnlGeneral.Controls.Add(this.txtFreightPct);
            this.pnlGeneral.Controls.Add(this.labelTaxExempt);
            this.pnlGeneral.Controls.Add(this.lblFreightAmt);
            this.pnlGeneral.Controls.Add(this.txtFreightAmt);
            this.pnlGeneral.Controls.Add(this.lblFreightTaxable);
            this.pnlGeneral.Controls.Add(this.cbxFreightTaxable);
            this.pnlGeneral.Controls.Add(this.lblLaborPct);
            this.pnlGeneral.Controls.Add(this.txtLaborPct);
            this.pnlGeneral.Controls.Add(this.lblLaborAmt);
            this.pnlGeneral.Controls.Add(this.txtTax2);
            this.pnlGeneral.Controls.Add(this.txtLaborAmt);
            this.pnlGeneral.Controls.Add(this.lblTax2);
            this.pnlGeneral.Controls.Add(this.lblLaborTaxable);
            this.pnlGeneral.Controls.Add(this.txtTax1);
            this.pnlGeneral.Controls.Add(this.cbxLaborTaxable);
            this.pnlGeneral.Controls.Add(this.lblTax1);
            resources.ApplyResources(this.pnlGeneral, "pnlGeneral");
            this.pnlGeneral.Name = "pnlGeneral";
            // 
            // lblMarkupPct
            // 
            resources.ApplyResources(this.lblMarkupPct, "lblMarkupPct");
            this.lblMarkupPct.Name = "lblMarkupPct";
            // 
            // txtMarkupPct
            // 
            resources.ApplyResources(this.txtMarkupPct, "txtMarkupPct");
            this.txtMarkupPct.Name = "txtMarkupPct";
            this.txtMarkupPct.LostFocus += new System.EventHandler(this.OnLostFocus_MarkupPct);
            // 
            // lblMarkupAmt
            // 
            resources.ApplyResources(this.lblMarkupAmt, "lblMarkupAmt");
            this.lblMarkupAmt.Name = "lblMarkupAmt";
            // 
            // txtMarkupAmt
            // 
            resources.ApplyResources(this.txtMarkupAmt, "txtMarkupAmt");
            this.txtMarkupAmt.Name = "txtMarkupAmt";
            this.txtMarkupAmt.LostFocus += new System.EventHandler(this.OnLostFocus_MarkupAmt);
            // 
            // lblFreight
            // 
            resources.ApplyResources(this.lblFreight, "lblFreight");
            this.lblFreight.Name = "lblFreight";
            // 
            // comboBoxTaxExempt
            // 
            resources.ApplyResources(this.comboBoxTaxExempt, "comboBoxTaxExempt");
            this.comboBoxTaxExempt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxTaxExempt.Items.AddRange(new object[] {
            resources.GetString("comboBoxTaxExempt.Items"),
            resources.GetString("comboBoxTaxExempt.Items1")});
            this.comboBoxTaxExempt.Name = "comboBoxTaxExempt";
            this.comboBoxTaxExempt.SelectedIndexChanged += new System.EventHandler(this.comboBoxTaxExempt_SelectedIndexChanged);
            // 
            // txtFreightPct
            // 
            resources.ApplyResources(this.txtFreightPct, "txtFreightPct");
            this.txtFreightPct.Name = "txtFreightPct";
            this.txtFreightPct.LostFocus += new System.EventHandler(this.OnLostFocus_FreightPct);
            // 
            // labelTaxExempt
            // 
            resources.ApplyResources(this.labelTaxExempt, "labelTaxExempt");
            this.labelTaxExempt.Name = "labelTaxExempt";
            // 
            // lblFreightAmt
            // 
            resources.ApplyResources(this.lblFreightAmt, "lblFreightAmt");
            this.lblFreightAmt.Name = "lblFreightAmt";
            // 
            // txtFreightAmt
            // 
            resources.ApplyResources(this.txtFreightAmt, "txtFreightAmt");
            this.txtFreightAmt.Name = "txtFreightAmt";
            this.txtFreightAmt.LostFocus += new System.EventHandler(this.OnLostFocus_FreightAmt);
            // 
            // lblFreightTaxable
            // 
            resources.ApplyResources(this.lblFreightTaxable, "lblFreightTaxable");
            this.lblFreightTaxable.Name = "lblFreightTaxable";
            // 
            // cbxFreightTaxable
            // 
            resources.ApplyResources(this.cbxFreightTaxable, "cbxFreightTaxable");
            this.cbxFreightTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxFreightTaxable.Items.AddRange(new object[] {
            resources.GetString("cbxFreightTaxable.Items"),
            resources.GetString("cbxFreightTaxable.Items1")});
            this.cbxFreightTaxable.Name = "cbxFreightTaxable";
            this.cbxFreightTaxable.SelectedIndexChanged += new System.EventHandler(this.cbxFreightTaxable_SelectedIndexChanged);
            // 
            // lblLaborPct
            // 
            resources.ApplyResources(this.lblLaborPct, "lblLaborPct");
            this.lblLaborPct.Name = "lblLaborPct";
            // 
            // txtLaborPct
            // 
            resources.ApplyResources(this.txtLaborPct, "txtLaborPct");
            this.txtLaborPct.Name = "txtLaborPct";
            this.txtLaborPct.LostFocus += new System.EventHandler(this.OnLostFocus_LaborPct);
            // 
            // lblLaborAmt
            // 
            resources.ApplyResources(this.lblLaborAmt, "lblLaborAmt");
            this.lblLaborAmt.Name = "lblLaborAmt";
            // 
            // txtTax2
            // 
            resources.ApplyResources(this.txtTax2, "txtTax2");
            this.txtTax2.Name = "txtTax2";
            this.txtTax2.LostFocus += new System.EventHandler(this.OnLostFocus_Tax2);
            // 
            // txtLaborAmt
            // 
            resources.ApplyResources(this.txtLaborAmt, "txtLaborAmt");
            this.txtLaborAmt.Name = "txtLaborAmt";
            this.txtLaborAmt.LostFocus += new System.EventHandler(this.OnLostFocus_LaborAmt);
            // 
            // lblTax2
            // 
            resources.ApplyResources(this.lblTax2, "lblTax2");
            this.lblTax2.Name = "lblTax2";
            // 
            // lblLaborTaxable
            // 
            resources.ApplyResources(this.lblLaborTaxable, "lblLaborTaxable");
            this.lblLaborTaxable.Name = "lblLaborTaxable";
            // 
            // txtTax1
            // 
            resources.ApplyResources(this.txtTax1, "txtTax1");
            this.txtTax1.Name = "txtTax1";
            this.txtTax1.LostFocus += new System.EventHandler(this.OnLostFocus_Tax1);
            // 
            // cbxLaborTaxable
            // 
            resources.ApplyResources(this.cbxLaborTaxable, "cbxLaborTaxable");
            this.cbxLaborTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxLaborTaxable.Items.AddRange(new object[] {
            resources.GetString("cbxLaborTaxable.Items"),
            resources.GetString("cbxLaborTaxable.Items1")});
            this.cbxLaborTaxable.Name = "cbxLaborTaxable";
            this.cbxLaborTaxable.SelectedIndexChanged += new System.EventHandler(this.cbxLaborTaxable_SelectedIndexChanged);
            // 
            // lblTax1
            // 
            resources.ApplyResources(this.lblTax1, "lblTax1");
            this.lblTax1.Name = "lblTax1";
            // 
            // pnlMultiplier
            // 
            this.pnlMultiplier.Controls.Add(this.txtMultiplier);
            this.pnlMultiplier.Controls.Add(this.lblMultiplier);
            resources.ApplyResources(this.pnlMultiplier, "pnlMultiplier");
            this.pnlMultiplier.Name = "pnlMultiplier";
            // 
            // txtMultiplier
            // 
            resources.ApplyResources(this.txtMultiplier, "txtMultiplier");
            this.txtMultiplier.Name = "txtMultiplier";
            this.txtMultiplier.Leave += new System.EventHandler(this.txtMultiplier_Leave);
            // 
            // lblMultiplier
            // 
            resources.ApplyResources(this.lblMultiplier, "lblMultiplier");
            this.lblMultiplier.Name = "lblMultiplier";
            // 
            // pnlGrossMarginPct
            // 
            this.pnlGrossMarginPct.Controls.Add(this.txtGrossMarginPct);
            this.pnlGrossMarginPct.Controls.Add(this.lblGrossMarginPct);
            resources.ApplyResources(this.pnlGrossMarginPct, "pnlGrossMarginPct");
            this.pnlGrossMarginPct.Name = "pnlGrossMarginPct";
            // 
            // txtGrossMarginPct
            // 
            resources.ApplyResources(this.txtGrossMarginPct, "txtGrossMarginPct");
            this.txtGrossMarginPct.Name = "txtGrossMarginPct";
            this.txtGrossMarginPct.Leave += new System.EventHandler(this.txtGrossMarginPct_Leave);
            // 
            // lblGrossMarginPct
            // 
            resources.ApplyResources(this.lblGrossMarginPct, "lblGrossMarginPct");
            this.lblGrossMarginPct.Name = "lblGrossMarginPct";
            // 
            // pnlPricingOption
            // 
            this.pnlPricingOption.Controls.Add(this.lblPricingOption);
            this.pnlPricingOption.Controls.Add(this.cboPricingOption);
            resources.ApplyResources(this.pnlPricingOption, "pnlPricingOption");
            this.pnlPricingOption.Name = "pnlPricingOption";
            // 
            // lblPricingOption
            // 
            resources.ApplyResources(this.lblPricingOption, "lblPricingOption");
            this.lblPricingOption.Name = "lblPricingOption";
            // 
            // cboPricingOption
            // 
            resources.ApplyResources(this.cboPricingOption, "cboPricingOption");
            this.cboPricingOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboPricingOption.Name = "cboPricingOption";
            this.ttpCustomerPricing.SetToolTip(this.cboPricingOption, resources.GetString("cboPricingOption.ToolTip"));
            this.cboPricingOption.SelectedIndexChanged += new System.EventHandler(this.cboPricingOption_SelectedIndexChanged);
            // 
            // CtrCustomPricing
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ControlBox = false;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.pnlPricingOption);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "CtrCustomPricing";
            this.pnlButtons.ResumeLayout(false);
            this.pnlMain.ResumeLayout(false);
            this.pnlInstallationCharges.ResumeLayout(false);
            this.pnlInstallationCharges.PerformLayout();
            this.pnlDiscount.ResumeLayout(false);
            this.pnlDiscount.PerformLayout();
            this.pnlCost.ResumeLayout(false);
            this.pnlCost.PerformLayout();
            this.pnlRetentionWarning.ResumeLayout(false);
            this.pnlRetention.ResumeLayout(false);
            this.pnlRetention.PerformLayout();
            this.pnlTwoStep.ResumeLayout(false);
            this.pnlTwoStep.PerformLayout();
            this.pnlGeneral.ResumeLayout(false);
            this.pnlGeneral.PerformLayout();
            this.pnlMultiplier.ResumeLayout(false);
            this.pnlMultiplier.PerformLayout();
            this.pnlGrossMarginPct.ResumeLayout(false);
            this.pnlGrossMarginPct.PerformLayout();
            this.pnlPricingOption.ResumeLayout(false);
            this.pnlPricingOption.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;

        private System.Windows.Forms.Panel pnlButtons;
        /// <summary>
        /// Parent of the panels that HasInvalidData scans for yellow text boxes. The pricing-option
        /// panel sits outside it.
        /// </summary>
        private System.Windows.Forms.Panel pnlMain;

        private System.Windows.Forms.Panel pnlDiscount;
        private System.Windows.Forms.CheckBox chkApplyToInstallCharges;
        private System.Windows.Forms.Panel pnlCost;
        private System.Windows.Forms.TextBox textTotalDiscount;
        private System.Windows.Forms.Label lblTotalDiscount;
        private System.Windows.Forms.Panel pnlRetentionWarning;
        private System.Windows.Forms.Label lblTotalCost;
        private System.Windows.Forms.TextBox txtTotalCost;
        private System.Windows.Forms.Panel pnlRetention;
        private System.Windows.Forms.Label lblRetentionPct;
        private System.Windows.Forms.Label lblRetentionWarning;
        private System.Windows.Forms.TextBox txtRetentionPct;
        private System.Windows.Forms.Panel pnlTwoStep;
        private System.Windows.Forms.Label lblTwoStepPct;
        private System.Windows.Forms.TextBox textTwoStepPercent;
        private System.Windows.Forms.Label lblTwoStepAmt;
        private System.Windows.Forms.TextBox textTwoStepAmt;
        private System.Windows.Forms.Panel pnlGeneral;
        private System.Windows.Forms.Label lblMarkupPct;
        private System.Windows.Forms.TextBox txtMarkupPct;
        private System.Windows.Forms.Label lblMarkupAmt;
        private System.Windows.Forms.TextBox txtMarkupAmt;
        private System.Windows.Forms.Label lblFreight;
        private System.Windows.Forms.ComboBox comboBoxTaxExempt;
        private System.Windows.Forms.TextBox txtFreightPct;
        private System.Windows.Forms.Label labelTaxExempt;
        private System.Windows.Forms.Label lblFreightAmt;
        private System.Windows.Forms.TextBox txtFreightAmt;
        private System.Windows.Forms.Label lblFreightTaxable;
        private System.Windows.Forms.ComboBox cbxFreightTaxable;
        private System.Windows.Forms.Label lblLaborPct;
        private System.Windows.Forms.TextBox txtLaborPct;
        private System.Windows.Forms.Label lblLaborAmt;
        private System.Windows.Forms.TextBox txtTax2;
        private System.Windows.Forms.TextBox txtLaborAmt;
        private System.Windows.Forms.Label lblTax2;
        private System.Windows.Forms.Label lblLaborTaxable;
        private System.Windows.Forms.TextBox txtTax1;
        private System.Windows.Forms.ComboBox cbxLaborTaxable;
        private System.Windows.Forms.Label lblTax1;
        /// <summary>
        /// Shown only when the edited line has installation charges; its visibility decides whether
        /// the constructor adds or removes its height.
        /// </summary>
        private System.Windows.Forms.Panel pnlInstallationCharges;
        private System.Windows.Forms.Panel pnlMultiplier;
        /// <summary>
        /// Shown only in discount mode; it holds 1 minus the discount fraction.
        /// </summary>
        private System.Windows.Forms.TextBox txtMultiplier;
        private System.Windows.Forms.Label lblMultiplier;
        private System.Windows.Forms.Panel pnlGrossMarginPct;
        /// <summary>
        /// Shown only in markup mode; kept in step with the markup percentage through the Pricing
        /// conversion helpers.
        /// </summary>
        private System.Windows.Forms.TextBox txtGrossMarginPct;
        private System.Windows.Forms.Panel pnlPricingOption;
        private System.Windows.Forms.ToolTip ttpCustomerPricing;
        private System.Windows.Forms.Label lblGrossMarginPct;
        /// <summary>
        /// Holds the No and Yes choices for ignoring the pricing profile; its panel is hidden when
        /// profiles are disabled.
        /// </summary>
        private System.Windows.Forms.ComboBox cboPricingOption;
        private System.Windows.Forms.Label lblPricingOption;
	}
}
