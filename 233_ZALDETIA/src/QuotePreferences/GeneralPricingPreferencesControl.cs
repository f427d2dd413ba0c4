/*
 * Edits pricing preferences (markup or discount, gross margin, two-step markup, taxes, freight and
 * labor) for quote, global, custom, territory or client records inside a WinForms user control.
 * One of the two Initialize overloads stores the source object, either a QuotingPreferences or a
 * ClientsStruct. InitializeData then sets user-role flags and control layout, and
 * InitializePricingPrefs formats the stored values into the boxes, turning stored fractions into
 * percentages. On save, ValidateAndGetUpdatedPricingPreferences parses every box back into the
 * shared private fields, sets PricingDataIsDirty and checks margin limits;
 * GetUpdatedPricingPreferences or SaveData then copies those fields out. Changes raise
 * PricingPreferenceChanged only after initialization has finished, and the markup, gross-margin
 * and multiplier boxes keep one another in step.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;
using ZALDETIA.GeneralUI;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.PrefsGlobalChanges.CustomUI;
using ZALDETIA.User;

namespace ZALDETIA.QuotePreferences
{
    public partial class GeneralPricingPreferencesControl : UserControl
    {
        #region Constants

        /// <summary>
        /// Security setting that, like the contractor security setting, marks the user as a CPC
        /// user in InitializeData, so the entered margin goes to the CPC markup fields.
        /// </summary>
        private const string SEC_USER_CPCUSER = "CPCUser";
        /// <summary>
        /// Security setting that marks a corporate-account user, but only when the configuration
        /// also allows corporate account markup edits.
        /// </summary>
        private const string SEC_USER_CORPORATEACCOUNTUSER = "CorporateAccountUser";

        #endregion

        #region Members

        private clsUser m_oUser;
        private clsQuotation m_oQuote;
        private clsApplicationConfiguration m_oAppConfig;
        private clsApplicationObject m_oAppObj;
        /// <summary>
        /// Decides which source object is read and compared: PreferenceTypes.Client uses m_oCD,
        /// every other type uses m_oPreferences.
        /// </summary>
        private PreferenceTypes m_ePrefType;
        /// <summary>
        /// Source for every non-client type; the client overload of Initialize sets it to null.
        /// </summary>
        private QuotingPreferences m_oPreferences;
        /// <summary>
        /// Client record, read and compared only when m_ePrefType is Client.
        /// </summary>
        private ClientsStruct m_oCD;
        /// <summary>
        /// Stays false until Initialize finishes, so txtOrSelect_Changed forwards nothing while
        /// setup fills the controls.
        /// </summary>
        private bool m_bLoaded;
        /// <summary>
        /// Extension hooks. Together with a quote they can rewrite margin and two-step values on
        /// load and on save, and for custom preferences they supply the custom UI bootstrapper.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Working values shared by the load, validate and save paths. Percentages are held as
        /// fractions (a typed 15 becomes 0.15) and amounts as entered.
        /// </summary>
        private float m_fMarginPct;
        private float m_fMarginAmt;
        /// <summary>
        /// Margin kept apart for CPC and corporate-account users and written out as CPCMarkupPct
        /// and CPCMarkupAmt.
        /// </summary>
        private float m_fCPCMarginPct;
        private float m_fCPCMarginAmt;
        /// <summary>
        /// Tax rates are doubles and go through the double overload of
        /// ValidatePricingTextOnControl, unlike the float fields around them.
        /// </summary>
        private double m_dTax1;
        private double m_dTax2;
        private float m_fFreightPct;
        private float m_fFreightAmt;
        private float m_fLaborAmt;
        private float m_fLaborPct;
        private bool m_bLaborTaxable;
        private bool m_bFreightTaxable;
        private float m_fTwoStepPct;
        private float m_fTwoStepAmt;
        /// <summary>
        /// Limits set by SetMargins: amounts in currency, percentages in whole percent. A pair of
        /// zeros turns a check off, and float.MinValue turns off one side.
        /// </summary>
        private float m_fMinAmt;
        private float m_fMaxAmt;
        private float m_fMinPct;
        private float m_fMaxPct;
        /// <summary>
        /// Pricing type chosen in the combo; the combo's change handler keeps it current.
        /// </summary>
        private MarkupTypes m_eMarkupType;
        /// <summary>
        /// Starts as Markup in InitializeData and may be replaced by SetMarkupType. On a quote
        /// save, a selection equal to this value is stored as Markup.
        /// </summary>
        private MarkupTypes m_eDefaultPricingType;
        /// <summary>
        /// Role flags derived from security in InitializeData; they stay false for custom, client
        /// and territory preferences.
        /// </summary>
        private bool m_bTwoStepUser = false;
        private bool m_bCPCUser = false;
        private bool m_bCorporateAccountUser = false;
        /// <summary>
        /// When true, the Discount label switch and multiplier panel are skipped, and limit
        /// messages use markup wording.
        /// </summary>
        private bool m_bAlwaysLabelAsMarkup = false;
        /// <summary>
        /// Custom UI region set by LoadCustomControls; it stays null unless a region was loaded for
        /// custom preferences.
        /// </summary>
        private IRegionWrapper m_oRegionWrapper;
        /// <summary>
        /// Client id sent with the custom region's init and save events.
        /// </summary>
        private Guid m_gClient = Guid.Empty;

        #endregion

        #region Constructors
        /// <summary>
        /// Builds the child controls only; no values are loaded until an Initialize overload runs.
        /// </summary>
        public GeneralPricingPreferencesControl()
        {
            InitializeComponent();
            m_bLoaded = false;
        } 
        #endregion

        #region Events

        /// <summary>
        /// Raised by txtOrSelect_Changed, with null event args, for each box or combo change after
        /// loading.
        /// </summary>
        public event EventHandler PricingPreferenceChanged;

        #endregion

        #region Public Methods

        /// <summary>
        /// Prepares the control for quote, global, custom or territory preferences. The fields must
        /// be stored before InitializeData, because InitializePricingPrefs reads m_oPreferences,
        /// the quote and the programming points. The client id is stored after InitializeData but
        /// before LoadCustomControls sends it to the custom region. m_bLoaded is set last, so
        /// change events raised during setup are not forwarded.
        /// </summary>
        public void Initialize(
            clsApplicationObject AppObject,
            PreferenceTypes PrefType,
            clsQuotation Quote,
            QuotingPreferences Preferences,
            AProgrammingPoints programmingPoints,
            Guid ClientID)
        {
            m_oPreferences = Preferences;
            m_oAppObj = AppObject;
            m_ePrefType = PrefType;
            m_oQuote = Quote;
            m_oUser = m_oAppObj.User;
            m_oAppConfig = m_oAppObj.AppConfig;
            m_oProgrammingPoints = programmingPoints;

            // Sets role flags, fills the combos and loads values into the boxes; this also fixes
            // m_eMarkupType, which the check below reads.
            InitializeData();

            // With no markup type there is no multiplier, so its panel is hidden and the pricing
            // panel moves up into its place.
            if (m_eMarkupType == MarkupTypes.Neither)
            {
                pnlMultiplier.Visible = false;
                pnlPricing.Top = pnlMultiplier.Top;
            }

            m_gClient = ClientID;
            LoadCustomControls();
            m_bLoaded = true;
        }

        /// <summary>
        /// Prepares the control for a client record. There are no quoting preferences or quote, the
        /// multiplier panel is always hidden, and no custom controls are loaded.
        /// </summary>
        public void Initialize(clsApplicationObject AppObject, ClientsStruct oCD)
        {
            m_oPreferences = null;
            m_oAppObj = AppObject;
            m_ePrefType = PreferenceTypes.Client;
            m_oQuote = null;
            m_oUser = m_oAppObj.User;
            m_oAppConfig = m_oAppObj.AppConfig;
            m_oCD = oCD;

            InitializeData();

            pnlMultiplier.Visible = false;
            pnlPricing.Top = pnlMultiplier.Top;
            m_bLoaded = true;
        }

        /// <summary>
        /// Runs a full validation pass. On failure it adds the message to errorList when one is
        /// given and also shows it in a message box titled with the parent form's text, so the
        /// control must sit on a form.
        /// </summary>
        public bool ValidateSave(QuoteHeaderErrorList errorList)
        {
            string errorMessage = string.Empty;
            if (!ValidateAndGetUpdatedPricingPreferences(ref errorMessage))
            {
                if (errorList != null)
                {
                    errorList.Add(QuoteHeaderError.CreateQuoteHeaderError(errorMessage, ErrorTypes.Validation));
                }
                
                ZALDETIABox.Show(errorMessage, ParentForm.Text, MessageBoxButtons.OK);

                return false;
            }

            return true;
        }

        /// <summary>
        /// Parses every box into the working fields, sets PricingDataIsDirty, checks margin limits
        /// and then splits the margin between the normal and CPC fields. Parsing goes on after a
        /// failure, so each bad box gets its error mark, but the dirty comparisons stop at the
        /// first difference. Returns false with a message when any box fails to parse or a margin
        /// lies outside the SetMargins limits.
        /// </summary>
        private bool ValidateAndGetUpdatedPricingPreferences(ref string errorMessage)
        {
            errorMessage = string.Empty;
            this.PricingDataIsDirty = false;

            bool validationFailed = false;

            // Zeroes margin, CPC, freight, labor and tax fields before parsing; the two-step
            // values and markup type are simply overwritten below.
            ResetPricing();

            if (ValidatePricingTextOnControl(txtMarkupPct, out m_fMarginPct))
            {
                // Stored percentages are fractions: a typed 15 becomes 0.15.
                m_fMarginPct = m_fMarginPct / 100;

                // margin percentage in the db should represent the GM percentage or the multiplier.
                // If showing the markup percentage in the preference control, need to convert the markup percentage to a GM percentage.
                if (m_fMarginPct > 0 && (m_oUser.MarkupDisplayType == MarkupDisplayTypes.Markup))
                {
                    // Example: with markup display and a typed 30, the fraction 0.3 is replaced by
                    // 1 - 0.3 = 0.7 (rounded to four places). A zero entry stays zero.
                    // InitializePricingPrefs reverses this, showing 100 - 70 = 30.
                    m_fMarginPct = Convert.ToSingle(Math.Round((1 - (float.Parse(txtMarkupPct.Text) / 100)), 4));
                }

                // Compares against the client record for Client and against m_oPreferences for
                // other types; once a difference is found, later comparisons are skipped.
                if (this.PricingDataIsDirty == false)
                {
                    this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.MarginPctPreference != m_fMarginPct) ||
                                               (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.MarginPct != m_fMarginPct));
                }
            }
            else
            {
                validationFailed = true;
            }

            // Amounts are stored as typed, with no scaling.
            if (ValidatePricingTextOnControl(txtMarkupAmt, out m_fMarginAmt))
            {
                if (this.PricingDataIsDirty == false)
                {
                    this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.MarginAmtPreference != m_fMarginAmt) ||
                                               (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.MarginAmt != m_fMarginAmt));
                }
            }
            else
            {
                validationFailed = true;
            }

            if (ValidatePricingTextOnControl(txtTwoStepPct, out m_fTwoStepPct))
            {
                m_fTwoStepPct = m_fTwoStepPct / 100;
                // Client records hold no two-step values, so the two-step boxes never make a
                // client dirty.
                if (this.PricingDataIsDirty == false && (m_ePrefType != PreferenceTypes.Client))
                {
                    this.PricingDataIsDirty = (m_oPreferences != null && m_oPreferences.TwoStepMarkupPct != m_fTwoStepPct);
                }
            }
            else
            {
                validationFailed = true;
            }

            if (ValidatePricingTextOnControl(txtTwoStepAmt, out m_fTwoStepAmt))
            {
                if (this.PricingDataIsDirty == false && (m_ePrefType != PreferenceTypes.Client))
                {
                    this.PricingDataIsDirty = (m_oPreferences != null && m_oPreferences.TwoStepMarkupAmt != m_fTwoStepAmt);
                }
            }
            else
            {
                validationFailed = true;
            }

            if (ValidatePricingTextOnControl(txtFreightAmt, out m_fFreightAmt))
            {
                if (this.PricingDataIsDirty == false)
                {
                    this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.FreightAmtPreference != m_fFreightAmt) ||
                                               (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.FreightAmt != m_fFreightAmt));
                }
            }
            else
            {
                validationFailed = true;
            }

            // Freight, tax and labor percentages are divided by 100 like the margin, so a typed 5
            // is stored as 0.05.
            if (ValidatePricingTextOnControl(txtFreightPct, out m_fFreightPct))
            {
                m_fFreightPct = m_fFreightPct / 100;
                if (this.PricingDataIsDirty == false)
                {
                    this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.FreightPctPreference != m_fFreightPct) ||
                                               (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.FreightPct != m_fFreightPct));
                }
            }
            else
            {
                validationFailed = true;
            }

            // Taxes use the double overload, so they keep more precision than the float fields.
            if (ValidatePricingTextOnControl(txtTax1, out m_dTax1))
            {
                m_dTax1 = m_dTax1 / 100;
                if (this.PricingDataIsDirty == false)
                {
                    this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.Tax1Preference != m_dTax1) ||
                                               (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.Tax1 != m_dTax1));
                }
            }
            else
            {
                validationFailed = true;
            }

            if (ValidatePricingTextOnControl(txtTax2, out m_dTax2))
            {
                m_dTax2 = m_dTax2 / 100;
                if (this.PricingDataIsDirty == false)
                {
                    this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.Tax2Preference != m_dTax2) ||
                                               (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.Tax2 != m_dTax2));
                }
            }
            else
            {
                validationFailed = true;
            }

            if (ValidatePricingTextOnControl(txtLaborAmt, out m_fLaborAmt))
            {
                if (this.PricingDataIsDirty == false)
                {
                    this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.LaborAmtPreference != m_fLaborAmt) ||
                                               (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.LaborAmt != m_fLaborAmt));
                }
            }
            else
            {
                validationFailed = true;
            }

            if (ValidatePricingTextOnControl(txtLaborPct, out m_fLaborPct))
            {
                m_fLaborPct = m_fLaborPct / 100;
                if (this.PricingDataIsDirty == false)
                {
                    this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.LaborPctPreference != m_fLaborPct) ||
                                               (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.LaborPct != m_fLaborPct));
                }
            }
            else
            {
                validationFailed = true;
            }

            // Reads the type straight from the combo's selected PricingTypeOption, which setup
            // fills from the MarkupTypes values.
            m_eMarkupType = ((PricingTypeOption)comboPricingType.SelectedItem).MarkupType;
            if (this.PricingDataIsDirty == false)
            {
                this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.MarkupType != m_eMarkupType) ||
                                            (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.MarkupType != m_eMarkupType));
            }

            // The taxable combos hold the localized True and False strings, so a flag is true only
            // when the selected item equals the True string.
            m_bLaborTaxable = comboLaborTaxable.SelectedItem.Equals(PrefsGlobalChangesResources.Strings.True);
            if (this.PricingDataIsDirty == false)
            {
                this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.LaborTaxablePreference != m_bLaborTaxable) ||
                                            (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.LaborTaxable != m_bLaborTaxable));
            }

            m_bFreightTaxable = comboFreightTaxable.SelectedItem.Equals(PrefsGlobalChangesResources.Strings.True);
            if (this.PricingDataIsDirty == false)
            {
                this.PricingDataIsDirty = ((m_ePrefType == PreferenceTypes.Client && m_oCD != null && m_oCD.FreightTaxablePreference != m_bFreightTaxable) ||
                                            (m_ePrefType != PreferenceTypes.Client && m_oPreferences != null && m_oPreferences.FreightTaxable != m_bFreightTaxable));
            }

            // Any parse failure returns one general message before the limit checks run.
            if (validationFailed)
            {
                errorMessage = PrefsGlobalChangesResources.Strings.PricingPreferencesEnteredAreNotValid;
                return false;
            }

            // Amount limits are checked before percentage limits, so only the first failing
            // message comes back.
            if (!ValidateMarginAmt(m_fMarginAmt, ref errorMessage))
            {
                return false;
            }

            if (!ValidateMarginPct(m_fMarginPct, ref errorMessage))
            {
                return false;
            }

            // For quote preferences, CPC and corporate-account users have the entered margin moved
            // into the CPC fields and the normal margin zeroed; other users get zero CPC margins.
            if (m_ePrefType == PreferenceTypes.Quote)
            {
                //assures correct determination of markup type between Discount and Markup, if set to "Show as Markup", m_eMarkupType will be set to 2 (display as markup) 
                if (m_eDefaultPricingType == m_eMarkupType) m_eMarkupType = MarkupTypes.Markup;

                if (m_bCPCUser || m_bCorporateAccountUser)
                {
                    m_fCPCMarginAmt = m_fMarginAmt;
                    m_fCPCMarginPct = m_fMarginPct;

                    m_fMarginAmt = 0;
                    m_fMarginPct = 0;
                }
                else
                {
                    m_fCPCMarginAmt = 0;
                    m_fCPCMarginPct = 0;
                }
            }
            else if (m_ePrefType == PreferenceTypes.Global)
            {
                // For global preferences, request decides which pair of fields receives the
                // entered margin. Example: a CPC user entering an amount of 50 and a stored
                // fraction of 0.7 ends with normal 0/0 and CPC 50/0.7. A contractor-security user
                // on a contractor quote instead keeps the margin in the normal fields and copies
                // it into the CPC fields as well.
                bool request = m_bCPCUser || m_bCorporateAccountUser;

                float marginAmt = request ? 0 : m_fMarginAmt;
                float marginPct = request ? 0 : m_fMarginPct;
                float CPCAmt = request ? m_fMarginAmt : 0;
                float CPCPct = request ? m_fMarginPct : 0;

                if (m_oUser.ValidateSecurity(m_oAppConfig.ContractorSecuritySetting)
                    && m_ePrefType == PreferenceTypes.Global && m_oQuote != null
                    && m_oQuote.QuoteType == QuoteTypes.Contractor)
                {
                    m_fCPCMarginAmt = m_fMarginAmt;
                    m_fCPCMarginPct = m_fMarginPct;
                }
                else
                {
                    m_fMarginAmt = marginAmt;
                    m_fMarginPct = marginPct;

                    m_fCPCMarginAmt = CPCAmt;
                    m_fCPCMarginPct = CPCPct;
                }
            }

            return true;
        }

        /// <summary>
        /// Copies the working fields into oPreferences. When bHasPricingTab is true the boxes are
        /// parsed and validated first. When it is false, the values loaded by
        /// InitializePricingPrefs, or left by an earlier pass, are written unchanged. Returns false
        /// only when validation fails, in which case oPreferences is not touched.
        /// </summary>
        public bool GetUpdatedPricingPreferences(
            QuotingPreferences oPreferences,
            ref string sErrorMessage,
            bool bHasPricingTab)
        {
            if (bHasPricingTab)
            {
                if (!ValidateAndGetUpdatedPricingPreferences(ref sErrorMessage))
                {
                    return false;
                }
            }

            oPreferences.MarkupType = m_eMarkupType;
            oPreferences.MarginAmt = m_fMarginAmt;
            oPreferences.MarginPct = m_fMarginPct;
            oPreferences.Tax1 = m_dTax1;
            oPreferences.Tax2 = m_dTax2;
            oPreferences.FreightPct = m_fFreightPct;
            oPreferences.FreightAmt = m_fFreightAmt;
            oPreferences.LaborAmt = m_fLaborAmt;
            oPreferences.LaborPct = m_fLaborPct;
            oPreferences.FreightTaxable = m_bFreightTaxable;
            oPreferences.LaborTaxable = m_bLaborTaxable;
            oPreferences.TwoStepMarkupAmt = m_fTwoStepAmt;
            oPreferences.TwoStepMarkupPct = m_fTwoStepPct;
            oPreferences.CPCMarkupAmt = m_fCPCMarginAmt;
            oPreferences.CPCMarkupPct = m_fCPCMarginPct;

            // With programming points and a quote, the hook sees the whole preferences object, and
            // its results replace the margin and two-step values just copied.
            if (m_oProgrammingPoints != null && m_oQuote != null)
            {
                var parameters = new AfterGetUpdatedPricingPreferencesParameters
                {
                    Quote = m_oQuote,
                    TwoStepUser = m_bTwoStepUser,
                    Preferences = oPreferences
                };

                AfterGetUpdatedPricingPreferencesResults results = m_oProgrammingPoints.AfterGetUpdatedPricingPreferences(parameters);

                oPreferences.MarginAmt = results.MarginAmt;
                oPreferences.MarginPct = results.MarginPct;
                oPreferences.TwoStepMarkupAmt = results.TwoStepAmt;
                oPreferences.TwoStepMarkupPct = results.TwoStepPct;
            }

            // Custom preferences tell the custom region, through its event aggregator, to save its
            // own fields for the current client.
            if (m_ePrefType == PreferenceTypes.Custom && m_oRegionWrapper != null)
            {
                m_oRegionWrapper.RegionEventAggregator.GetEvent<SaveCustomPricingPreferencesFieldsEvent>().Publish(new SaveCustomPricingPreferencesFieldsParameters() { ClientID = m_gClient });
            }

            return true;
        }

        /// <summary>
        /// Writes the working fields into a client record without validating. The fields match the
        /// boxes only after a validation pass has run. Two-step and CPC values are not written.
        /// </summary>
        public void SaveData(ClientsStruct oCD)
        {
            oCD.MarginAmtPreference = m_fMarginAmt;
            oCD.MarginPctPreference = m_fMarginPct;
            oCD.LaborTaxablePreference = m_bLaborTaxable;
            oCD.FreightTaxablePreference = m_bFreightTaxable;
            oCD.FreightAmtPreference = m_fFreightAmt;
            oCD.FreightPctPreference = m_fFreightPct;
            oCD.Tax1Preference = m_dTax1;
            oCD.Tax2Preference = m_dTax2;
            oCD.LaborAmtPreference = m_fLaborAmt;
            oCD.LaborPctPreference = m_fLaborPct;
            oCD.MarkupType = m_eMarkupType;
        }

        /// <summary>
        /// Reset to false at the start of each validation pass and set when a parsed value differs
        /// from the source object.
        /// </summary>
        public bool PricingDataIsDirty
        {
            get;
            private set;
        }

        /// <summary>
        /// Stores the limits read by ValidateMarginAmt and ValidateMarginPct; zeros for both of a
        /// pair skip that check.
        /// </summary>
        public void SetMargins(float MinAmt, float MaxAmt, float MinPct, float MaxPct)
        {
            m_fMinAmt = MinAmt;
            m_fMaxAmt = MaxAmt;
            m_fMinPct = MinPct;
            m_fMaxPct = MaxPct;
        }

        /// <summary>
        /// Two-step, CPC and corporate-account users are left alone. For others, selecting the type
        /// in the combo runs its change handler, which also updates m_eMarkupType and the labels.
        /// </summary>
        public void SetMarkupType(MarkupTypes eType)
        {
            if (!m_bTwoStepUser && !m_bCPCUser && !m_bCorporateAccountUser) // allow TwoStep else CPC Users
            {
                m_eDefaultPricingType = eType;
                SetComboPricingTypeSelection(m_eDefaultPricingType);
            }
        }

        /// <summary>
        /// Replaces both rates with the totals of the tax code's two groups, or zeros for a null
        /// code, and writes them to the boxes as returned, without scaling.
        /// </summary>
        public void SetTaxes(ClientTaxCode oTaxCode)
        {
            m_dTax1 = 0;
            m_dTax2 = 0;

            if (oTaxCode != null)
            {
                m_dTax1 = oTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupOne);
                m_dTax2 = oTaxCode.GetTotalTaxForGroup(ClientTaxCodeGroups.GroupTwo);
            }

            txtTax1.Text = m_dTax1.ToString();
            txtTax2.Text = m_dTax2.ToString();
        }

        /// <summary>
        /// Checks an amount against m_fMinAmt and m_fMaxAmt. Example: limits 0 and 500 with 600
        /// entered set only the upper flag and give the less-than message naming 500. Discount
        /// wording is used for the Discount type unless labels are forced to markup.
        /// </summary>
        private bool ValidateMarginAmt(float marginAmount, ref string errorMessage)
        {
            errorMessage = string.Empty;

            //lets not validate
            if (m_fMinAmt == 0 && m_fMaxAmt == 0)
            {
                return true;
            }

            bool MinOutOfBoundaries = false;
            bool MaxOutOfBoundaries = false;

            // float.MinValue marks a side with no limit.
            if (m_fMinAmt != float.MinValue)
            {
                if (m_fMinAmt > marginAmount)
                {
                    MinOutOfBoundaries = true;
                }
            }

            if (m_fMaxAmt != float.MinValue)
            {
                if (m_fMaxAmt < marginAmount)
                {
                    MaxOutOfBoundaries = true;
                }
            }

            // Both flags can be set together only when the lower limit is above the upper one; the
            // between message then names both.
            if (MinOutOfBoundaries & MaxOutOfBoundaries)
            {
                if ((m_eMarkupType == MarkupTypes.Discount) && (!m_bAlwaysLabelAsMarkup))
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.DiscountAmountNeedsToBeBetween, m_fMinAmt.ToString(), m_fMaxAmt.ToString());
                }
                else
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.MarkupAmountNeedsToBeBetween, m_fMinAmt.ToString(), m_fMaxAmt.ToString());
                }
            }
            else if (MaxOutOfBoundaries)
            {
                if ((m_eMarkupType == MarkupTypes.Discount) && (!m_bAlwaysLabelAsMarkup))
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.DiscountAmountNeedsToBeLessThan, m_fMaxAmt.ToString());
                }
                else
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.MarkupAmountNeedsToBeLessThan, m_fMaxAmt.ToString());
                }
            }
            else if (MinOutOfBoundaries)
            {
                if ((m_eMarkupType == MarkupTypes.Discount) && (!m_bAlwaysLabelAsMarkup))
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.DiscountAmountNeedsToBeGreaterThan, m_fMinAmt.ToString());
                }
                else
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.MarkupAmountNeedsToBeGreaterThan, m_fMinAmt.ToString());
                }
            }

            // Any message means failure, so only an empty message passes.
            return (string.IsNullOrEmpty(errorMessage));
        }

        /// <summary>
        /// Same checks as ValidateMarginAmt for percentages. The stored fraction is multiplied by
        /// 100 first, so 0.7 is compared as 70 against limits given in whole percent.
        /// </summary>
        private bool ValidateMarginPct(float marginPct, ref string errorMessage)
        {
            errorMessage = string.Empty;

            //lets not validate
            if (m_fMinPct == 0 && m_fMaxPct == 0)
            {
                return true;
            }

            bool MinOutOfBoundaries = false;
            bool MaxOutOfBoundaries = false;

            if (m_fMinPct != float.MinValue)
            {
                if (m_fMinPct > Convert.ToSingle(marginPct * 100))
                {
                    MinOutOfBoundaries = true;
                }
            }

            if (m_fMaxPct != float.MinValue)
            {
                if (m_fMaxPct < Convert.ToSingle(marginPct * 100))
                {
                    MaxOutOfBoundaries = true;
                }
            }

            if (MinOutOfBoundaries & MaxOutOfBoundaries)
            {
                if ((m_eMarkupType == MarkupTypes.Discount) && (!m_bAlwaysLabelAsMarkup))
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.DiscountPercentageNeedsToBeBetween, m_fMinPct.ToString(), m_fMaxPct.ToString());
                }
                else
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.MarkupPercentageNeedsToBeBetween, m_fMinPct.ToString(), m_fMaxPct.ToString());
                }
            }
            else if (MaxOutOfBoundaries)
            {
                if ((m_eMarkupType == MarkupTypes.Discount) && (!m_bAlwaysLabelAsMarkup))
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.DiscountPercentageNeedsToBeLessThan, m_fMaxPct.ToString());
                }
                else
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.MarkupPercentageNeedsToBeLessThan, m_fMaxPct.ToString());
                }
            }
            else if (MinOutOfBoundaries)
            {
                if ((m_eMarkupType == MarkupTypes.Discount) && (!m_bAlwaysLabelAsMarkup))
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.DiscountPercentageNeedsToBeGreaterThan, m_fMinPct.ToString());
                }
                else
                {
                    errorMessage = string.Format(PrefsGlobalChangesResources.Strings.MarkupPercentageNeedsToBeGreaterThan, m_fMinPct.ToString());
                }
            }

            return (string.IsNullOrEmpty(errorMessage));
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Applies configuration and security to the controls, then loads values. Role flags are
        /// set before the label switch and combo filling that depend on them. The taxable combos
        /// are filled before InitializePricingPrefs selects their items, and the pricing type combo
        /// is loaded before any selection can find a match.
        /// </summary>
        private void InitializeData()
        {
            // For every type but Client, configuration decides whether the tax boxes can be
            // edited.
            if (m_ePrefType != PreferenceTypes.Client)
            {
                txtTax1.Enabled = m_oAppConfig.EnableGCCustomerTaxes;
                txtTax2.Enabled = m_oAppConfig.EnableGCCustomerTaxes;
            }

            if (m_ePrefType != PreferenceTypes.Custom && m_ePrefType != PreferenceTypes.Client && m_ePrefType != PreferenceTypes.Territory)
            {
                // The CPC role comes from its own setting or from the contractor security setting.
                m_bCPCUser = m_oUser.ValidateSecurity(SEC_USER_CPCUSER) ||
                             m_oUser.ValidateSecurity(m_oAppConfig.ContractorSecuritySetting);
                m_bCorporateAccountUser = m_oAppConfig.AllowCorporateAccountMarkupEdit && 
                                          m_oUser.ValidateSecurity(SEC_USER_CORPORATEACCOUNTUSER);
            }

            if (m_ePrefType != PreferenceTypes.Custom && m_ePrefType != PreferenceTypes.Client && m_ePrefType != PreferenceTypes.Territory)
            {
                // Either of two security settings grants the two-step role.
                m_bTwoStepUser = m_oUser.ValidateSecurity("TwoStepUser") || m_oUser.ValidateSecurity("TwoStep");
            }

            // CPC and corporate-account users are fixed to markup labels with no multiplier; the
            // flag set here makes later switches to Discount do nothing.
            if (m_bCPCUser || m_bCorporateAccountUser)
            {
                m_bAlwaysLabelAsMarkup = true;
                SwitchMarkupOrDiscount(MarkupTypes.Neither);
            }

            m_eDefaultPricingType = MarkupTypes.Markup;

            comboFreightTaxable.Items.Clear();
            comboFreightTaxable.Items.Add(PrefsGlobalChangesResources.Strings.True);
            comboFreightTaxable.Items.Add(PrefsGlobalChangesResources.Strings.False);

            comboLaborTaxable.Items.Clear();
            comboLaborTaxable.Items.Add(PrefsGlobalChangesResources.Strings.True);
            comboLaborTaxable.Items.Add(PrefsGlobalChangesResources.Strings.False);

            // Selecting an item here runs the combo's change handler, but m_bLoaded is still
            // false, so no event is raised.
            LoadPricingTypes();

            // hide pricing type preference
            if (!(m_ePrefType == PreferenceTypes.Quote || m_ePrefType == PreferenceTypes.Client) || !m_oAppConfig.ShowPricingTypePreferences)
            {
                // Pricing type is shown only for quote and client preferences, and only when
                // configuration allows it; otherwise the tax-code button moves up to the combo's
                // row.
                comboPricingType.Visible = false;
                lblPricingType.Visible = false;
                btnLoadTaxCode.Top = comboPricingType.Top;
            }

            ResetPricing();

            InitializePricingPrefs();

            // Users with this setting get disabled pricing boxes, except the markup boxes for CPC
            // and corporate-account users.
            if (m_oUser.ValidateSecurity("HideCustomerPriceButton"))
            {
                SetPricingAvailability(false);
            }
            else
            {
                SetPricingAvailability(true);
            }

            // Without a pricing-type choice, configuration can fix non-two-step users of
            // non-client, non-territory preferences to discount pricing, with gross margin hidden.
            if (!(m_ePrefType == PreferenceTypes.Client || m_ePrefType == PreferenceTypes.Territory) && !m_bTwoStepUser && 
                m_oAppConfig.DisplayDiscountForNonTwoStepUser && !m_oAppConfig.ShowPricingTypePreferences)
            {
                SwitchMarkupOrDiscount(MarkupTypes.Discount);
                HideGrossMargin(true);
                m_eMarkupType = MarkupTypes.Discount;
            }
        }

        /// <summary>
        /// Sets every box to zero, both taxable combos to False and the pricing type to Neither,
        /// then zeroes the working fields. After loading, each text change also raises
        /// PricingPreferenceChanged.
        /// </summary>
        public void ClearPricing()
        {
            txtMarkupPct.Text = "0";
            txtMarkupAmt.Text = "0";
            txtTwoStepPct.Text = "0";
            txtTax1.Text = "0";
            txtTax2.Text = "0";
            txtFreightPct.Text = "0";
            txtFreightAmt.Text = "0";
            txtLaborAmt.Text = "0";
            txtLaborPct.Text = "0";
            comboFreightTaxable.SelectedItem = PrefsGlobalChangesResources.Strings.False;
            comboLaborTaxable.SelectedItem = PrefsGlobalChangesResources.Strings.False;
            SetComboPricingTypeSelection(MarkupTypes.Neither);
            ResetPricing();
        }

        /// <summary>
        /// Zeroes the working margin, CPC, freight, labor and tax fields; two-step values and the
        /// markup type are left as they are.
        /// </summary>
        private void ResetPricing()
        {
            m_fMarginPct = 0;
            m_fMarginAmt = 0;
            m_fCPCMarginPct = 0;
            m_fCPCMarginAmt = 0;
            m_fFreightAmt = 0;
            m_fFreightPct = 0;
            m_fLaborAmt = 0;
            m_fLaborPct = 0;
            m_bFreightTaxable = false;
            m_bLaborTaxable = false;
            m_dTax1 = 0;
            m_dTax2 = 0;
        }

        /// <summary>
        /// Initializes the pricing preferences from the client data or the quoting preferences.
        /// </summary>
        private void InitializePricingPrefs()
        {
            // Because the combo starts from Neither, the final selection below runs the change
            // handler for any other type and lays out labels and gross margin for it.
            SetComboPricingTypeSelection(MarkupTypes.Neither);
            float fVal;
            double dVal;
            // The combo's type comes from the source object, but for Custom it is replaced by
            // Discount in the switch below.
            MarkupTypes eMarkupType = m_ePrefType == PreferenceTypes.Client ? m_oCD.MarkupType : m_oPreferences.MarkupType;

            if (m_ePrefType == PreferenceTypes.Client)
            {
                m_fMarginAmt = m_oCD.MarginAmtPreference;
                m_fMarginPct = m_oCD.MarginPctPreference;
                m_dTax1 = m_oCD.Tax1Preference;
                m_dTax2 = m_oCD.Tax2Preference;
                m_fFreightPct = m_oCD.FreightPctPreference;
                m_fFreightAmt = m_oCD.FreightAmtPreference;
                m_fLaborAmt = m_oCD.LaborAmtPreference;
                m_fLaborPct = m_oCD.LaborPctPreference;
                m_bFreightTaxable = m_oCD.FreightTaxablePreference;
                m_bLaborTaxable = m_oCD.LaborTaxablePreference;
                m_eMarkupType = m_oCD.MarkupType;
            }
            else
            {
                m_fMarginAmt = m_oPreferences.MarginAmt;
                m_fMarginPct = m_oPreferences.MarginPct;
                m_dTax1 = m_oPreferences.Tax1;
                m_dTax2 = m_oPreferences.Tax2;
                m_fFreightPct = m_oPreferences.FreightPct;
                m_fFreightAmt = m_oPreferences.FreightAmt;
                m_fLaborAmt = m_oPreferences.LaborAmt;
                m_fLaborPct = m_oPreferences.LaborPct;
                m_bFreightTaxable = m_oPreferences.FreightTaxable;
                m_bLaborTaxable = m_oPreferences.LaborTaxable;
                m_fTwoStepAmt = m_oPreferences.TwoStepMarkupAmt;
                m_fTwoStepPct = m_oPreferences.TwoStepMarkupPct;

                // The extension hook may rewrite the loaded margin and two-step values before they
                // are shown.
                if (m_oProgrammingPoints != null && m_oQuote != null)
                {
                    var parameters = new AfterInitializePricingMarginParameters
                    {
                        Quote = m_oQuote,
                        MarginAmt = m_fMarginAmt,
                        MarginPct = m_fMarginPct,
                        TwoStepAmt = m_fTwoStepAmt,
                        TwoStepPct = m_fTwoStepPct,
                        TwoStepUser = m_bTwoStepUser
                    };

                    AfterInitializePricingMarginResults results = m_oProgrammingPoints.AfterInitializePricingMargin(parameters);

                    m_fMarginAmt = results.MarginAmt;
                    m_fMarginPct = results.MarginPct;
                    m_fTwoStepAmt = results.TwoStepAmt;
                    m_fTwoStepPct = results.TwoStepPct;
                }

                // A contractor-security user editing global preferences for a contractor quote
                // gets the normal margin as the CPC margin; everyone else gets the stored CPC
                // values.
                if (m_oUser.ValidateSecurity(m_oAppConfig.ContractorSecuritySetting) && m_ePrefType == PreferenceTypes.Global && m_oQuote != null
                    && m_oQuote.QuoteType == QuoteTypes.Contractor)
                {
                    m_fCPCMarginAmt = m_oPreferences.MarginAmt;
                    m_fCPCMarginPct = m_oPreferences.MarginPct;
                }
                else
                {
                    m_fCPCMarginAmt = m_oPreferences.CPCMarkupAmt;
                    m_fCPCMarginPct = m_oPreferences.CPCMarkupPct;
                }
            }

            // Every listed type except Global hides the two-step boxes. Global keeps them only for
            // a contractor quote, a user without the two-step role, and programming points that
            // are absent or enable them.
            switch (m_ePrefType)
            {
                case PreferenceTypes.Quote:
                    lblTwoStepAmt.Visible = false;
                    lblTwoStepPct.Visible = false;
                    txtTwoStepPct.Visible = false;
                    txtTwoStepAmt.Visible = false;

                    if (m_bTwoStepUser || m_bCPCUser || m_bCorporateAccountUser)
                    {
                        SetComboPricingTypeSelection(MarkupTypes.Neither);
                        // The combo is locked so the Neither selection made here cannot be
                        // changed.
                        comboPricingType.Enabled = false;
                    }
                    break;

                case PreferenceTypes.Global:
                    if (m_bTwoStepUser || m_oQuote == null || m_oQuote.QuoteType != QuoteTypes.Contractor || (m_oProgrammingPoints != null && !m_oProgrammingPoints.EnableTwoStepFields()))
                    {
                        lblTwoStepAmt.Visible = false;
                        lblTwoStepPct.Visible = false;
                        txtTwoStepPct.Visible = false;
                        txtTwoStepAmt.Visible = false;
                    }
                    break;

                case PreferenceTypes.Custom:
                    eMarkupType = MarkupTypes.Discount;
                    lblTwoStepAmt.Visible = false;
                    lblTwoStepPct.Visible = false;
                    txtTwoStepPct.Visible = false;
                    txtTwoStepAmt.Visible = false;

                    // Dealer systems cannot load or edit taxes in custom preferences.
                    if (m_oAppConfig.DealerSystem)
                    {
                        btnLoadTaxCode.Visible = false;
                        txtTax1.Enabled = false;
                        txtTax2.Enabled = false;
                    }
                    break;

                case PreferenceTypes.Client:
                    lblTwoStepAmt.Visible = false;
                    lblTwoStepPct.Visible = false;
                    txtTwoStepPct.Visible = false;
                    txtTwoStepAmt.Visible = false;
                    break;

                case PreferenceTypes.Territory:
                    lblTwoStepAmt.Visible = false;
                    lblTwoStepPct.Visible = false;
                    txtTwoStepPct.Visible = false;
                    txtTwoStepAmt.Visible = false;
                    break;
            }

            // CPC and corporate-account users see the CPC margin, except in global preferences for
            // a contractor quote, where the normal margin is shown.
            if (m_bCPCUser || m_bCorporateAccountUser)
            {
                if (m_oQuote == null || m_ePrefType != PreferenceTypes.Global || m_oQuote.QuoteType != QuoteTypes.Contractor)
                {
                    txtMarkupAmt.Text = m_fCPCMarginAmt.ToString();
                }
                else
                {
                    txtMarkupAmt.Text = m_fMarginAmt.ToString();
                }
            }
            else
            {
                txtMarkupAmt.Text = m_fMarginAmt.ToString();
            }

            if ((m_bCPCUser || m_bCorporateAccountUser) && (m_oQuote == null || m_ePrefType != PreferenceTypes.Global || m_oQuote.QuoteType != QuoteTypes.Contractor))
            {
                if (m_oUser.MarkupDisplayType == MarkupDisplayTypes.GrossMargin)
                {
                    fVal = m_fCPCMarginPct * 100;
                }
                else //MarkupDisplayTypes.Markup
                {
                    fVal = m_fCPCMarginPct * 100;
                    // In markup display a stored 0.7 shows as 100 - 70 = 30; a zero stays 0 rather
                    // than becoming 100.
                    if (fVal > 0)
                    {
                        fVal = 100 - fVal;
                    }
                }
            }
            else
            {
                if (m_oUser.MarkupDisplayType == MarkupDisplayTypes.GrossMargin)
                {
                    fVal = m_fMarginPct * 100;
                }
                else //MarkupDisplayTypes.Markup
                {
                    fVal = m_fMarginPct * 100;
                    if (fVal > 0)
                    {
                        fVal = 100 - fVal;
                    }
                }
            }
            // Setting this text runs txtMarkupPct_TextChanged, which fills the gross-margin box.
            txtMarkupPct.Text = fVal.ToString();

            // Amounts are shown as stored, and percentages multiplied by 100.
            txtTwoStepAmt.Text = m_fTwoStepAmt.ToString();

            fVal = m_fTwoStepPct * 100;
            txtTwoStepPct.Text = fVal.ToString();

            dVal = m_dTax1 * 100;
            txtTax1.Text = dVal.ToString();

            dVal = m_dTax2 * 100;
            txtTax2.Text = dVal.ToString();

            fVal = m_fFreightPct * 100;
            txtFreightPct.Text = fVal.ToString();

            fVal = m_fFreightAmt;
            txtFreightAmt.Text = fVal.ToString();

            fVal = m_fLaborAmt;
            txtLaborAmt.Text = fVal.ToString();
            fVal = m_fLaborPct * 100;
            txtLaborPct.Text = fVal.ToString();

            // The selected items must be the same True and False strings added in InitializeData.
            if (m_bFreightTaxable)
            {
                comboFreightTaxable.SelectedItem = PrefsGlobalChangesResources.Strings.True;
            }
            else
            {
                comboFreightTaxable.SelectedItem = PrefsGlobalChangesResources.Strings.False;
            }

            if (m_bLaborTaxable)
            {
                comboLaborTaxable.SelectedItem = PrefsGlobalChangesResources.Strings.True;
            }
            else
            {
                comboLaborTaxable.SelectedItem = PrefsGlobalChangesResources.Strings.False;
            }

            // Selecting the loaded type runs the combo handler, which sets m_eMarkupType before
            // the discount check below fills the multiplier.
            SetComboPricingTypeSelection(eMarkupType);
            if (m_eMarkupType == MarkupTypes.Discount)
            {
                this.UpdateMultiplier();
            }
        }

        /// <summary>
        /// Enables or disables the editable pricing controls. The markup and gross-margin boxes
        /// stay enabled for CPC and corporate-account users. The tax boxes and pricing type combo
        /// can only be turned off here, so a disable made earlier by configuration or role is kept.
        /// </summary>
        private void SetPricingAvailability(bool status)
        {
            txtFreightAmt.Enabled = status;
            txtFreightPct.Enabled = status;
            txtLaborAmt.Enabled = status;
            txtLaborPct.Enabled = status;
            txtMarkupAmt.Enabled = status || m_bCPCUser || m_bCorporateAccountUser;
            txtMarkupPct.Enabled = status || m_bCPCUser || m_bCorporateAccountUser;
            txtGMPct.Enabled = status || m_bCPCUser || m_bCorporateAccountUser;
            txtTax1.Enabled = status && txtTax1.Enabled;
            txtTax2.Enabled = status && txtTax2.Enabled;
            txtTwoStepAmt.Enabled = status;
            txtTwoStepPct.Enabled = status;
            comboFreightTaxable.Enabled = status;
            comboLaborTaxable.Enabled = status;
            comboPricingType.Enabled = status && comboPricingType.Enabled;
            txtMultiplier.Enabled = status;
        }

        /// <summary>
        /// Loads the pricing type combo.
        /// Using reflection because this will always load all
        /// the items in the enum <see cref="MarkupTypes"/>.
        /// </summary>
        private void LoadPricingTypes()
        {
            // BeginUpdate holds off redrawing while one PricingTypeOption per MarkupTypes value is
            // added, in enum order.
            comboPricingType.BeginUpdate();
            comboPricingType.Items.Clear();

            foreach (MarkupTypes mt in Enum.GetValues(typeof(MarkupTypes)))
            {
                comboPricingType.Items.Add(new PricingTypeOption(mt));
            }

            // Reselects the current type, so reloading the items keeps the choice.
            SetComboPricingTypeSelection(m_eMarkupType);
            comboPricingType.EndUpdate();
        }

        /// <summary>
        /// Switch the view between Discount and Markup
        /// </summary>
        private void SwitchMarkupOrDiscount(MarkupTypes mt)
        {
            // Any type other than Discount gets markup labels, with the multiplier panel hidden
            // and the pricing panel moved up into its place.
            if (mt != MarkupTypes.Discount)
            {
                lblMarkupPct.Text = PrefsGlobalChangesResources.Strings.MarkupPercentLabel;
                lblMarkupAmt.Text = PrefsGlobalChangesResources.Strings.MarkupAmountLabel;
                pnlMultiplier.Visible = false;
                pnlPricing.Top = pnlMultiplier.Top;
            }
            else
            {
                // Forced markup labelling ignores a switch to Discount entirely.
                if (m_bAlwaysLabelAsMarkup)
                    return;

                lblMarkupPct.Text = PrefsGlobalChangesResources.Strings.DiscountPercentLabel;
                lblMarkupAmt.Text = PrefsGlobalChangesResources.Strings.DiscountAmountLabel;

                // Client records keep the multiplier hidden, even for discounts.
                if (m_ePrefType != PreferenceTypes.Client)
                {
                    pnlMultiplier.Visible = true;
                    pnlPricing.Top = pnlMultiplier.Bottom;
                }
            }
        }

        /// <summary>
        /// Hide and show the gross margin text box
        /// </summary>
        private void HideGrossMargin(bool bHide)
        {
            // The row height moved is 26 pixels at 96 DPI, scaled to the screen: at 144 DPI it is
            // 39.
            int moveOffset;

            using (Graphics g = this.CreateGraphics())
            {
                moveOffset = Convert.ToInt32(26 * g.DpiY / 96);
            }

            if (bHide)
            {
                txtGMPct.Visible = false;
                lblGMPct.Visible = false;
                // The rows have already moved up to the hidden row, so a second shift would
                // overlap them.
                if (lblMarkupAmt.Top == lblGMPct.Top) return;
            }
            else
            {
                txtGMPct.Visible = true;
                lblGMPct.Visible = true;
                // A negative offset moves the rows down when gross margin is shown again.
                moveOffset = moveOffset * -1;
                // The rows already sit below the gross-margin row, so nothing moves.
                if (lblMarkupAmt.Top > lblGMPct.Bottom) return;
            }

            // Each control below the gross-margin row moves by the same offset to close or reopen
            // the gap.
            lblMarkupAmt.Top -= moveOffset;
            lblTax1.Top -= moveOffset;
            lblTax2.Top -= moveOffset;
            lblFreightPct.Top -= moveOffset;
            lblFreightAmt.Top -= moveOffset;
            lblFreightTaxable.Top -= moveOffset;
            lblTwoStepPct.Top -= moveOffset;
            lblTwoStepAmt.Top -= moveOffset;
            txtTwoStepAmt.Top -= moveOffset;
            txtTwoStepPct.Top -= moveOffset;
            comboFreightTaxable.Top -= moveOffset;
            txtFreightAmt.Top -= moveOffset;
            txtFreightPct.Top -= moveOffset;
            txtTax2.Top -= moveOffset;
            txtTax1.Top -= moveOffset;
            txtMarkupAmt.Top -= moveOffset;
        }

        /// <summary>
        /// Updates the Margin multiplier based on the GM Percentage.
        /// </summary>
        private void UpdateMultiplier()
        {
            // The multiplier is 1 minus the gross-margin fraction. With gross-margin display, 25
            // gives 0.75. With markup display, 30 becomes 1 - 0.3 = 0.7, so the multiplier is 0.3.
            // Text that does not parse leaves the multiplier box unchanged.
            double newMultiplier = 1;
            double GMPercentage = 0;

            if (double.TryParse(txtMarkupPct.Text, out GMPercentage))
            {
                GMPercentage /= 100;
                // depending on the markup display type, we get the gm% differently
                if (m_oUser.MarkupDisplayType == MarkupDisplayTypes.Markup && GMPercentage > 0)
                {
                    GMPercentage = Math.Round((1 - GMPercentage), 4);
                }
                newMultiplier -= GMPercentage;
                txtMultiplier.Text = newMultiplier.ToString();
            }
        }

        /// <summary>
        /// Sets the combo box to the proper selected item.
        /// </summary>
        /// <param name="markupType">markup type</param>
        private void SetComboPricingTypeSelection(MarkupTypes markupType)
        {
            // Without a matching item, the current selection stays.
            foreach (PricingTypeOption type in comboPricingType.Items)
            {
                if (type.MarkupType == markupType)
                {
                    comboPricingType.SelectedItem = type;
                    break;
                }
            }
        }

        #endregion

        #region Private Events/Event Handling

        /// <summary>
        /// Whenever the selected item of combo box changes, we need to switch markup/discount
        /// view.
        /// </summary>
        private void comboPricingType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Labels and gross margin are switched first, then m_eMarkupType is updated, then
            // listeners are told.
            SwitchMarkupOrDiscount(((PricingTypeOption)comboPricingType.SelectedItem).MarkupType);
            if (((PricingTypeOption)comboPricingType.SelectedItem).MarkupType == MarkupTypes.Discount)
            {
                HideGrossMargin(true);
            }
            else
            {
                HideGrossMargin(false);
            }

            m_eMarkupType = ((PricingTypeOption)comboPricingType.SelectedItem).MarkupType;
            txtOrSelect_Changed(sender, e);
        }

        /// <summary>
        /// Shared by the float boxes. A parsable entry is rewritten in the parsed number's own
        /// format, for example 05 becomes 5. A bad entry cancels validation, which keeps focus on
        /// the box.
        /// </summary>
        private void txtAnyFloatPricing_Validating(object sender, CancelEventArgs e)
        {
            Control control = (Control)sender;
            float fTemp;

            if (ValidatePricingTextOnControl(control, out fTemp))
            {
                control.Text = fTemp.ToString();
            }
            else
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Same as the float handler, but for the tax boxes, parsed as double.
        /// </summary>
        private void txtAnyDoublePricing_Validating(object sender, CancelEventArgs e)
        {
            Control control = (Control)sender;
            double dTemp;

            if (ValidatePricingTextOnControl(control, out dTemp))
            {
                control.Text = dTemp.ToString();
            }
            else
            {
                e.Cancel = true;
            }
        }

        /// <returns>True if valid otherwise false</returns>
        private bool ValidatePricingTextOnControl(Control pricingControl, out float currentValue)
        {
            // Empty text counts as zero and is valid. Text that does not parse is invalid and gets
            // an error-provider message. The error is set either way, so a valid entry clears an
            // earlier mark.
            bool Valid = true;
            string errorText = string.Empty;

            if (pricingControl == null || string.IsNullOrEmpty(pricingControl.Text))
            {
                currentValue = 0;
            }
            else if (!float.TryParse(pricingControl.Text, out currentValue))
            {
                Valid = false;
                errorText = PrefsGlobalChangesResources.Strings.PleaseEnterAValidNumber;
            }

            errorProviderPrefs.SetError(pricingControl, errorText);
            return Valid;
        }

        /// <returns>True if valid otherwise false</returns>
        private bool ValidatePricingTextOnControl(Control pricingControl, out double currentValue)
        {
            // Double version of the overload above, used for the tax boxes.
            bool Valid = true;
            string errorText = string.Empty;

            if (pricingControl == null || string.IsNullOrEmpty(pricingControl.Text))
            {
                currentValue = 0;
            }
            else if (!double.TryParse(pricingControl.Text, out currentValue))
            {
                Valid = false;
                errorText = PrefsGlobalChangesResources.Strings.PleaseEnterAValidNumber;
            }

            errorProviderPrefs.SetError(pricingControl, errorText);
            return Valid;
        }

        /// <summary>
        /// Fills gross margin from markup unless the user is typing in the gross-margin box, which
        /// keeps the two handlers from feeding each other. In discount mode the multiplier is
        /// refreshed too.
        /// </summary>
        private void txtMarkupPct_TextChanged(object sender, EventArgs e)
        {
            if (!txtGMPct.Focused)
            {
                txtGMPct.Text = Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text);
                if (m_eMarkupType == MarkupTypes.Discount)
                {
                    this.UpdateMultiplier();
                }
            }

            txtOrSelect_Changed(sender, e);
        }

        /// <summary>
        /// Only typing in the gross-margin box rewrites the markup box. That write runs
        /// txtMarkupPct_TextChanged, which sees the focus and does not write back.
        /// </summary>
        private void txtGMPct_TextChanged(object sender, EventArgs e)
        {
            if (txtGMPct.Focused)
            {
                txtMarkupPct.Text = Pricing.GrossMarginToMarkupPct(txtGMPct.Text);
            }
        }

        /// <summary>
        /// Loads the tax codes, warns and stops when there are none, and otherwise applies the one
        /// picked in a single-selection list dialog.
        /// </summary>
        private void btnLoadTaxCode_Click(object sender, EventArgs e)
        {
            ClientTaxCodeList oClientTaxCodes = m_oAppObj.DataAccess.GetClientTaxCodes();
            if (oClientTaxCodes.Count == 0)
            {
                ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.ThereAreNoTaxCodesToChooseFrom, ParentForm.Text, MessageBoxButtons.OK, null, false, ParentForm);
                return;
            }

            FormSelectList oForm = new FormSelectList
            {
                AllowMultiSelection = false,
                DisableDoubleClick = false,
                Text = PrefsGlobalChangesResources.Strings.PreferencesDisplayTitle,
                FormIcon = null,
                Data = oClientTaxCodes
            };

            if (oForm.ShowDialog(this) == DialogResult.OK)
            {
                ClientTaxCode clientTaxCode = (ClientTaxCode)oForm.SelectedObject;
                SetTaxes(clientTaxCode);
            }
        }

        /// <summary>
        /// Calculate the corresponding Markup/GM Percentage
        /// </summary>
        private void txtMultiplier_Leave(object sender, EventArgs e)
        {
            // Inverse of UpdateMultiplier: the multiplier is rounded to four places and turned
            // into the markup box's percentage. With gross-margin display, 0.75 gives 25. With
            // markup display, 0.3 gives 30, and zero or below gives 0. Text that does not parse is
            // left as it is.
            double markupPercentage = 0;
            double multiplier = 0;

            if (double.TryParse(txtMultiplier.Text, out multiplier))
            {
                multiplier = Math.Round(multiplier, 4);
                txtMultiplier.Text = multiplier.ToString();
                txtMultiplier.BackColor = SystemColors.Window;

                if (m_oUser.MarkupDisplayType == MarkupDisplayTypes.GrossMargin)
                {
                    markupPercentage = Math.Round((1 - multiplier), 4);
                }
                else if (multiplier > 0)
                {
                    markupPercentage = multiplier;
                }

                markupPercentage = markupPercentage * 100;
                // Setting the markup text runs its change handler, which refreshes gross margin
                // and the multiplier.
                txtMarkupPct.Text = markupPercentage.ToString();
                txtMarkupPct.BackColor = SystemColors.Window;
            }
        }

        /// <summary>
        /// Forwards each pricing change as PricingPreferenceChanged, but only once Initialize has
        /// set m_bLoaded.
        /// </summary>
        private void txtOrSelect_Changed(object sender, EventArgs e)
        {
            if (m_bLoaded && PricingPreferenceChanged != null)
            {
                PricingPreferenceChanged(this, null);
            }
        }

        #endregion

        /// <summary>
        /// For custom preferences, loads a custom region into its panel through the bootstrapper
        /// from the programming points. It docks the region's views at the top and moves the panel
        /// up 80 pixels when the two-step row is hidden. It then sends the client id in an init
        /// event and keeps the wrapper for the save event.
        /// </summary>
        private void LoadCustomControls()
        {
            if (m_ePrefType == PreferenceTypes.Custom)
            {
                ABootstrapper bootstrapper = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                if (bootstrapper != null)
                {
                    CustomPricingPreferencesParameters parameters = new CustomPricingPreferencesParameters();
                    parameters.AppObject = m_oAppObj;

                    m_oRegionWrapper = bootstrapper.LoadCustomRegion(this.pnlCustomPricingPreferences, "CustomPricingPreferencesModule", parameters);
                    if (m_oRegionWrapper != null)
                    {
                        foreach (Control control in pnlCustomPricingPreferences.Controls)
                        {
                            if (control is ZALDETIA.CustomUIFramework.Views.IView)
                            {
                                // Docking at the top stacks the custom views in the panel.
                                control.Dock = DockStyle.Top;
                            }
                        }

                        if (!lblTwoStepPct.Visible)
                        {
                            pnlCustomPricingPreferences.Top = pnlCustomPricingPreferences.Top - 80;
                        }

                        m_oRegionWrapper.RegionEventAggregator.GetEvent<CustomPricingPreferencesInitEvent>().Publish(new CustomPricingPreferencesInitParameters() { ClientID = m_gClient });
                    }

                }
            }
        }
    }
}
