/*
 * Shows a dialog for editing the dealer-side pricing of one quote line item: two tax rates,
 * shipping, handling and misc charges with their tax treatment, a taxable or exempt choice, and a
 * dealer discount or markup as an amount and a percent. The constructor copies the line item's
 * values into private fields and controls through PopulateFields while m_bLoading is true, so
 * selection-change handlers fired during setup do not mark anything dirty. Each edit box's
 * Validated event parses its text back into the matching field, and any real change sets
 * m_bTotalCostDirty and recomputes the read-only total cost. Save validates the margin, builds a
 * PriceChanges from the fields, and applies it to the line item and, when one was found, to its
 * installation charges. The caller reads the outcome through the public properties and
 * DiscountEntered.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointQuoteControlsResources;

namespace WeltaRia
{
    public class DlrCustomPricing : System.Windows.Forms.Form
    {
        /// <summary>
        /// Created in the constructor rather than by the designer, and bound to the form so the
        /// Help button opens the topic below.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        
        /// <summary> 
        ///  Help file name
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";

        /// <summary>
        /// Help file topic
        /// </summary>
        private const string HELP_FILE_TOPIC = @"CenterPoint/The_Quote_Header/Dealer_Custom_Price_Form.htm";


        /// <summary>
        /// The line item being edited. It supplies every starting value and is the baseline that
        /// Save compares against; this form changes it only through
        /// PriceChanges.ApplyChangesToDealerFields.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.IPriceFields        m_oLineItem;
        /// <summary>
        /// Tax rates held as percents, since CalculateTotalCost divides their sum by 100; they are
        /// rounded to 4 decimals on entry.
        /// </summary>
        private double                  m_dTax1;
        private double                  m_dTax2;
        /// <summary>
        /// Charge amounts rounded to 2 decimals on entry; ParseDouble rejects negative values for
        /// them.
        /// </summary>
        private double                  m_dShipping;
        private double                  m_dHandling;
        private double                  m_dMisc;
        private double                  m_dTotalCost;
        /// <summary>
        /// Shown read-only and added to the total; set to 0 when the stored value is negative or
        /// cannot be read.
        /// </summary>
        private double                  m_dPacking;

        // surtax fields buy taxable amount
        private decimal m_mSurtaxRate;
        /// <summary>
        /// Recomputed from rate and limit when the rate is positive; otherwise it keeps the line
        /// item's stored surtax amount.
        /// </summary>
        private decimal m_mSurtaxAmt;
        private decimal m_mSurtaxLimit;


        /// <summary>
        /// Source of the surtax rate and limit, the line item masters searched for installation
        /// charges, and the IDs used by margin validation.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        /// <summary>
        /// When null, ValidateDiscounts accepts any discount without checking the margin.
        /// </summary>
        private ZALDETIA.IDataAccess.IDataAccess     m_oDataAccess;

        /// <summary>
        /// Held as a whole percent (15 means 0.15 on the line item) and converted back by dividing
        /// by 100 when saved or validated.
        /// </summary>
        private float                   m_fDiscountAmt;
        private float                   m_fDiscountPct;
        /// <summary>
        /// Chooses the discount wording or the markup wording for the labels and check box.
        /// </summary>
        private MarkupTypes             m_iMarkupType = MarkupTypes.Markup;

        /// <summary>
        /// Set by Save only when the changes were applied and at least one line item had its dealer
        /// price changed.
        /// </summary>
        public  bool                    DiscountEntered;
        /// <summary>
        /// Mirrors chkApplyDiscounts; Save compares it with the line item's stored flag to detect a
        /// change even when no amount was edited.
        /// </summary>
        private bool                    m_bApplyDiscountEvenThoughOverriddenDealerPrice;

        /// <summary>
        /// Set by any value change after loading; Save does nothing but close unless this is set or
        /// the apply-discounts choice changed.
        /// </summary>
        private bool                    m_bTotalCostDirty;

        /// <summary>
        /// True only while the constructor fills the controls, so selection handlers skip marking
        /// dirty and recalculating.
        /// </summary>
        private bool                    m_bLoading;
        /// <summary>
        /// Each of these three holds the selected combo index cast to the enum. Their handlers
        /// assign them before checking m_bLoading, so they receive their starting values during
        /// PopulateFields.
        /// </summary>
        private TaxCalculationTypes     m_eDealerFreightTaxable;
        private TaxCalculationTypes     m_eDealerHandlingTaxable;
        private TaxCalculationTypes     m_eDealerMiscTaxable;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject; 
        /// <summary>
        /// The quote line item that matches m_oLineItem and has installation charges; it stays null
        /// otherwise, and Save then skips the installation charges.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsLineItem m_oLI;
        private bool                    m_bRefreshQuote = false;
        /// <summary>
        /// Display name for the dealer price taken from configuration and inserted into the title
        /// and labels.
        /// </summary>
        private string m_sDealer = "";
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;

        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.TextBox txtTax2;
        private System.Windows.Forms.Label lblTax2;
        private System.Windows.Forms.TextBox txtTax1;
        private System.Windows.Forms.Label lblTax1;
        private System.Windows.Forms.TextBox txtTotalCost;
        private System.Windows.Forms.Label lblTotalCost;
        private System.Windows.Forms.TextBox txtHandling; 
        private System.Windows.Forms.Label lblHandling;
        private System.Windows.Forms.TextBox txtShipping; 
        private System.Windows.Forms.Label lblShipping;
        private System.Windows.Forms.TextBox txtMisc;
        private System.Windows.Forms.Label lblMisc;
        private System.Windows.Forms.TextBox txtPacking;
        private System.Windows.Forms.Label lblPackingCharge;
        private System.Windows.Forms.Label lblDiscountPercentage;
        private System.Windows.Forms.TextBox txtDealerDiscountPercentage;
        private System.Windows.Forms.Label lblDealerDiscountDollar;
        private System.Windows.Forms.TextBox txtDealerDiscDollar;
        private System.Windows.Forms.CheckBox chkApplyDiscounts;
        private System.Windows.Forms.ComboBox cboShippingTaxable;
        private System.Windows.Forms.Label lblShippingTaxable; 
        private System.Windows.Forms.ComboBox cboHandlingTaxable;
        private System.Windows.Forms.Label lblHandlingTaxable;
        private System.Windows.Forms.ComboBox cboMiscTaxable;
        private System.Windows.Forms.Label lblMiscTaxable; 
        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Panel pnlSurtax;
        private System.Windows.Forms.Label lblSurtaxAmt;
        private System.Windows.Forms.TextBox textBoxSurtax;
        private System.Windows.Forms.Label lblSurtax;
        private System.Windows.Forms.TextBox textBoxSurtaxAmt;
        private System.Windows.Forms.ComboBox comboBoxTaxExempt;
        private System.Windows.Forms.Label labelTaxExempt;
        private System.Windows.Forms.Panel pnlApplyToInstall;
        private System.Windows.Forms.CheckBox chkApplyToInstall;
        private Panel pnlButtons;
        private Panel pnlMain; 
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        #region Constructor Function
        /// <summary>
        /// The order of steps matters. Controls must exist before the help setup and
        /// PopulateFields. m_sDealer must be set before PopulateFields builds its labels.
        /// m_bLoading stays true across PopulateFields and ShowApplyToInstallCheckBox, because both
        /// set combo selections and check states whose handlers would otherwise mark the form
        /// dirty.
        /// </summary>
        public DlrCustomPricing(IPriceFields oLI,
            ZALDETIA.IDataAccess.IDataAccess DataAccess,
            MarkupTypes QuoteMarkupType,
            ZALDETIA.ApplicationObject.clsApplicationObject oAppObject, 
            ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, 
            WeltaRia.ProgrammingPoints.AProgrammingPoints oPP)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            //
            // Help Provider to help support
            //
            hpHelpProvider = new HelpProvider();
            //Enable the help button
            this.HelpButton = true;
            // access the help file
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            // help file topic to access
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            // Topic navigation treats the keyword as a page path inside the help file named above.
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // save the line item
            m_oLineItem = oLI;
            m_bTotalCostDirty = false;

            m_oDataAccess = DataAccess;
            m_iMarkupType = QuoteMarkupType;
            m_oAppObject = oAppObject;
            m_oQuote = Quote;
            m_sDealer = m_oAppObject.AppConfig.SystemNameDealerPriceSingular;
            this.Text = m_sDealer + " Custom Price";
            m_oProgrammingPoints = oPP;

            m_bLoading = true;

            PopulateFields();
            this.labelTaxExempt.Text = m_oAppObject.AppConfig.TaxExemptDisplayName;

            // Changed the Checkbox lable to System.InstallationChargeLabel from "Apply to Installation Charges"
            string sInstallLabel = m_oAppObject.AppConfig.InstallationChargeLabel;
            // Set before ShowApplyToInstallCheckBox, which decides whether the panel holding this
            // check box is shown.
            chkApplyToInstall.Text = "Apply to " + sInstallLabel + " charges";
            ShowApplyToInstallCheckBox();
            m_bLoading = false;
        }
        #endregion

        #region Get Properties
        /// <summary>
        /// True once the user has changed any value that affects the total, or after Save applied
        /// changes that altered a dealer price.
        /// </summary>
        public bool TotalCostDirty
        {
            get { return m_bTotalCostDirty; }
        }

        public bool ApplyDiscountEvenThoughOverriddenDealerPrice
        {
            get { return m_bApplyDiscountEvenThoughOverriddenDealerPrice; }
        }

        /// <summary>
        /// Whole percent, as entered; for example 12.5 means 12.5%.
        /// </summary>
        public float DiscountPercent
        {
            get { return m_fDiscountPct; }
        }

        public float DiscountAmount
        {
            get { return m_fDiscountAmt; }
        }

        public bool RefreshQuote
        {
            get { return m_bRefreshQuote; }
            set { m_bRefreshQuote = value; }
        }

        /// <summary>
        /// Supplied by the caller before showing the form and passed unchanged to
        /// ApplyChangesToDealerFields on Save.
        /// </summary>
        public float? QuoteCustomerDiscount { get; set; }
        /// <summary>
        /// A null value is passed on Save as false.
        /// </summary>
        public bool? CanUpdateQuoteCustomerDiscount { get; set; }

        #endregion

        #region Private Functions
        /// <summary>
        /// Reads every value from the line item and the quote into fields, then writes the fields
        /// into the controls, so later edits compare against these starting values. It ends by
        /// computing the first total.
        /// </summary>
        private void PopulateFields()
        {         
            //populate surtax txtboxes with Zones or location level rate
            if(m_oAppObject.AppConfig.ShowSurTaxLineItemCharges == false)
            {
                this.pnlSurtax.Visible = false;
            }

            //populated surtax rate and amt
            m_dTax1        = m_oLineItem.Tax3;
            m_dTax2        = m_oLineItem.Tax4;
            m_dShipping    = m_oLineItem.DealerFreight;
            m_dHandling    = m_oLineItem.DealerHandling;
            m_dMisc        = m_oLineItem.DealerMisc;

            m_mSurtaxAmt = m_oLineItem.TotalSurtaxAmt;
            m_mSurtaxRate = m_oQuote.TotalSurtaxRate;
            m_mSurtaxLimit = m_oQuote.TotalSurtaxLimit;

            m_fDiscountAmt = (float)m_oLineItem.DealerMarkupAmt;
            // The line item stores a fraction, which is shown as a percent here; 0.15 becomes 15.
            m_fDiscountPct = (float)m_oLineItem.DealerMarkupPct * 100;
          
            if (m_oLineItem.DealerIsTaxable == true)
            {
                // Index 1 means taxable and index 0 means exempt; CalculateTotalCost and
                // BuildPriceChanges read the same indexes.
                this.comboBoxTaxExempt.SelectedIndex = 1;
            }
            else
            {
                this.comboBoxTaxExempt.SelectedIndex = 0;
            }

            if (m_oLineItem.DealerTaxableLocked == true)
            {
                this.comboBoxTaxExempt.Enabled = false;
            }
            else
            {
                this.comboBoxTaxExempt.Enabled = true;
            }

            // The apply-discounts check box is set only when the dealer price is overridden.
            // HandleApplyDiscountsCheckedChange is called directly because setting Checked raises
            // CheckedChanged only when the value actually changes, and the discount boxes must be
            // synced either way. When the box ends up unchecked, that call zeroes the discount
            // fields before they are written to the text boxes below.
            if ((m_oLineItem.OverrideDealerPrice == true) && (m_oLineItem.ManufacturerPricingLocked == false))
            {                
                chkApplyDiscounts.Enabled = true;
                chkApplyDiscounts.Checked = m_oLineItem.ApplyDiscToOverriddenDealerPrice;
                HandleApplyDiscountsCheckedChange();
            }
            else if (m_oLineItem.OverrideDealerPrice == true)
            {
                chkApplyDiscounts.Checked = m_oLineItem.ApplyDiscToOverriddenDealerPrice;
                HandleApplyDiscountsCheckedChange();
            }

            // A locked price leaves the discount boxes read-only, but any stored values are still
            // shown.
            if (m_oLineItem.ManufacturerPricingLocked == true)
            {
                // disable dealer pricing when Manufacturer defines their Dealer Costs
                txtDealerDiscountPercentage.ReadOnly = true;
                txtDealerDiscDollar.ReadOnly = true;
            }


            if (m_iMarkupType == MarkupTypes.Markup)
            {
                lblDealerDiscountDollar.Text = string.Format(Strings.DealerDiscountDollarLabel, m_sDealer);
                lblDiscountPercentage.Text = string.Format(Strings.DealerDiscountPercentLabel, m_sDealer);
                this.chkApplyDiscounts.Text = string.Format(Strings.ApplyDiscountsToOverridenDealerPriceOption, m_sDealer);

                // If the full label pushes the check box past the form's right edge, the shorter
                // abbreviated dealer name is used instead.
                if (this.chkApplyDiscounts.Right > this.Width)
                {
                    this.chkApplyDiscounts.Text = string.Format(Strings.ApplyDiscountsToOverridenDealerPriceOption, m_oAppObject.AppConfig.SystemNameDealerPriceAbbreviation);
                }
            }
            else
            {
                lblDealerDiscountDollar.Text = string.Format(Strings.MarkupDiscountDollarLabel, m_sDealer);
                lblDiscountPercentage.Text = string.Format(Strings.MarkupDiscountPercentLabel,  m_sDealer);
                this.chkApplyDiscounts.Text = string.Format(Strings.ApplyMarkupsToOverridenDealerPriceOption, m_sDealer);
                if (this.chkApplyDiscounts.Right > this.Width)
                {
                    this.chkApplyDiscounts.Text = string.Format(Strings.ApplyMarkupsToOverridenDealerPriceOption, m_oAppObject.AppConfig.SystemNameDealerPriceAbbreviation);
                }
            }
            try
            {
                // The cast throws when the line item is not a clsLineItem, and the catch then uses
                // 0.
                m_dPacking = ((clsLineItem)m_oLineItem).PackingCharge;
                if (m_dPacking < 0)
                {
                    m_dPacking = 0;
                }
            }
            catch
            {
                m_dPacking = 0;
            }

            txtDealerDiscDollar.Text = this.m_fDiscountAmt.ToString();
            txtDealerDiscountPercentage.Text = this.m_fDiscountPct.ToString();

            txtTax1.Text       = m_dTax1.ToString();
            txtTax2.Text       = m_dTax2.ToString();
            txtShipping.Text   = m_dShipping.ToString();
            txtHandling.Text   = m_dHandling.ToString();
            txtMisc.Text       = m_dMisc.ToString();
            txtPacking.Text    = m_dPacking.ToString();
            // The decimal surtax values are converted to double only for display.
            textBoxSurtax.Text = Convert.ToDouble(m_mSurtaxRate).ToString();
            textBoxSurtaxAmt.Text = Convert.ToDouble(m_mSurtaxAmt).ToString();

            // Each enum value is added to all three combos. A combo's selection is set to the
            // stored value's integer as soon as that value is added, so combo index and enum
            // integer must stay equal. The selection handlers and BuildPriceChanges depend on
            // this, because they cast SelectedIndex straight back to the enum.
            foreach (EnumUIWrapper<TaxCalculationTypes> enumWrapper in EnumUIWrapper<TaxCalculationTypes>.GetValues(CommonLibraryResources.Strings.ResourceManager))
            {
                this.cboShippingTaxable.Items.Add(enumWrapper);
                this.cboHandlingTaxable.Items.Add(enumWrapper);
                this.cboMiscTaxable.Items.Add(enumWrapper);

                if (enumWrapper.Value == m_oLineItem.DealerFreightTaxable)
                {
                    this.cboShippingTaxable.SelectedIndex = (int)m_oLineItem.DealerFreightTaxable;
                }
                if (enumWrapper.Value == m_oLineItem.DealerHandlingTaxable)
                {
                    this.cboHandlingTaxable.SelectedIndex = (int)m_oLineItem.DealerHandlingTaxable;
                }
                if (enumWrapper.Value == m_oLineItem.DealerMiscTaxable)
                {
                    this.cboMiscTaxable.SelectedIndex = (int)m_oLineItem.DealerMiscTaxable;
                }
            }

            // Allow override of DealerMisc field name if specified.
            if (m_oAppObject.AppConfig.SystemNameDealerMisc.Length > 0)
            {
                // "Misc." in one label and "Misc" in the other are replaced by the configured
                // name, and only when that name is not empty.
                lblMisc.Text = lblMisc.Text.Replace("Misc.", m_oAppObject.AppConfig.SystemNameDealerMisc);
                lblMiscTaxable.Text = lblMiscTaxable.Text.Replace("Misc", m_oAppObject.AppConfig.SystemNameDealerMisc);                
            }

            // Configuration can make each charge read-only; its stored value is still shown and
            // counted in the total.
            txtShipping.ReadOnly = m_oAppObject.AppConfig.DisableDealerShippingChargeEdit;
            txtHandling.ReadOnly = m_oAppObject.AppConfig.DisableDealerHandlingChargeEdit;
            txtMisc.ReadOnly = m_oAppObject.AppConfig.DisableDealerMiscChargeEdit;



            CalculateTotalCost();
        }

        /// <summary>
        /// The total excludes the dealer price itself. It is the rounded Tax1+Tax2 amount on the
        /// taxable base, plus shipping, handling, misc, surtax and packing, rounded to cents.
        /// Example: price 100, shipping 10 with eTaxInTax1, handling 5 with another setting, taxes
        /// 6 and 2, surtax rate 1 with limit 50, packing 0. The base is 110 and 110 × 0.08 = 8.80;
        /// surtax is 1 × 50 / 100 = 0.50; the total is 8.80 + 15 + 0.50 = 24.30.
        /// </summary>
        private void CalculateTotalCost()
        {
            double dTaxableAmt = 0;
            double dTax3Amt = 0;


            // When exempt, the tax part is zero but the charges are still added in full.
            if (comboBoxTaxExempt.SelectedIndex == 1)
            {
                // set base taxable amount to dealer price
                dTaxableAmt = m_oLineItem.DealerPrice;
                dTax3Amt = m_oLineItem.DealerPrice;
                // For dTaxableAmt, eTaxInTax1 and eTaxInTax2 both add the charge to the base taxed
                // by Tax1+Tax2, while eTaxInTax3 and any other value leave that base unchanged.
                // Handling and misc below follow the same rule.
                if (m_eDealerFreightTaxable == TaxCalculationTypes.eTaxInTax1)
                {
                    dTaxableAmt += m_dShipping;
                    dTax3Amt += m_dShipping;
                }
                else if (m_eDealerFreightTaxable == TaxCalculationTypes.eTaxInTax2)
                {
                    dTaxableAmt += m_dShipping;
                }
                else if (m_eDealerFreightTaxable == TaxCalculationTypes.eTaxInTax3)
                {
                    dTax3Amt += m_dShipping;
                }

                if (m_eDealerHandlingTaxable == TaxCalculationTypes.eTaxInTax1)
                {
                    dTaxableAmt += m_dHandling;
                    dTax3Amt += m_dHandling;
                }
                else if (m_eDealerHandlingTaxable == TaxCalculationTypes.eTaxInTax2)
                {
                    dTaxableAmt += m_dHandling;
                }
                else if (m_eDealerHandlingTaxable == TaxCalculationTypes.eTaxInTax3)
                {
                    dTax3Amt += m_dHandling;
                }

                if (m_eDealerMiscTaxable == TaxCalculationTypes.eTaxInTax1)
                {
                    dTaxableAmt += m_dMisc;
                    dTax3Amt += m_dMisc;
                }
                else if (m_eDealerMiscTaxable == TaxCalculationTypes.eTaxInTax2)
                {
                    dTaxableAmt += m_dMisc;
                }
                else if (m_eDealerMiscTaxable == TaxCalculationTypes.eTaxInTax3)
                {
                    dTax3Amt += m_dMisc;
                }
            }
            else
            {
                dTaxableAmt = 0;
                dTax3Amt = 0;
            }
            #region Tax1 and Tax1 amount calculation
            //Tax1 Tax2 calculations should not be based on the tax amount.
            decimal dm_dTax3Amt = Convert.ToDecimal(m_oLineItem.DealerPrice);
            // The surtax base is the dealer price alone, capped at the limit. Price 80 with limit
            // 50 and rate 2 gives 2 × 50 / 100 = 1.00; price 30 gives 0.60.
            if (this.m_mSurtaxRate > 0)
            {
                
                if (dm_dTax3Amt > m_mSurtaxLimit)
                {
                    this.m_mSurtaxAmt = this.m_mSurtaxRate * this.m_mSurtaxLimit / 100M;
                }
                else
                {
                    this.m_mSurtaxAmt = this.m_mSurtaxRate * dm_dTax3Amt / 100M;
                }
            }

            // The tax part is rounded to cents on its own before the charges are added, and the
            // sum is rounded again after packing.
            m_dTotalCost = (double)(Math.Round(new decimal(dTaxableAmt * ((m_dTax1 + m_dTax2) / 100)), 2)) + m_dShipping + m_dHandling + m_dMisc + Convert.ToDouble(this.m_mSurtaxAmt);
            
            #endregion

            m_dTotalCost += m_dPacking;
            m_dTotalCost = Math.Round(m_dTotalCost, 2);
            txtTotalCost.Text = m_dTotalCost.ToString();
            return;
        }

        /// <summary>
        /// Variant that rejects negative values.
        /// </summary>
        private void ParseDouble(ref TextBox txtBox, ref double dSource, int decimalPlaces)
        {
            ParseDouble(ref txtBox, ref dSource, false, decimalPlaces);
        }

        /// <summary>
        /// Parses the box using the current culture and rounds the result. Negative input, when not
        /// allowed, and unparsable input such as empty text both show a message, put back the
        /// previous value and return focus to the box. Valid input is written back in normalized
        /// form. For example "3.14159" with 2 places becomes 3.14, and if the field already held
        /// 3.14 nothing is marked dirty.
        /// </summary>
        private void ParseDouble(ref TextBox txtBox, ref double dSource, bool AllowNegatives, int decimalPlaces)
        {
            try
            {
                double dTextBoxValue = double.Parse(txtBox.Text);
                dTextBoxValue = Math.Round(dTextBoxValue, decimalPlaces);

                if ((dTextBoxValue < 0) && !AllowNegatives)
                {
                    ZALDETIABox.Show(Strings.PleaseEnterAPositiveNumber, Strings.InvalidInput);
                    txtBox.Text = dSource.ToString();
                    txtBox.Focus();
                    return;
                }

                txtBox.Text = dTextBoxValue.ToString();

                // Comparing after rounding means re-entering the same value neither marks the form
                // dirty nor recalculates.
                if (dSource != dTextBoxValue)
                {
                    dSource = dTextBoxValue;
                    m_bTotalCostDirty = true;
                    CalculateTotalCost();
                }
            }
            catch
            {
                ZALDETIABox.Show(Strings.PleaseEnterAValidNumber, Strings.InvalidInput);
                txtBox.Text = dSource.ToString();
                txtBox.Focus();
            }
        }

        private void ParseFloat(ref TextBox txtBox, ref float fSource)
        {
            ParseFloat(ref txtBox, ref fSource, false);
        }

        /// <summary>
        /// Same flow as ParseDouble, but always rounds to 2 decimals.
        /// </summary>
        private void ParseFloat(ref TextBox txtBox, ref float fSource, bool AllowNegatives)
        {
            try
            {
                float fTextBoxValue = float.Parse(txtBox.Text);
                fTextBoxValue = (float)Math.Round(fTextBoxValue, 2);

                if ((fTextBoxValue < 0) && !AllowNegatives)
                {
                    ZALDETIABox.Show(Strings.PleaseEnterAPositiveNumber, Strings.InvalidInput);
                    txtBox.Text = fSource.ToString();
                    txtBox.Focus();
                    return;
                }

                txtBox.Text = fTextBoxValue.ToString();

                if (fSource != fTextBoxValue)
                {
                    fSource = fTextBoxValue;
                    m_bTotalCostDirty = true;
                    CalculateTotalCost();
                }
            }
            catch
            {
                ZALDETIABox.Show(Strings.PleaseEnterAValidNumber, Strings.InvalidInput);
                txtBox.Text = fSource.ToString();
                txtBox.Focus();
            }
        }

        /// <summary>
        /// Validation runs only when something changed. A failed check returns and leaves the
        /// dialog open, while every other path closes it with OK, including when nothing was
        /// changed.
        /// </summary>
        private void btnSave_Click(object sender, System.EventArgs e)
        {
            if (m_bTotalCostDirty || m_oLineItem.ApplyDiscToOverriddenDealerPrice != m_bApplyDiscountEvenThoughOverriddenDealerPrice)
            {
                if (!ValidateDiscounts())
                {
                    return;
                }
                PriceChanges priceChanges = BuildPriceChanges();

                // ApplyChangesToDealerFields must run before the installation-charge step, because
                // both work from the same PriceChanges instance.
                if (priceChanges.HaveChanges())
                {                    
                    if (priceChanges.ApplyChangesToDealerFields(this.m_oLineItem, 
                        this.m_iMarkupType
                        , false
                        , this.m_bApplyDiscountEvenThoughOverriddenDealerPrice
                        , PriceModOverrideType.DealerPriceOverride
                        , quoteDiscount: QuoteCustomerDiscount
                        , canUpdateQuoteDiscount: CanUpdateQuoteCustomerDiscount ?? false
                        , quoteDiscountIncludesUserEnteredParts: m_oAppObject.AppConfig.DiscountUserEnteredParts
                    ) && priceChanges.LIsWithDealerPriceChange.Count > 0)
                    {
                        // Both flags are set so the caller can tell that applied changes altered
                        // at least one dealer price.
                        DiscountEntered = m_bTotalCostDirty = true;
                    }

                    // m_oLI is set only when ShowApplyToInstallCheckBox found this line item with
                    // installation charges; the check box decides whether the dealer changes also
                    // reach them.
                    if (m_oLI != null)
                    {
                        priceChanges.ApplyDealerPriceChangesToCharges(m_oLI.InstallationCharges,
                            m_oAppObject.User.UserContext, this.m_oQuote.MarkupType, chkApplyToInstall.Checked);
                    }
                }
            }
            DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Returns false after showing the reason when the margin check fails. It returns true when
        /// there is no data access or when neither discount value differs from the line item's
        /// stored values.
        /// </summary>
        private bool ValidateDiscounts()
        {
            
            if (this.m_oDataAccess == null)
            {
                return true;
            }

            string sErrorMessage = string.Empty;

            // Only do the total revenue checks if the amounts have changed.
            if ((m_fDiscountAmt != m_oLineItem.DealerMarkupAmt
                || m_fDiscountPct != m_oLineItem.DealerMarkupPct))
            {
                // The percent is passed as a fraction, so 15 becomes 0.15.
                if (!PricingShared.ValidateMargin(m_oQuote.ClientID
                    , m_oQuote.TwoStepCompanyID
                    , m_oDataAccess
                    , m_oLineItem
                    , false
                    , m_oQuote.MarkupType
                    , this.m_fDiscountPct / 100
                    , this.m_fDiscountAmt
                    , out sErrorMessage
                    , markupTypeFromDealerPoint: MarkupTypes.Discount
                ))
                {
                    MessageBox.Show(sErrorMessage, CenterpointQuoteControlsResources.Strings.Invalid + this.m_oQuote.MarkupType.ToString(), MessageBoxButtons.OK, MessageBoxIcon.Error); ;
                    return false;
                }
            }

            return true;
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Discounts and markups may be negative, so negatives are allowed for both discount boxes.
        /// </summary>
        private void OnLostFocus_DiscountPercentage(object sender, System.EventArgs e)
        {
            ParseFloat(ref txtDealerDiscountPercentage, ref m_fDiscountPct, true);
        }
            
        private void OnLostFocus_DiscountAmount(object sender, System.EventArgs e)
        {
            ParseFloat(ref txtDealerDiscDollar, ref m_fDiscountAmt, true);
        }

        /// <summary>
        /// Tax rates keep 4 decimals, so 6.12345 is stored as 6.1235 (rounded half to even).
        /// </summary>
        private void OnLostFocus_Tax1(object sender, System.EventArgs e)
        {
            ParseDouble(ref txtTax1, ref m_dTax1, 4);
        }

        private void OnLostFocus_Tax2(object sender, System.EventArgs e)
        {
            ParseDouble(ref txtTax2, ref m_dTax2, 4);
        }

        /// <summary>
        /// Charges keep 2 decimals and must not be negative.
        /// </summary>
        private void OnLostFocus_Shipping(object sender, System.EventArgs e)
        {
            ParseDouble(ref txtShipping, ref m_dShipping, 2);
        }

        private void OnLostFocus_Handling(object sender, System.EventArgs e)
        {
            ParseDouble(ref txtHandling, ref m_dHandling, 2);
        }

        private void OnLostFocus_Misc(object sender, System.EventArgs e)
        {
            ParseDouble(ref txtMisc, ref m_dMisc, 2);
        }
        #endregion

        private void chkApplyDiscounts_CheckedChanged(object sender, System.EventArgs e)
        {
            HandleApplyDiscountsCheckedChange();
        }

        /// <summary>
        /// Checking the box reloads the line item's stored discount into the fields and boxes,
        /// discarding anything typed earlier; unchecking sets both to 0. It does not set the dirty
        /// flag, because Save detects this change by comparing with the line item's stored flag.
        /// </summary>
        private void HandleApplyDiscountsCheckedChange()
        {
            m_bApplyDiscountEvenThoughOverriddenDealerPrice = chkApplyDiscounts.Checked;

            txtDealerDiscDollar.Enabled = chkApplyDiscounts.Checked;
            txtDealerDiscountPercentage.Enabled = chkApplyDiscounts.Checked;

            // if chkApplyDiscounts is checked, set dealer fields to quote line item discounts
            if (m_bApplyDiscountEvenThoughOverriddenDealerPrice)
            {
                this.txtDealerDiscDollar.Text = Convert.ToString((float)m_oLineItem.DealerMarkupAmt);
                this.txtDealerDiscountPercentage.Text = Convert.ToString((float)m_oLineItem.DealerMarkupPct * 100f);
                
                m_fDiscountAmt = (float)m_oLineItem.DealerMarkupAmt;
                m_fDiscountPct = (float)m_oLineItem.DealerMarkupPct * 100;
            }
            // otherwise, set dealer fields to 0
            else
            {
                this.txtDealerDiscDollar.Text = "0";
                this.txtDealerDiscountPercentage.Text = "0";
                this.m_fDiscountPct = this.m_fDiscountAmt = 0;
            }
        }

        private void cboShippingTaxable_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Stored even while loading, so the field gets its starting value; only recalculation
            // waits until loading ends.
            this.m_eDealerFreightTaxable = (TaxCalculationTypes)this.cboShippingTaxable.SelectedIndex;

            if (!this.m_bLoading)
            {
                this.m_bTotalCostDirty = true;
                this.CalculateTotalCost();
            }
        }

        private void cboHandlingTaxable_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.m_eDealerHandlingTaxable = (TaxCalculationTypes)cboHandlingTaxable.SelectedIndex;

            if (!this.m_bLoading)
            {
                this.m_bTotalCostDirty = true;
                this.CalculateTotalCost();
            }
        }

        private void cboMiscTaxable_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.m_eDealerMiscTaxable = (TaxCalculationTypes)cboMiscTaxable.SelectedIndex;

            if (!this.m_bLoading)
            {
                this.m_bTotalCostDirty = true;
                this.CalculateTotalCost();
            }
        }

        /// <summary>
        /// No field to store here, because CalculateTotalCost reads this combo's index directly.
        /// </summary>
        private void comboBoxTaxExempt_SelectedIndexChanged(object sender, EventArgs e)
        {

            if (!this.m_bLoading)
            {
                this.m_bTotalCostDirty = true;
                this.CalculateTotalCost();
            }
        }

        /// <summary>
        /// Scans every line item of every master for the one equal to m_oLineItem. If it has
        /// installation charges, the panel is shown, m_oLI is remembered, and the box starts
        /// checked when any non-deleted charge for the current user context already applies dealer
        /// markups. If no match is found, the panel keeps its designer setting.
        /// </summary>
        private void ShowApplyToInstallCheckBox()
        {
            foreach (clsLineItemMaster lim in (ArrayList)m_oQuote.LineItemMasters)
            {
                foreach (clsLineItem li in (clsLineItemMaster)lim)
                {
                    if (Equals(li, m_oLineItem))
                    {
                        if ((li.InstallationCharges != null) && li.InstallationCharges.HasCharges())
                        {
                            pnlApplyToInstall.Visible = true;
                            chkApplyToInstall.Enabled = true;
                            m_oLI = li;
                            chkApplyToInstall.Checked = false;
                            foreach (Charge charge in m_oLI.InstallationCharges)
                            {
                                if (charge.Deleted == false && charge.UserContext == m_oAppObject.User.UserContext &&
                                    charge.ApplyDealerMarkups)
                                {
                                    chkApplyToInstall.Checked = true;
                                    break;
                                }
                            }
                        }
                        else
                        {
                            pnlApplyToInstall.Visible = false;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Marks dirty without recalculating, because installation charges are not part of the
        /// total shown here.
        /// </summary>
        private void chkApplyToInstall_CheckedChanged(object sender, EventArgs e)
        {
            if (!this.m_bLoading)
            {
                this.m_bTotalCostDirty = true;
            }
        }

        /// <summary>
        /// Tax rates, charges, tax treatments and the taxable choice are always copied. The markup
        /// percent and amount are set only when they differ from the line item or the
        /// apply-discounts choice changed; otherwise they keep PriceChanges' defaults.
        /// </summary>
        private PriceChanges BuildPriceChanges()
        {
            PriceChanges priceChanges = new PriceChanges();

            priceChanges.DealerTax1 = m_dTax1;
            priceChanges.DealerTax2 = m_dTax2;
            // The double charges are converted to float by formatting and parsing them back.
            priceChanges.DealerShippingCharge = float.Parse(m_dShipping.ToString());
            priceChanges.DealerHandlingCharge = float.Parse(m_dHandling.ToString());
            priceChanges.DealerMiscCharge = float.Parse(m_dMisc.ToString());

            priceChanges.DealerShippingTaxable = (TaxCalculationTypes)cboShippingTaxable.SelectedIndex;
            priceChanges.DealerHandlingTaxable = (TaxCalculationTypes)cboHandlingTaxable.SelectedIndex;
            priceChanges.DealerMiscTaxable = (TaxCalculationTypes)cboMiscTaxable.SelectedIndex;

            priceChanges.DealerIsTaxable = (comboBoxTaxExempt.SelectedIndex == 1) ? TaxExemptChanges.Yes : TaxExemptChanges.No;

            bool bHasDiscountOverrideChanged =
                m_oLineItem.ApplyDiscToOverriddenDealerPrice != m_bApplyDiscountEvenThoughOverriddenDealerPrice;

            // Both sides are in whole percents here, and the stored value is converted back to a
            // fraction.
            if (m_fDiscountPct != m_oLineItem.DealerMarkupPct * 100 || bHasDiscountOverrideChanged)
            {
                // percent conversion
                priceChanges.DealerMarkupPercentage =  m_fDiscountPct / 100;
            }

            if (m_fDiscountAmt != m_oLineItem.DealerMarkupAmt || bHasDiscountOverrideChanged)
            {
                priceChanges.DealerMarkupAmt = m_fDiscountAmt;

                
            }

            return priceChanges;
        }
        #region Windows Form Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // Disposes the designer's component container, which is not created in the code here
            // and stays null unless assigned elsewhere.
            if( disposing )
            {
                if (components != null) 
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
            ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DlrCustomPricing));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.txtTax2 = new System.Windows.Forms.TextBox();
            this.lblTax2 = new System.Windows.Forms.Label();
            this.txtTax1 = new System.Windows.Forms.TextBox();
            this.lblTax1 = new System.Windows.Forms.Label();
            this.txtHandling = new System.Windows.Forms.TextBox();
            this.lblHandling = new System.Windows.Forms.Label();
            this.txtShipping = new System.Windows.Forms.TextBox();
            this.lblShipping = new System.Windows.Forms.Label();
            this.txtMisc = new System.Windows.Forms.TextBox();
            this.lblMisc = new System.Windows.Forms.Label();
            this.txtTotalCost = new System.Windows.Forms.TextBox();
            this.lblTotalCost = new System.Windows.Forms.Label();
            this.txtPacking = new System.Windows.Forms.TextBox();
            this.lblPackingCharge = new System.Windows.Forms.Label();
            this.lblDiscountPercentage = new System.Windows.Forms.Label();
            this.txtDealerDiscountPercentage = new System.Windows.Forms.TextBox();
            this.lblDealerDiscountDollar = new System.Windows.Forms.Label();
            this.txtDealerDiscDollar = new System.Windows.Forms.TextBox();
            this.chkApplyDiscounts = new System.Windows.Forms.CheckBox();
            this.cboShippingTaxable = new System.Windows.Forms.ComboBox();
            this.lblShippingTaxable = new System.Windows.Forms.Label();
            this.cboHandlingTaxable = new System.Windows.Forms.ComboBox();
            this.lblHandlingTaxable = new System.Windows.Forms.Label();
            this.cboMiscTaxable = new System.Windows.Forms.ComboBox();
            this.lblMiscTaxable = new System.Windows.Forms.Label();
            this.pnlTop = new System.Windows.Forms.Panel();
            this.comboBoxTaxExempt = new System.Windows.Forms.ComboBox();
            this.labelTaxExempt = new System.Windows.Forms.Label();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.pnlSurtax = new System.Windows.Forms.Panel();
            this.lblSurtaxAmt = new System.Windows.Forms.Label();
            this.textBoxSurtax = new System.Windows.Forms.TextBox();
            this.lblSurtax = new System.Windows.Forms.Label();
            this.textBoxSurtaxAmt = new System.Windows.Forms.TextBox();
            this.pnlApplyToInstall = new System.Windows.Forms.Panel();
            this.chkApplyToInstall = new System.Windows.Forms.CheckBox();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.pnlTop.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.pnlSurtax.SuspendLayout();
            this.pnlApplyToInstall.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // txtTax2
            // 
            resources.ApplyResources(this.txtTax2, "txtTax2");
            this.txtTax2.Name = "txtTax2";
            this.txtTax2.Validated += new System.EventHandler(this.OnLostFocus_Tax2);
            // 
            // lblTax2
            // 
            resources.ApplyResources(this.lblTax2, "lblTax2");
            this.lblTax2.Name = "lblTax2";
            // 
            // txtTax1
            // 
            resources.ApplyResources(this.txtTax1, "txtTax1");
            this.txtTax1.Name = "txtTax1";
            this.txtTax1.Validated += new System.EventHandler(this.OnLostFocus_Tax1);
            // 
            // lblTax1
            // 
            resources.ApplyResources(this.lblTax1, "lblTax1");
            this.lblTax1.Name = "lblTax1";
            // 
            // txtHandling
            // 
            resources.ApplyResources(this.txtHandling, "txtHandling");
            this.txtHandling.Name = "txtHandling";
            this.txtHandling.Validated += new System.EventHandler(this.OnLostFocus_Handling);
            // 
            // lblHandling
            // 
            resources.ApplyResources(this.lblHandling, "lblHandling");
            this.lblHandling.Name = "lblHandling";
            // 
            // txtShipping
            // 
            resources.ApplyResources(this.txtShipping, "txtShipping");
            this.txtShipping.Name = "txtShipping";
            this.txtShipping.Validated += new System.EventHandler(this.OnLostFocus_Shipping);
            // 
            // lblShipping
            // 
            resources.ApplyResources(this.lblShipping, "lblShipping");
            this.lblShipping.Name = "lblShipping";
            // 
            // txtMisc
            // 
            resources.ApplyResources(this.txtMisc, "txtMisc");
            this.txtMisc.Name = "txtMisc";
            this.txtMisc.Validated += new System.EventHandler(this.OnLostFocus_Misc);
            // 
            // lblMisc
            // 
            resources.ApplyResources(this.lblMisc, "lblMisc");
            this.lblMisc.Name = "lblMisc";
            // 
            // txtTotalCost
            // 
            resources.ApplyResources(this.txtTotalCost, "txtTotalCost");
            this.txtTotalCost.Name = "txtTotalCost";
            this.txtTotalCost.ReadOnly = true;
            this.txtTotalCost.TabStop = false;
            // 
            // lblTotalCost
            // 
            resources.ApplyResources(this.lblTotalCost, "lblTotalCost");
            this.lblTotalCost.Name = "lblTotalCost";
            // 
            // txtPacking
            // 
            resources.ApplyResources(this.txtPacking, "txtPacking");
            this.txtPacking.Name = "txtPacking";
            this.txtPacking.ReadOnly = true;
            // 
            // lblPackingCharge
            // 
            resources.ApplyResources(this.lblPackingCharge, "lblPackingCharge");
            this.lblPackingCharge.Name = "lblPackingCharge";
            // 
            // lblDiscountPercentage
            // 
            resources.ApplyResources(this.lblDiscountPercentage, "lblDiscountPercentage");
            this.lblDiscountPercentage.Name = "lblDiscountPercentage";
            // 
            // txtDealerDiscountPercentage
            // 
            resources.ApplyResources(this.txtDealerDiscountPercentage, "txtDealerDiscountPercentage");
            this.txtDealerDiscountPercentage.Name = "txtDealerDiscountPercentage";
            this.txtDealerDiscountPercentage.Validated += new System.EventHandler(this.OnLostFocus_DiscountPercentage);
            // 
            // lblDealerDiscountDollar
            // 
            resources.ApplyResources(this.lblDealerDiscountDollar, "lblDealerDiscountDollar");
            this.lblDealerDiscountDollar.Name = "lblDealerDiscountDollar";
            // 
            // txtDealerDiscDollar
            // 
            resources.ApplyResources(this.txtDealerDiscDollar, "txtDealerDiscDollar");
            this.txtDealerDiscDollar.Name = "txtDealerDiscDollar";
            this.txtDealerDiscDollar.Validated += new System.EventHandler(this.OnLostFocus_DiscountAmount);
            // 
            // chkApplyDiscounts
            // 
            resources.ApplyResources(this.chkApplyDiscounts, "chkApplyDiscounts");
            this.chkApplyDiscounts.Name = "chkApplyDiscounts";
            this.chkApplyDiscounts.UseVisualStyleBackColor = true;
            this.chkApplyDiscounts.CheckedChanged += new System.EventHandler(this.chkApplyDiscounts_CheckedChanged);
            // 
            // cboShippingTaxable
            // 
            this.cboShippingTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboShippingTaxable, "cboShippingTaxable");
            this.cboShippingTaxable.Name = "cboShippingTaxable";
            this.cboShippingTaxable.SelectedIndexChanged += new System.EventHandler(this.cboShippingTaxable_SelectedIndexChanged);
            // 
            // lblShippingTaxable
            // 
            resources.ApplyResources(this.lblShippingTaxable, "lblShippingTaxable");
            this.lblShippingTaxable.Name = "lblShippingTaxable";
            // 
            // cboHandlingTaxable
            // 
            this.cboHandlingTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboHandlingTaxable, "cboHandlingTaxable");
            this.cboHandlingTaxable.Name = "cboHandlingTaxable";
            this.cboHandlingTaxable.SelectedIndexChanged += new System.EventHandler(this.cboHandlingTaxable_SelectedIndexChanged);
            // 
            // lblHandlingTaxable
            // 
            resources.ApplyResources(this.lblHandlingTaxable, "lblHandlingTaxable");
            this.lblHandlingTaxable.Name = "lblHandlingTaxable";
            // 
            // cboMiscTaxable
            // 
            this.cboMiscTaxable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboMiscTaxable, "cboMiscTaxable");
            this.cboMiscTaxable.Name = "cboMiscTaxable";
            this.cboMiscTaxable.SelectedIndexChanged += new System.EventHandler(this.cboMiscTaxable_SelectedIndexChanged);
            // 
            // lblMiscTaxable
            // 
            resources.ApplyResources(this.lblMiscTaxable, "lblMiscTaxable");
            this.lblMiscTaxable.Name = "lblMiscTaxable";
            // 
            // pnlTop
            // 
            this.pnlTop.Controls.Add(this.comboBoxTaxExempt);
            this.pnlTop.Controls.Add(this.labelTaxExempt);
            this.pnlTop.Controls.Add(this.chkApplyDiscounts);
            this.pnlTop.Controls.Add(this.lblTax2);
            this.pnlTop.Controls.Add(this.txtTax1);
            this.pnlTop.Controls.Add(this.lblTax1);
            this.pnlTop.Controls.Add(this.txtTax2);
            resources.ApplyResources(this.pnlTop, "pnlTop");
            this.pnlTop.Name = "pnlTop";
            // 
            // comboBoxTaxExempt
            // 
            this.comboBoxTaxExempt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxTaxExempt.Items.AddRange(new object[] {
            resources.GetString("comboBoxTaxExempt.Items"),
            resources.GetString("comboBoxTaxExempt.Items1")});
            resources.ApplyResources(this.comboBoxTaxExempt, "comboBoxTaxExempt");
            this.comboBoxTaxExempt.Name = "comboBoxTaxExempt";
            this.comboBoxTaxExempt.SelectedIndexChanged += new System.EventHandler(this.comboBoxTaxExempt_SelectedIndexChanged);
            // 
            // labelTaxExempt
            // 
            resources.ApplyResources(this.labelTaxExempt, "labelTaxExempt");
            this.labelTaxExempt.Name = "labelTaxExempt";
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.cboMiscTaxable);
            this.pnlBottom.Controls.Add(this.lblMiscTaxable);
            this.pnlBottom.Controls.Add(this.cboHandlingTaxable);
            this.pnlBottom.Controls.Add(this.lblHandlingTaxable);
            this.pnlBottom.Controls.Add(this.cboShippingTaxable);
            this.pnlBottom.Controls.Add(this.lblShippingTaxable);
            this.pnlBottom.Controls.Add(this.txtDealerDiscDollar);
            this.pnlBottom.Controls.Add(this.lblDealerDiscountDollar);
            this.pnlBottom.Controls.Add(this.txtDealerDiscountPercentage);
            this.pnlBottom.Controls.Add(this.lblDiscountPercentage);
            this.pnlBottom.Controls.Add(this.lblPackingCharge);
            this.pnlBottom.Controls.Add(this.txtPacking);
            this.pnlBottom.Controls.Add(this.txtTotalCost);
            this.pnlBottom.Controls.Add(this.lblTotalCost);
            this.pnlBottom.Controls.Add(this.txtMisc);
            this.pnlBottom.Controls.Add(this.lblMisc);
            this.pnlBottom.Controls.Add(this.txtHandling);
            this.pnlBottom.Controls.Add(this.lblHandling);
            this.pnlBottom.Controls.Add(this.txtShipping);
            this.pnlBottom.Controls.Add(this.lblShipping);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // pnlSurtax
            // 
            this.pnlSurtax.Controls.Add(this.lblSurtaxAmt);
            this.pnlSurtax.Controls.Add(this.textBoxSurtax);
            this.pnlSurtax.Controls.Add(this.lblSurtax);
            this.pnlSurtax.Controls.Add(this.textBoxSurtaxAmt);
            resources.ApplyResources(this.pnlSurtax, "pnlSurtax");
            this.pnlSurtax.Name = "pnlSurtax";
            // 
            // lblSurtaxAmt
            // 
            resources.ApplyResources(this.lblSurtaxAmt, "lblSurtaxAmt");
            this.lblSurtaxAmt.Name = "lblSurtaxAmt";
            // 
            // textBoxSurtax
            // 
            resources.ApplyResources(this.textBoxSurtax, "textBoxSurtax");
            this.textBoxSurtax.Name = "textBoxSurtax";
            this.textBoxSurtax.ReadOnly = true;
            // 
            // lblSurtax
            // 
            resources.ApplyResources(this.lblSurtax, "lblSurtax");
            this.lblSurtax.Name = "lblSurtax";
            // 
            // textBoxSurtaxAmt
            // 
            resources.ApplyResources(this.textBoxSurtaxAmt, "textBoxSurtaxAmt");
            this.textBoxSurtaxAmt.Name = "textBoxSurtaxAmt";
            this.textBoxSurtaxAmt.ReadOnly = true;
            // 
            // pnlApplyToInstall
            // 
            this.pnlApplyToInstall.Controls.Add(this.chkApplyToInstall);
            resources.ApplyResources(this.pnlApplyToInstall, "pnlApplyToInstall");
            this.pnlApplyToInstall.Name = "pnlApplyToInstall";
            // 
            // chkApplyToInstall
            // 
            resources.ApplyResources(this.chkApplyToInstall, "chkApplyToInstall");
            this.chkApplyToInstall.Name = "chkApplyToInstall";
            this.chkApplyToInstall.UseVisualStyleBackColor = true;
            this.chkApplyToInstall.CheckedChanged += new System.EventHandler(this.chkApplyToInstall_CheckedChanged);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnSave);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.pnlApplyToInstall);
            this.pnlMain.Controls.Add(this.pnlBottom);
            this.pnlMain.Controls.Add(this.pnlSurtax);
            this.pnlMain.Controls.Add(this.pnlTop);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // DlrCustomPricing
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ControlBox = false;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlButtons);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "DlrCustomPricing";
            this.pnlTop.ResumeLayout(false);
            this.pnlTop.PerformLayout();
            this.pnlBottom.ResumeLayout(false);
            this.pnlBottom.PerformLayout();
            this.pnlSurtax.ResumeLayout(false);
            this.pnlSurtax.PerformLayout();
            this.pnlApplyToInstall.ResumeLayout(false);
            this.pnlApplyToInstall.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            this.pnlMain.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
