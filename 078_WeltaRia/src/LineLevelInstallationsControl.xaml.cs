/*
 * Lets the user pick installation charges for one quote line item, or for several lines at once,
 * from a category-grouped checklist. It shows the chosen charges in a child
 * ctlInstallationChargesControl and keeps customer and dealer totals up to date. Initialize must
 * run before any handler: it reads permissions and unit settings, loads the available catalog, and
 * then feeds the caller's ChargeList into the child control. Checking, unchecking, overriding and
 * deleting charges all edit that same ChargeList in place and set the invoiceable or
 * non-invoiceable modification flags. GetSelections snapshots the list and flags for
 * ApplyLineLevelInstall. The other static helpers choose which lines take part in global changes.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.GeneralUI;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using WeltaRia.CenterpointQuoteControlsResources;
using ZALDETIAStringExtensions = ZALDETIA.CommonLibrary.StringExtensions;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace WeltaRia
{
    public partial class LineLevelInstallationsControl : UserControl
    {
        /// <summary>
        /// Bundles the edited ChargeList with the three modification flags so that
        /// ApplyLineLevelInstall can decide what to save without needing the control.
        /// </summary>
        public class LineLevelInstallationSelections
        {
            public ChargeList Charges { get; set; }
            public bool InvoiceableChargesModified { get; set; }
            public bool NonInvoiceableChargesModified { get; set; }
            public bool DimensionOverridesChanged { get; set; }

            /// <summary>
            /// ApplyLineLevelInstall returns false and leaves the line untouched when this is
            /// false.
            /// </summary>
            public bool AnyModifications
            {
                get { return InvoiceableChargesModified || NonInvoiceableChargesModified || DimensionOverridesChanged; }
            }
        }

        #region Private Members

        /// <summary>
        /// Set by Initialize; every handler and helper reads permissions, configuration and the
        /// current user through it.
        /// </summary>
        ApplicationObject.clsApplicationObject m_oAppObject = null;
        /// <summary>
        /// Catalog returned by FillAvailable; GetCategoryForCharge and AddSelectedInstallCharges
        /// search it by ChargeID.
        /// </summary>
        InstallationCategoryList m_oAvailableCategories = null;
        /// <summary>
        /// Maps each list-view row to the catalog charge it was built from; the check and uncheck
        /// handlers use it to get from the row in a CheckBox Tag back to the InstallationCharge.
        /// </summary>
        Dictionary<ChargeBindingModel, InstallationCharge> m_dDataSourceMap = new Dictionary<ChargeBindingModel, InstallationCharge>();
        /// <summary>
        /// Rows bound to lvAvailableCriteria, in catalog order, grouped by their Category text.
        /// </summary>
        List<ChargeBindingModel> m_oDataSource = new List<ChargeBindingModel>();
        /// <summary>
        /// The caller's list, edited in place: charges are appended or marked Deleted, never
        /// physically removed, so every search skips Deleted entries.
        /// </summary>
        ChargeList m_oSelectedCharges = null;
        clsLineItem m_oLine = null;
        clsQuotation m_oQuote = null;
        ctlInstallationChargesControl m_oInstallationCharges = null;

        /// <summary>
        /// True when editing one line item; it changes which price panels show and how existing
        /// charges are loaded into the child control.
        /// </summary>
        bool m_bSingleLine = false;
        bool m_bNonInvoiceableAvailable = false;
        /// <summary>
        /// Invoiceable and non-invoiceable flags are set separately so ApplyLineLevelInstall can
        /// tell a non-invoiceable-only change apart from any other change.
        /// </summary>
        bool m_bInvoiceableChargesModified = false;
        bool m_bNonInvoiceableChargesModified = false;
        /// <summary>
        /// These three unit flags are fixed in Initialize; conversion is needed only when the
        /// user's units differ from the units the charges are stored in.
        /// </summary>
        bool m_bChargeUsesImperialUnits;
        bool m_bUseImperialUnits;
        bool m_bUnitConversionRequired;
        bool m_bCanOverrideInstallPricing;
        /// <summary>
        /// Override values as typed by the user, in the user's units; NaN means no override is set.
        /// </summary>
        double m_dHeightOverride;
        double m_dWidthOverride;
        /// <summary>
        /// Fetched only when install-charge filtering is enabled; otherwise it keeps its default of
        /// 0 when passed to the category queries.
        /// </summary>
        int m_iInstallChargeLicenseID;
        /// <summary>
        /// Stays false until the list view raises its first SelectionChanged; until then, mouse-up
        /// clicks on rows do not toggle charges.
        /// </summary>
        bool inForm;

        #endregion

        #region Properties

        /// <summary>
        /// Set from outside while the form closes; the button, checkbox and row-click handlers
        /// return immediately while it is true.
        /// </summary>
        public bool Finished { get; set; }

        /// <summary>
        /// Registered without metadata, so its default is false; the constructor sets it to true
        /// and Initialize sets it to the inverse of IsReadOnly.
        /// </summary>
        public static DependencyProperty ChargesAreEditableProperty =
            DependencyProperty.Register("ChargesAreEditable", typeof(Boolean), typeof(LineLevelInstallationsControl));

        public bool ChargesAreEditable
        {
            get { return (bool)GetValue(ChargesAreEditableProperty); }
            set { SetValue(ChargesAreEditableProperty, value); }
        }

        #endregion

        #region Constructors and Destructors

        /// <summary>
        /// Starts with both overrides at NaN (no override) and charges editable; the Loaded hook
        /// binds the name column width after the list view exists.
        /// </summary>
        public LineLevelInstallationsControl()
        {
            InitializeComponent();

            lvAvailableCriteria.Loaded += lvAvailableCriteria_Loaded;

            m_dHeightOverride = Double.NaN;
            m_dWidthOverride = Double.NaN;

            ChargesAreEditable = true;

        }

        #endregion

        #region Public Methods Initialization

        /// <summary>
        /// Order matters here: permissions and unit flags must be set before FillAvailable and
        /// GetConvertedDimension use them; the license ID must exist before FillAvailable queries;
        /// and both the catalog and the child control must exist before AddSelectedInstallCharges
        /// runs.
        /// </summary>
        public void Initialize(clsApplicationObject appObject, ChargeList selectedCharges, clsLineItem lineItem, clsQuotation quote, bool singleLine, System.Windows.Window parentWindow, bool IsReadOnly, bool ForTouchQuoteForWindowsOS)
        {
            m_oAppObject = appObject;
            m_oSelectedCharges = selectedCharges;
            m_oLine = lineItem;
            m_oQuote = quote;
            m_bSingleLine = singleLine;
            
            m_bNonInvoiceableAvailable = appObject.User.ValidateSecurity("AllowNonInvoicedInstallCharges");
            m_bCanOverrideInstallPricing = m_oAppObject.User.ValidateSecurity("CanOverrideInstallPricing");

            // Example: with metric install-charge config and an imperial user, charge-imperial is
            // false and user-imperial is true, so conversion is required.
            m_bChargeUsesImperialUnits = !m_oAppObject.AppConfig.InstallationChargesUseMetricUnits;
            m_bUseImperialUnits = (m_oAppObject.User.ApplicationPreferences.UserType != ManufacturerMeasurementTypes.Metric);
            m_bUnitConversionRequired = !(m_bUseImperialUnits == m_bChargeUsesImperialUnits);
            
            ChargesAreEditable = !IsReadOnly;

            // Only the wording of the global-changes note depends on ForTouchQuoteForWindowsOS;
            // the single-line branch below hides the note anyway.
            this.tbPriceNote.Text = ForTouchQuoteForWindowsOS ? Strings.PricingIsNotEstimatedInGlobalChangesDueToDependenciesOnIndividualLineItemOptionsAndPricingTQ4WinOS : Strings.PricingIsNotEstimatedInGlobalChangesDueToDependenciesOnIndividualLineItemOptionsAndPricing;
            ApplyStyle();
            // Read-only mode hides the bottom button row as well as making charges non-editable.
            spBottomButtons.Visibility = IsReadOnly ? Visibility.Collapsed : Visibility.Visible;

            // Single-line mode can show prices and dimension overrides; multi-line mode hides all
            // price and dimension panels.
            if (singleLine)
            {
                this.tbPriceNote.Visibility = Visibility.Collapsed;

                // Dimension overrides need both charge ranges to be enabled and the
                // override-pricing right.
                if (m_oAppObject.AppConfig.DisableInstallChargeRanges || !m_bCanOverrideInstallPricing)
                {
                    gbDimensionOverrides.Visibility = Visibility.Collapsed;
                }

                gbDealerPrice.Visibility = Visibility.Collapsed;

                // Dealer price appears only under the Absolute charge method, and then only for
                // users with an applicable user context or the dealer-pricing edit right.
                if (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.Absolute)
                {
                    if (m_oAppObject.User.UserContext != UserContexts.NotApplicable || m_oAppObject.User.ValidateSecurity("CanEditInstallChargeDealerPricing"))
                    {
                        gbDealerPrice.Visibility = Visibility.Visible;
                    }
                }
            }
            else
            {
                // This control cannot be updated with prices in global changes because of dependencies on
                // line items.
                gbCustomerPrice.Visibility = Visibility.Collapsed;
                gbDealerPrice.Visibility = Visibility.Collapsed;
                gbDimensionOverrides.Visibility = Visibility.Collapsed;
            }


            // The license ID is only needed for filtered category queries, so it is not fetched
            // otherwise.
            if(m_oAppObject.AppConfig.EnableInstallChargeFiltering)
            {
                m_iInstallChargeLicenseID = m_oAppObject.GetUserLicense(LicensedModules.ProgrammingPoints.ToString());
            }

            // Must precede the override and selected-charge code, because those rely on
            // m_oAvailableCategories and the row map.
            FillAvailable();
          
            // The list stores overrides in charge units; the text box shows them converted into
            // user units (fromUser false), with up to three decimals, e.g. 39.37 in with a metric
            // user shows as "100".
            if (!Double.IsNaN(m_oSelectedCharges.HeightOverride))
            {
                m_dHeightOverride = m_oSelectedCharges.HeightOverride;
                tbHeight.Text = GetConvertedDimension(m_oSelectedCharges.HeightOverride, false).ToString("0.###");
            }

            if (!Double.IsNaN(m_oSelectedCharges.WidthOverride))
            {
                m_dWidthOverride = m_oSelectedCharges.WidthOverride;
                tbWidth.Text = GetConvertedDimension(m_oSelectedCharges.WidthOverride, false).ToString("0.###");
            }

            // Locked quotes keep the dimension boxes disabled; the LostFocus handlers still exist
            // but cannot be reached by typing.
            tbHeight.IsEnabled = !(m_oQuote.Status == QuoteStatus.Locked);
            tbWidth.IsEnabled = !(m_oQuote.Status == QuoteStatus.Locked);

            // The unit labels follow the user's preference, which is the unit the boxes are parsed
            // in.
            tbHeightUnit.Text = m_bUseImperialUnits ? "in." : "cm";
            tbWidthUnit.Text = m_bUseImperialUnits ? "in." : "cm";
      
            // The child control lists the chosen charges; its override and delete events feed back
            // into m_oSelectedCharges through the handlers below.
            m_oInstallationCharges = new ctlInstallationChargesControl();
            m_oInstallationCharges.Initialize(appObject, InstallationChargeControlContext.Quote, m_oQuote);
            m_oInstallationCharges.ValueOverride += SelectedInstallCharge_ValueOverride;
            m_oInstallationCharges.ChargeDeleted += SelectedInstallCharge_ChargeDeleted;
            // NaN width and height let the child control size itself to the group box.
            m_oInstallationCharges.Width = Double.NaN;
            m_oInstallationCharges.Height = Double.NaN;
            m_oInstallationCharges.ParentWindow = parentWindow;

            gbSelectedCriteria.Content = m_oInstallationCharges;

            // Loads the caller's existing charges into the child control, then fills the totals
            // once so the panels are not blank.
            AddSelectedInstallCharges(m_oSelectedCharges);
            CalculatePricingTotals();
            // The "other" total rows size to their content only when filtering is enabled;
            // otherwise a zero-pixel height hides them.
            if (m_oAppObject.AppConfig.EnableInstallChargeFiltering)
            {
                rowCustomerOther.Height = new GridLength(0, GridUnitType.Auto);
                rowDealerOther.Height = new GridLength(0, GridUnitType.Auto);
            }
            else
            {
                rowCustomerOther.Height = new GridLength(0, GridUnitType.Pixel);
                rowDealerOther.Height = new GridLength(0, GridUnitType.Pixel);
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Returns the same list object that was passed to Initialize, not a copy, so the caller
        /// already sees every edit.
        /// </summary>
        public ChargeList Charges
        {
            get { return m_oSelectedCharges; }
        }
        
        public bool InvoiceableChargesModified
        {
            get { return m_bInvoiceableChargesModified; }
        }

        public bool NonInvoiceableChargesModified
        {
            get { return m_bNonInvoiceableChargesModified; }
        }

        /// <summary>
        /// Set by the width and height LostFocus handlers; nothing in this control clears it again.
        /// </summary>
        public bool DimensionOverridesChanged { get; private set; }

        /// <summary>
        /// The flags are copied as they are at the moment of the call; Charges is the shared list
        /// reference.
        /// </summary>
        public LineLevelInstallationSelections GetSelections()
        {
            return new LineLevelInstallationSelections
                {
                    Charges = Charges,
                    InvoiceableChargesModified = InvoiceableChargesModified,
                    NonInvoiceableChargesModified = NonInvoiceableChargesModified,
                    DimensionOverridesChanged = DimensionOverridesChanged
                };
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Toggling the grouping expanders does not touch any charge data.
        /// </summary>
        private void btnCollapseAll_Click(object sender, RoutedEventArgs e)
        {
            if(Finished)
            {
                return; // we're closing this form, ignore this event.
            }
            ExpandAll(false);
        }

        private void btnExpandAll_Click(object sender, RoutedEventArgs e)
        {
            if (Finished)
            {
                return; // we're closing this form, ignore this event.
            }
            ExpandAll(true);
        }

        /// <summary>
        /// Asks for confirmation only when at least one row is checked; with nothing checked, it
        /// does nothing.
        /// </summary>
        private void btnUncheckAll_Click(object sender, RoutedEventArgs e)
        {
            if (Finished)
            {
                return; // we're closing this form, ignore this event.
            }

            var warningMessage = String.Empty;

            if (m_oDataSource.ToList().Any(c => c.IsChecked))
            {
                if (m_bSingleLine)
                {
                    // The charge label is lowercased inside the message, while the dialog caption
                    // uses the title-cased label.
                    warningMessage = string.Format(Strings.AreYouSureYouWantToRemoveAllInstallationChargesFromThisLineItem, m_oAppObject.AppConfig.InstallationChargeLabel.ToLower());
                }
                else
                {
                    warningMessage = string.Format(Strings.AreYouSureYouWantToRemoveAllInstallationChargesFromTheSelectedLines, m_oAppObject.AppConfig.InstallationChargeLabel.ToLower());
                }

                if (System.Windows.MessageBox.Show(warningMessage, m_oAppObject.AppConfig.InstallationChargeLabel.ToTitleCase(), System.Windows.MessageBoxButton.YesNo) == System.Windows.MessageBoxResult.Yes)
                {
                    // Unchecking each checkbox raises chkCharge_Unchecked for each row that was
                    // checked, which marks each matching charge Deleted and recomputes totals row
                    // by row.
                    CheckAllCharge(false);

                   
                    if (m_bSingleLine)
                    {
                        // In single-line mode, user-context charges are also removed; the flags
                        // are passed by reference so that call can set them itself.
                        m_oSelectedCharges.RemoveUserContextCharges(ref m_bInvoiceableChargesModified, ref m_bNonInvoiceableChargesModified);
                    }
                }
            }
        }

        /// <summary>
        /// Has no confirmation; WPF raises Checked only for boxes that change, so rows that are
        /// already checked are not added twice.
        /// </summary>
        private void btnCheckAll_Click(object sender, RoutedEventArgs e)
        {
            if (Finished)
            {
                return; // we're closing this form, ignore this event.
            }
            CheckAllCharge(true);
        }

        /// <summary>
        /// Builds a new Charge from the catalog charge behind the row, copies tax, markup and
        /// taxability defaults from the line item, and decides whether it is invoiceable. It then
        /// adds the Charge to the list, shows the charge in the child control, and recomputes
        /// totals.
        /// </summary>
        void chkCharge_Checked(object sender, RoutedEventArgs e)
        {
            if (Finished)
            {
                return; // we're closing this form, ignore this event.
            }
            var chkCharge = sender as CheckBox;
            if (chkCharge != null)
            {
                var charge = chkCharge.Tag as ChargeBindingModel;
                if (charge != null)
                {

                    // add the charge to the list of selected charges, and add the control to the layout.
                    InstallationCharge selectedCharge = m_dDataSourceMap[charge];
                    InstallationCategory category = GetCategoryForCharge(selectedCharge);

                    Charge clCharge = new Charge();
                    clCharge.CategoryName = category.CategoryName;
                    clCharge.OriginalCategoryName = category.CategoryName;
                    clCharge.OriginalChargeName = selectedCharge.ChargeName;
                    clCharge.UpdateInstallationChargeValues(selectedCharge);

                    // Default some charge values to settings on the line item.
                    // Since these charges don't have pricing, it doesn't make much sense to have user-defined
                    // settings, so I'm defaulting them here.
                    clCharge.Tax1 = m_oLine.Tax1;
                    clCharge.Tax2 = m_oLine.Tax2;
                    clCharge.Tax3 = m_oLine.Tax3 / 100;
                    clCharge.Tax4 = m_oLine.Tax4 / 100;

                    clCharge.CreateDate = DateTime.Now;
                    clCharge.LastEditDate = DateTime.Now;
                    clCharge.UserContext = m_oAppObject.User.UserContext;

                    // When the quote's markup type is Amount, each markup value is negated, e.g. a
                    // line MarkupAmt of 10 becomes -10 on the charge; other types copy the values
                    // unchanged.
                    var markupTypeCorrectionFactor = 1;
                    if (m_oQuote.MarkupType == MarkupTypes.Amount)
                    {
                        markupTypeCorrectionFactor = -1;
                    }

                    clCharge.MarkupAmt = m_oLine.MarkupAmt * markupTypeCorrectionFactor;
                    clCharge.MarkupPct = m_oLine.MarkupPct * markupTypeCorrectionFactor;
                    clCharge.DealerMarkupAmt = m_oLine.DealerMarkupAmt * markupTypeCorrectionFactor;
                    clCharge.DealerMarkupPct = m_oLine.DealerMarkupPct * markupTypeCorrectionFactor;

                    // Dealer taxability is only carried over under the Absolute method; otherwise
                    // the charge is never dealer-taxable.
                    clCharge.DealerIsTaxable = (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.Absolute) ?
                        m_oLine.DealerIsTaxable : false;
                    clCharge.CustomerIsTaxable = m_oLine.CustomerIsTaxable;

                    // Only add to non-invoiceable list if quote is locked and user has security
                    if (m_oQuote.Status == QuoteStatus.Locked && m_bNonInvoiceableAvailable)
                    {
                        clCharge.Invoiceable = false;
                        selectedCharge.Invoiceable = false;
                    }
                    else
                    {
                        clCharge.Invoiceable = true;
                        selectedCharge.Invoiceable = true;
                    }

                    clCharge.ChargeUsesImperialUnits = !m_oAppObject.AppConfig.InstallationChargesUseMetricUnits;

                    // AddCharge turns this into an edit of the existing entry when an undeleted
                    // charge with the same ID is already in the list.
                    AddCharge(clCharge);

                    m_oInstallationCharges.AddInstallCharge(selectedCharge);
                    CalculatePricingTotals();
                }
            }
        }

        /// <summary>
        /// Every undeleted charge with the row's ChargeID is soft-deleted; RemoveCharge only sets
        /// flags, so the foreach does not change the list it is walking.
        /// </summary>
        void chkCharge_Unchecked(object sender, RoutedEventArgs e)
        {
            if (Finished)
            {
                return; // we're closing this form, ignore this event.
            }
            var chkCharge = sender as CheckBox;
            if (chkCharge != null)
            {
                var charge = chkCharge.Tag as ChargeBindingModel;
                if (charge != null)
                {
                    InstallationCharge selectedCharge = m_dDataSourceMap[charge];

                    // remove the charge from the list of selected charges, and remove the control from the layout.
                    foreach (Charge clCharge in m_oSelectedCharges)
                    {
                      
                        if (!clCharge.Deleted && selectedCharge.ChargeID == clCharge.ChargeID)
                        {
                            RemoveCharge(clCharge);
                        }
                    }

                    m_oInstallationCharges.RemoveInstallCharge(selectedCharge);
                    CalculatePricingTotals();
                }
            }
        }

        /// <summary>
        /// Flips IsChecked on the clicked row's binding model so a click anywhere on the row
        /// toggles it, but only after inForm is set and while charges are editable.
        /// </summary>
        private void lvAvailableCriteria_MouseLeftButtonUp(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            if (Finished || !ChargesAreEditable)
                return;

            var viewSource = e.OriginalSource as FrameworkElement;

            if (viewSource != null)
            {
                // if the source is a charge binding model class, set the isChecked to the opposite.
                var chargeSource = viewSource.DataContext as ChargeBindingModel;
                if (chargeSource != null && inForm)
                {
                   chargeSource.IsChecked = !chargeSource.IsChecked;
                }
            }
        }

        /// <summary>
        /// Binds the name column width one-way to the scroll viewer's viewport width, so the column
        /// fills the visible area and follows resizing.
        /// </summary>
        void lvAvailableCriteria_Loaded(object sender, RoutedEventArgs e)
        {
            ScrollViewer scrollViewer = ChargeBindingHelper.GetScrollViewerForListView(this.lvAvailableCriteria);
            if (scrollViewer != null)
            {
                //add column width binding =  scrollViewer.ViewportWidth
                Binding b = new Binding();
                b.Source = scrollViewer;
                b.Path = new PropertyPath(ScrollViewer.ViewportWidthProperty);
                b.Mode = BindingMode.OneWay;
                BindingOperations.SetBinding(colName, GridViewColumn.WidthProperty, b);
            }
        }

        /// <summary>
        /// An empty, unparsable, zero or negative entry clears the override; a positive number sets
        /// it. Totals are recomputed only when the stored value actually changes, so retyping the
        /// same number does nothing further.
        /// </summary>
        private void tbWidth_LostFocus(object sender, RoutedEventArgs e)
        {
            bool pricingUpdateRequired = false;

            if (string.IsNullOrEmpty(tbWidth.Text))
            {
                pricingUpdateRequired = !Double.IsNaN(m_dWidthOverride);
                m_dWidthOverride = Double.NaN;
            }
            else
            {
                double dValue;
                if (Double.TryParse(tbWidth.Text, out dValue) && dValue > 0)
                {
                    pricingUpdateRequired = (m_dWidthOverride != dValue);
                    m_dWidthOverride = dValue;
                }
                else
                {
                    pricingUpdateRequired = !Double.IsNaN(m_dWidthOverride);
                    m_dWidthOverride = Double.NaN;
                }
            }
            // A real change to a positive value and clearing an override both set
            // DimensionOverridesChanged.
            DimensionOverridesChanged |= pricingUpdateRequired;

            // Stored in charge units: a metric user with imperial charges typing 100 stores 100 ×
            // 0.3937 = 39.37; NaN stays NaN through the conversion.
            m_oSelectedCharges.WidthOverride = GetConvertedDimension(m_dWidthOverride, true);

            if (pricingUpdateRequired)
            {
                CalculatePricingTotals();
            }
        }

        /// <summary>
        /// Same rules as tbWidth_LostFocus, applied to the height box and HeightOverride.
        /// </summary>
        private void tbHeight_LostFocus(object sender, RoutedEventArgs e)
        {
            bool pricingUpdateRequired = false;

            if (string.IsNullOrEmpty(tbHeight.Text))
            {
                pricingUpdateRequired = !Double.IsNaN(m_dHeightOverride);
                m_dHeightOverride = Double.NaN;
            }
            else
            {
                double dValue;
                if (Double.TryParse(tbHeight.Text, out dValue) && dValue > 0)
                {
                    pricingUpdateRequired = (m_dHeightOverride != dValue);
                    m_dHeightOverride = dValue;
                }
                else
                {
                    pricingUpdateRequired = !Double.IsNaN(m_dHeightOverride);
                    m_dHeightOverride = Double.NaN;
                }
            }
            DimensionOverridesChanged |= pricingUpdateRequired;

            // Converted from user units into charge units before storing, exactly as for width.
            m_oSelectedCharges.HeightOverride = GetConvertedDimension(m_dHeightOverride, true);

            if (pricingUpdateRequired)
            {
                CalculatePricingTotals();
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Fetches styles from the shared style dictionary; it also appends a GroupStyle, so the
        /// category groups in the list view use the BaseGroupItemCharge container style.
        /// </summary>
        private void ApplyStyle()
        {
            InstallationChargeStyleDictionary styleDict = InstallationChargeStyleDictionary.GetOrCreate(m_oAppObject);

            btnExpandAll.Style = styleDict["BaseButton"];
            btnCollapseAll.Style = styleDict["BaseButton"];
            btnUncheckAll.Style = styleDict["BaseButton"];
            btnCheckAll.Style = styleDict["BaseButton"];

            gbAvailableCharges.Style = styleDict["BaseGroupBox"];
            gbSelectedCriteria.Style = styleDict["BaseGroupBox"];
            gbPricing.Style = styleDict["BaseGroupBox"];
            gbDimensionOverrides.Style = styleDict["BaseGroupBox"];
            gbDealerPrice.Style = styleDict["BaseGroupBox"];
            gbCustomerPrice.Style = styleDict["BaseGroupBox"];

            tbPriceNote.Style = styleDict["BaseTextBlock"];

            tbWidthTitle.Style = styleDict["BaseTextBlock"];
            tbHeightTitle.Style = styleDict["BaseTextBlock"];
            tbWidthUnit.Style = styleDict["BaseTextBlock"];
            tbHeightUnit.Style = styleDict["BaseTextBlock"];

            tbtbMaterialDealerTitle.Style = styleDict["BaseTextBlock"];
            tbLaborDealerTitle.Style = styleDict["BaseTextBlock"];
            tbTaxDealerTitle.Style = styleDict["BaseTextBlock"];
            tbOtherDealerTitle.Style = styleDict["BaseTextBlock"];
            tbTotalDealerTitle.Style = styleDict["BaseTextBlock"];

            tbtbCustomerDealerTitle.Style = styleDict["BaseTextBlock"];
            tbLaborCustomerTitle.Style = styleDict["BaseTextBlock"];
            tbTaxCustomerTitle.Style = styleDict["BaseTextBlock"];
            tbOtherCustomerTitle.Style = styleDict["BaseTextBlock"];
            tbTotalCustomerTitle.Style = styleDict["BaseTextBlock"];

            lvAvailableCriteria.Style = styleDict["BaseListView"];
            lvAvailableCriteria.ItemContainerStyle = styleDict["BaseListViewItem"];
            GroupStyle gs = new GroupStyle();
            gs.ContainerStyle = styleDict["BaseGroupItemCharge"];
            lvAvailableCriteria.GroupStyle.Add(gs);
        }

        /// <summary>
        /// Manufacturers load categories from the remote SQL source and other users from local
        /// data. The Absolute method passes no client, while Relative passes the quote's ClientID.
        /// Any other method leaves m_oAvailableCategories unchanged.
        /// </summary>
        private void FillAvailable()
        {
            if (m_oAppObject.User.Manufacturer)
            {
                if (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.Absolute)
                {
                    m_oAvailableCategories = m_oAppObject.RemoteDataAccessSQL.GetInstallationCategories(true, m_iInstallChargeLicenseID, m_oAppObject.AppConfig.EnableInstallChargeFiltering,
                                                                                                                                                                        null, null);
                }
                else if(m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.Relative)
                {
                    m_oAvailableCategories = m_oAppObject.RemoteDataAccessSQL.GetInstallationCategories(true, m_iInstallChargeLicenseID, m_oAppObject.AppConfig.EnableInstallChargeFiltering,
                                                                                                                                                                        m_oQuote.ClientID, null);
                }
                
            }
            else
            {
                if (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.Absolute)
                {
                    m_oAvailableCategories = m_oAppObject.LocalDataAccess.GetInstallationCategories(m_iInstallChargeLicenseID, m_oAppObject.AppConfig.EnableInstallChargeFiltering, null);
                }
                else if (m_oAppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.Relative)
                {
                    m_oAvailableCategories = m_oAppObject.LocalDataAccess.GetInstallationCategories(m_iInstallChargeLicenseID, m_oAppObject.AppConfig.EnableInstallChargeFiltering, m_oQuote.ClientID);
                }
            }

            // The map is rebuilt from the new catalog; each row is added to the map and to
            // m_oDataSource in the same step.
            m_dDataSourceMap.Clear();

            foreach (InstallationCategory Category in m_oAvailableCategories)
            {
                foreach (InstallationCharge Charge in Category.Charges)
                {
                    ChargeBindingModel bindingModel = new ChargeBindingModel();
                    bindingModel.ChargeID = Charge.ChargeID;
                    bindingModel.ChargeName = Charge.ChargeName;
                    bindingModel.Category = Category.CategoryName;

                    // Rows for charges that already have an undeleted entry in the list start
                    // checked.
                    if (ChargeIsSelected(Charge))
                    {
                        bindingModel.IsChecked = true;
                    }

                    m_dDataSourceMap.Add(bindingModel, Charge);
                    m_oDataSource.Add(bindingModel);
                }
                
            }

            lvAvailableCriteria.ItemsSource = m_oDataSource;
            // Groups the default view by the Category text; the expanders toggled by ExpandAll
            // belong to these groups.
            CollectionViewSource.GetDefaultView(m_oDataSource).GroupDescriptions.Add(new PropertyGroupDescription("Category"));
        }

        /// <summary>
        /// If an undeleted charge with the same ID already exists, the new values go through
        /// EditCharge with no before-state, so no invoiceable transition is checked. Otherwise the
        /// charge is marked dirty and appended, and the flag for its kind is set.
        /// </summary>
        private void AddCharge(Charge toAdd)
        {
            bool doNotAdd = false;
            foreach (Charge c in m_oSelectedCharges)
            {
                if (!c.Deleted && c.ChargeID == toAdd.ChargeID)
                {
                    doNotAdd = true;
                }
            }

            if (doNotAdd)
            {
                EditCharge(null, toAdd);
                return;
            }

            toAdd.Dirty = true;

            // A non-invoiceable addition on a locked quote is flagged for integration;
            // RemoveCharge relies on this flag to tell a new addition from an older one.
            if (m_oQuote.Status == QuoteStatus.Locked && !toAdd.Invoiceable)
                toAdd.NeedsIntegration = true;

            m_oSelectedCharges.Add(toAdd);

            if (toAdd.Invoiceable)
                m_bInvoiceableChargesModified = true;
            else
                m_bNonInvoiceableChargesModified = true;
        }

        /// <summary>
        /// Soft delete: the charge stays in the list marked Deleted and Dirty, which is why every
        /// search skips Deleted entries. Invoiceable charges, or any charge on an unlocked quote,
        /// keep their NeedsIntegration value.
        /// </summary>
        private void RemoveCharge(Charge toRemove)
        {
            toRemove.Deleted = true;
            toRemove.Dirty = true;

            if (m_oQuote.Status == QuoteStatus.Locked && !toRemove.Invoiceable)
            {
                if (!toRemove.NeedsIntegration)
                    toRemove.NeedsIntegration = true; //a previously added non-invoiceable charge was removed - send it back up to the price server
                else
                    toRemove.NeedsIntegration = false; //a newly added non-invoiceable charge was removed - no changes to price server needed
            }

            if (toRemove.Invoiceable)
                m_bInvoiceableChargesModified = true;
            else
                m_bNonInvoiceableChargesModified = true;
        }

        /// <summary>
        /// Only undeleted entries count, so a charge removed earlier can be selected again.
        /// </summary>
        private bool ChargeIsSelected(InstallationCharge charge)
        {
            foreach (Charge clCharge in m_oSelectedCharges)
            {
                if (!clCharge.Deleted && clCharge.ChargeID == charge.ChargeID)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Raised by the child control when the user overrides values. The first undeleted matching
        /// charge is cloned and updated, then passed to EditCharge with the original as
        /// before-state so an invoiceable change is detected. If no charge matches, nothing
        /// happens.
        /// </summary>
        private void SelectedInstallCharge_ValueOverride(InstallationCharge updatedInstallCharge)
        {
            Charge toEdit = null;
            Charge smallClone = null;

            foreach (Charge clCharge in m_oSelectedCharges)
            {
                if (!clCharge.Deleted && clCharge.ChargeID == updatedInstallCharge.ChargeID)
                {
                    toEdit = clCharge;
                    break;
                }
            }

            if (toEdit != null)
            {
                smallClone = toEdit.Clone();
                smallClone.UpdateInstallationChargeValues(updatedInstallCharge);
                EditCharge(toEdit, smallClone);
                CalculatePricingTotals();
            }
        }

        /// <summary>
        /// Each undeleted charge with the same ID is soft-deleted, then totals are recomputed once.
        /// </summary>
        private void SelectedInstallCharge_ChargeDeleted(Charge charge)
        {
            // Matches undeleted charges by ID, like the uncheck handler.
            foreach (Charge clCharge in m_oSelectedCharges)
            {
                if (!clCharge.Deleted && charge.ChargeID == clCharge.ChargeID)
                {
                    RemoveCharge(clCharge);
                }
            }

            CalculatePricingTotals();
        }

        /// <summary>
        /// Updates the first undeleted charge with a matching ID. When a before-state is given and
        /// the invoiceable state differs, the flag for the old kind is set. The flag for the kind
        /// toUpdate has after SetCharge is also set, so a change between kinds can set both flags.
        /// </summary>
        private void EditCharge(Charge beforeEdit, Charge afterEdit)
        {
            foreach (Charge toUpdate in m_oSelectedCharges)
            {
                if (!toUpdate.Deleted && afterEdit.ChargeID == toUpdate.ChargeID)
                {
                    if (beforeEdit != null && beforeEdit.Invoiceable != afterEdit.Invoiceable)
                    {
                        if (beforeEdit.Invoiceable)
                            m_bInvoiceableChargesModified = true;
                        else
                            m_bNonInvoiceableChargesModified = true;

                        // NeedsIntegration is set on afterEdit before SetCharge copies it onto the
                        // listed charge.
                        if (beforeEdit.Invoiceable && !afterEdit.Invoiceable)//charge went from invoiceable to non-invoiceable, send it back up to the price server
                            afterEdit.NeedsIntegration = true;
                        else//charge went from non to invoiceable , no change back to price server needed
                            afterEdit.NeedsIntegration = false;
                      
                    }

                    toUpdate.SetCharge(afterEdit);
                    toUpdate.Dirty = true;

                    if (toUpdate.Invoiceable)
                        m_bInvoiceableChargesModified = true;
                    else
                        m_bNonInvoiceableChargesModified = true;

                    break;
                }

            }
        }

        /// <summary>
        /// For each undeleted incoming charge, searches every category for a catalog charge with
        /// the same ID. Single-line mode shows the catalog base next to the stored override.
        /// Multi-line mode passes the stored charge itself. Charges missing from the catalog are
        /// still shown.
        /// </summary>
        private void AddSelectedInstallCharges(ChargeList charges)
        {
            bool found = false;
            InstallationCharge baseInstall;

            foreach (Charge inCharge in charges)
            {
                if (!inCharge.Deleted)
                {
                    found = false;
                    foreach (InstallationCategory category in m_oAvailableCategories)
                    {
                        foreach (InstallationCharge availableInstall in category.Charges)
                        {
                            if (inCharge.ChargeID == availableInstall.ChargeID)
                            {
                                baseInstall = availableInstall.Clone(); // Need to clone so we're adding up the baseValue

                                if (m_bSingleLine)
                                {
                                    baseInstall.UpdateOverrideValue(inCharge); // only add the override value for the single
                                    // Writes the merged values back onto the caller's charge, so
                                    // the list holds current catalog values plus its override.
                                    inCharge.UpdateInstallationChargeValues(baseInstall);

                                    m_oInstallationCharges.AddInstallChargeWithOverride(availableInstall, baseInstall);
                                }
                                else
                                {
                                    m_oInstallationCharges.AddCharge(inCharge);         // Pass the selected charge, in order to get updated values.
                                }
                                found = true;
                                break;
                            }
                        }

                        // The found flag also ends the category loop once a match has been
                        // handled.
                        if (found == true)
                        {
                            break;
                        }
                    }

                    // A charge with no catalog match is still listed, using only its own stored
                    // values.
                    if (found != true)
                    {
                        m_oInstallationCharges.AddCharge(inCharge);
                    }
                }
            }
        }

        /// <summary>
        /// Recomputes the list's totals for the current line, markup type and user context, then
        /// writes ten totals, each formatted to two decimals in the current culture.
        /// </summary>
        private void CalculatePricingTotals()
        {
            m_oSelectedCharges.ComputePricing(m_oLine, false, m_oQuote.MarkupType, 
            m_oAppObject.AppConfig.EnableInstallChargeFiltering, m_oAppObject.User.UserContext);

            tbLaborCustomer.Text = m_oSelectedCharges.CustomerLaborTotal.ToString("0.00");
            tbMaterialCustomer.Text = m_oSelectedCharges.CustomerMaterialTotal.ToString("0.00");
            tbTaxCustomer.Text = m_oSelectedCharges.CustomerTaxTotal.ToString("0.00");
            tbOtherCustomer.Text = m_oSelectedCharges.CustomerOtherContextTotal.ToString("0.00");
            tbTotalCustomer.Text = m_oSelectedCharges.CustomerTotal.ToString("0.00");

            tbLaborDealer.Text = m_oSelectedCharges.DealerLaborTotal.ToString("0.00");
            tbMaterialDealer.Text = m_oSelectedCharges.DealerMaterialTotal.ToString("0.00");
            tbTaxDealer.Text = m_oSelectedCharges.DealerTaxTotal.ToString("0.00");
            tbOtherDealer.Text = m_oSelectedCharges.DealerOtherContextTotal.ToString("0.00");
            tbTotalDealer.Text = m_oSelectedCharges.DealerTotal.ToString("0.00");
        }

        /// <summary>
        /// fromUser true converts user units to charge units, and false the reverse. Because the
        /// two XORs always differ when conversion is required, exactly one factor is picked.
        /// Example: metric user, imperial charges, fromUser true gives 0.3937; fromUser false gives
        /// 2.54. The result is rounded to three decimals.
        /// </summary>
        private double GetConvertedDimension(double baseDimension, bool fromUser)
        {
            double dNewDimension = baseDimension;
            var userToPpConversion = m_bUseImperialUnits ^ fromUser;
            var ppToCpConversion = m_bChargeUsesImperialUnits ^ fromUser;
            double conversionFactor = 0;

            if (m_bUnitConversionRequired)
            {
                if (userToPpConversion && !ppToCpConversion)
                {
                    // measurements need to be converted from metric to imperial
                    conversionFactor = 0.3937;
                }

                else if (!userToPpConversion && ppToCpConversion)
                {
                    // measurements need to be converted from imperial to metric
                    conversionFactor = 2.54;
                }

                if (conversionFactor > 0)
                {
                    dNewDimension = dNewDimension * conversionFactor;
                    dNewDimension = Math.Round(dNewDimension, 3);
                }
            }

            return dNewDimension;
        }

        /// <summary>
        /// Returns the first category whose charges include this ChargeID, or null when none does.
        /// </summary>
        private InstallationCategory GetCategoryForCharge(InstallationCharge Charge)
        {
            foreach (InstallationCategory Category in m_oAvailableCategories)
            {
                foreach (InstallationCharge CategoryCharge in Category.Charges)
                {
                    if (Charge.ChargeID == CategoryCharge.ChargeID)
                        return Category;
                }
            }

            return null;
        }

        /// <summary>
        /// Applies the same expanded state to every Expander found under the list view by the
        /// helper.
        /// </summary>
        private void ExpandAll(bool isExpandAll)
        {
            var expanders = ChargeBindingHelper.GetChildObjects<Expander>(lvAvailableCriteria);
            foreach (var expander in expanders)
            {
                expander.IsExpanded = isExpandAll;
            }
        }

        /// <summary>
        /// Setting IsChecked raises Checked or Unchecked only for boxes whose value changes, and
        /// those handlers do the actual list edits.
        /// </summary>
        private void CheckAllCharge(bool isChecked)
        {
            var checkboxList = ChargeBindingHelper.GetChildObjects<CheckBox>(lvAvailableCriteria);
            foreach (var chk in checkboxList)
            {
                chk.IsChecked = isChecked;
            }
        }
        #endregion

        #region Public Static Methods

        /// <summary>
        /// Used for global changes: prices oCL against the line with the second argument true and
        /// filtering false, merges it into the line's charges, and writes a performance record only
        /// if the line then has dirty installation charges.
        /// </summary>
        public static void ApplyGlobalLineLevelInstall(
            clsLineItem li, clsLineItemMaster lim, clsQuotation quote, clsApplicationObject appObject, ChargeList oCL)
        {
            oCL.ComputePricing(li, true, quote.MarkupType, 
            false, appObject.User.UserContext);
            li.InstallationCharges.MergeLists(oCL);

            if (li.HasDirtyInstallationCharges())
            {
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.InstallationCharge, true, ConfiguratorTypes.ErrorCode,
                                                                                                         null, false, string.Empty, lim.BrandID);
            }
        }



            // we need to save the installation charges to the database if the quote is not in an editable state.
            // this all needs to happen before we call the RecalcLIM function.
        public static bool ApplyLineLevelInstall(clsLineItem li, clsLineItemMaster lim, clsQuotation quote, clsApplicationObject appObject,
                                                    LineLevelInstallationSelections selections, bool allowSaveNonInvoiceable, out bool markQuoteDirty)
        {
            // Defaults to false so callers only mark the quote dirty on the normal save path
            // below.
            markQuoteDirty = false;

            if (selections == null || !selections.AnyModifications)
            {
                return false;
            }

            // The line's charges are replaced by the result of Clone() on the selection list.
            li.InstallationCharges = selections.Charges.Clone();

            // Taken right after the assignment and before pricing; it decides whether a
            // performance record is written at the end.
            bool performanceLog = li.HasDirtyInstallationCharges();

            li.InstallationCharges.ComputePricing(li, false, quote.MarkupType, 
            false, appObject.User.UserContext);

            // Immediate save only for a locked quote whose only changes are non-invoiceable, and
            // only when the caller allows it. Example: a locked quote with an invoiceable change
            // goes to the normal path instead.
            if (quote.Status == QuoteStatus.Locked && selections.NonInvoiceableChargesModified && !selections.InvoiceableChargesModified && allowSaveNonInvoiceable)
            {
                // we need to ensure that the quote gets saved with authority so we get an integration error
                // if one occurs - in order to do this we need to force the quote to save line to db
                string saveResultMessage = Strings.ChangesToInstallChargesSavedMessage;

                // Hash codes are regenerated from a fresh serialization before saving, because the
                // remote saves pass lim.HashCode.
                string serialization = lim.GetSerialization(false, true);
                lim.GenerateStandardHashCodes(serialization, quote.HashCodeTypeVersion);                    

                // Offline: the quote's dirty bit is set to Unknown, then the line is saved locally
                // only.
                if (!appObject.NetworkIsAvailable)
                {
                    appObject.LocalDataAccess.UpdateQuoteDirtyBit(quote.QuotationID, LocalQuoteDirtyBit.Unknown); //Write to the offline_update_log

                    // The new quote cache is used only for non-manufacturers with data caching
                    // allowed and the local cache enabled.
                    bool useNewQuoteCache = !appObject.User.Manufacturer && appObject.AppConfig.AllowDataCaching && appObject.LocalDataAccess.QuoteCacheOptions.Enabled;
                    if (!appObject.LocalDataAccess.SaveLineToFileSystemForNonInvoicedCharge(quote, lim, useNewQuoteCache))
                    {
                        // There was a problem saving it back to the local db, so let the user know that 
                        // their changes could not be saved.
                        saveResultMessage = Strings.UnableToSaveChangesLocallyMessage;
                    }                            
                }
                else if (appObject.User.Manufacturer)
                {
                    // Manufacturers save straight through the remote SQL access; its result is not
                    // checked, so the success message stays.
                    appObject.RemoteDataAccessSQL.SaveLineLevelInstallationCharges(li.LineItemID, li.InstallationCharges, true, lim.LineItemMasterID,
                        lim.HashCode, quote.QuotationID);
                }
                else
                {
                    // Other users must hold the quote lock, and the lock reason must be QuoteSave
                    // or CachedQuote, before saving remotely; each other outcome only changes the
                    // message.
                    string Reason = string.Empty;
                    // Installation Charges - do a Best Effort to save installation charges to server
                    var oReturnCode = appObject.RemoteDataAccess.GetQuoteLock(quote.QuotationID, appObject.User.UserID, ref Reason);

                    if (oReturnCode == ReturnCodes.Success)
                    {
                        if (Reason == LockReason.QuoteSave.ToString() || Reason == LockReason.CachedQuote.ToString())
                        {
                            if (appObject.RemoteDataAccess.SaveLineLevelInstallationCharges(li.LineItemID, li.InstallationCharges, true, lim.LineItemMasterID,
                                                                          lim.HashCode, quote.QuotationID) != ReturnCodes.Success)
                            {
                                // There was a problem saving it back to the db, so let the user know that 
                                // their changes could not be saved.
                                saveResultMessage = Strings.ChangesCouldNotBeSavedToTheServerPleaseTryAgainLater;
                            }
                            // Always save locally for now. Maybe we should check the flag, like for serial numbers.
                            else
                            {
                                // The local copy is written only after a successful remote save.
                                bool useNewQuoteCache = !appObject.User.Manufacturer && appObject.AppConfig.AllowDataCaching && appObject.LocalDataAccess.QuoteCacheOptions.Enabled;
                                if (!appObject.LocalDataAccess.SaveLineToFileSystemForNonInvoicedCharge(quote, lim, useNewQuoteCache))
                                {
                                    // Even though we successfully saved to the server, there was a problem 
                                    // saving changes to this quote locally,  so the user may see unexpected
                                    // pricing until they reimport the quote from the server.

                                    // Regardless, we will treat this like an unsuccessful save.
                                    saveResultMessage = Strings.ChangesSavedToServerButUnableToSaveLocallyPleaseImportTheQuoteToGetTheChanges;
                                }
                            }

                            // The lock is released after the save attempt whether the remote or
                            // local save succeeded or not.
                            bool unused = false;
                            appObject.RemoteDataAccess.GetQuoteUnLock(quote.QuotationID, ref unused);
                        }
                        else // some other process locked the quote
                        {
                            saveResultMessage = Strings.UnableToObtainQuoteLockPleaseTryAgainLater;
                        }
                    }
                    else // unable to obtain a lock
                    {
                        saveResultMessage = Strings.UnableToObtainQuoteLockPleaseTryAgainLater;
                    }
                }

                // Every branch of the immediate-save path ends by showing one result message.
                ZALDETIABox.Show(saveResultMessage, Strings.InstallationChargesSave);
            }
            else //Any other condition (!allowSaveNonInvoiceable) we will treat as normal save operation
            {
                // Normal path: needs-integration flags are cleared and the caller is asked to mark
                // the quote dirty so it is saved in the usual way.
                li.InstallationCharges.RemoveNeedsIntegrationFlags();
                markQuoteDirty = true;
            }

            // The performance record needs dirty charges at assignment time and an existing
            // performance data object.
            if (performanceLog && AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.InstallationCharge, true, ConfiguratorTypes.ErrorCode,
                                                                                                         null, false, string.Empty, lim.BrandID);
            }

            // Any modification returns true, whichever save path ran and whatever message was
            // shown.
            return true;
        }

        // This LineItem is created only to import the default tax settings from the quote, for
        // Dealer pricing.
        public static clsLineItem CreateDummyLineItemForGlobalChangesInstallation(clsQuotation Quote)
        {
            // Tax1 and Tax2 come from the quote's preference properties, while Tax3 and Tax4 are
            // copied directly.
            return new clsLineItem
            {
                Tax1 = Quote.Tax1Preference,
                Tax2 = Quote.Tax2Preference,
                Tax3 = Quote.Tax3,
                Tax4 = Quote.Tax4
            };
        }

        /// <summary>
        /// Lazy iterator: it yields each (master, line) pair whose master and line both qualify,
        /// and it checks the quote only while it is being enumerated.
        /// </summary>
        public static IEnumerable<Tuple<clsLineItemMaster, clsLineItem>> GetCandidateLinesForGlobalChangesInstallation(clsQuotation Quote, clsApplicationConfiguration AppConfig)
        {
            foreach (clsLineItemMaster oLIM in Quote)
            {
                if (IsCandidateLIMForGlobalChangesInstallation(oLIM))
                {
                    foreach (clsLineItem oLI in oLIM)
                    {
                        if (IsCandidateLIForGlobalChangesInstallation(oLI, AppConfig))
                        {
                            yield return new Tuple<clsLineItemMaster, clsLineItem>(oLIM, oLI);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// A master qualifies when it has at least one line item, is not a contract adjustment, and
        /// is not a return; any NotInstallable line item disqualifies it.
        /// </summary>
        public static bool IsCandidateLIMForGlobalChangesInstallation(clsLineItemMaster LIM)
        {
            // we haven't yet determined if line item edits are allowed (during pushForcedInstallations),
            // so just handle this more simply...
            var isCandidateLIM = LIM.LineItems.Count > 0 && !LIM.ContractAdjustment && LIM.ReturnLIM == ReturnLIMTypes.None;

            if (isCandidateLIM && LIM.LineItems.OfType<clsLineItem>().Any(li => (li.Installable == Installable.NotInstallable)))
            {
                isCandidateLIM = false;
            }

            return isCandidateLIM;
        }

        /// <summary>
        /// The line check runs only when the master check has passed, which requires at least one
        /// entry in LineItems; it then tests only the first clsLineItem.
        /// </summary>
        public static bool IsCandidateLIMForGlobalChangesInstallationForTQForWindowsOS(clsLineItemMaster LIM, clsApplicationConfiguration AppConfig)
        {
            return IsCandidateLIMForGlobalChangesInstallation(LIM) &&
                IsCandidateLIForGlobalChangesInstallation(LIM.LineItems.OfType<clsLineItem>().First(), AppConfig);
        }

        /// <summary>
        /// Unapproved special-order units and special-order configurator lines are rejected.
        /// Otherwise every line qualifies, or only line number 0 when the configuration shows just
        /// the first line item.
        /// </summary>
        public static bool IsCandidateLIForGlobalChangesInstallation(clsLineItem LI, clsApplicationConfiguration AppConfig)
        {
            // Purpose of this function is to determine whether/when the edit button appears on LIs
            // Don't use this function to prevent a LI from seeing pushForcedInstallations - that function
            // handles all those restrictions within itself now.
            if (LI.SpecialOrderUnit && !LI.SpecialOrderApproval)
            {
                return false;
            }
            else if (LI.ConfiguratorType == ConfiguratorTypes.SpecialOrder)
            {
                return false;
            }
            else
            {
                if (!AppConfig.ShowFirstLIOnlyOnLIControl)
                    return true;
                else
                    return LI.Number == 0;
            }
        }

        #endregion
        #region Event Handlers

        /// <summary>
        /// Any selection change turns on row-click toggling in
        /// lvAvailableCriteria_MouseLeftButtonUp; nothing turns it off again.
        /// </summary>
        private void LvAvailableCriteria_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            inForm = true;
        }


        #endregion
    }
}
