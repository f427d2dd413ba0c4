/*
 * Loads pricing and configurator preferences, either the user's defaults or one quote's, shows
 * them in the embedded PreferencesDisplay control, and writes the edited values back when the user
 * presses Save/Finish or Next. Which source is read and written depends on m_ePrefType:
 * DefaultPricing goes to the local data store and, for manufacturers or when the network is up, to
 * a remote store, while other types write into the quote's preferences XML through
 * QuotePreferencesHelper. The constructor's order matters: the designer controls must exist, and
 * the fields must be set, before GeneratePreferences and ctlPreferences.Initialize run. SaveData
 * is shared by both buttons, and a false result keeps the dialog open.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Drawing;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.QuotePreferences
{
    /// <summary>
    /// Modal dialog whose close result tells the caller what happened: OK from Save/Finish, Yes
    /// from Next, Cancel from Cancel.
    /// </summary>
    public class QuotePrefs : System.Windows.Forms.Form
    {

        private HelpProvider m_helpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Preferences/Preferences_Tabs.htm";
        /// <summary>
        /// DefaultPricing means user-level defaults; GeneratePreferences and the non-profile save
        /// path treat every other value as quote-level, while the margin client lookup and the
        /// profile save path test for QuotePricing specifically.
        /// </summary>
        private ZALDETIA.CommonLibrary.PreferenceTypes m_ePrefType;
        private clsDataAccess m_oLDA;
        /// <summary>
        /// Dereferenced without a null check whenever m_ePrefType is not DefaultPricing, so a quote
        /// must be supplied for those types; the constructor only guards it when reading
        /// TwoStepCompanyID.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;

        #region Windows Form Designer generated code
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Panel pnlPreferencesBottom;

        private PreferencesDisplay ctlPreferences;

        private System.Windows.Forms.Button btnNext;

        /// <summary>
        /// Opens the full dialog: both bShowPKPrefsOnly and bShowPricingPrefsOnly are passed as
        /// false, so the Save button keeps its Save caption and Next stays hidden.
        /// </summary>
        public QuotePrefs(clsDataAccess LDA, ZALDETIA.CommonLibrary.ConfiguratorStruct ocs, ZALDETIA.CommonLibrary.PreferenceTypes PrefType, ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, ZALDETIA.User.clsUser User, bool ShowDiscountCodes, bool ShowCustomerListPriceCodes, bool EnableTaxes, bool UseProductGroupDates, bool showPricingTab, clsApplicationConfiguration appConfig, clsApplicationObject appObj, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
            : this(LDA, ocs, PrefType, Quote, User, ShowDiscountCodes, ShowCustomerListPriceCodes, EnableTaxes, UseProductGroupDates, showPricingTab, appConfig, appObj, programmingPoints, false, false)
        {
        }

        public QuotePrefs(clsDataAccess LDA, ZALDETIA.CommonLibrary.ConfiguratorStruct ocs, ZALDETIA.CommonLibrary.PreferenceTypes PrefType, ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, User.clsUser User, bool ShowDiscountCodes, bool ShowCustomerListPriceCodes, bool EnableTaxes, bool UseProductGroupDates, bool showPricingTab, clsApplicationConfiguration appConfig, clsApplicationObject appObj, AProgrammingPoints programmingPoints, bool bShowPKPrefsOnly, bool bShowPricingPrefsOnly)
        {
            // Must come first because it creates ctlPreferences and the buttons that the rest of
            // the constructor configures.
            InitializeComponent();
            m_helpProvider = new HelpProvider();
            this.HelpButton = true;
            m_helpProvider.HelpNamespace = HELP_FILE_NAME;
            m_helpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            m_helpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            m_helpProvider.SetShowHelp(this, true);
            m_oLDA = LDA;
            m_ePrefType = PrefType;
            m_oQuote = Quote;
            m_oAppObject = appObj;

            // Relies on m_ePrefType, m_oQuote and m_oLDA having just been assigned above.
            QuotingPreferences Preferences = GeneratePreferences();
            DiscountCodeList discCodes = m_oLDA.GetAllDiscountCodes();

            Guid clientID = Guid.Empty;

            // A client is taken from the quote only for QuotePricing; for every other type
            // clientID stays Guid.Empty.
            if (m_ePrefType == CommonLibrary.PreferenceTypes.QuotePricing)
            {
                clientID = Quote.ClientID;
            }

            var brandsAllowed = appObj.DataAccess.GetBrandsAllowed(appObj.AppConfig.BrandFilter, User.UserID, clientID, true);

            // When no client came from the quote, the programming point is asked to supply one;
            // the ClientID read from argsGetClientID afterwards is what the control receives.
            var argsGetClientID = new GetClientIDForUserOrContactPreferencesData(appObj, clientID);
            if (clientID == Guid.Empty)
            {
                programmingPoints.GetClientIDForUserOrContactPreferences(argsGetClientID);
            }

            ctlPreferences.Initialize(appObj, ocs, m_ePrefType, Quote, ShowCustomerListPriceCodes, Preferences, discCodes, argsGetClientID.ClientID, brandsAllowed, bShowPKPrefsOnly, bShowPricingPrefsOnly, programmingPoints);

            // Each value starts at float.MinValue and is replaced by the out parameters; the range
            // checks use the quote-derived clientID, not the one from the programming point, and
            // Guid.Empty as the company when there is no quote.
            float MinAmt = float.MinValue;
            float MaxAmt = float.MinValue;
            float MinPct = float.MinValue;
            float MaxPct = float.MinValue;
            PricingShared.CheckMarginAmtRange(clientID, (Quote != null) ? Quote.TwoStepCompanyID : Guid.Empty, float.MinValue, out MinAmt, out MaxAmt, m_oLDA);
            PricingShared.CheckMarginPctRange(clientID, (Quote != null) ? Quote.TwoStepCompanyID : Guid.Empty, float.MinValue, out MinPct, out MaxPct, m_oLDA);

            ctlPreferences.SetMargins(MinAmt, MaxAmt, MinPct, MaxPct);

            // If a user has multiple clients, and those clients have different markup types, set the
            // combo box to "blank", so as to avoid overwriting all client markup types without
            // intending to.
            if (m_ePrefType == CommonLibrary.PreferenceTypes.DefaultPricing && Preferences.MarkupType == CommonLibrary.Quotation.MarkupTypes.ErrorUnknown && !User.Manufacturer)
            {
                // Example: with three clients whose markup types are LineItemMargin,
                // LineItemMargin and another type, the loop hits the mismatch at i = 2, markupType
                // becomes ErrorUnknown and the control is left unchanged. With one client the loop
                // never runs and that client's type is applied; with none, nothing is set.
                NameGUIDList ngl = m_oLDA.GetClientsForUser(User.UserID, User.Manufacturer, false);
                if (ngl.Count > 0)
                {
                    CommonLibrary.Quotation.MarkupTypes markupType = m_oLDA.GetClientMarkupType(ngl[0].ID);
                    for (int i = 1; i < ngl.Count; i++)
                    {
                        if (markupType != m_oLDA.GetClientMarkupType(ngl[i].ID))
                        {
                            markupType = ZALDETIA.CommonLibrary.Quotation.MarkupTypes.ErrorUnknown;
                            break;
                        }
                    }
                    if (markupType != CommonLibrary.Quotation.MarkupTypes.ErrorUnknown)
                    {
                        ctlPreferences.SetMarkupType(markupType);
                    }
                }
            }
            // Picks the button layout: the PK-only mode shows Next and makes it the Enter key
            // target with Save captioned Finish, the pricing-only mode shows Finish alone, and the
            // full dialog shows Save.
            if (bShowPKPrefsOnly)
            {
                btnSave.Text = PrefsGlobalChangesResources.Strings.FinishButton;
                btnNext.Visible = true;
                this.AcceptButton = btnNext;
            }
            else if (bShowPricingPrefsOnly)
            {
                btnSave.Text = PrefsGlobalChangesResources.Strings.FinishButton;
                btnNext.Visible = false;
                this.AcceptButton = btnSave;
            }
            else
            {
                btnSave.Text = PrefsGlobalChangesResources.Strings.SaveButton;
                btnNext.Visible = false;
                this.AcceptButton = btnSave;
            }
        }

        /// <summary>
        /// DefaultPricing returns the user's stored preferences directly and skips everything
        /// below. For a quote with no stored preferences string, the configurator preferences and
        /// disclaimer come from the quote's ID and the pricing values from the user's pricing
        /// defaults, so the TwoStep values stay 0 and discount codes are not filled in; otherwise
        /// every value is read from the quote's own preference properties.
        /// </summary>
        private QuotingPreferences GeneratePreferences()
        {
            QuotingPreferences Preferences = new QuotingPreferences();
            float MarginAmt = 0f;
            float MarginPct = 0f;
            float FreightPct = 0f;
            float FreightAmt = 0f;
            float LaborAmt = 0f;
            float LaborPct = 0f;
            float CPCMarkupAmt = 0f;
            float CPCMarkupPct = 0f;
            float TwoStepMarkupAmt = 0f;
            float TwoStepMarkupPct = 0f;
            double Tax1 = 0;
            double Tax2 = 0;
            Boolean FreightTax = false;
            Boolean LaborTax = false;
            MarkupTypes markupType = MarkupTypes.LineItemMargin;
            string Disclaimer = string.Empty;

            if (m_ePrefType == CommonLibrary.PreferenceTypes.DefaultPricing)
            {
                return m_oLDA.GetUserPreferences();
            }
            else
            {
                // Starts from the quote's markup type; the ref call in the empty-preferences
                // branch can overwrite it with the user's default.
                markupType = m_oQuote.MarkupType;
                if (string.IsNullOrEmpty(m_oQuote.Preferences))
                {
                    Preferences.ConfiguratorPreferences = m_oLDA.GetQuotePreferences(m_oQuote.QuotationID, false);
                    Disclaimer = m_oLDA.GetQuoteDisclaimer(m_oQuote.QuotationID);
                    m_oLDA.GetUserPreferencesPricing(ref MarginAmt, ref MarginPct, ref Tax1, ref Tax2, ref FreightPct, ref FreightAmt, ref LaborAmt, ref LaborPct, ref FreightTax, ref LaborTax, ref CPCMarkupAmt, ref CPCMarkupPct, ref markupType);
                }
                else
                {
                    Preferences.ConfiguratorPreferences = m_oQuote.ConfiguratorPreferences;
                    Preferences.DiscountCodes = m_oQuote.DiscountCodePreferences;
                    Preferences.CustomerListPriceCodes = m_oQuote.CustomerListPriceCodePreferences;
                    Disclaimer = m_oQuote.DisclaimerPreference;
                    MarginAmt = m_oQuote.MarginAmtPreference;
                    MarginPct = m_oQuote.MarginPctPreference;
                    Tax1 = m_oQuote.Tax1Preference;
                    Tax2 = m_oQuote.Tax2Preference;
                    FreightPct = m_oQuote.FreightPctPreference;
                    FreightAmt = m_oQuote.FreightAmtPreference;
                    LaborAmt = m_oQuote.LaborAmtPreference;
                    LaborPct = m_oQuote.LaborPctPreference;
                    FreightTax = m_oQuote.FreightTaxablePreference;
                    LaborTax = m_oQuote.LaborTaxablePreference;
                    TwoStepMarkupAmt = m_oQuote.TwoStepMarginAmtPreference;
                    TwoStepMarkupPct = m_oQuote.TwoStepMarginPctPreference;
                    CPCMarkupAmt = m_oQuote.CPCMarginAmtPreference;
                    CPCMarkupPct = m_oQuote.CPCMarginPctPreference;
                }
            }
            Preferences.MarginAmt = MarginAmt;
            Preferences.MarginPct = MarginPct;
            Preferences.Tax1 = Tax1;
            Preferences.Tax2 = Tax2;
            Preferences.FreightPct = FreightPct;
            Preferences.FreightAmt = FreightAmt;
            Preferences.LaborAmt = LaborAmt;
            Preferences.LaborPct = LaborPct;
            Preferences.FreightTaxable = FreightTax;
            Preferences.LaborTaxable = LaborTax;
            Preferences.TwoStepMarkupAmt = TwoStepMarkupAmt;
            Preferences.TwoStepMarkupPct = TwoStepMarkupPct;
            Preferences.CPCMarkupAmt = CPCMarkupAmt;
            Preferences.CPCMarkupPct = CPCMarkupPct;
            Preferences.MarkupType = markupType;

            Preferences.Disclaimer = Disclaimer;

            return (Preferences);
        }
        /// <summary>
        /// Passes straight through to ctlPreferences, which reports whether each list of codes was
        /// edited.
        /// </summary>
        public void DiscountCodesChanged(out bool CustomerListPriceCodesChanged, out bool DiscountCodesChanged)
        {
            ctlPreferences.DiscountCodesChanged(out CustomerListPriceCodesChanged, out DiscountCodesChanged);
        }

        /// <summary>
        /// Did the user change pricing specific preferences (e.g. modified Discount Codes on first preference dialog, then modified pricing preferences from
        /// QBM pricing page in the first preferences dialog)?
        /// </summary>
        public bool PricingDataIsDirty
        {
            // Reports false if the control was never created.
            get {
                return ctlPreferences != null && ctlPreferences.PricingDataIsDirty;
            }
        }

        /// <summary>
        /// btnSave carries DialogResult.OK, which would close the form; resetting it to None on a
        /// failed save keeps the dialog open so the user can correct the input.
        /// </summary>
        private void btnSave_Click(object sender, System.EventArgs e)
        {
            if (!SaveData())
            {
                this.DialogResult = System.Windows.Forms.DialogResult.None;
            }
        }

        /// <summary>
        /// Same save as btnSave, but on success the form closes with DialogResult.Yes, letting the
        /// caller tell Next apart from Finish.
        /// </summary>
        private void btnNext_Click(object sender, EventArgs e)
        {
            if (!SaveData())
            {
                this.DialogResult = System.Windows.Forms.DialogResult.None;
            }
        }

        /// <summary>
        /// Fills a fresh QuotingPreferences from the control and persists it; true means the dialog
        /// may close.
        /// </summary>
        private bool SaveData()
        {
            QuotingPreferences Preferences = new QuotingPreferences();
            string ErrorMessage = string.Empty;

            // Pricing profile path: only QuotePricing writes anything here, together with the
            // profile; for other types it returns true without saving. An error message is shown
            // only if the control supplied one.
            if (ctlPreferences.IsPricingProfile())
            {
                PricingProfile profile;
                if (ctlPreferences.GetUpdatedPreferences(ref Preferences, ref ErrorMessage, out profile))
                {
                    if (m_ePrefType == CommonLibrary.PreferenceTypes.QuotePricing)
                    {
                        QuotePreferencesHelper.SetQuotePreferencesXml(m_oQuote, Preferences, profile);                        
                    }
                    return true;
                }
                else
                {
                    if (!string.IsNullOrEmpty(ErrorMessage))
                    {
                        System.Windows.Forms.MessageBox.Show(this, ErrorMessage, this.Text);
                    }
                    return false;
                }
            }
            else if (ctlPreferences.GetUpdatedPreferences(ref Preferences, ref ErrorMessage))
            {
                // Each of the three data sets below is saved locally first; manufacturers then
                // also save through RemoteDataAccessSQL, other users through RemoteDataAccess
                // keyed by their UserID only when the network is available, and offline
                // non-manufacturers save locally only.
                if (m_ePrefType == CommonLibrary.PreferenceTypes.DefaultPricing)
                {
                    m_oLDA.SavePreferences(Preferences.ConfiguratorPreferences);
                    if (m_oAppObject.User.Manufacturer)
                    {
                        m_oAppObject.RemoteDataAccessSQL.SavePreferences(Preferences.ConfiguratorPreferences);
                    }
                    else if (m_oAppObject.NetworkIsAvailable)
                    {
                        m_oAppObject.RemoteDataAccess.SavePreferences(Preferences.ConfiguratorPreferences);
                    }
                    // The TwoStep markup values are not part of this save.
                    m_oLDA.SaveQuotePrefs(Preferences.MarginAmt, Preferences.MarginPct, Preferences.Tax1, Preferences.Tax2,
                        Preferences.FreightPct, Preferences.FreightAmt, Preferences.LaborAmt, Preferences.LaborPct,
                        Preferences.FreightTaxable, Preferences.LaborTaxable, Preferences.CPCMarkupAmt, Preferences.CPCMarkupPct,
                        Preferences.MarkupType, Preferences.Disclaimer);
                    if (m_oAppObject.User.Manufacturer)
                    {
                        m_oAppObject.RemoteDataAccessSQL.SaveQuotePrefs(Preferences.MarginAmt, Preferences.MarginPct, Preferences.Tax1, Preferences.Tax2,
                        Preferences.FreightPct, Preferences.FreightAmt, Preferences.LaborAmt, Preferences.LaborPct,
                        Preferences.FreightTaxable, Preferences.LaborTaxable, Preferences.CPCMarkupAmt, Preferences.CPCMarkupPct,
                        Preferences.MarkupType, Preferences.Disclaimer);
                    }
                    else if (m_oAppObject.NetworkIsAvailable)
                    {
                        // The non-manufacturer remote call differs from the local one: it takes
                        // the user ID and uses SaveUserPricingPreferences.
                        m_oAppObject.RemoteDataAccess.SaveUserPricingPreferences(m_oAppObject.User.UserID, Preferences.MarginAmt, Preferences.MarginPct, Preferences.Tax1, Preferences.Tax2,
                        Preferences.FreightPct, Preferences.FreightAmt, Preferences.LaborAmt, Preferences.LaborPct,
                        Preferences.FreightTaxable, Preferences.LaborTaxable, Preferences.CPCMarkupAmt, Preferences.CPCMarkupPct,
                        Preferences.MarkupType, Preferences.Disclaimer);
                    }
                    // Discount codes and customer list price codes share one save method, told
                    // apart by the DiscountCodesContext value.
                    m_oLDA.SaveUserDiscountCodes(Preferences.DiscountCodes, DiscountCodesContext.DiscountCodes);
                    m_oLDA.SaveUserDiscountCodes(Preferences.CustomerListPriceCodes, DiscountCodesContext.CustomerListPriceCodes);
                    if (m_oAppObject.User.Manufacturer)
                    {
                        m_oAppObject.RemoteDataAccessSQL.SaveUserDiscountCodes(Preferences.DiscountCodes, DiscountCodesContext.DiscountCodes);
                        m_oAppObject.RemoteDataAccessSQL.SaveUserDiscountCodes(Preferences.CustomerListPriceCodes, DiscountCodesContext.CustomerListPriceCodes);
                    }
                    else if (m_oAppObject.NetworkIsAvailable)
                    {
                        m_oAppObject.RemoteDataAccess.SaveUserDiscountCodes(m_oAppObject.User.UserID, Preferences.DiscountCodes, DiscountCodesContext.DiscountCodes);
                        m_oAppObject.RemoteDataAccess.SaveUserDiscountCodes(m_oAppObject.User.UserID, Preferences.CustomerListPriceCodes, DiscountCodesContext.CustomerListPriceCodes);
                    }
                }
                else
                {
                    // Preferences started empty at the top of this method, so the quote's current
                    // MarkupTypeFromDealerPoint is copied in before the XML is written; the
                    // profile path does not do this.
                    Preferences.MarkupTypeFromDealerPoint = m_oQuote.MarkupTypeFromDealerPoint;

                    QuotePreferencesHelper.SetQuotePreferencesXml(m_oQuote, Preferences, null);
                }
                return true;
            }
            else
            {
                // Unlike the profile path, the message is shown even if ErrorMessage is empty.
                System.Windows.Forms.MessageBox.Show(this, ErrorMessage, this.Text);
                return false;
            }
        }

        /// <summary>
        /// With no tabs to show, setting DialogResult closes the dialog at once with the accept
        /// button's result (OK, or Yes in PK-only mode) without calling SaveData.
        /// </summary>
        private void QuotePrefs_Load(object sender, EventArgs e)
        {
            if (ctlPreferences.TabCount == 0)
                this.DialogResult = this.AcceptButton.DialogResult;
        }

        /// <summary>
        /// Releases designer-created components only when called from Dispose, then lets the base
        /// form clean up.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: the buttons' DialogResult values (Cancel, OK, Yes) decide how the form
        /// closes, the Click handlers for Save and Next are wired here, and ControlBox is off so
        /// the buttons are the only way to close.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuotePrefs));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSave = new System.Windows.Forms.Button();
            this.pnlPreferencesBottom = new System.Windows.Forms.Panel();
            this.btnNext = new System.Windows.Forms.Button();
            this.ctlPreferences = new PreferencesDisplay();
            this.pnlPreferencesBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnSave.Name = "btnSave";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // pnlPreferencesBottom
            // 
            this.pnlPreferencesBottom.Controls.Add(this.btnNext);
            this.pnlPreferencesBottom.Controls.Add(this.btnSave);
            this.pnlPreferencesBottom.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlPreferencesBottom, "pnlPreferencesBottom");
            this.pnlPreferencesBottom.Name = "pnlPreferencesBottom";
            // 
            // btnNext
            // 
            resources.ApplyResources(this.btnNext, "btnNext");
            this.btnNext.DialogResult = System.Windows.Forms.DialogResult.Yes;
            this.btnNext.Name = "btnNext";
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // ctlPreferences
            // 
            resources.ApplyResources(this.ctlPreferences, "ctlPreferences");
            this.ctlPreferences.Name = "ctlPreferences";
            // 
            // QuotePrefs
            // 
            this.AcceptButton = this.btnSave;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ControlBox = false;
            this.Controls.Add(this.ctlPreferences);
            this.Controls.Add(this.pnlPreferencesBottom);
            this.Name = "QuotePrefs";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.QuotePrefs_Load);
            this.pnlPreferencesBottom.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
