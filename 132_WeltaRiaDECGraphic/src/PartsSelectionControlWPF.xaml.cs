/*
 * Code-behind for a WPF parts picker that lists parts, shows the selected part's details, prices
 * and image, and checks user-entered values before a part is accepted. Initialize must run first:
 * it stores the configuration and part list that every later handler reads, lays out the optional
 * fields, fills the list and selects the first item. Each selection change writes the entry fields
 * back into the previously selected part, shows the new part, and then raises PartSelected.
 * TrySetAcceptedPart runs the checks with message boxes; SetCustomerPrice runs the same checks
 * silently and prices the part through the CreateQuoteForCustomerPricing subscriber.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.PartsConfigurator.Data;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace WeltaRia.DECGraphic
{
    public partial class PartsSelectionControlWPF
    {
        #region Attributes

        /// <summary>
        /// Static, so one lock is shared by every instance; the constructor holds it only while
        /// InitializeComponent runs.
        /// </summary>
        private static object m_oLock = new object();

        /// <summary>
        /// Both properties are registered without metadata, so they read null until SetStyles
        /// assigns them, and ClearStyles sets them back to null.
        /// </summary>
        public static readonly DependencyProperty DataTextStyleProperty = DependencyProperty.Register("DataTextStyle", typeof(Style), typeof(PartsSelectionControlWPF));
        public static readonly DependencyProperty HeaderTextStyleProperty = DependencyProperty.Register("HeaderTextStyle", typeof(Style), typeof(PartsSelectionControlWPF));

        /// <summary>
        /// Items are added to lsvParts in this list's order, which lets the selection handler map
        /// lsvParts.SelectedIndex straight to an index in this list.
        /// </summary>
        private List<Part> m_lsParts = null;

        private CombinedProductSelectionAndDECConfiguration m_oConfiguration = null;
        /// <summary>
        /// Set in Initialize. It decides whether quantities are fetched, whether the quantity
        /// column stays in the list, and whether the detail label shows a real quantity.
        /// </summary>
        private bool m_bGetOnHandQuantity = false;

        /// <summary>
        /// The part whose values are in the detail and entry fields. UpdateSelectedPart and
        /// GetAcceptedPart write the entry field values into this object.
        /// </summary>
        private Part m_oSelectedPart = null;

        private bool m_bCalcCustPrice = false;
        /// <summary>
        /// Makes sure the list-price column is removed at most once per instance, even if
        /// Initialize runs again.
        /// </summary>
        private bool m_bListPriceColumnRemoved = false;

        #endregion Attributes

        #region Properties

        public int PKBrandID { get; private set; }

        public Part AcceptedPart { get; private set; }

        #endregion Properties

        #region Constructors

        public PartsSelectionControlWPF()
        {
            // The lock has no braces, so it covers only the InitializeComponent call that follows.
            lock(m_oLock)
            InitializeComponent();
        }

        #endregion Constructors

        #region Events

        /// <summary>
        /// A subscriber builds a quotation for the given part. SetCustomerPrice reads the customer
        /// price from the quote's first line item; with several subscribers, only the last one's
        /// return value is used.
        /// </summary>
        public delegate ZALDETIA.CommonLibrary.Quotation.clsQuotation CreateQuoteDelegate(Part Part);
        public event CreateQuoteDelegate CreateQuoteForCustomerPricing;
        public delegate void PartSelectedHandler();
        /// <summary>
        /// Raised after the new selection has been displayed, including when the selection is
        /// cleared.
        /// </summary>
        public event PartSelectedHandler PartSelected;
        public event RoutedEventHandler BackButtonClicked;

        #endregion Events

        #region Event Handlers

        /// <summary>
        /// Passes the original sender and event arguments to subscribers unchanged.
        /// </summary>
        private void butBack_Click(object sender, RoutedEventArgs e)
        {
            if (BackButtonClicked != null)
            {
                BackButtonClicked(sender, e);
            }
        }

        /// <summary>
        /// The order matters: the old part must take the text box values before DisplaySelectedPart
        /// overwrites those boxes with the new part's values, or edits to the old part would be
        /// lost. A SelectedIndex of -1 gives a null part, and DisplaySelectedPart then clears the
        /// fields.
        /// </summary>
        private void lsvParts_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (m_oSelectedPart != null)
            {
                UpdateSelectedPart();
            }

            m_oSelectedPart = (lsvParts.SelectedIndex < 0) ? null : m_lsParts[lsvParts.SelectedIndex];

            DisplaySelectedPart();

            if (PartSelected != null)
            {
                PartSelected();
            }
        }

        private void txtCutLength_TextChanged(object sender, System.EventArgs e)
        {
            // The price is recalculated live only under the AppliedFromCutLength option. Under the
            // other options the cut length does not change the displayed list price.
            if (m_oSelectedPart != null && m_oSelectedPart.AllowsCutLength &&
                m_oConfiguration.PartsAppConfigObject.CutLengthPriceDisplay == CutLengthPriceDisplayOption.AppliedFromCutLength)
            {
                string strNewPriceText = CalculateCutLengthPrice();
                // The label is assigned only when the text actually differs.
                if (strNewPriceText != lblPriceText.Content.ToString())
                {
                    lblPriceText.Content = strNewPriceText;
                }

                // Recalculated because the customer price depends on the cut length, which the
                // silent GetAcceptedPart call reads from this text box.
                SetCustomerPrice();
            }
        }

        #endregion Event Handlers

        #region Methods

        public void Initialize(CombinedProductSelectionAndDECConfiguration configuration, List<Part> parts, int brandID)
        {
            m_oConfiguration = configuration;
            m_lsParts = parts;
            PKBrandID = brandID;

            // The first optional row is 5. Each shown field takes the next row and collapsed
            // fields take none. For example, with quantity, installable and labor all shown they
            // land on rows 5, 6 and 7; with only labor shown it lands on 5.
            int iRow = 5;
            // All three must hold: the user is a manufacturer, an inventory connection string is
            // set, and that string passes the IsCalnovioEnvironment check.
            m_bGetOnHandQuantity = m_oConfiguration.User.Manufacturer &&
                                   !string.IsNullOrEmpty(m_oConfiguration.PartsAppConfigObject.InventoryConnectionString) &&
                                   ApplicationDatabaseSchema.IsCalnovioEnvironment(m_oConfiguration.PartsAppConfigObject.InventoryConnectionString);
            lblQtyOnHand.Visibility = lblQtyOnHandText.Visibility = m_bGetOnHandQuantity ? Visibility.Visible : Visibility.Collapsed;
            if (m_bGetOnHandQuantity)
            {
                Grid.SetRow(lblQtyOnHand, iRow);
                Grid.SetRow(lblQtyOnHandText, iRow);
                iRow++;
                // Quantities are fetched for every part before the list is filled below.
                SetPartsQuantityOnHand();
            }
            else
            {
                ListViewGrid.Columns.Remove(colPartQtyHnd);
            }

            // The installable box needs both the application-level allowance and the
            // configuration's own flag.
            bool bShowField = m_oConfiguration.PartsAppConfigObject.PartsLineAllowInstallableFlag && m_oConfiguration.PartsShowInstallableFlag;
            chkInstallable.Visibility = bShowField ? Visibility.Visible : Visibility.Collapsed;
            if (bShowField)
            {
                Grid.SetRow(chkInstallable, iRow);
                iRow++;
                chkInstallable.Content = m_oConfiguration.PartsAppConfigObject.PartsLineInstallableFlagName;
            }

            bShowField = m_oConfiguration.PartsAppConfigObject.PartsLineAllowLaborCharge;
            lblLaborCharge.Visibility = txtLaborCharge.Visibility = bShowField ? Visibility.Visible : Visibility.Collapsed;
            if (bShowField)
            {
                Grid.SetRow(lblLaborCharge, iRow);
                Grid.SetRow(txtLaborCharge, iRow);
                iRow++;
            }

            // When prices are hidden, both the detail label pair and the list's price column go
            // away.
            bShowField = !m_oConfiguration.PartsAppConfigObject.HidePrice;
            lblPrice.Visibility = lblPriceText.Visibility = bShowField ? Visibility.Visible : Visibility.Collapsed;
            if (!bShowField && !m_bListPriceColumnRemoved)
            {
                m_bListPriceColumnRemoved = true;
                ListViewGrid.Columns.Remove(colPartPrice);
            }

            m_bCalcCustPrice = m_oConfiguration.PartsAppConfigObject.ShowCustomerPricing;
            lblCustPrice.Visibility = lblCustPriceText.Visibility = m_bCalcCustPrice ? Visibility.Visible : Visibility.Collapsed;
            if (m_bCalcCustPrice)
            {
                // An empty configured field name falls back to the default caption.
                lblCustPrice.Content = (string.IsNullOrEmpty(m_oConfiguration.PartsAppConfigObject.CustomerPricingFieldName))
                                       ? "Customer price:" : m_oConfiguration.PartsAppConfigObject.CustomerPricingFieldName;
            }

            // Places the price and customer price rows for the visibility just set.
            // DisplaySelectedPart calls this again whenever the cut-length controls change
            // visibility.
            ComputeLeftHandSideFieldRowIndices();

            // If a part was selected, clearing raises SelectionChanged with index -1. The old part
            // then receives its pending edits and the detail fields are cleared.
            lsvParts.Items.Clear();
            foreach (Part part in m_lsParts)
            {
                // Each part gets its list price with no cut length. A null price shows as 0,
                // formatted as currency in the current culture and inserted into the resource
                // format string.
                part.FormattedPrice = string.Format(DecGraphicResources.Strings.PricingTabListPrice, part.CalculateListPrice().GetValueOrDefault().ToString("c"));
                lsvParts.Items.Add(part);
            }

            // Set the visibility of the Cut Length column
            Label lableCutLength = lblCutLength as Label;
            TextBox txtBoxCutLength = txtCutLength as TextBox;
            Label lableCutLengthUOM = lblCutLengthUOM as Label;
            // Hidden keeps the space in the layout but shows nothing, and Hidden does not count as
            // Visible for the row computation. DisplaySelectedPart later switches these controls
            // between Visible and Collapsed for the chosen part.
            lableCutLengthUOM.Visibility = lableCutLength.Visibility = txtBoxCutLength.Visibility = Visibility.Hidden;

            // Set focus to Navigate
            this.Focusable = true;
            this.Focus();

            gridPartsSelection.Focusable = true;
            gridPartsSelection.Focus();

            // The focus calls run in order, so the list ends up with keyboard focus.
            lsvParts.Focus();

            if (lsvParts.Items.Count > 0)
            {
                // Selecting index 0 raises SelectionChanged, which displays the first part. An
                // empty list leaves nothing selected.
                lsvParts.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// These rows start at 6 and cover cut length, list price, customer price and then
        /// description, skipping any that are not Visible. For example, with cut length collapsed
        /// and both prices shown: price is row 6, customer price row 7, description row 8.
        /// </summary>
        private void ComputeLeftHandSideFieldRowIndices()
        {
            int iRow = 6;
            if (lblCutLength.Visibility == Visibility.Visible)
            {
                Grid.SetRow(lblCutLength, iRow);
                Grid.SetRow(gridCutLength, iRow);
                iRow++;
            }
            if (lblPrice.Visibility == Visibility.Visible)
            {
                Grid.SetRow(lblPrice, iRow);
                Grid.SetRow(lblPriceText, iRow);
                iRow++;
            }
            if (lblCustPrice.Visibility == Visibility.Visible)
            {
                Grid.SetRow(lblCustPrice, iRow);
                Grid.SetRow(lblCustPriceText, iRow);
                iRow++;
            }

            Grid.SetRow(lblDescription, iRow);
            Grid.SetRow(lblDescriptionText, iRow);

            iRow += 2;
        }

        /// <summary>
        /// AcceptedPart is reset first, so a failed check leaves it null. Message boxes explain
        /// each failure.
        /// </summary>
        public bool TrySetAcceptedPart()
        {
            AcceptedPart = null;

            Part acceptedPart;
            if (GetAcceptedPart(out acceptedPart, true))
            {
                AcceptedPart = acceptedPart;
            }

            return AcceptedPart != null;
        }

        /// <summary>
        /// Checks run in a fixed order: a part is selected, then cut length, then labor charge,
        /// then the installable box. The first failure returns false. Values that passed are
        /// already written to the selected part and stay there if a later check fails. With
        /// DisplayErrorMessages false, nothing is shown; SetCustomerPrice calls it this way.
        /// </summary>
        private bool GetAcceptedPart(out Part part, bool DisplayErrorMessages)
        {
            part = null;

            if (m_oSelectedPart == null)
            {
                if (DisplayErrorMessages)
                {
                    MessageBox.Show(DecGraphicResources.Strings.SelectAPartBeforeAccepting);
                }

                return false;
            }

            // If part allows cutlength make sure the cut length is valid
            if (m_oSelectedPart.AllowsCutLength)
            {
                // Starts at -1 so a failed conversion falls through to the <= 0 check. For
                // example, "abc" throws, the exception is swallowed, -1 remains and the text is
                // rejected; "0" is rejected the same way.
                float CutLength = -1;

                // Get the value for the cutlength.
                string strCutLength = txtCutLength.Text.Trim();

                // If there is nothing for cut length then do not save
                if (strCutLength.Length == 0)
                {
                    if (DisplayErrorMessages)
                    {
                        MessageBox.Show(DecGraphicResources.Strings.EnterACutLength);
                    }

                    return false;
                }
                else
                {
                    // convert the string to a single
                    try
                    {
                        // Convert.ToSingle parses with the current culture's number format.
                        CutLength = Convert.ToSingle(strCutLength);
                    }
                    catch
                    {
                        // Do nothing
                    }

                    if (CutLength <= 0)
                    {
                        if (DisplayErrorMessages)
                        {
                            MessageBox.Show(DecGraphicResources.Strings.TheCutLengthIsNotProperlyFormattedEnterAPositiveNumber);
                        }

                        return false;
                    }

                    // If there is a stock length restriction, make sure that has not been exceeded
                    if (m_oSelectedPart.StockLength != null)
                    {
                        // StockLength is nullable, so this is a lifted comparison. With a stock
                        // length of 120 and a cut length of 150, the message shows 120, then the
                        // cut-length unit if one is set, then the request for a lower number.
                        if (CutLength > m_oSelectedPart.StockLength && m_oSelectedPart.StockLength != null)
                        {
                            if (DisplayErrorMessages)
                            {
                                MessageBox.Show(DecGraphicResources.Strings.TheEnteredCutLengthExceedsTheStockLengthOf + m_oSelectedPart.StockLength.ToString() + (m_oSelectedPart.CutLengthUnitOfMeasure == null ? "." : " " + m_oSelectedPart.CutLengthUnitOfMeasure + ".") + " Enter a lower number.");
                            }

                            return false;
                        }
                    }

                    // Make sure to update the cut length on the part.
                    m_oSelectedPart.CutLength = CutLength;
                }
            }

            // Checked only when the field is shown. An empty box fails TryParse, so a blank labor
            // charge blocks acceptance.
            if (txtLaborCharge.Visibility == Visibility.Visible)
            {
                double dblLaborCharge = 0;
                if (!double.TryParse(txtLaborCharge.Text.Trim(), out dblLaborCharge))
                {
                    if (DisplayErrorMessages)
                    {
                        MessageBox.Show(DecGraphicResources.Strings.TheLaborChargeIsNotProperlyFormattedEnterANumber);
                    }

                    return false;
                }

                m_oSelectedPart.LaborCharge = dblLaborCharge;
            }

            if (chkInstallable.Visibility == Visibility.Visible)
            {
                // An indeterminate (null) check state counts as No.
                m_oSelectedPart.Installable = (chkInstallable.IsChecked ?? false) ? ZALDETIA.CommonLibrary.Quotation.Installable.Yes : ZALDETIA.CommonLibrary.Quotation.Installable.No;
            }

            part = m_oSelectedPart;
            return true;
        }

        /// <summary>
        /// Each style is looked up by target kind and name in the given dictionary through
        /// UIHelper. All field-name labels share one style, and all field-data labels share
        /// another.
        /// </summary>
        public void SetStyles(ResourceDictionary Styles)
        {
            lsvParts.Style = UIHelper.GetStyle(StyleTarget.List, "PartsList", Styles);
            DataTextStyle = UIHelper.GetStyle(StyleTarget.Text, "PartsTextData", Styles);
            HeaderTextStyle = UIHelper.GetStyle(StyleTarget.Text, "PartsTextHeader", Styles);
            lsvParts.ItemContainerStyle = UIHelper.GetStyle(StyleTarget.ListItem, "PartsDetailItems", Styles);
            ListViewGrid.ColumnHeaderContainerStyle = UIHelper.GetStyle(StyleTarget.ListColumn, "PartsDetail", Styles);

            txtSelectedPart.Style = UIHelper.GetStyle(StyleTarget.Text, "SelectedPart", Styles);
            grpPartData.Style = UIHelper.GetStyle(StyleTarget.GroupBox, "PartsData", Styles);

            butBackParts.Style = UIHelper.GetStyle(StyleTarget.Button, "Back", Styles);

            Style oFieldNameStyle = UIHelper.GetStyle(StyleTarget.Label, "PartsFieldName", Styles);
            lblPartNumber.Style = oFieldNameStyle;
            lblBrand.Style = oFieldNameStyle;
            lblAvailDate.Style = oFieldNameStyle;
            lblCatalog.Style = oFieldNameStyle;
            lblEndMfgDate.Style = oFieldNameStyle;
            lblProduct.Style = oFieldNameStyle;
            lblObsoleteDate.Style = oFieldNameStyle;
            lblStyleShape.Style = oFieldNameStyle;
            lblReplacementCode.Style = oFieldNameStyle;
            lblUOM.Style = oFieldNameStyle;
            lblQtyOnHand.Style = oFieldNameStyle;
            lblPrice.Style = oFieldNameStyle;
            lblCustPrice.Style = oFieldNameStyle;
            lblDescription.Style = oFieldNameStyle;
            lblCutLength.Style = oFieldNameStyle;
            lblLaborCharge.Style = oFieldNameStyle;

            Style oFieldDataStyle = UIHelper.GetStyle(StyleTarget.Label, "PartsFieldData", Styles);
            lblPartNumberText.Style = oFieldDataStyle;
            lblBrandText.Style = oFieldDataStyle;
            lblAvailDateText.Style = oFieldDataStyle;
            lblCatalogText.Style = oFieldDataStyle;
            lblEndMfgDateText.Style = oFieldDataStyle;
            lblProductText.Style = oFieldDataStyle;
            lblObsoleteDateText.Style = oFieldDataStyle;
            lblStyleShapeText.Style = oFieldDataStyle;
            lblReplacementCodeText.Style = oFieldDataStyle;
            lblUOMText.Style = oFieldDataStyle;
            lblQtyOnHandText.Style = oFieldDataStyle;
            lblPriceText.Style = oFieldDataStyle;
            lblCustPriceText.Style = oFieldDataStyle;
            lblDescriptionText.Style = oFieldDataStyle;

            txtCutLength.Style = UIHelper.GetStyle(StyleTarget.TextBox, "CutLength", Styles);
            lblCutLengthUOM.Style = UIHelper.GetStyle(StyleTarget.Label, "CutLengthUOM", Styles);
            txtLaborCharge.Style = UIHelper.GetStyle(StyleTarget.TextBox, "LaborCharge", Styles);
            chkInstallable.Style = UIHelper.GetStyle(StyleTarget.CheckBox, "Installable", Styles);

            imgPart.Style = UIHelper.GetStyle(StyleTarget.Image, "SelectedPart", Styles);
        }

        /// <summary>
        /// Undoes SetStyles by setting every style it assigns back to null, including the two
        /// dependency properties.
        /// </summary>
        public void ClearStyles()
        {
            lsvParts.Style = null;
            DataTextStyle = null;
            HeaderTextStyle = null;
            lsvParts.ItemContainerStyle = null;
            ListViewGrid.ColumnHeaderContainerStyle = null;

            txtSelectedPart.Style = null;
            grpPartData.Style = null;

            butBackParts.Style = null;

            lblPartNumber.Style = null;
            lblBrand.Style = null;
            lblAvailDate.Style = null;
            lblCatalog.Style = null;
            lblEndMfgDate.Style = null;
            lblProduct.Style = null;
            lblObsoleteDate.Style = null;
            lblStyleShape.Style = null;
            lblReplacementCode.Style = null;
            lblUOM.Style = null;
            lblQtyOnHand.Style = null;
            lblPrice.Style = null;
            lblCustPrice.Style = null;
            lblDescription.Style = null;
            lblCutLength.Style = null;
            lblLaborCharge.Style = null;

            lblPartNumberText.Style = null;
            lblBrandText.Style = null;
            lblAvailDateText.Style = null;
            lblCatalogText.Style = null;
            lblEndMfgDateText.Style = null;
            lblProductText.Style = null;
            lblObsoleteDateText.Style = null;
            lblStyleShapeText.Style = null;
            lblReplacementCodeText.Style = null;
            lblUOMText.Style = null;
            lblQtyOnHandText.Style = null;
            lblPriceText.Style = null;
            lblCustPriceText.Style = null;
            lblDescriptionText.Style = null;
            txtCutLength.Style = null;
            lblCutLengthUOM.Style = null;
            txtLaborCharge.Style = null;
            chkInstallable.Style = null;
            imgPart.Style = null;
        }

        /// <summary>
        /// CLR wrapper over the dependency property, so the value can take part in WPF binding and
        /// styling.
        /// </summary>
        public Style DataTextStyle
        {
            get { return (Style)GetValue(DataTextStyleProperty); }
            set { SetValue(DataTextStyleProperty, value); }
        }

        public Style HeaderTextStyle
        {
            get { return (Style)GetValue(HeaderTextStyleProperty); }
            set { SetValue(HeaderTextStyleProperty, value); }
        }

        /// <summary>
        /// Empty or unparsable text gives a cut length of 0, and a null price result shows as 0 in
        /// currency. The length check runs before trimming, so text of only spaces becomes "" after
        /// trimming, fails conversion and also gives 0. Callers must ensure m_oSelectedPart is not
        /// null.
        /// </summary>
        private string CalculateCutLengthPrice()
        {
            float CutLength = 0;
            if (txtCutLength.Text.Length > 0)
            {
                try
                {
                    CutLength = Convert.ToSingle(txtCutLength.Text.Trim());
                }
                catch
                {
                }
            }

            return m_oSelectedPart.CalculateListPrice(CutLength).GetValueOrDefault().ToString("c");
        }

        /// <summary>
        /// Clears the displayed values and the image but leaves each control's visibility as it is.
        /// </summary>
        private void ClearPartData()
        {
            lblAvailDateText.Content = string.Empty;
            lblBrandText.Content = string.Empty;
            lblCatalogText.Content = string.Empty;
            lblCustPriceText.Content = string.Empty;
            lblDescriptionText.Content = string.Empty;
            lblEndMfgDateText.Content = string.Empty;
            lblObsoleteDateText.Content = string.Empty;
            lblPartNumberText.Content = string.Empty;
            lblPriceText.Content = string.Empty;
            lblProductText.Content = string.Empty;
            lblQtyOnHandText.Content = string.Empty;
            lblReplacementCodeText.Content = string.Empty;
            lblStyleShapeText.Content = string.Empty;
            lblUOMText.Content = string.Empty;
            txtCutLength.Text = string.Empty;
            txtLaborCharge.Text = string.Empty;

            imgPart.Source = null;
        }

        /// <summary>
        /// Fills the detail fields from the selected part, shows or collapses the cut-length
        /// controls, and recomputes the row layout. It then builds the list price and customer
        /// price and loads the part's image. A null selection only clears the fields.
        /// </summary>
        private void DisplaySelectedPart()
        {
            if (m_oSelectedPart == null)
            {
                ClearPartData();
                return;
            }

            lblPartNumberText.Content = m_oSelectedPart.PartNumber;
            lblDescriptionText.Content = m_oSelectedPart.Description;
            lblUOMText.Content = m_oSelectedPart.UnitOfMeasure;
            lblBrandText.Content = m_oSelectedPart.Brand;
            lblCatalogText.Content = m_oSelectedPart.Catalog;
            lblProductText.Content = m_oSelectedPart.Product;
            lblStyleShapeText.Content = m_oSelectedPart.StyleShape;
            lblReplacementCodeText.Content = m_oSelectedPart.ReplacementItemMasterCode;
            // DateTime.MinValue for the available date, and DateTime.MaxValue for the
            // end-of-manufacture and obsolete dates, mean no date and show as empty.
            lblAvailDateText.Content = (m_oSelectedPart.AvailableDate == DateTime.MinValue) ? string.Empty : m_oSelectedPart.AvailableDate.ToShortDateString();
            lblEndMfgDateText.Content = (m_oSelectedPart.EndManufactureDate == DateTime.MaxValue) ? string.Empty : m_oSelectedPart.EndManufactureDate.ToShortDateString();
            lblObsoleteDateText.Content = (m_oSelectedPart.ObsoleteDate == DateTime.MaxValue) ? string.Empty : m_oSelectedPart.ObsoleteDate.ToShortDateString();
            
            if (m_oSelectedPart.AllowsCutLength)
            {
                lblCutLengthUOM.Content = m_oSelectedPart.CutLengthUnitOfMeasure;
                lblCutLength.Visibility = txtCutLength.Visibility = lblCutLengthUOM.Visibility = Visibility.Visible;
                txtCutLength.Text = m_oSelectedPart.CutLength.ToString();
            }
            else
            {
                lblCutLengthUOM.Content = string.Empty;
                lblCutLength.Visibility = txtCutLength.Visibility = lblCutLengthUOM.Visibility = Visibility.Collapsed;
                txtCutLength.Clear();
            }

            // Rows must be recomputed here because the cut-length row has just been shown or
            // collapsed.
            ComputeLeftHandSideFieldRowIndices();

            // "XX" is shown when quantities were not fetched; in that case the quantity label is
            // collapsed by Initialize.
            lblQtyOnHandText.Content = m_bGetOnHandQuantity ? m_oSelectedPart.OnHandQuantity.ToString() : "XX";

            // Configurable parts show a fixed word. Cut-length parts follow the configured display
            // option. Other parts show the per-unit price plus the adder; for example, 2.50 plus
            // 10.00 shows as $12.50 in a US culture.
            if (m_oSelectedPart.Configurable)
            {
                lblPriceText.Content = "Configurable";
            }
            else if (m_oSelectedPart.AllowsCutLength)
            {
                string strListPriceText;
                switch (m_oConfiguration.PartsAppConfigObject.CutLengthPriceDisplay)
                {
                    case CutLengthPriceDisplayOption.SeparateFromCutLength:
                        // For example, a per-unit price of 2.5 with pricing by cut length in "ft"
                        // and an adder of 10 gives "$2.50 per ft, plus $10.00" in a US culture.
                        strListPriceText = m_oSelectedPart.ListPricePerUnit.ToString("c");
                        if (m_oSelectedPart.PricingUnitOfMeasureSource == PartUnitOfMeasureSource.CutLength)
                        {
                            if (m_oSelectedPart.CutLengthUnitOfMeasure == null)
                            {
                                strListPriceText += " per unit length";
                            }
                            else
                            {
                                strListPriceText += " per " + m_oSelectedPart.CutLengthUnitOfMeasure;
                            }
                        }
                        
                        if (m_oSelectedPart.ListPriceAdder > 0)
                        {
                            strListPriceText += ", plus " + m_oSelectedPart.ListPriceAdder.ToString("c");
                        }
                        break;

                    case CutLengthPriceDisplayOption.AppliedFromCutLength:
                        strListPriceText = CalculateCutLengthPrice();
                        break;

                    // Any option other than the two handled above shows this fixed text.
                    default:
                        strListPriceText = "Depends on cut length";
                        break;
                }

                lblPriceText.Content = strListPriceText;
            }
            else
            {
                float price = m_oSelectedPart.ListPricePerUnit + m_oSelectedPart.ListPriceAdder;
                lblPriceText.Content = price.ToString("c");
            }

            // Runs after the list price so both prices reflect the newly shown part.
            SetCustomerPrice();
            
            // display image for selected part (if any)
            string pathToCurrentBrandImages = m_oConfiguration.PartsDA.GetPKBrandName(m_oSelectedPart.BrandID, m_oSelectedPart.AdditionalDatabaseID);
            string imagesPath = !string.IsNullOrEmpty(pathToCurrentBrandImages)
                                ? m_oConfiguration.PartsImagesPath.Replace("Images\\", pathToCurrentBrandImages + "Images\\")
                                : m_oConfiguration.PartsImagesPath;
            string filename = string.Empty;
            
            // use the svg filename if available and
            // not an "svg" or "svgz" file because those are just the text of the drawings
            if (!string.IsNullOrEmpty(m_oSelectedPart.ImageFileNameSVG) &&
                !m_oSelectedPart.ImageFileNameSVG.EndsWith("SVGZ", StringComparison.OrdinalIgnoreCase) &&
                !m_oSelectedPart.ImageFileNameSVG.EndsWith("SVG", StringComparison.OrdinalIgnoreCase))
            {
                filename = imagesPath + m_oSelectedPart.ImageFileNameSVG;
            }
            else if (!string.IsNullOrEmpty(m_oSelectedPart.ImageFileNamePNG))
            {
                filename = imagesPath + m_oSelectedPart.ImageFileNamePNG;
            }

            // The image shows only if the file exists and converts to an ImageSource; otherwise it
            // is hidden.
            if (!string.IsNullOrEmpty(filename) && (System.IO.File.Exists(filename) == true))
            {
                imgPart.Visibility = Visibility.Visible;
                try
                {
                    imgPart.Source = new ImageSourceConverter().ConvertFromString(filename) as ImageSource;
                }
                catch
                {
                    imgPart.Visibility = Visibility.Hidden;
                }
            }
            else
            {
                imgPart.Visibility = Visibility.Hidden;
            }
        }

        /// <summary>
        /// Runs only when customer pricing is on, and needs a non-null selected part; both callers
        /// check this first. If the silent checks fail, or there is no subscriber, no usable quote
        /// or no ProgrammingPoints, the configured invalid-price message is shown.
        /// </summary>
        private void SetCustomerPrice()
        {
            if (m_bCalcCustPrice)
            {
                if (m_oSelectedPart.Configurable)
                {
                    lblCustPriceText.Content = "Configurable";
                }
                else
                {
                    Part myPart = null;

                    if (GetAcceptedPart(out myPart, false) && CreateQuoteForCustomerPricing != null)
                    {
                        // The part passed is m_oSelectedPart itself, which the silent checks have
                        // just updated from the entry fields.
                        ZALDETIA.CommonLibrary.Quotation.clsQuotation createdQuote = CreateQuoteForCustomerPricing(myPart);
                        if (createdQuote != null && createdQuote.LineItemMasters != null && createdQuote.LineItemMasters.Count > 0 && m_oConfiguration.ProgrammingPoints != null)
                        {
                            // ProgrammingPoints adjusts the quote before the price is read from
                            // it.
                            m_oConfiguration.ProgrammingPoints.UpdateCustomerPriceForConfigurator(new UpdateCustomerPriceForConfiguratorParameters(createdQuote, m_oConfiguration.CenterpointApplicationObject));

                            // Reads the first line item of the first line-item master, cast to
                            // clsLineItem.
                            double calculatedValue = ((ZALDETIA.CommonLibrary.Quotation.clsLineItem)createdQuote.LineItemMasters[0].LineItems[0]).CustomerPrice;
                            // Out-of-range values show the invalid message. For example, with
                            // limits 0 and 10000, a value of 12000 shows the message and 500 shows
                            // "$500.00".
                            lblCustPriceText.Content = (calculatedValue < m_oConfiguration.PartsAppConfigObject.CustomerPricingMinValue ||
                                                        calculatedValue > m_oConfiguration.PartsAppConfigObject.CustomerPricingMaxValue)
                                                       ? m_oConfiguration.PartsAppConfigObject.InvalidCustomerPriceMessage : calculatedValue.ToString("c");
                        }
                        else
                        {
                            lblCustPriceText.Content = m_oConfiguration.PartsAppConfigObject.InvalidCustomerPriceMessage;
                        }
                    }
                    else
                    {
                        lblCustPriceText.Content = m_oConfiguration.PartsAppConfigObject.InvalidCustomerPriceMessage;
                    }
                }
            }
        }
        
        /// <summary>
        /// One data access object, built from the inventory connection string, is used for all
        /// parts. DisplaySelectedPart later shows each part's OnHandQuantity.
        /// </summary>
        private
        void SetPartsQuantityOnHand()
        {
            if (m_bGetOnHandQuantity)
            {
                ApplicationRemoteDataAccess appData = new ApplicationRemoteDataAccess(m_oConfiguration.PartsAppConfigObject.InventoryConnectionString);
                foreach (Part part in m_lsParts)
                {
                    appData.GetOnHandQuantity(part);
                }
            }
        }

        // Updates the internal selected part if changes were made to the selected item.  Only changes value if entry fields were available to edit the data.
        private void UpdateSelectedPart()
        {
            // Check CutLength
            float fltCutLength;
            // Unlike GetAcceptedPart, unparsable text is ignored here and the part keeps its
            // earlier value. Fields that are not Visible are never written.
            if (txtCutLength.Visibility == Visibility.Visible)
            {
                if (float.TryParse(txtCutLength.Text.Trim(), out fltCutLength))
                {
                    m_oSelectedPart.CutLength = fltCutLength;
                }
            }

            // Check Labor Charge
            double lbrCharge;
            if (txtLaborCharge.Visibility == Visibility.Visible)
            {
                if (double.TryParse(txtLaborCharge.Text.Trim(), out lbrCharge))
                {
                    m_oSelectedPart.LaborCharge = lbrCharge;
                }
            }

            if (chkInstallable.Visibility == Visibility.Visible)
            {
                // Same mapping as in GetAcceptedPart: unchecked or null counts as No.
                m_oSelectedPart.Installable = (chkInstallable.IsChecked ?? false) ? ZALDETIA.CommonLibrary.Quotation.Installable.Yes : ZALDETIA.CommonLibrary.Quotation.Installable.No;
            }
        }

        /// <summary>
        /// The sender is cast to TextBlock before the tooltip is passed to UIHelper, so this
        /// handler must only be attached to TextBlocks.
        /// </summary>
        private void lvDetailText_ToolTipOpening(object sender, ToolTipEventArgs e)
        {
            UIHelper.TextBlock_ToolTipOpening((TextBlock)sender, e);
        }

        #endregion Methods
    }
}
