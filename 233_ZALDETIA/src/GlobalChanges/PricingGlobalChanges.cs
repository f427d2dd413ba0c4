/*
 * Modal dialog that gathers one set of pricing edits for a quotation and the line items or setup
 * charges they should apply to. The constructor stores its collaborators, sets up the controls
 * from configuration and security rights in Initialize, then lets the programming points hide
 * controls by name. Apply rebuilds the selection, parses every field into a fresh PriceChanges,
 * validates customer and dealer margins, and closes with OK only when there are both changes and a
 * selection. The caller then reads LIMCollection, SetupCharges, priceChanges and the flag
 * properties. The pricing-type combos, the markup, gross-margin and multiplier boxes, and the four
 * dealer price boxes keep each other in step through their change handlers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace ZALDETIA.GlobalChanges
{
    public partial class PricingGlobalChanges : Form
    {
        /// <summary>
        /// Opens the form's topic in the compiled help file when the form's help button or F1 is
        /// used.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Global_Changes/Pricing_Global_Changes_Form.htm";

        private ZALDETIA.IDataAccess.IDataAccess oDA;
        private clsQuotation oQuote;
        private clsUser oUser;
        private clsApplicationConfiguration m_oAppConfig;
        /// <summary>
        /// True when the user holds either two-step right; Initialize hides the two-step markup
        /// panel for such users.
        /// </summary>
        private bool bTwoStepUser;
        /// <summary>
        /// Plural noun for what the list holds. It is spliced into the Apply and Load messages and
        /// used as the group box title, and PopulateList updates it when the filter changes.
        /// </summary>
        private string sListItems;
        /// <summary>
        /// Selected line items grouped by master, one LineItemMasterCollection per master. It is
        /// rebuilt on each Apply and emptied when the entered values amount to no change.
        /// </summary>
        private ArrayList alLineItems;
        /// <summary>
        /// Null until Apply runs. BuildPriceChanges replaces it with a new instance on every
        /// attempt, so values from a rejected attempt do not carry over.
        /// </summary>
        private PriceChanges oPriceChanges;
        private SetupChargeList alSetupCharges;
        private TabPage m_tpDealerPricing;
        /// <summary>
        /// These two flags copy the install-charge checkboxes. Their CheckedChanged handlers keep
        /// them current, and the caller reads them through properties.
        /// </summary>
        private bool m_bApplyToCustInstall;
        private bool m_bApplyToDlrInstall;
        private AProgrammingPoints m_oProgrammingPoints;
        /// <summary>
        /// Starts at Neither, so the first selection made in LoadPricingTypes differs from it and
        /// runs the switch handler. After that it holds whichever type was last picked in either
        /// pricing-type combo.
        /// </summary>
        private MarkupTypes m_eMarkupType = MarkupTypes.Neither;

        /// <summary>
        /// Order matters here. Controls must exist before anything touches them, and the quote,
        /// user and configuration fields and bTwoStepUser must be set before Initialize reads them.
        /// The programming-point customization runs last, so its visibility choices override those
        /// made here.
        /// </summary>
        public PricingGlobalChanges(ZALDETIA.IDataAccess.IDataAccess da, clsQuotation oQ, clsUser User, bool EnableTaxes, clsApplicationConfiguration AppConfig, AProgrammingPoints oPP)
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            oDA = da;
            oQuote = oQ;
            oUser = User;
            m_oAppConfig = AppConfig;
            m_oProgrammingPoints = oPP;

            // Only the customer tax boxes follow EnableTaxes; the dealer tax boxes keep their
            // designer state.
            txtTax1.Enabled = EnableTaxes;
            txtTax2.Enabled = EnableTaxes;
            labelTaxexempt.Text = m_oAppConfig.TaxExemptDisplayName.Trim();
            labelTaxExemptDealer.Text = m_oAppConfig.TaxExemptDisplayName.Trim();

            bTwoStepUser = oUser.ValidateSecurity("TwoStepUser") || oUser.ValidateSecurity("TwoStep");
            alLineItems = new ArrayList();
            alSetupCharges = new SetupChargeList();

            Initialize();

            m_tpDealerPricing = tabPageDealerPricing;
            // Line-level install checkboxes and the retention panel appear only when the matching
            // configuration feature is on, though the customization below may still change their
            // visibility.
            pnlCustInstall.Visible = m_oAppConfig.UseLineLevelInstallation;
            chkApplyToDlrInstallCharges.Visible = m_oAppConfig.UseLineLevelInstallation;
            pnlRetentionPct.Visible = m_oAppConfig.EnableRetentionAndHeldItems;

            // Every control in the form tree gets an empty ControlProxy keyed by its Name. The
            // programming point may set Visible on any entry, and only entries whose Visible has a
            // value are applied back.
            CustomizePricingGlobalChangesFormParameters parameters = new CustomizePricingGlobalChangesFormParameters();
            parameters.User = oUser;
            Dictionary<string, ControlProxy> fields = new Dictionary<string, ControlProxy>();
            BuildControls(fields, this);
            parameters.Fields = fields;
            oPP.CustomizePricingGlobalChangesForm(parameters);
            UpdateControlsFromProxy(parameters.Fields, this);
        }

        /// <summary>
        /// Depth-first walk that adds one proxy per distinct control name, starting with the form
        /// itself. When two controls share a name, the first one visited creates the entry and
        /// later ones reuse it. Tab pages that Initialize already removed are no longer in the
        /// tree, so their controls get no entry.
        /// </summary>
        private void BuildControls(Dictionary<string, ControlProxy> allControl, Control control)
        {
            if (!allControl.ContainsKey(control.Name))
            {
                allControl.Add(control.Name, new ControlProxy());
            }

            if (control.HasChildren)
            {
                foreach (Control child in control.Controls)
                {
                    BuildControls(allControl, child);
                }
            }
        }

        /// <summary>
        /// Walks the same tree and applies a proxy's Visible only when it is set. Null entries and
        /// unknown names are skipped, and controls that share a name all receive the same value.
        /// </summary>
        private void UpdateControlsFromProxy(Dictionary<string, ControlProxy> allControl, Control control)
        {
            if (allControl.ContainsKey(control.Name) && allControl[control.Name] != null)
            {
                if (allControl[control.Name].Visible.HasValue)
                {
                    control.Visible = allControl[control.Name].Visible.Value;
                }
            }

            if (control.HasChildren)
            {
                foreach (Control child in control.Controls)
                {
                    UpdateControlsFromProxy(allControl, child);
                }
            }
        }

        /// <summary>
        /// Meaningful after the dialog returns OK: the grouped selection built by the last Apply,
        /// empty if that Apply found no changes.
        /// </summary>
        public ArrayList LIMCollection
        {
            get { return alLineItems; }
        }

        public PriceChanges priceChanges
        {
            get { return oPriceChanges; }
        }

        public SetupChargeList SetupCharges
        {
            get { return alSetupCharges; }
        }

        /// <summary>
        /// Read straight from the checkbox, which AddLineItem enables once any listed line has an
        /// overridden dealer price.
        /// </summary>
        public bool ApplyDiscountsEventThoughOverriddenDealerPrice
        {
            get { return chkApplyDiscounts.Checked; }
        }

        public bool ApplyToCustInstall
        {
            get { return m_bApplyToCustInstall; }
        }

        public bool ApplyToDlrInstall
        {
            get { return m_bApplyToDlrInstall; }
        }

        /// <summary>
        /// While the customer pricing-type combo is enabled, this returns the type last picked in
        /// either combo. For two-step quotes Initialize disables the combo, so the quote's own type
        /// comes back even when the combo shows a forced Markup. For example, a two-step Discount
        /// quote where discounts are not allowed for two-step quotes returns Discount here.
        /// </summary>
        public MarkupTypes QuoteMarkupType
        {
            get
            {
                if (comboPricingType.Enabled)
                {
                    return m_eMarkupType;
                }
                return oQuote.MarkupType;
            }
        }

        private void Initialize()
        {
            string customerPriceName = m_oAppConfig.SystemNameCustomerPriceSingular;
            string dealerPriceName = m_oAppConfig.SystemNameDealerPriceSingular;

            tabPageCustPricing.Text = customerPriceName;
            gbxCustomerPricing.Text = string.Format(PrefsGlobalChangesResources.Strings.CustomerorDealerPricingLabel, customerPriceName);
            tabPageDealerPricing.Text = dealerPriceName;
            gbxDealerPricing.Text = string.Format(PrefsGlobalChangesResources.Strings.CustomerorDealerPricingLabel, dealerPriceName);
            lblDealerPriceOverride.Text = string.Format(PrefsGlobalChangesResources.Strings.DealerPriceOverrideLabel, dealerPriceName);
            lblDealerPriceMarkup.Text = string.Format(PrefsGlobalChangesResources.Strings.DealerPriceMarkupLabel, dealerPriceName);
            chkApplyDiscounts.Text = string.Format(PrefsGlobalChangesResources.Strings.ApplyDiscountsToOverridenDealerPrice, dealerPriceName);

            // Each dealer charge box can be locked by its own configuration switch. A disabled box
            // cannot be typed in, so BuildPriceChanges finds nothing to parse in it.
            txtDlrShippingCharge.Enabled = !m_oAppConfig.DisableDealerShippingChargeEdit;
            txtDlrHandlingCharge.Enabled = !m_oAppConfig.DisableDealerHandlingChargeEdit;
            txtDlrMiscCharge.Enabled = !m_oAppConfig.DisableDealerMiscChargeEdit;

            // Both pricing-type combos need their items before the two-step branch below selects
            // one.
            LoadPricingTypes();

            // Two-step quotes get a fixed type: Markup, unless the quote already uses Discount and
            // discounts are allowed for two-step quotes. Setting the selection also syncs the
            // dealer combo through the change handler, and both combos are then disabled.
            if (oQuote.QuoteType == QuoteTypes.TwoStep)
            {
                if (oQuote.MarkupType == MarkupTypes.Markup || !Pricing.AllowDiscountTypeForTwoStepQuotes)
                {
                    comboPricingType.SelectedItem = MarkupTypes.Markup;
                }
                else
                {
                    comboPricingType.SelectedItem = MarkupTypes.Discount;
                }
                comboPricingType.Enabled = false;
                comboDealerPricingType.Enabled = false;
            }

            if (!m_oAppConfig.AllowPricingTypeOverrideOnPricingGlobalChangesForm)
            {
                lblDealerPricingType.Visible = false;
                comboDealerPricingType.Visible = false;
                pnlCustPricingType.Visible = false;
            }

            // The two-step panel shows only when the quote is two-step and the user holds neither
            // two-step right.
            if (bTwoStepUser || oQuote.QuoteType != QuoteTypes.TwoStep)
            {
                pnlTwoStep.Visible = false;
            }

            if (GlobalChangesHelper.ShowGlobalDealerPricingTab(oUser, m_oAppConfig))
            {
                if (m_oAppConfig.PricingGlobalChangesFormDefaultsToDealerTab)
                {
                    tabCtlPricing.SelectTab(tabPageDealerPricing);
                }

                // The dealer price boxes' Tag values must become TextBox arrays before any of them
                // changes text. txtDealerData_TextChanged casts Tag to TextBox[], but the designer
                // stored plain strings there.
                SetupDealerTextBoxesDisableList();

                // Enum.GetNames returns names ordered by value, and the first four are replaced
                // with localized text, so the enum must have at least four values. Each taxable
                // combo gets "no change" at index 0 followed by the names, so index k maps to
                // TaxCalculationTypes value k − 1; picking index 2 stores value 1.
                string[] taxTypeNames = Enum.GetNames(typeof(TaxCalculationTypes));
                for (int i = 0; i < 4; i++)
                {
                    taxTypeNames[i] = EnumUIStaticLibrary.GetLocalizedName((TaxCalculationTypes)i, CommonLibraryResources.Strings.ResourceManager);
                }

                cboDlrShippingTaxable.Items.Add(PrefsGlobalChangesResources.Strings.NoChangeOption);
                cboDlrShippingTaxable.Items.AddRange(taxTypeNames);
                cboDlrShippingTaxable.SelectedIndex = 0;

                cboDlrHandlingTaxable.Items.Add(PrefsGlobalChangesResources.Strings.NoChangeOption);
                cboDlrHandlingTaxable.Items.AddRange(taxTypeNames);
                cboDlrHandlingTaxable.SelectedIndex = 0;

                cboDlrMiscTaxable.Items.Add(PrefsGlobalChangesResources.Strings.NoChangeOption);
                cboDlrMiscTaxable.Items.AddRange(taxTypeNames);
                cboDlrMiscTaxable.SelectedIndex = 0;

                // The array is indexed by enum value, so a combo index equals its LockPricesTypes
                // value, which requires the values to run from 0 without gaps. BuildPriceChanges
                // casts SelectedIndex directly and ignores index 0, and btnApply_Click treats
                // index 2 as the unlock choice.
                string[] lockNames = new string[Enum.GetValues(typeof(LockPricesTypes)).Length];
                foreach (EnumUIWrapper<LockPricesTypes> wrapper in EnumUIWrapper<LockPricesTypes>.GetValues(CommonLibraryResources.Strings.ResourceManager))
                {
                    lockNames[(int)wrapper.Value] = wrapper.ToString();
                }
                comboBoxLockPricing.Items.AddRange(lockNames);
                comboBoxLockPricing.SelectedIndex = 0;

                if (!oUser.ValidateSecurity("CanLockManufacturerPrices") || !m_oAppConfig.EnablePriceLocking)
                {
                    labelLockPricing.Visible = false;
                    comboBoxLockPricing.Visible = false;
                }

                // Only the literal "Misc." in the charge label and "Misc" in the taxable label are
                // replaced with the configured name. A label text lacking those words is left as
                // is.
                if (m_oAppConfig.SystemNameDealerMisc.Length > 0)
                {
                    lblDlrMiscCharge.Text = lblDlrMiscCharge.Text.Replace("Misc.", m_oAppConfig.SystemNameDealerMisc);
                    lblDlrMiscTaxable.Text = lblDlrMiscTaxable.Text.Replace("Misc", m_oAppConfig.SystemNameDealerMisc);
                }

                // These four boxes are disabled here, and BuildPriceChanges skips parsing dealer
                // price, discount and dealer markup for the same right.
                if (oUser.ValidateSecurity("ReducePricingGlobalChangesDealerFields"))
                {
                    txtDealerDiscount.Enabled = false;
                    txtDealerPrice.Enabled = false;
                    txtDealerMarkupPct.Enabled = false;
                    txtDealerMarkupAmt.Enabled = false;
                }
            }
            else
            {
                // Without dealer access the dealer tab is removed, so its controls drop out of the
                // form tree used for customization.
                tabCtlPricing.SelectTab(tabPageCustPricing);
                gbxDealerPricing.Visible = false;
                tabCtlPricing.TabPages.Remove(tabPageDealerPricing);
            }

            // Runs on both paths and before the filter selection below, because ModifyPricing
            // resets comboBoxTaxExempt to index 0 and needs its items already in place. It also
            // fills the dealer tax-exempt combo when the dealer tab is gone, leaving it at "no
            // change".
            InitializeCustomerComboboxes();

            // Setting SelectedItem fires cbFilterList_SelectedIndexChanged, which fills the list
            // through PopulateList. GPCPricingFilter is used as an index into the three options,
            // so a value outside 0 to 2 throws ArgumentOutOfRangeException.
            if (m_oAppConfig.SetupCharges && oQuote.SetupCharges.Count > 0)
            {
                cbFilterList.Items.Clear();
                cbFilterList.Items.Add("All");
                cbFilterList.Items.Add("Line Items");
                cbFilterList.Items.Add("Setup Charges");
                cbFilterList.SelectedItem = cbFilterList.Items[m_oAppConfig.GPCPricingFilter];
                sListItems = "Line Items and Setup Charges";
            }
            else
            {
                // With no setup charges the filter pane is collapsed and the list holds line items
                // only.
                scLines.Panel1Collapsed = true;
                InitializeLineNumbers();
                sListItems = PrefsGlobalChangesResources.Strings.LineItems;
                gbxLinesSection.Text = sListItems;
            }

            if (!GlobalChangesHelper.ShowGlobalCustomerPricingTab(oUser))
            {
                tabCtlPricing.TabPages.Remove(tabPageCustPricing);
            }

            // The customer price boxes become read-only rather than disabled, so they stay visible
            // but cannot be typed in.
            bool lockCustomerPrice = oUser.ValidateSecurity("LockCustomerPrice");
            txtMultiplier.ReadOnly = lockCustomerPrice;
            txtGMPct.ReadOnly = lockCustomerPrice;
            txtMarkupPct.ReadOnly = lockCustomerPrice;
            txtMarkupAmt.ReadOnly = lockCustomerPrice;

            if (!m_oAppConfig.EnablePricingProfiles)
            {
                pnlPricingOption.Visible = false;
            }
            // The option panel is usable only when the quote carries a pricing profile; the null
            // test on oQuote short-circuits before PricingProfile is read.
            pnlPricingOption.Enabled = oQuote != null && oQuote.PricingProfile != null;
        }

        /// <summary>
        /// Appends every line eligible for global repricing to lstLines, in quote order. A whole
        /// master is skipped when it has no lines, is a contract adjustment, is a return, or
        /// contains any installation item.
        /// </summary>
        private void InitializeLineNumbers()
        {
            foreach (clsLineItemMaster lim in oQuote)
            {
                if (lim.LineItems.Count == 0 || lim.ContractAdjustment || lim.ReturnLIM != ReturnLIMTypes.None)
                {
                    continue;
                }

                bool hasInstallationItem = false;
                foreach (clsLineItem item in lim.LineItems)
                {
                    if (item.Installable == Installable.InstallationItem)
                    {
                        hasInstallationItem = true;
                        break;
                    }
                }
                if (hasInstallationItem)
                {
                    continue;
                }

                // Within a kept master, unapproved special-order units and comment or subtotal
                // lines are skipped. With ShowFirstLIOnlyOnLIControl only line number 0 is kept,
                // and in that mode the disallowed-brand check is not applied.
                foreach (clsLineItem li in lim)
                {
                    if (li.SpecialOrderUnit && !li.SpecialOrderApproval)
                    {
                        continue;
                    }
                    if (li.ConfiguratorType == ConfiguratorTypes.Comment || li.ConfiguratorType == ConfiguratorTypes.SubTotal)
                    {
                        continue;
                    }

                    if (m_oAppConfig.ShowFirstLIOnlyOnLIControl)
                    {
                        if (li.Number != 0)
                        {
                            continue;
                        }
                    }
                    else if (oUser.ValidateSecurity("HideLinesForInaccessibleBrands") && oQuote.LineHasDisallowedBrand(lim))
                    {
                        continue;
                    }

                    AddLineItem(lim, li);
                }
            }
        }

        /// <summary>
        /// Stores the master and line IDs with their display numbers so Apply can find the line
        /// again. Line breaks and tabs in the description become spaces so each entry shows on one
        /// row.
        /// </summary>
        private void AddLineItem(clsLineItemMaster lim, clsLineItem li)
        {
            LineItem entry = new LineItem();
            entry.limID = lim.LineItemMasterID;
            entry.limNumber = lim.NumberForDisplay;
            entry.liID = li.LineItemID;
            entry.liNumber = li.Number;
            entry.liDescription = li.Description.Replace('\n', ' ').Replace('\r', ' ').Replace('\t', ' ');
            lstLines.Items.Add(entry);

            // This only ever turns the checkbox on. Rebuilding the list in PopulateList does not
            // turn it back off.
            if (li.OverrideDealerPrice)
            {
                chkApplyDiscounts.Enabled = true;
            }
        }

        private void InitializeCustomerComboboxes()
        {
            FillYesNoComboBox(comboFreightTaxable);
            FillYesNoComboBox(comboLaborTaxable);
            FillYesNoComboBox(comboBoxTaxExempt);
            FillYesNoComboBox(comboBoxTaxExemptDealer);

            // Items are EnumUIWrapper values in the order GetValues returns them.
            // BuildPriceChanges ignores index 0 and unwraps the selected item for any other
            // choice.
            foreach (EnumUIWrapper<GeneralYesNoChanges> option in EnumUIWrapper<GeneralYesNoChanges>.GetValues(CommonLibraryResources.Strings.ResourceManager))
            {
                cboPricingOption.Items.Add(option);
            }
            cboPricingOption.SelectedIndex = 0;
        }

        /// <summary>
        /// Index 0 is "no change", index 1 is true and index 2 is false. BuildPriceChanges ignores
        /// index 0 and passes the selected item to Convert.ToBoolean for the others.
        /// </summary>
        private void FillYesNoComboBox(ComboBox comboBox)
        {
            comboBox.Items.Add(PrefsGlobalChangesResources.Strings.NoChangeOption);
            comboBox.Items.Add(LocalizableBooleanForUI.True);
            comboBox.Items.Add(LocalizableBooleanForUI.False);
            comboBox.SelectedIndex = 0;
        }

        /// <summary>
        /// Rebuilds the selection, builds and validates the price changes, then decides whether the
        /// dialog may close with OK. Any early return leaves the dialog open with the user's
        /// entries intact.
        /// </summary>
        private void btnApply_Click(object sender, EventArgs e)
        {
            alLineItems.Clear();

            List<Guid> selectedLineItemIDs = new List<Guid>();
            // Only LineItem entries contribute IDs; setup charges in the same list are matched
            // separately below.
            foreach (object item in lstLines.SelectedItems)
            {
                if (item is LineItem)
                {
                    selectedLineItemIDs.Add(((LineItem)item).liID);
                }
            }
            alLineItems = GetLineItemMasterCollection(oQuote, selectedLineItemIDs);

            alSetupCharges.Clear();
            // A charge is kept when it equals a selected list entry and has no dealer vendor, so
            // charges tied to a dealer vendor are left out of the change set.
            foreach (SetupCharge charge in oQuote.SetupCharges)
            {
                for (int i = 0; i < lstLines.SelectedItems.Count; i++)
                {
                    if (Equals(charge, lstLines.SelectedItems[i]) && charge.DealerVendorID == Guid.Empty)
                    {
                        alSetupCharges.Add(charge);
                    }
                }
            }

            // BuildPriceChanges has already shown its own message when it returns false.
            if (!BuildPriceChanges())
            {
                return;
            }

            // When nothing would change, the line selection is dropped, so only selected setup
            // charges count as a selection. Traced: no changes with only lines selected gives the
            // combined "select changes and items" message, while no changes with a setup charge
            // selected gives the "select changes" message.
            bool haveChanges = oPriceChanges.HaveChanges();
            if (!haveChanges)
            {
                alLineItems.Clear();
            }
            bool haveSelection = alLineItems.Count > 0 || alSetupCharges.Count > 0;

            if (!haveChanges && !haveSelection)
            {
                ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.PleaseSelectTheChangesYouWantMadeAsWellAsThe + sListItems + PrefsGlobalChangesResources.Strings.YouWantChanged, this.Text);
                return;
            }
            if (!haveChanges)
            {
                ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.PleaseSelectTheChangesThatYouWantMade, this.Text);
                return;
            }
            if (!haveSelection)
            {
                ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.PleaseSelectThe + sListItems + PrefsGlobalChangesResources.Strings.YouWantTheseChangesToAffect, this.Text);
                return;
            }

            // Unlock choice: if a selected locked line would be repriced, the stronger warning is
            // shown instead. OK closes the dialog in either case, and Cancel keeps it open.
            if (comboBoxLockPricing.SelectedIndex == 2)
            {
                if (SelectionHasRepricedLockedLine())
                {
                    if (ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.ThisWillRemoveThePriceLockAndRePriceTheLineItemSDoYouWantToUnlockTheLineItem, this.Text, MessageBoxButtons.OKCancel) == DialogResult.OK)
                    {
                        DialogResult = DialogResult.OK;
                    }
                    return;
                }
                // This is reached only when no selected line would be repriced.
                if (ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.ThisWillRemoveThePriceLockDoYouWantToUnlockTheLineItemS, this.Text, MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    DialogResult = DialogResult.OK;
                }
            }
            else
            {
                DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Scans alLineItems, so it must run after the selection is rebuilt. For each selected ID
        /// it finds the line in its master and returns true on the first locked line whose
        /// configurator type UpdatePricingFor accepts. The break stops scanning a master's lines
        /// once the ID is found.
        /// </summary>
        private bool SelectionHasRepricedLockedLine()
        {
            foreach (LineItemMasterCollection selection in alLineItems)
            {
                foreach (Guid lineItemID in selection.limcLineItems)
                {
                    foreach (clsLineItem li in selection.lim.LineItems)
                    {
                        if (li.LineItemID == lineItemID)
                        {
                            if (li.ManufacturerPricingLocked && LockPricingHelpers.UpdatePricingFor(li.ConfiguratorType))
                            {
                                return true;
                            }
                            break;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Parses each non-empty field into a new PriceChanges, recording failures in valid so all
        /// customer fields are tried before one message appears. Customer margins are checked
        /// before any dealer field is parsed, and dealer margins only when every field parsed. Each
        /// false return comes after a message has been shown.
        /// </summary>
        private bool BuildPriceChanges()
        {
            bool valid = true;
            oPriceChanges = new PriceChanges();

            List<IPriceFields> priceFields = new List<IPriceFields>();
            // Exact type checks mean a subclass of LineItem or SetupCharge would be skipped. Lines
            // are fetched from the quote by master and line ID, so the margin checks work on the
            // quote's own line objects.
            foreach (object item in lstLines.SelectedItems)
            {
                IPriceFields fields = null;
                if (item.GetType() == typeof(LineItem))
                {
                    LineItem lineItem = (LineItem)item;
                    fields = oQuote.GetLineItemMaster(lineItem.limID).GetLineItem(lineItem.liID);
                }
                else if (item.GetType() == typeof(SetupCharge))
                {
                    fields = (SetupCharge)item;
                }

                if (fields != null)
                {
                    priceFields.Add(fields);
                }
            }

            // The text is a percent, so 25 becomes 0.25. Under a non-Standard display type it is
            // restated as 1 − 25/100 rounded to four places, giving 0.75; text that parses to NaN
            // skips that step. Parsing uses the current culture, and any parse failure only marks
            // the input invalid.
            if (txtMarkupPct.Text != "")
            {
                try
                {
                    oPriceChanges.MarkupPercentage = float.Parse(txtMarkupPct.Text) / 100f;
                    if (oUser.MarkupDisplayType != MarkupDisplayTypes.Standard && !float.IsNaN(oPriceChanges.MarkupPercentage.Value))
                    {
                        oPriceChanges.MarkupPercentage = Convert.ToSingle(Math.Round(1f - float.Parse(txtMarkupPct.Text) / 100f, 4));
                    }
                    _ = oPriceChanges.MarkupPercentage.Value;
                }
                catch
                {
                    valid = false;
                }
            }

            if (txtMarkupAmt.Text != "")
            {
                try
                {
                    oPriceChanges.MarkupAmt = float.Parse(txtMarkupAmt.Text);
                    _ = oPriceChanges.MarkupAmt.Value;
                }
                catch
                {
                    valid = false;
                }
            }

            if (txtTwoStepPct.Text != "")
            {
                try
                {
                    oPriceChanges.TwoStepMarkupPercentage = float.Parse(txtTwoStepPct.Text) / 100f;
                    _ = oPriceChanges.TwoStepMarkupPercentage.Value;
                }
                catch
                {
                    valid = false;
                }
            }

            if (txtTwoStepAmt.Text != "")
            {
                try
                {
                    oPriceChanges.TwoStepMarkupAmt = float.Parse(txtTwoStepAmt.Text);
                    _ = oPriceChanges.TwoStepMarkupAmt.Value;
                }
                catch
                {
                    valid = false;
                }
            }

            // Amounts are stored as entered while percentages are divided by 100: a freight amount
            // of 5 stays 5, and a freight percent of 5 becomes 0.05.
            if (txtFreightAmt.Text != "")
            {
                try
                {
                    oPriceChanges.FreightAmt = double.Parse(txtFreightAmt.Text);
                }
                catch
                {
                    valid = false;
                }
            }

            if (txtFreightPct.Text != "")
            {
                try
                {
                    oPriceChanges.FreightPct = float.Parse(txtFreightPct.Text) / 100f;
                }
                catch
                {
                    valid = false;
                }
            }

            // Tax rates also arrive as percents, so 8.25 becomes 0.0825.
            if (txtTax1.Text != "")
            {
                try
                {
                    oPriceChanges.Tax1 = double.Parse(txtTax1.Text) / 100d;
                }
                catch
                {
                    valid = false;
                }
            }

            if (txtTax2.Text != "")
            {
                try
                {
                    oPriceChanges.Tax2 = double.Parse(txtTax2.Text) / 100d;
                }
                catch
                {
                    valid = false;
                }
            }

            if (txtLaborAmt.Text != "")
            {
                try
                {
                    oPriceChanges.LaborAmt = double.Parse(txtLaborAmt.Text);
                }
                catch
                {
                    valid = false;
                }
            }

            if (txtLaborPct.Text != "")
            {
                try
                {
                    oPriceChanges.LaborPct = float.Parse(txtLaborPct.Text) / 100f;
                }
                catch
                {
                    valid = false;
                }
            }

            // Any real choice first resets the option to None, and only Yes adds the
            // pricing-profile flag. No therefore records an explicit clearing rather than no
            // change.
            if (cboPricingOption.SelectedIndex > 0)
            {
                GeneralYesNoChanges pricingOption = ((EnumUIWrapper<GeneralYesNoChanges>)cboPricingOption.SelectedItem).Value;
                oPriceChanges.CustomerPricingOption = CustomerPricingOptions.None;
                if (pricingOption == GeneralYesNoChanges.Yes)
                {
                    oPriceChanges.CustomerPricingOption |= CustomerPricingOptions.PricingProfile;
                }
            }

            if (comboLaborTaxable.SelectedIndex != 0)
            {
                oPriceChanges.LaborTaxable = Convert.ToBoolean(comboLaborTaxable.SelectedItem);
            }

            if (comboFreightTaxable.SelectedIndex != 0)
            {
                oPriceChanges.FreightTaxable = Convert.ToBoolean(comboFreightTaxable.SelectedItem);
            }

            // The combo asks whether the customer is exempt, so the answer is inverted: choosing
            // true records CustomerIsTaxable as No.
            if (comboBoxTaxExempt.SelectedIndex != 0)
            {
                if (Convert.ToBoolean(comboBoxTaxExempt.SelectedItem))
                {
                    oPriceChanges.CustomerIsTaxable = TaxExemptChanges.No;
                }
                else
                {
                    oPriceChanges.CustomerIsTaxable = TaxExemptChanges.Yes;
                }
            }

            if (comboBoxTaxExemptDealer.SelectedIndex != 0)
            {
                if (Convert.ToBoolean(comboBoxTaxExemptDealer.SelectedItem))
                {
                    oPriceChanges.DealerIsTaxable = TaxExemptChanges.No;
                }
                else
                {
                    oPriceChanges.DealerIsTaxable = TaxExemptChanges.Yes;
                }
            }

            // The entered percent must be between 0 and 100 inclusive. An entry of 150 becomes
            // 1.5, shows the range message and marks the input invalid.
            if (txtRetentionPct.Text != "")
            {
                try
                {
                    float retentionPct = float.Parse(txtRetentionPct.Text) / 100f;
                    if (retentionPct < 0f || retentionPct > 1f)
                    {
                        ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.TheRetentionPercentageBetween0And100, this.Text, MessageBoxButtons.OK);
                        valid = false;
                    }
                    else
                    {
                        oPriceChanges.RetentionPct = retentionPct;
                    }
                }
                catch
                {
                    valid = false;
                }
            }

            if (valid)
            {
                // Customer margins are checked against the quote's stored markup type, not the
                // pricing-type combo. CustomerMarginsValid shows its own message on failure.
                if (!CustomerMarginsValid(oQuote, oQuote.MarkupType, oPriceChanges, priceFields, oDA, MarkupTypes.Neither))
                {
                    return false;
                }
            }
            else
            {
                ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.GlobalChangesMustBeValidNumbersPleaseCorrectAndTryAgain, this.Text, MessageBoxButtons.OK);
                return false;
            }

            // All dealer fields share one try block, so the first bad value skips the remaining
            // dealer fields in it and marks the input invalid.
            if (GlobalChangesHelper.ShowGlobalDealerPricingTab(oUser, m_oAppConfig))
            {
                try
                {
                    if (!oUser.ValidateSecurity("ReducePricingGlobalChangesDealerFields"))
                    {
                        if (txtDealerPrice.Text.Trim().Length > 0)
                        {
                            oPriceChanges.DealerPrice = double.Parse(txtDealerPrice.Text.Trim());
                        }
                        if (txtDealerDiscount.Text.Trim().Length > 0)
                        {
                            oPriceChanges.DealerDiscount = double.Parse(txtDealerDiscount.Text.Trim());
                        }
                    }

                    if (txtDealerTax1.Text.Trim().Length > 0)
                    {
                        oPriceChanges.DealerTax1 = Convert.ToDouble(txtDealerTax1.Text.Trim());
                    }
                    if (txtDealerTax2.Text.Trim().Length > 0)
                    {
                        oPriceChanges.DealerTax2 = Convert.ToDouble(txtDealerTax2.Text.Trim());
                    }
                    if (txtDlrShippingCharge.Text.Trim().Length > 0)
                    {
                        oPriceChanges.DealerShippingCharge = Convert.ToSingle(txtDlrShippingCharge.Text.Trim());
                    }
                    if (txtDlrHandlingCharge.Text.Trim().Length > 0)
                    {
                        oPriceChanges.DealerHandlingCharge = Convert.ToSingle(txtDlrHandlingCharge.Text.Trim());
                    }
                    if (txtDlrMiscCharge.Text.Trim().Length > 0)
                    {
                        oPriceChanges.DealerMiscCharge = Convert.ToSingle(txtDlrMiscCharge.Text.Trim());
                    }

                    // Index 0 is "no change"; higher indices map back to the enum by subtracting
                    // one, matching how Initialize filled these combos.
                    if (cboDlrShippingTaxable.SelectedIndex > 0)
                    {
                        oPriceChanges.DealerShippingTaxable = (TaxCalculationTypes)(cboDlrShippingTaxable.SelectedIndex - 1);
                    }
                    if (cboDlrHandlingTaxable.SelectedIndex > 0)
                    {
                        oPriceChanges.DealerHandlingTaxable = (TaxCalculationTypes)(cboDlrHandlingTaxable.SelectedIndex - 1);
                    }
                    if (cboDlrMiscTaxable.SelectedIndex > 0)
                    {
                        oPriceChanges.DealerMiscTaxable = (TaxCalculationTypes)(cboDlrMiscTaxable.SelectedIndex - 1);
                    }

                    if (comboBoxLockPricing.SelectedIndex > 0)
                    {
                        oPriceChanges.LockPrices = (LockPricesTypes)comboBoxLockPricing.SelectedIndex;
                    }
                }
                catch
                {
                    valid = false;
                }
            }

            // Dealer markup is parsed outside the dealer-tab check but under the same right check
            // as dealer price and discount.
            if (!oUser.ValidateSecurity("ReducePricingGlobalChangesDealerFields"))
            {
                if (txtDealerMarkupPct.Text != "")
                {
                    try
                    {
                        oPriceChanges.DealerMarkupPercentage = float.Parse(txtDealerMarkupPct.Text) / 100f;
                        // Unlike the customer markup, this restatement runs only for a positive
                        // value. With a non-Standard display, 10 becomes 0.9, while 0 stays 0
                        // instead of becoming 1.
                        if (oUser.MarkupDisplayType != MarkupDisplayTypes.Standard && oPriceChanges.DealerMarkupPercentage > 0f)
                        {
                            oPriceChanges.DealerMarkupPercentage = Convert.ToSingle(Math.Round(1f - float.Parse(txtDealerMarkupPct.Text) / 100f, 4));
                        }
                        _ = oPriceChanges.DealerMarkupPercentage.Value;
                    }
                    catch
                    {
                        valid = false;
                    }
                }

                if (txtDealerMarkupAmt.Text != "")
                {
                    try
                    {
                        oPriceChanges.DealerMarkupAmt = float.Parse(txtDealerMarkupAmt.Text);
                        _ = oPriceChanges.DealerMarkupAmt.Value;
                    }
                    catch
                    {
                        valid = false;
                    }
                }
            }

            if (valid)
            {
                // Dealer margins use the type selected in the combo, falling back to Markup when
                // nothing is selected.
                MarkupTypes markupType = MarkupTypes.Markup;
                if (comboPricingType.SelectedItem != null)
                {
                    markupType = (MarkupTypes)comboPricingType.SelectedItem;
                }

                if (!DealerMarginsValid(oQuote, markupType, oPriceChanges, priceFields, oDA, m_oProgrammingPoints, m_oAppConfig))
                {
                    return false;
                }
            }
            else
            {
                ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.GlobalChangesMustBeValidNumbersPleaseCorrectAndTryAgain, this.Text, MessageBoxButtons.OK);
            }

            return valid;
        }

        /// <summary>
        /// Groups the given line IDs by master in quote order. Each master with at least one
        /// matching line yields one entry listing the matched IDs in the master's line order. An
        /// empty ID list gives an empty result, and an ID listed twice is added twice.
        /// </summary>
        public static ArrayList GetLineItemMasterCollection(clsQuotation quote, List<Guid> lineItemIDs)
        {
            ArrayList result = new ArrayList();

            foreach (clsLineItemMaster lim in quote)
            {
                bool hasSelectedLine = false;
                LineItemMasterCollection entry = new LineItemMasterCollection();
                entry.lim = lim;
                entry.limcLineItems = new List<Guid>();

                foreach (clsLineItem li in lim.LineItems)
                {
                    for (int i = 0; i < lineItemIDs.Count; i++)
                    {
                        if (li.LineItemID == lineItemIDs[i])
                        {
                            entry.limcLineItems.Add(li.LineItemID);
                            hasSelectedLine = true;
                        }
                    }
                }

                if (hasSelectedLine)
                {
                    result.Add(entry);
                }
            }

            return result;
        }

        /// <summary>
        /// Returns true at once when neither a customer markup amount nor a percent was entered.
        /// Otherwise the missing one is passed as 0 to ValidateMargin, and its error text is shown
        /// before returning false.
        /// </summary>
        public static bool CustomerMarginsValid(clsQuotation quote, MarkupTypes quoteMarkupType, PriceChanges pricingChanges, List<IPriceFields> lineItems, ZALDETIA.IDataAccess.IDataAccess dataAccess, MarkupTypes markupTypeFromDealerPoint)
        {
            if (!pricingChanges.MarkupAmt.HasValue && !pricingChanges.MarkupPercentage.HasValue)
            {
                return true;
            }

            string errorMessage = string.Empty;
            if (!PricingShared.ValidateMargin(quote.ClientID, quote.TwoStepCompanyID, dataAccess, lineItems, true, quoteMarkupType,
                    pricingChanges.MarkupPercentage.GetValueOrDefault(0f), pricingChanges.MarkupAmt.GetValueOrDefault(0f), out errorMessage, markupTypeFromDealerPoint))
            {
                MessageBox.Show(errorMessage, PrefsGlobalChangesResources.Strings.PricingGlobalChanges, MessageBoxButtons.OK);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Checks the dealer markup amount and then the percent against the ranges returned for the
        /// selected lines. It then asks the programming points to validate, even when no dealer
        /// markup was entered. The first failure shows its message and returns false.
        /// </summary>
        public static bool DealerMarginsValid(clsQuotation quote, MarkupTypes quoteMarkupType, PriceChanges pricingChanges, List<IPriceFields> lineItems, ZALDETIA.IDataAccess.IDataAccess dataAccess, AProgrammingPoints programmingPoints, clsApplicationConfiguration appConfig)
        {
            float minAmount = 0f;
            float maxAmount = 0f;
            float minPercentage = 0f;
            float maxPercentage = 0f;
            string dealerPriceName = appConfig.SystemNameDealerPriceSingular;
            // && binds tighter than ||, so this is true for Markup, and for any two-step quote
            // unless the type is Discount and discounts are allowed for two-step quotes. A
            // two-step Discount quote where discounts are not allowed counts as markup.
            bool isMarkup = quoteMarkupType == MarkupTypes.Markup
                || quote.QuoteType == QuoteTypes.TwoStep && (quoteMarkupType != MarkupTypes.Discount || !Pricing.AllowDiscountTypeForTwoStepQuotes);

            if (pricingChanges.DealerMarkupAmt.HasValue)
            {
                if (!PricingShared.CheckMarginAmtRange(quote.ClientID, quote.TwoStepCompanyID, pricingChanges.DealerMarkupAmt.Value, out minAmount, out maxAmount, dataAccess, lineItems, false, isMarkup))
                {
                    // The message is built from the configured dealer price name and the min and
                    // max values returned by the range check.
                    string rangeText = isMarkup
                        ? PrefsGlobalChangesResources.Strings.MarkupAmountMustBeBetween
                        : PrefsGlobalChangesResources.Strings.DiscountAmountMustBeBetween;
                    ZALDETIABox.Show(string.Concat(new string[] { PrefsGlobalChangesResources.Strings.The, dealerPriceName, rangeText, minAmount.ToString(), PrefsGlobalChangesResources.Strings.And, maxAmount.ToString(), "." }),
                        PrefsGlobalChangesResources.Strings.PricingGlobalChanges, MessageBoxButtons.OK);
                    return false;
                }
            }

            if (pricingChanges.DealerMarkupPercentage.HasValue)
            {
                if (!PricingShared.CheckMarginPctRange(quote.ClientID, quote.TwoStepCompanyID, pricingChanges.DealerMarkupPercentage.Value, out minPercentage, out maxPercentage, dataAccess, lineItems, false, isMarkup))
                {
                    string rangeText = isMarkup
                        ? PrefsGlobalChangesResources.Strings.MarkupPercentageMustBeBetween
                        : PrefsGlobalChangesResources.Strings.DiscountPercentageMustBeBetween;
                    ZALDETIABox.Show(string.Concat(new string[] { PrefsGlobalChangesResources.Strings.The, dealerPriceName, rangeText, minPercentage.ToString(), PrefsGlobalChangesResources.Strings.And, maxPercentage.ToString(), "%." }),
                        PrefsGlobalChangesResources.Strings.PricingGlobalChanges, MessageBoxButtons.OK);
                    return false;
                }
            }

            ValidateGlobalChangesPricingParameters validationParameters = new ValidateGlobalChangesPricingParameters(quote, lineItems, isMarkup, pricingChanges, appConfig, dataAccess);
            if (!programmingPoints.ValidateGlobalChangesPricing(validationParameters))
            {
                ZALDETIABox.Show(validationParameters.ErrorMessage, PrefsGlobalChangesResources.Strings.PricingGlobalChanges, MessageBoxButtons.OK);
                return false;
            }

            return true;
        }

        /// <summary>
        /// In the list's multi-select mode, setting SelectedIndex adds that item to the selection,
        /// so the loop ends with every item selected. Setting it to -1 clears the whole selection.
        /// </summary>
        private void chkAll_CheckedChanged(object sender, EventArgs e)
        {
            if (chkAll.Checked)
            {
                for (int i = 0; i < lstLines.Items.Count; i++)
                {
                    lstLines.SelectedIndex = i;
                }
                return;
            }

            lstLines.SelectedIndex = -1;
        }

        /// <summary>
        /// An empty list means nothing can be repriced. The message appears, and setting
        /// DialogResult closes the modal form before the user can act.
        /// </summary>
        private void PricingGlobalChanges_Load(object sender, EventArgs e)
        {
            if (lstLines.Items.Count < 1)
            {
                ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.ThereAreNo + sListItems + PrefsGlobalChangesResources.Strings.ThatAllowGlobalPricingChanges, PrefsGlobalChangesResources.Strings.GlobalPricingChanges);
                DialogResult = DialogResult.Cancel;
            }
        }

        /// <summary>
        /// Skips when the gross-margin box has focus, because then the change came from
        /// txtGMPct_TextChanged and writing back would loop. The multiplier follows only for quotes
        /// whose stored type is Discount, whatever the combo shows.
        /// </summary>
        private void txtMarkupPct_TextChanged(object sender, EventArgs e)
        {
            if (!txtGMPct.Focused)
            {
                txtGMPct.Text = Pricing.MarkupPctToGrossMargin(txtMarkupPct.Text);
                if (oQuote.MarkupType == MarkupTypes.Discount)
                {
                    UpdateMultiplier();
                }
            }
        }

        /// <summary>
        /// Only typing in the gross-margin box converts it to markup. The resulting markup change
        /// is then ignored by txtMarkupPct_TextChanged, because this box still has focus.
        /// </summary>
        private void txtGMPct_TextChanged(object sender, EventArgs e)
        {
            if (txtGMPct.Focused)
            {
                txtMarkupPct.Text = Pricing.GrossMarginToMarkupPct(txtGMPct.Text);
            }
        }

        private void HideGrossMargin(bool bHide)
        {
            pnlGMPct.Visible = !bHide;
        }

        /// <summary>
        /// The inequality test stops the two combos re-entering each other: setting the dealer
        /// combo fires its handler, which finds the type unchanged and returns. Discount hides
        /// gross margin and shows the multiplier.
        /// </summary>
        private void comboPricingType_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_eMarkupType != (MarkupTypes)comboPricingType.SelectedItem)
            {
                m_eMarkupType = (MarkupTypes)comboPricingType.SelectedItem;
                SwitchMarkupOrDiscount(m_eMarkupType);
                HideGrossMargin(m_eMarkupType == MarkupTypes.Discount);
                comboDealerPricingType.SelectedItem = m_eMarkupType;
            }
        }

        /// <summary>
        /// Mirror of the customer handler, with the same guard against the two combos re-entering
        /// each other.
        /// </summary>
        private void comboDealerPricingType_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_eMarkupType != (MarkupTypes)comboDealerPricingType.SelectedItem)
            {
                m_eMarkupType = (MarkupTypes)comboDealerPricingType.SelectedItem;
                SwitchMarkupOrDiscount(m_eMarkupType);
                HideGrossMargin(m_eMarkupType == MarkupTypes.Discount);
                comboPricingType.SelectedItem = m_eMarkupType;
            }
        }

        /// <summary>
        /// Relabels the customer and dealer fields and their tooltips. Markup hides the multiplier
        /// panel, and any other type shows it.
        /// </summary>
        private void SwitchMarkupOrDiscount(MarkupTypes mt)
        {
            if (mt == MarkupTypes.Markup)
            {
                lblMarkupPct.Text = PrefsGlobalChangesResources.Strings.MarkupPercentLabel;
                lblMarkupAmt.Text = PrefsGlobalChangesResources.Strings.MarkupAmountLabel;
                lblDealerPriceMarkup.Text = string.Format(PrefsGlobalChangesResources.Strings.DealerPriceMarkupLabel, m_oAppConfig.SystemNameDealerPriceSingular);
                toolTip1.SetToolTip(txtDealerMarkupAmt, PrefsGlobalChangesResources.Strings.DealerMarkupAmountToolTip);
                toolTip1.SetToolTip(txtDealerMarkupPct, PrefsGlobalChangesResources.Strings.DealerMarkupPercentToolTip);
                pnlMultiplier.Visible = false;
                return;
            }

            lblMarkupPct.Text = PrefsGlobalChangesResources.Strings.DiscountPercentLabel;
            lblMarkupAmt.Text = PrefsGlobalChangesResources.Strings.DiscountAmountLabel;
            lblDealerPriceMarkup.Text = string.Format(PrefsGlobalChangesResources.Strings.DealerPriceDiscountLabel, m_oAppConfig.SystemNameDealerPriceSingular);
            toolTip1.SetToolTip(txtDealerMarkupAmt, PrefsGlobalChangesResources.Strings.DealerDiscountAmountToolTip);
            toolTip1.SetToolTip(txtDealerMarkupPct, PrefsGlobalChangesResources.Strings.DealerDiscountPercentToolTip);
            pnlMultiplier.Visible = true;
        }

        /// <summary>
        /// Both combos get the same two items in the same order. The chained assignment selects the
        /// quote's type in each, and because the handlers are already wired, this also sets
        /// m_eMarkupType. A quote type that is neither item leaves nothing selected.
        /// </summary>
        private void LoadPricingTypes()
        {
            comboPricingType.BeginUpdate();
            comboDealerPricingType.BeginUpdate();

            comboPricingType.Items.Clear();
            comboDealerPricingType.Items.Clear();

            comboPricingType.Items.Add(MarkupTypes.Markup);
            comboDealerPricingType.Items.Add(MarkupTypes.Markup);
            comboPricingType.Items.Add(MarkupTypes.Discount);
            comboDealerPricingType.Items.Add(MarkupTypes.Discount);

            comboPricingType.SelectedItem = comboDealerPricingType.SelectedItem = oQuote.MarkupType;

            comboPricingType.EndUpdate();
            comboDealerPricingType.EndUpdate();
        }

        /// <summary>
        /// Keeps the dealer pricing methods exclusive. The changed box's Tag lists the boxes it
        /// blocks, and those are enabled only while all four boxes are empty. Typing a discount
        /// disables price and both markups; typing a markup percent blocks only price and discount,
        /// so the markup amount stays usable.
        /// </summary>
        private void txtDealerData_TextChanged(object sender, EventArgs e)
        {
            TextBox changedBox = (TextBox)sender;
            bool allEmpty = txtDealerPrice.Text.Length == 0
                && txtDealerDiscount.Text.Length == 0
                && txtDealerMarkupAmt.Text.Length == 0
                && txtDealerMarkupPct.Text.Length == 0;

            foreach (TextBox other in (TextBox[])changedBox.Tag)
            {
                other.Enabled = allEmpty;
            }
        }

        /// <summary>
        /// Discount and override price each block the other three boxes. The two markup boxes share
        /// one array that blocks only discount and override price.
        /// </summary>
        private void SetupDealerTextBoxesDisableList()
        {
            txtDealerDiscount.Tag = new TextBox[] { txtDealerPrice, txtDealerMarkupAmt, txtDealerMarkupPct };
            txtDealerPrice.Tag = new TextBox[] { txtDealerDiscount, txtDealerMarkupAmt, txtDealerMarkupPct };

            TextBox[] priceBoxes = new TextBox[] { txtDealerDiscount, txtDealerPrice };
            txtDealerMarkupPct.Tag = priceBoxes;
            txtDealerMarkupAmt.Tag = priceBoxes;
        }

        /// <summary>
        /// Index 1 makes the four dealer price boxes read-only and clears them. Clearing fires
        /// txtDealerData_TextChanged, which enables the boxes again since all four are then empty.
        /// Any other choice makes them editable again but does not restore the cleared text.
        /// </summary>
        private void comboBoxLockPricing_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (comboBoxLockPricing.SelectedItem == null)
            {
                return;
            }

            if (comboBoxLockPricing.SelectedIndex == 1)
            {
                txtDealerDiscount.ReadOnly = true;
                txtDealerPrice.ReadOnly = true;
                txtDealerMarkupPct.ReadOnly = true;
                txtDealerMarkupAmt.ReadOnly = true;
                txtDealerDiscount.Text = string.Empty;
                txtDealerPrice.Text = string.Empty;
                txtDealerMarkupPct.Text = string.Empty;
                txtDealerMarkupAmt.Text = string.Empty;
                return;
            }

            txtDealerDiscount.ReadOnly = false;
            txtDealerPrice.ReadOnly = false;
            txtDealerMarkupPct.ReadOnly = false;
            txtDealerMarkupAmt.ReadOnly = false;
        }

        /// <summary>
        /// PopulateList empties the list and with it the selection, so "select all" is reapplied to
        /// the new items.
        /// </summary>
        private void cbFilterList_SelectedIndexChanged(object sender, EventArgs e)
        {
            PopulateList();

            if (chkAll.Checked)
            {
                for (int i = 0; i < lstLines.Items.Count; i++)
                {
                    lstLines.SelectedItems.Add(lstLines.Items[i]);
                }
            }
        }

        /// <summary>
        /// The case labels must match the strings Initialize adds to the filter combo; a choice
        /// matching none of them leaves the list empty. The setup-charge-only view calls
        /// ModifyPricing(false).
        /// </summary>
        private void PopulateList()
        {
            if (cbFilterList.SelectedItem == null)
            {
                return;
            }

            lstLines.Items.Clear();
            switch (cbFilterList.SelectedItem.ToString())
            {
                case "All":
                    InitializeLineNumbers();
                    InitializeSetupCharges();
                    sListItems = "Line Items and Setup Charges";
                    ModifyPricing(true);
                    break;
                case "Line Items":
                    InitializeLineNumbers();
                    sListItems = "Line Items";
                    ModifyPricing(true);
                    break;
                case "Setup Charges":
                    InitializeSetupCharges();
                    sListItems = "Setup Charges";
                    ModifyPricing(false);
                    break;
            }
            gbxLinesSection.Text = sListItems;
        }

        private void InitializeSetupCharges()
        {
            foreach (SetupCharge charge in oQuote.SetupCharges)
            {
                lstLines.Items.Add(charge);
            }
        }

        /// <summary>
        /// For a list of setup charges only, the lock combo and both tax-exempt combos are reset to
        /// "no change" and disabled, so BuildPriceChanges records nothing for them. The count check
        /// guards the lock combo, which is filled only when the dealer tab is shown.
        /// </summary>
        private void ModifyPricing(bool ListHasLI)
        {
            if (ListHasLI)
            {
                comboBoxLockPricing.Enabled = true;
                comboBoxTaxExemptDealer.Enabled = true;
                comboBoxTaxExempt.Enabled = true;
                return;
            }

            if (comboBoxLockPricing.Items.Count > 0)
            {
                comboBoxLockPricing.SelectedIndex = 0;
            }
            comboBoxLockPricing.Enabled = false;

            comboBoxTaxExempt.SelectedIndex = 0;
            comboBoxTaxExempt.Enabled = false;

            if (comboBoxTaxExemptDealer.Items.Count > 0)
            {
                comboBoxTaxExemptDealer.SelectedIndex = 0;
            }
            comboBoxTaxExemptDealer.Enabled = false;
        }

        private void chkApplyToDlrInstallCharges_CheckedChanged(object sender, EventArgs e)
        {
            m_bApplyToDlrInstall = chkApplyToDlrInstallCharges.Checked;
        }

        private void chkApplyToCustInstallCharges_CheckedChanged(object sender, EventArgs e)
        {
            m_bApplyToCustInstall = chkApplyToCustInstallCharges.Checked;
        }

        /// <summary>
        /// Converts a valid multiplier into the markup percent when the box loses focus; unparsable
        /// text changes nothing. With the Standard display, 0.6 becomes 1 − 0.6 = 0.4 and the
        /// markup box shows 40. With any other display a positive 0.6 is used as is and shows 60,
        /// and zero or less gives 0.
        /// </summary>
        private void txtMultiplier_Leave(object sender, EventArgs e)
        {
            double markupPct = 0d;
            double multiplier;

            if (double.TryParse(txtMultiplier.Text, out multiplier))
            {
                multiplier = Math.Round(multiplier, 4);
                txtMultiplier.Text = multiplier.ToString();
                txtMultiplier.BackColor = Color.Empty;

                if (oUser.MarkupDisplayType == MarkupDisplayTypes.Standard)
                {
                    markupPct = Math.Round(1d - multiplier, 4);
                }
                else if (multiplier > 0d)
                {
                    markupPct = multiplier;
                }

                // Writing txtMarkupPct fires its handler, which for Discount quotes calls
                // UpdateMultiplier and writes the multiplier box back.
                markupPct *= 100d;
                txtMarkupPct.Text = markupPct.ToString();
                txtMarkupPct.BackColor = Color.Empty;
            }
        }

        /// <summary>
        /// Inverse of txtMultiplier_Leave. With the Standard display, 40 gives 1 − 0.4 = 0.6; under
        /// PercentOfList a positive 60 is first flipped to 0.4, so the multiplier is again 0.6.
        /// Unparsable markup text leaves the multiplier untouched.
        /// </summary>
        private void UpdateMultiplier()
        {
            double multiplier = 1d;
            double markupPct;

            if (double.TryParse(txtMarkupPct.Text, out markupPct))
            {
                markupPct /= 100d;
                if (oUser.MarkupDisplayType == MarkupDisplayTypes.PercentOfList && markupPct > 0d)
                {
                    markupPct = Math.Round(1d - markupPct, 4);
                }

                multiplier -= markupPct;
                txtMultiplier.Text = multiplier.ToString();
            }
        }
    }
}
