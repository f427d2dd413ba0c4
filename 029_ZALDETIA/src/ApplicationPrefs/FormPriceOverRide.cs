/*
 * Decides whether custom dealer pricing (an overridden dealer price, or custom or overridden mods
 * or discounts) and custom customer pricing should be kept or replaced with new pricing, for a
 * whole quote, a line item master or a single line item. Each public DetermineIfKeepOverridePrices
 * entry point gathers flags from its input and calls GetAnswers. GetAnswers builds a
 * CustomPriceOptions, which resolves each side into a choice type using configuration, preferences
 * and force flags. When a decision or warning applies and preferences allow it, a modal dialog
 * shows radio buttons for those choices, and OK writes the user's picks back into that same
 * options object, which GetAnswers then copies to the caller.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using System.Drawing;

namespace ZALDETIA.ApplicationPrefs
{
    /// <summary>
    /// Has only a private constructor, so the static methods below, through GetAnswers, are the
    /// only way the dialog is created and shown.
    /// </summary>
    public class FormPriceOverRide : Form
    {
        HelpProvider hpHelpProvider;
        /// <summary>
        /// The help provider set up in the constructor opens this help file at the topic below when
        /// help is asked for on the form.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Custom_Pricing_Options_Warning.htm";

        private System.ComponentModel.Container components;

        /// <summary>
        /// Shared by the constructor, ShowOptions and butOK_Click; the dialog changes it in place,
        /// and GetAnswers reads the result after the dialog closes.
        /// </summary>
        private CustomPriceOptions Options { get; set; }

        #region Support Types
        /// <summary>
        /// Works out, separately for the dealer side and the customer side, whether the user must
        /// choose, is forced one way, or has nothing to decide, and holds the keep flag that each
        /// side starts with.
        /// </summary>
        private class CustomPriceOptions
        {
            /// <summary>
            /// NotApplicable means that side has no customization; ForceKeep and ForceNew fix the
            /// outcome; AllowEither is the only case where the user's radio choice is read back.
            /// </summary>
            public enum ChoiceTypes { NotApplicable, ForceKeep, ForceNew, AllowEither }
            /// <summary>
            /// forceKeepDealer and forceKeepCustomer come from GetAnswers's ref inputs, so a caller
            /// that has already set a keep flag to true makes that side ForceKeep.
            /// </summary>
            public CustomPriceOptions(ApplicationPrefs applicationPrefs, clsApplicationConfiguration appConfig, bool checkAlwaysKeepOverridePricesSetting, bool userCanOverrideDealerOrManufacturerPrice, bool hasOverriddenDealerPrice, bool hasCustomOrOverriddenModsOrDiscounts, bool hasOverriddenCustomerPrice, bool forceKeepDealer, bool forceKeepCustomer)
            {
                // Because this constant is true, the customer ForceNew branch below is never
                // taken, so the customer side ends up NotApplicable, ForceKeep or AllowEither.
                const bool agentAllowedToModifyCustomerPrice = true;

                // These flags must be set before the branches below, because
                // HasAnyCustomerPriceCustomization and HasAnyDealerPriceCustomization are computed
                // from them.
                this.HasOverriddenDealerPrice = hasOverriddenDealerPrice;
                this.HasCustomOrOverriddenModsOrDiscounts = hasCustomOrOverriddenModsOrDiscounts;
                this.HasOverriddenCustomerPrice = hasOverriddenCustomerPrice;
                this.AppConfig = appConfig;

                // Branch order matters: with no customer override, nothing applies, even when a
                // force flag or the always-keep setting is on.
                if (!this.HasAnyCustomerPriceCustomization)
                {
                    this.CustomerChoiceType = ChoiceTypes.NotApplicable;
                    this.KeepCustomCustomerPricing = false;
                }
                else if (forceKeepCustomer || appConfig.AlwaysKeepOverriddenCustomerPrices)
                {
                    this.CustomerChoiceType = ChoiceTypes.ForceKeep;
                    this.KeepCustomCustomerPricing = true;
                }
                else if (!agentAllowedToModifyCustomerPrice)
                {
                    this.CustomerChoiceType = ChoiceTypes.ForceNew;
                    this.KeepCustomCustomerPricing = false;
                }
                else
                {
                    this.CustomerChoiceType = ChoiceTypes.AllowEither;
                    // Keep is preselected if either source asks for it; for example, config
                    // default false and preference KeepCurrentCustomerPrice true gives true.
                    this.KeepCustomCustomerPricing = (appConfig.DefaultKeepCustomerPricesOption || applicationPrefs.KeepCurrentCustomerPrice);
                }


                if (!this.HasAnyDealerPriceCustomization)
                {
                    this.DealerChoiceType = ChoiceTypes.NotApplicable;
                    this.KeepCustomDealerPricing = false;
                }
                else if (forceKeepDealer || (checkAlwaysKeepOverridePricesSetting && appConfig.AllwaysKeepOverridePrices))
                {
                    this.DealerChoiceType = ChoiceTypes.ForceKeep;
                    this.KeepCustomDealerPricing = true;
                }
                else if (!userCanOverrideDealerOrManufacturerPrice)
                {
                    this.DealerChoiceType = ChoiceTypes.ForceNew;
                    this.KeepCustomDealerPricing = false;
                }
                else
                {
                    this.DealerChoiceType = ChoiceTypes.AllowEither;
                    // For the dealer side, the preselected value comes only from the user's
                    // KeepCurrentPrice preference.
                    this.KeepCustomDealerPricing = applicationPrefs.KeepCurrentPrice;
                }
            }
            private clsApplicationConfiguration AppConfig { get; set; }
            public bool HasOverriddenCustomerPrice { get; private set; }
            public bool HasOverriddenDealerPrice { get; private set; }
            public bool HasCustomOrOverriddenModsOrDiscounts { get; private set; }
            /// <summary>
            /// Either an overridden dealer price or custom mods or discounts counts as dealer
            /// customization.
            /// </summary>
            public bool HasAnyDealerPriceCustomization { get { return this.HasCustomOrOverriddenModsOrDiscounts || this.HasOverriddenDealerPrice; } }
            public bool HasAnyCustomerPriceCustomization { get { return this.HasOverriddenCustomerPrice; } }
            public ChoiceTypes DealerChoiceType { get; private set; }
            public ChoiceTypes CustomerChoiceType { get; private set; }
            /// <summary>
            /// True when either side is AllowEither; GetAnswers uses this to decide whether the
            /// dialog must be shown.
            /// </summary>
            public bool RequiresDecision { get { return RequiresDecisionDealer || RequiresDecisionCustomer; } }
            public bool RequiresDecisionDealer { get { return DealerChoiceType == ChoiceTypes.AllowEither; } }
            public bool RequiresDecisionCustomer { get { return CustomerChoiceType == ChoiceTypes.AllowEither; } }
            /// <summary>
            /// A warning is only meaningful when no decision is pending, because a pending decision
            /// already shows the dialog. Example: dealer ForceNew, customer NotApplicable,
            /// AutoHideCustomPriceForm false gives true.
            /// </summary>
            public bool ShowAsWarning
            {
                get
                {
                    if (RequiresDecision)
                    {
                        return false;
                    }
                    else
                    {
                        return ShowAsWarningDealer || ShowAsWarningCustomer;
                    }
                }
            }

            public bool ShowAsWarningDealer
            {
                get
                {
                    if (RequiresDecisionDealer)
                    {
                        return false;
                    }

                    // AutoHideCustomPriceForm suppresses the warning-only display, so a forced-new
                    // outcome is then applied without showing the form.
                    if (AppConfig.AutoHideCustomPriceForm)
                    {
                        return false;
                    }
                    return DealerChoiceType == ChoiceTypes.ForceNew;
                }
            }

            public bool ShowAsWarningCustomer
            {
                get
                {
                    if (RequiresDecisionCustomer)
                    {
                        return false;
                    }

                    if (AppConfig.AutoHideCustomPriceForm)
                    {
                        return false;
                    }
                    return CustomerChoiceType == ChoiceTypes.ForceNew;
                }
            }
            /// <summary>
            /// Settable because butOK_Click overwrites these for AllowEither sides after the user
            /// chooses.
            /// </summary>
            public bool KeepCustomDealerPricing { get; set; }
            public bool KeepCustomCustomerPricing { get; set; }
        }
        #endregion

        /// <summary>
        /// The options object is kept by reference, so choices made in the dialog are visible to
        /// GetAnswers after ShowDialog returns.
        /// </summary>
        private FormPriceOverRide(clsApplicationConfiguration appConfig, CustomPriceOptions options, string displayText)
        {
            InitializeComponent();

            // Option interfaces on controls to allow for contextual process driven help in the UI
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.lblDisplay.Text = displayText;
            this.Options = options;

            //  show applicable entity names in the group boxs.
            this.gbDealerPrice.Text = string.Format(GeneralUI.GeneralUIResources.Strings.PriceTypeLabel, appConfig.SystemNameDealerPriceSingular);
            // The group box titles are filled from a resource format string and the configured
            // singular names for dealer and customer price.
            this.gbxCustPrice.Text = string.Format(GeneralUI.GeneralUIResources.Strings.PriceTypeLabel, appConfig.SystemNameCustomerPriceSingular);
        }

        protected override void ScaleControl(SizeF factor, BoundsSpecified specified)
        {
            base.ScaleControl(factor, specified);
        }


        #region Windows Form Designer generated code
        /// <summary>
        /// Disposes the designer components container when disposing, then lets the base form
        /// release the controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (!(components == null))
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);

        }

        /// <summary>
        /// Layout and text come from the form's resources. Cancel closes through its DialogResult
        /// without running butOK_Click. OK closes by setting DialogResult in its handler. Load
        /// calls ShowOptions, so Options must already be set.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPriceOverRide));
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.butCancel = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.lblDisplay = new System.Windows.Forms.Label();
            this.pnlDealerLbl = new System.Windows.Forms.Panel();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.gbDealerPrice = new System.Windows.Forms.GroupBox();
            this.pnlDealerChoices = new System.Windows.Forms.Panel();
            this.radioKeepPriceOnly = new System.Windows.Forms.RadioButton();
            this.radioKeepDiscountOnly = new System.Windows.Forms.RadioButton();
            this.radioKeepAll = new System.Windows.Forms.RadioButton();
            this.radioNew = new System.Windows.Forms.RadioButton();
            this.gbxCustPrice = new System.Windows.Forms.GroupBox();
            this.pnlCustChoices = new System.Windows.Forms.Panel();
            this.radioKeepAllCust = new System.Windows.Forms.RadioButton();
            this.radioNewCust = new System.Windows.Forms.RadioButton();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.pnlButtons.SuspendLayout();
            this.pnlDealerLbl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.gbDealerPrice.SuspendLayout();
            this.pnlDealerChoices.SuspendLayout();
            this.gbxCustPrice.SuspendLayout();
            this.pnlCustChoices.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.butCancel);
            this.pnlButtons.Controls.Add(this.butOK);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // lblDisplay
            // 
            resources.ApplyResources(this.lblDisplay, "lblDisplay");
            this.lblDisplay.Name = "lblDisplay";
            // 
            // pnlDealerLbl
            // 
            this.pnlDealerLbl.Controls.Add(this.lblDisplay);
            resources.ApplyResources(this.pnlDealerLbl, "pnlDealerLbl");
            this.pnlDealerLbl.Name = "pnlDealerLbl";
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.gbDealerPrice);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.gbxCustPrice);
            // 
            // gbDealerPrice
            // 
            this.gbDealerPrice.Controls.Add(this.pnlDealerChoices);
            resources.ApplyResources(this.gbDealerPrice, "gbDealerPrice");
            this.gbDealerPrice.Name = "gbDealerPrice";
            this.gbDealerPrice.TabStop = false;
            // 
            // pnlDealerChoices
            // 
            this.pnlDealerChoices.Controls.Add(this.radioKeepPriceOnly);
            this.pnlDealerChoices.Controls.Add(this.radioKeepDiscountOnly);
            this.pnlDealerChoices.Controls.Add(this.radioKeepAll);
            this.pnlDealerChoices.Controls.Add(this.radioNew);
            resources.ApplyResources(this.pnlDealerChoices, "pnlDealerChoices");
            this.pnlDealerChoices.Name = "pnlDealerChoices";
            // 
            // radioKeepPriceOnly
            // 
            resources.ApplyResources(this.radioKeepPriceOnly, "radioKeepPriceOnly");
            this.radioKeepPriceOnly.Name = "radioKeepPriceOnly";
            // 
            // radioKeepDiscountOnly
            // 
            resources.ApplyResources(this.radioKeepDiscountOnly, "radioKeepDiscountOnly");
            this.radioKeepDiscountOnly.Name = "radioKeepDiscountOnly";
            // 
            // radioKeepAll
            // 
            resources.ApplyResources(this.radioKeepAll, "radioKeepAll");
            this.radioKeepAll.Name = "radioKeepAll";
            // 
            // radioNew
            // 
            resources.ApplyResources(this.radioNew, "radioNew");
            this.radioNew.Name = "radioNew";
            // 
            // gbxCustPrice
            // 
            this.gbxCustPrice.Controls.Add(this.pnlCustChoices);
            resources.ApplyResources(this.gbxCustPrice, "gbxCustPrice");
            this.gbxCustPrice.Name = "gbxCustPrice";
            this.gbxCustPrice.TabStop = false;
            // 
            // pnlCustChoices
            // 
            this.pnlCustChoices.Controls.Add(this.radioKeepAllCust);
            this.pnlCustChoices.Controls.Add(this.radioNewCust);
            resources.ApplyResources(this.pnlCustChoices, "pnlCustChoices");
            this.pnlCustChoices.Name = "pnlCustChoices";
            // 
            // radioKeepAllCust
            // 
            resources.ApplyResources(this.radioKeepAllCust, "radioKeepAllCust");
            this.radioKeepAllCust.Name = "radioKeepAllCust";
            // 
            // radioNewCust
            // 
            resources.ApplyResources(this.radioNewCust, "radioNewCust");
            this.radioNewCust.Name = "radioNewCust";
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.splitContainer1);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // FormPriceOverRide
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlDealerLbl);
            this.Controls.Add(this.pnlButtons);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormPriceOverRide";
            this.ShowIcon = false;
            this.Load += new System.EventHandler(this.FormPriceOverRide_Load);
            this.pnlButtons.ResumeLayout(false);
            this.pnlDealerLbl.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.gbDealerPrice.ResumeLayout(false);
            this.pnlDealerChoices.ResumeLayout(false);
            this.gbxCustPrice.ResumeLayout(false);
            this.pnlCustChoices.ResumeLayout(false);
            this.pnlMain.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Label lblDisplay;
        private System.Windows.Forms.Panel pnlDealerLbl;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.Panel pnlDealerChoices;
        private System.Windows.Forms.RadioButton radioKeepPriceOnly;
        private System.Windows.Forms.RadioButton radioKeepDiscountOnly;
        private System.Windows.Forms.RadioButton radioKeepAll;
        private System.Windows.Forms.RadioButton radioNew;
        private System.Windows.Forms.Panel pnlCustChoices;
        private System.Windows.Forms.RadioButton radioKeepAllCust;
        private System.Windows.Forms.RadioButton radioNewCust;
        private System.Windows.Forms.Panel pnlMain;
        private System.Windows.Forms.GroupBox gbDealerPrice;
        private System.Windows.Forms.GroupBox gbxCustPrice;

        #endregion

        #region "EventListeners"
        /// <summary>
        /// Only AllowEither sides read the radios; forced or not-applicable sides keep the values
        /// set in the constructor. Any checked dealer keep radio (price only, discount only or all)
        /// counts as keep, because only radioNew means new.
        /// </summary>
        private void butOK_Click(System.Object sender, System.EventArgs e)
        {
            if (this.Options.DealerChoiceType == CustomPriceOptions.ChoiceTypes.AllowEither)
            {
                Options.KeepCustomDealerPricing = !(this.radioNew.Checked);
            }

            if (this.Options.CustomerChoiceType == CustomPriceOptions.ChoiceTypes.AllowEither)
            {
                Options.KeepCustomCustomerPricing = !(this.radioNewCust.Checked);
            }

            // Setting DialogResult on a modal form closes it, and ShowDialog returns OK to
            // GetAnswers.
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }

        private void FormPriceOverRide_Load(System.Object sender, System.EventArgs e)
        {
            this.ShowOptions();
        }


        #endregion

        #region "Methods"

        /// <summary>
        /// Sets up the radios to match Options, then collapses each half of the split container
        /// whose side needs neither a decision nor a warning.
        /// </summary>
        private void ShowOptions()
        {
            RadioButton kpSetting;
            // Picks the dealer keep radio that describes what is customized. Price override alone
            // gives price only; mods or discounts alone gives discount only; both, or neither,
            // gives keep all.
            if (this.Options.HasOverriddenDealerPrice && !this.Options.HasCustomOrOverriddenModsOrDiscounts)
            {
                kpSetting = this.radioKeepPriceOnly;
            }
            else if (this.Options.HasCustomOrOverriddenModsOrDiscounts && !this.Options.HasOverriddenDealerPrice)
            {
                kpSetting = this.radioKeepDiscountOnly;
            }
            else
            {
                kpSetting = this.radioKeepAll;
            }

            RadioButton[] dealRadios = new RadioButton[] { this.radioKeepPriceOnly, this.radioKeepDiscountOnly, this.radioKeepAll, this.radioNew };
            RadioButton[] custRadios = new RadioButton[] { this.radioKeepAllCust, this.radioNewCust };

            // Every radio is shown but disabled; the switches below enable only the choices that
            // side actually allows, so forced outcomes appear checked but cannot be changed.
            foreach (RadioButton r in dealRadios.Concat(custRadios))
            {
                r.Visible = true;
                r.Enabled = false;
            }

            switch (this.Options.DealerChoiceType)
            {
                case CustomPriceOptions.ChoiceTypes.ForceKeep:
                    kpSetting.Enabled = true;
                    kpSetting.Checked = true;
                    break;
                case CustomPriceOptions.ChoiceTypes.ForceNew:
                    this.radioNew.Enabled = true;
                    this.radioNew.Checked = true;
                    break;
                case CustomPriceOptions.ChoiceTypes.AllowEither:
                    kpSetting.Enabled = true;
                    this.radioNew.Enabled = true;
                    if (this.Options.KeepCustomDealerPricing)
                    {
                        kpSetting.Checked = true;
                    }
                    else
                    {
                        this.radioNew.Checked = true;
                    }
                    break;
                // With nothing to keep, radioNew is checked but left disabled; the panel is
                // normally collapsed below anyway.
                case CustomPriceOptions.ChoiceTypes.NotApplicable:
                default:
                    this.radioNew.Checked = true;
                    break;
            }

            switch (this.Options.CustomerChoiceType)
            {
                case CustomPriceOptions.ChoiceTypes.ForceKeep:
                    this.radioKeepAllCust.Enabled = true;
                    this.radioKeepAllCust.Checked = true;
                    break;
                case CustomPriceOptions.ChoiceTypes.ForceNew:
                    this.radioNewCust.Enabled = true;
                    this.radioNewCust.Checked = true;
                    break;
                case CustomPriceOptions.ChoiceTypes.AllowEither:
                    this.radioKeepAllCust.Enabled = true;
                    this.radioNewCust.Enabled = true;
                    if (this.Options.KeepCustomCustomerPricing)
                    {
                        this.radioKeepAllCust.Checked = true;
                    }
                    else
                    {
                        this.radioNewCust.Checked = true;
                    }
                    break;
                case CustomPriceOptions.ChoiceTypes.NotApplicable:
                default:
                    this.radioNewCust.Checked = true;
                    break;
            }

            // Removes the dealer panel's height from the form and scales the remainder by DpiY/96.
            // Example: Height 400 and Panel1 150 at 96 DPI gives 250; at 144 DPI gives 375.
            if (Options.RequiresDecisionDealer == false && Options.ShowAsWarningDealer == false)
            {
                using (Graphics g = this.CreateGraphics())
                {
                    this.Height = Convert.ToInt32((this.Height - splitContainer1.Panel1.Height) * g.DpiY / 96);
                }
                this.splitContainer1.Panel1Collapsed = true;
            }

            // Runs after the dealer step, so it starts from the height that step may already have
            // reduced.
            if (Options.RequiresDecisionCustomer == false && Options.ShowAsWarningCustomer == false)
            {
                using (var graphics = this.CreateGraphics())
                {
                    this.Height = Convert.ToInt32((this.Height - splitContainer1.Panel2.Height) * graphics.DpiY / 96);
                }
                this.splitContainer1.Panel2Collapsed = true;
            }
        }

        /// <summary>
        /// When HasOverriddenPrice is false, no dialog is shown, both outputs stay false and the
        /// result is OK.
        /// </summary>
        public static DialogResult DetermineIfKeepOverridePricesQuote(
            bool HasOverriddenPrice,
            ApplicationPrefs ApplicationPrefs,
            clsApplicationConfiguration AppConfig,
            bool UserCanOverrideDealerOrManufacturerPrice,
            IWin32Window DialogOwner,
            bool CheckAlwaysKeepOverridePricesSetting,
            bool HasCustomPrice,
            bool HasCustomDiscounting,
            bool HasCustomCustomerPrice,
            out bool bKeepDealerPrice,
            out bool bKeepCustomerPrice)
        {
            var DetermineKeepOverridePricesResults = System.Windows.Forms.DialogResult.OK;
            bKeepDealerPrice = false;
            bKeepCustomerPrice = false;

            if (HasOverriddenPrice)
            {
                // The caller's CheckAlwaysKeepOverridePricesSetting is passed through, together
                // with the multi-line prompt used for whole quotes.
                DetermineKeepOverridePricesResults = GetAnswers(ApplicationPrefs, AppConfig, DialogOwner, CheckAlwaysKeepOverridePricesSetting
                                                    , GeneralUI.GeneralUIResources.Strings.OverriddenPricePromptMultiLine, UserCanOverrideDealerOrManufacturerPrice, HasCustomPrice, HasCustomDiscounting, HasCustomCustomerPrice
                                                    , ref bKeepDealerPrice, ref bKeepCustomerPrice);
            }

            return DetermineKeepOverridePricesResults;
        }

        /// <summary>
        /// Combines the flags from every line item master whose
        /// HasOverRiddenPrice(SkipLinesWithLockedPrice) is true. Each flag is true if any such line
        /// has it. An empty quote leaves every flag false, so the call returns OK with both outputs
        /// false.
        /// </summary>
        public static DialogResult DetermineIfKeepOverridePricesQuote(
            ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote,
            ApplicationPrefs ApplicationPrefs,
            clsApplicationConfiguration AppConfig,
            bool UserCanOverrideDealerOrManufacturerPrice,

            IWin32Window DialogOwner,
            bool CheckAlwaysKeepOverridePricesSetting,
            bool SkipLinesWithLockedPrice,
            out bool bKeepDealerPrice,
            out bool bKeepCustomerPrice)
        {
            bool bCustomPrice = false;
            bool bCustomDiscounting = false;
            bool HasOverriddenPrice = false;
            bool bCustomerPriceOverRide = false;

            foreach (ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM in Quote.LineItemMasters)
            {
                if (LIM.HasOverRiddenPrice(SkipLinesWithLockedPrice))
                {
                    HasOverriddenPrice = true;
                    if (LIM.HasDealerPriceOverride())
                    {
                        bCustomPrice = true;
                    }
                    if (LIM.HasCustomDiscountsOrMods())
                    {
                        bCustomDiscounting = true;
                    }
                    if (LIM.HasCustomerPriceOverride())
                    {
                        bCustomerPriceOverRide = true;
                    }
                }
            }

            // Uses the flag-based overload above, so the no-override shortcut and the dialog logic
            // are shared.
            var DetermineKeepOverridePricesResults = DetermineIfKeepOverridePricesQuote(HasOverriddenPrice, ApplicationPrefs, AppConfig, UserCanOverrideDealerOrManufacturerPrice
                                                         , DialogOwner, CheckAlwaysKeepOverridePricesSetting, bCustomPrice, bCustomDiscounting, bCustomerPriceOverRide
                                                         , out bKeepDealerPrice, out bKeepCustomerPrice);

            return DetermineKeepOverridePricesResults;

        }

        /// <summary>
        /// Asks about a single line item master, always checking the always-keep-override setting
        /// and using the single-line prompt.
        /// </summary>
        public static DialogResult DetermineIfKeepOverridePricesLine(
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LIM,
            ApplicationPrefs ApplicationPrefs,
            clsApplicationConfiguration AppConfig,
            bool UserCanOverrideDealerOrManufacturerPrice,
            IWin32Window DialogOwner,
            bool KeepPricesIfManufacturerPricingLocked,
            out bool bKeepDealerPrice,
            out bool bKeepCustomerPrice)
        {
            var DetermineKeepPricesResults = System.Windows.Forms.DialogResult.OK;
            bKeepDealerPrice = false;
            bKeepCustomerPrice = false;

            if (LIM.HasOverRiddenPrice(false))
            {
                // Setting this before GetAnswers makes it a force-keep input, so a manufacturer
                // price lock makes the dealer side ForceKeep.
                if (KeepPricesIfManufacturerPricingLocked && LIM.HasManufacturerPriceLock())
                {
                    bKeepDealerPrice = true;
                }

                DetermineKeepPricesResults = GetAnswers(ApplicationPrefs, AppConfig, DialogOwner, true
                                                 , GeneralUI.GeneralUIResources.Strings.OverridenPricePromptSingleLine, UserCanOverrideDealerOrManufacturerPrice, LIM.HasDealerPriceOverride(), LIM.HasCustomDiscountsOrMods()
                                                 , LIM.HasCustomerPriceOverride()
                                                 , ref bKeepDealerPrice, ref bKeepCustomerPrice);

            }

            return DetermineKeepPricesResults;

        }

        public static DialogResult DetermineIfKeepOverridePricesLine(
            ZALDETIA.CommonLibrary.Quotation.clsLineItem LI,
            ApplicationPrefs ApplicationPrefs,
            clsApplicationConfiguration AppConfig,
            bool UserCanOverrideDealerOrManufacturerPrice,
            IWin32Window DialogOwner,
            bool KeepPricesIfManufacturerPricingLocked,
            out bool bKeepDealerPrice,
            out bool bKeepCustomerPrice)
        {
            var DetermineKeepPricesResults = System.Windows.Forms.DialogResult.OK;
            bKeepDealerPrice = false;
            bKeepCustomerPrice = false;

            if (LI.HasOverRiddenPrice())
            {
                // && binds tighter than ||, so a REF configurator type forces keeping dealer
                // pricing whatever KeepPricesIfManufacturerPricingLocked is.
                if (KeepPricesIfManufacturerPricingLocked && LI.ManufacturerPricingLocked || LI.ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.REF)
                {
                    bKeepDealerPrice = true;
                }
                DetermineKeepPricesResults = GetAnswers(ApplicationPrefs, AppConfig, DialogOwner
                    , true, ZALDETIA.GeneralUI.GeneralUIResources.Strings.OverridenPricePromptSingleLine, UserCanOverrideDealerOrManufacturerPrice, LI.HasDealerPriceOverride(), LI.HasCustomDiscountsOrMods()
                    , LI.HasCustomerPriceOverride()
                    , ref bKeepDealerPrice, ref bKeepCustomerPrice);

            }

            return DetermineKeepPricesResults;

        }

        /// <summary>
        /// The ref keep flags are inputs (force-keep) and outputs: they are overwritten with the
        /// resolved values whether or not the dialog is shown.
        /// </summary>
        private static DialogResult GetAnswers(ApplicationPrefs applicationPrefs, clsApplicationConfiguration appConfig, IWin32Window dialogOwner, bool checkAlwaysKeepOverridePricesSetting, string message
            , bool userCanOverrideDealerOrManufacturerPrice, bool hasOverriddenDealerPrice, bool hasCustomOrOverriddenModsOrDiscounts
            , bool hasOverriddenCustomerPrice, ref bool keepDealerPrice, ref bool keepCustomerPrice)
        {
            var DetermineKeepOverridePricesResults = DialogResult.OK;

            CustomPriceOptions option = new CustomPriceOptions(applicationPrefs, appConfig
                , checkAlwaysKeepOverridePricesSetting, userCanOverrideDealerOrManufacturerPrice, hasOverriddenDealerPrice, hasCustomOrOverriddenModsOrDiscounts
                , hasOverriddenCustomerPrice
                , keepDealerPrice, keepCustomerPrice);

            // If no decision or warning applies, or the user turned off ShowOverRidePriceOptions,
            // the constructor's values are used and the result stays OK; AllowEither sides then
            // take their preference defaults without asking.
            if (option.RequiresDecision || option.ShowAsWarning)
            {
                if (applicationPrefs.ShowOverRidePriceOptions)
                {
                    using (FormPriceOverRide dlg = new FormPriceOverRide(appConfig, option, message))
                    {
                        // On Cancel the options keep their constructor values; these are still
                        // copied out below, and the caller gets Cancel to act on.
                        DetermineKeepOverridePricesResults = dlg.ShowDialog(dialogOwner);
                    }
                }
            }

            keepDealerPrice = option.KeepCustomDealerPricing;
            keepCustomerPrice = option.KeepCustomCustomerPricing;
            return DetermineKeepOverridePricesResults;
        }

        #endregion

    }

    /// <summary>
    /// Holds an optional keep answer for dealer pricing and for customer pricing, so code can tell
    /// "not yet answered" from an answer of false.
    /// </summary>
    public class KeepOverridePricesQuoteAnswer
    {
        private System.Nullable<bool> bKeepDealerPricing;
        private System.Nullable<bool> bKeepCustomerPricing;

        public bool KeepDealerPricingHasValue { get { return this.bKeepDealerPricing.HasValue; } }
        public bool KeepDealerPricing
        {
            // An unset value reads as false; KeepDealerPricingHasValue is the only way to tell it
            // from an explicit false.
            get { return bKeepDealerPricing.HasValue && bKeepDealerPricing.Value; }
            set { this.bKeepDealerPricing = value; }
        }

        public bool KeepCustomerPricingHasValue { get { return this.bKeepCustomerPricing.HasValue; } }

        public bool KeepCustomerPricing
        {
            // An unset value reads as false here too; check KeepCustomerPricingHasValue to tell it
            // from an explicit false.
            get { return bKeepCustomerPricing.HasValue && bKeepCustomerPricing.Value; }
            set { this.bKeepCustomerPricing = value; }
        }

    }
}
