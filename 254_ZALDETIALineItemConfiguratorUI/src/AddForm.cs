/*
 * Edits a single custom line item held in a caller-supplied line item master. The constructor
 * copies the caller's settings into fields, fills the product code list, loads the existing line
 * item or new-line defaults, hides unused fields and moves the remaining controls up, and chooses
 * a flat or multi-level BOM control as oBom. While the user types, key handlers filter the numeric
 * boxes, and text-change handlers recompute the dealer price from a discount. OK runs ValidData
 * and then SaveData, which writes the fields, the BOM XML and its hash back into the master.
 * bLoading stays true during setup so programmatic edits don't trigger the discount logic.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;


namespace ZALDETIA.LineItemConfigurator.UI
{
    public partial class AddForm : Form
    {
        /// <summary>
        /// Tells UpdateDealerPriceFromDiscount which edit triggered it. That changes whether the
        /// default discount applies when the product code has no discount of its own.
        /// </summary>
        private enum DealerPriceChangeSource
        {
            ManufacturerPriceChanged,
            ProductCodeChanged
        }

        #region Private Data Members

        /// <summary>
        /// Wires the form's help button to a topic in the help file named below; set up in the
        /// constructor.
        /// </summary>
        HelpProvider hpHelpProvider = null;
        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/Custom_Line_Item_Configurator/Custom_Line_Item_Configurator.htm";

        /// <summary>
        /// Master supplied by the caller; SaveData writes the edited values back into it, and its
        /// first line item is the one edited.
        /// </summary>
        clsLineItemMaster oLineItemMaster;
        bool bLeadTimeVisible = false;
        bool m_DescriptionVisible = true;
        bool m_BOMVisible = true;
        bool m_MfgPriceVisible = false;
        bool m_MfgCostVisible = false;
        bool m_bAllowNegativePrices = false;
        bool m_bHideProductCode = false;
        /// <summary>
        /// Copied onto both the master and the line item in SaveData.
        /// </summary>
        Guid gConfiguratorID;
        Guid gConfiguratorVersion;
        /// <summary>
        /// When true, the product code combo becomes a DropDownList, so only listed codes can be
        /// chosen and a stored code not in the list is not written into the text.
        /// </summary>
        bool bAllowPickListOnly = false;
        /// <summary>
        /// Lead time text from the caller; applied to an existing line item only when the form is
        /// not opened for edit.
        /// </summary>
        string sLeadTimeValue;
        /// <summary>
        /// Written to the line item's Number on save.
        /// </summary>
        int m_iNextMinorLineNumber = 0;
        private const string csProductCodesFileName = "ProductCodes.xml";
        string sAppPath;
        /// <summary>
        /// The active BOM control, either the flat one or the multi-level one, chosen in the
        /// constructor; loading, validating and generating BOM XML all go through it.
        /// </summary>
        IBom oBom;
        bool m_bMultiLevelBOM = false;
        bool m_DisallowNegativeQuantity = false;
        bool m_bManufacturer=false;
        /// <summary>
        /// True for the whole constructor body so the TextChanged and SelectedIndexChanged handlers
        /// ignore values set by code.
        /// </summary>
        private bool bLoading;
        private bool m_bKeepOverriddenCustomerPricing;
        /// <summary>
        /// Discount used to derive the dealer price from the manufacturer price when the product
        /// code has no discount of its own.
        /// </summary>
        clsNamefValue m_oDefaultDiscountToApply;
        /// <summary>
        /// Product codes offered in the combo; when null, LoadProductCodes tries to read them from
        /// the XML file next to the assembly.
        /// </summary>
        CustomLineProductCodeList m_oCustomLineProductCodes;
        /// <summary>
        /// Set only while UpdateDealerPriceFromDiscount writes the dealer price box, so
        /// textDealerPrice_TextChanged can tell that write apart from user typing.
        /// </summary>
        bool m_bSystemMakingChanges;
        /// <summary>
        /// True while the dealer price was last set by the system. Any user edit of the dealer box
        /// clears it, and then a product code change no longer falls back to the default discount.
        /// </summary>
        bool m_bUsesSystemSetDealerPrice;
        bool m_bUseLineItemDescriptionInTemplate;
        private bool m_bIsDealerQuoteLine;
        private DataAccess m_oDataAccess;
        private clsQuotation m_oQuote;

        #endregion

        #region Public Methods

        /// <summary>
        /// Builds the dialog from a long list of caller flags. Fields are filled first, then the
        /// BOM control is initialized, then product codes are loaded, then the line item or new
        /// defaults are loaded, and only after that are rows hidden and controls moved. bLoading
        /// brackets all of it, so change handlers only start acting once the form is fully set up.
        /// </summary>
        public AddForm(clsApplicationObject appObject, clsLineItemMaster LineItemMaster, bool LeadTimeVisible, Guid ConfiguratorID, Guid ConfiguratorVersion, bool MultiLevelBom, bool ReadOnly, bool AllowPickListOnly, string leadTimeValue, bool isEdit, int NextMinorLineNumber, bool DisallowNegativeQuantity, bool DescriptionVisible, bool BOMVisible, bool MfgPriceVisible, bool MfgCostVisible, bool Manufacturer, bool AllowNegativePrices, bool IsDealerQuoteLine, bool HideProductCode, clsNamefValue DefaultDiscountToApply, string ManufacturerPriceName, string DealerPriceName, bool ShowDealerPrice, bool UseLineItemDescriptionInTemplate, bool KeepOverriddenCustomerPricing, CustomLineProductCodeList CustomLineProductCodes, Icon FormIcon, bool CustomLineAllowInstallableFlag, string CustomLineInstallableFlagName, bool CustomLineAllowLaborCharge, bool CustomLineShowInstallableFlag, DataAccess dataAccess, clsQuotation Quote)
        {
            // Must run first; every control used below is created here.
            InitializeComponent();

            // If help availble Initialize HelpProvider object.
            hpHelpProvider = new HelpProvider();
            // Shows the title-bar help button; the provider opens the configured topic when it is
            // pressed.
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Set before any control text or selection changes below, so
            // UpdateDealerPriceFromDiscount returns early during setup.
            bLoading = true;
            // The assembly's directory is where LoadProductCodes looks for the product code file.
            sAppPath = typeof(AddForm).Assembly.Location;
            sAppPath = System.IO.Path.GetDirectoryName(sAppPath);
            oLineItemMaster = LineItemMaster;
            m_oQuote = Quote;
            bLeadTimeVisible = LeadTimeVisible;
            gConfiguratorID = ConfiguratorID;
            gConfiguratorVersion = ConfiguratorVersion;
            m_bIsDealerQuoteLine = IsDealerQuoteLine;
            bAllowPickListOnly = AllowPickListOnly;
            sLeadTimeValue = leadTimeValue;
            m_iNextMinorLineNumber = NextMinorLineNumber;
            m_DisallowNegativeQuantity = DisallowNegativeQuantity;
            m_DescriptionVisible = DescriptionVisible;
            m_BOMVisible = BOMVisible;
            m_MfgPriceVisible = MfgPriceVisible;
            m_MfgCostVisible = MfgCostVisible;
            m_bManufacturer = Manufacturer;
            m_bAllowNegativePrices = AllowNegativePrices;
            m_bHideProductCode = HideProductCode;
            m_oDefaultDiscountToApply = DefaultDiscountToApply;
            m_oCustomLineProductCodes = CustomLineProductCodes;
            m_bMultiLevelBOM = MultiLevelBom;
            m_bKeepOverriddenCustomerPricing = KeepOverriddenCustomerPricing;
            m_oDataAccess = dataAccess;
            m_bUseLineItemDescriptionInTemplate = UseLineItemDescriptionInTemplate;
            // Lets the multi-level BOM control push a description into the description box;
            // removed again in Dispose.
            multiLevelBomControl1.SetDescription += DoSetDescription;
            // Labor charge row is shown only when the caller allows it.
            txtLaborCharge.Visible = lblLaborCharge.Visible = CustomLineAllowLaborCharge;
            // The installable checkbox needs both flags; its caption comes from the caller.
            chkInstallable.Visible = CustomLineAllowInstallableFlag && CustomLineShowInstallableFlag;
            chkInstallable.Text = CustomLineInstallableFlagName;

            if (FormIcon != null)
            {
                Icon = FormIcon;
            }

            // Read-only mode disables OK, so SaveData can never run and the master is left
            // untouched.
            if (ReadOnly)
                butOK.Enabled = false;

            // Only the chosen BOM control is initialized and stored in oBom; the other stays
            // hidden and unused.
            if (MultiLevelBom)
            {
                flatBomControl1.Visible = false;
                multiLevelBomControl1.Visible = true;
                multiLevelBomControl1.Initialize(appObject, oLineItemMaster, m_bManufacturer, m_bUseLineItemDescriptionInTemplate);
                oBom = multiLevelBomControl1;
            }
            else
            {
                flatBomControl1.Visible = true;
                multiLevelBomControl1.Visible = false;
                flatBomControl1.Initialize(appObject, oLineItemMaster, m_bManufacturer, m_bUseLineItemDescriptionInTemplate);
                oBom = flatBomControl1;
            }

            // Row pitch of the field column, taken as the gap between the product code label and
            // the quantity label. Each hidden row moves the rows below it up by this amount, and
            // iAdjustments counts the hidden rows for the later shift of the lower controls.
            // Example: pitch 26 with product code and manufacturer price hidden gives iAdjustments
            // 2, a 52-pixel shift.
            int iAdjustments = 0, iVerticalAdjustmentDistance = lblQuantity.Top - lblProdCode.Top;

            if (!m_bHideProductCode)
            {
                // Fills the combo before any selection or edit-mode load, because
                // SelectProductCode searches its items.
                LoadProductCodes();

                // With codes, the combo is an editable drop-down with the first code selected;
                // with none, it is a plain text box for free entry.
                if (comboProductCode.Items.Count > 0)
                {
                    comboProductCode.DropDownStyle = ComboBoxStyle.DropDown;
                    comboProductCode.SelectedIndex = 0;
                }
                else
                {
                    comboProductCode.DropDownStyle = ComboBoxStyle.Simple;
                }

                // Pick-list-only overrides the style chosen just above.
                if (bAllowPickListOnly) comboProductCode.DropDownStyle = ComboBoxStyle.DropDownList;
            }
            else
            {
                // Hiding the product code row moves every field row below it up by one pitch.
                lblProdCode.Visible = false;
                comboProductCode.Visible = false;
                iAdjustments++;
                // Line up the controls after the one that were hidden 
                lblLeadTime.Top -= iVerticalAdjustmentDistance;
                textLeadTime.Top -= iVerticalAdjustmentDistance;
                lblMfgCost.Top -= iVerticalAdjustmentDistance;
                textCost.Top -= iVerticalAdjustmentDistance;
                lblDealerPrice.Top -= iVerticalAdjustmentDistance;
                textDealerPrice.Top -= iVerticalAdjustmentDistance;
                lblMfgPrice.Top -= iVerticalAdjustmentDistance;
                textManufacturerPrice.Top -= iVerticalAdjustmentDistance;
                lblQuantity.Top -= iVerticalAdjustmentDistance;
                textQuantity.Top -= iVerticalAdjustmentDistance;
            }


            // A hidden lead time defaults to 0 for new lines. In edit mode the item's own lead
            // time overwrites it further down.
            if (!bLeadTimeVisible)
            {
                lblLeadTime.Visible = false;
                textLeadTime.Visible = false;
                textLeadTime.Text = "0";
                iAdjustments++;
            }

            // A master that already holds a line item means editing; the form always works with
            // LineItems[0].
            if (LineItemMaster.LineItemCount() > 0) //Edit Form
            {
                clsLineItem oLineItem = (clsLineItem)LineItemMaster.LineItems[0];
                try
                {
                    // The caller's lead time replaces the item's only when not in edit mode. A
                    // value that fails conversion is ignored and the item keeps its own lead time.
                    if (sLeadTimeValue != null && sLeadTimeValue != String.Empty && !isEdit)
                        oLineItem.LeadTime = Convert.ToInt32(sLeadTimeValue);
                }
                catch
                {
                }

                textDealerPrice.Text = oLineItem.DealerPrice.ToString();
                textDescription.Text = oLineItem.Description;
                textLeadTime.Text = oLineItem.LeadTime.ToString();
                textCost.Text = oLineItem.ManufacturerCost.ToString();
                textManufacturerPrice.Text = oLineItem.ManufacturerPrice.ToString();
                bool bFoundProductCode = false;
                string productCode = oLineItem.ProductCode;
                // Selects the matching combo entry if one exists. Otherwise, unless pick-list-only
                // is set, the raw stored code is shown as free text so it isn't lost on save.
                if (comboProductCode.Items.Count > 0)
                    bFoundProductCode = SelectProductCode(productCode);

                if (!bAllowPickListOnly && !bFoundProductCode)
                    comboProductCode.Text = productCode;
                textQuantity.Text = oLineItem.Quantity.ToString();
                // Loads the saved BOM XML from the master into whichever BOM control is active.
                oBom.LoadBOM(LineItemMaster.UnitConfiguration);

                // Locked manufacturer pricing freezes both price boxes; a dealer-only lock freezes
                // just the dealer price.
                if (oLineItem.ManufacturerPricingLocked)
                {
                    textManufacturerPrice.ReadOnly = true;
                    textDealerPrice.ReadOnly = true;
                }
                if (oLineItem.DealerPriceLocked)
                {
                    textDealerPrice.ReadOnly = true;
                }
                // The labor charge box shows the item's DealerMisc value, whether the row is
                // visible or not.
                txtLaborCharge.Text = oLineItem.DealerMisc.ToString();

                if (oLineItem.Installable == Installable.Yes)
                {
                    chkInstallable.Checked = true;
                }

            }
            else //New Form
            {
                // New-line defaults: quantity 1 and zero lead time and cost. Manufacturer price is
                // prefilled with 0 only when its box is hidden, so SaveData can still parse it.
                textQuantity.Text = "1";
                textLeadTime.Text = "0";
                textCost.Text = "0";
                if (!m_MfgPriceVisible)
                    textManufacturerPrice.Text = "0";
            }

            // Hiding the manufacturer price row moves the lead time, cost and dealer price rows up
            // one pitch.
            if (!m_MfgPriceVisible)
            {
                // Hide the mfg price label and mfg price text field
                lblMfgPrice.Visible = false;
                textManufacturerPrice.Visible = false;
                iAdjustments++;
                // Line up the controls after the one that were hidden
                lblLeadTime.Top -= iVerticalAdjustmentDistance;
                textLeadTime.Top -= iVerticalAdjustmentDistance;
                lblMfgCost.Top -= iVerticalAdjustmentDistance;
                textCost.Top -= iVerticalAdjustmentDistance;
                lblDealerPrice.Top -= iVerticalAdjustmentDistance;
                textDealerPrice.Top -= iVerticalAdjustmentDistance;
            }

            // Hiding the cost row moves only the lead time row up.
            if (!m_MfgCostVisible)
            {
                lblMfgCost.Visible = false;
                textCost.Visible = false;
                iAdjustments++;
                // Line up the controls after the one that were hidden
                lblLeadTime.Top -= iVerticalAdjustmentDistance;
                textLeadTime.Top -= iVerticalAdjustmentDistance;
            }

            // Without the dealer price row, cost and lead time move up one pitch; this case does
            // not add to iAdjustments.
            if (!ShowDealerPrice)
            {
                lblMfgCost.Top -= iVerticalAdjustmentDistance;
                textCost.Top -= iVerticalAdjustmentDistance;
                lblLeadTime.Top -= iVerticalAdjustmentDistance;
                textLeadTime.Top -= iVerticalAdjustmentDistance;
            }

            // Only when the description group is hidden are the BOM group, buttons and form height
            // shifted by the total of the hidden rows.
            if (!m_DescriptionVisible)
            {
                groupBox2.Visible = false;
                grpBillOfMaterials.Top -= (iAdjustments * iVerticalAdjustmentDistance);
                this.Height -= (iAdjustments * iVerticalAdjustmentDistance);
                butOK.Top -= (iAdjustments * iVerticalAdjustmentDistance);
                butCancel.Top -= (iAdjustments * iVerticalAdjustmentDistance);
            }

            // Hiding the BOM group pulls the buttons up and shrinks the form by the group's full
            // height.
            if (!m_BOMVisible)
            {
                grpBillOfMaterials.Visible = false;
                grpBillOfMaterials.SendToBack();
                butOK.Top -= (grpBillOfMaterials.Height);
                butCancel.Top -= (grpBillOfMaterials.Height);
                this.Height -= (grpBillOfMaterials.Height);
            }
            // With both groups hidden, the buttons and form are also narrowed by the description
            // group's width.
            if (!m_BOMVisible && !m_DescriptionVisible)
            {
                //Hack job, need to move controls over because we can't hide groupBox2;
                butOK.Left -= (groupBox2.Width);
                butCancel.Left -= (groupBox2.Width);
                this.Width -= (groupBox2.Width);

            }
            // The two standard names map to localized resource strings; any other name is shown as
            // given, with a colon added.
            switch (ManufacturerPriceName)
            {
                case "Manufacturer Price":
                    lblMfgPrice.Text = ZALDETIA.LineItemConfigurator.UI.resources.Strings.lblMfgPriceManufacturerPriceText + ":";
                    break;
                case "Price":
                    lblMfgPrice.Text = ZALDETIA.LineItemConfigurator.UI.resources.Strings.lblMfgPricePriceText + ":";
                    break;
                default:
                    lblMfgPrice.Text = ManufacturerPriceName + ":";
                    break;
            }
            switch (DealerPriceName)
            {
                case "Dealer Price":
                    lblDealerPrice.Text = ZALDETIA.LineItemConfigurator.UI.resources.Strings.lblDealerPriceDealerPriceText + ":";
                    break;
                case "Cost":
                    lblDealerPrice.Text = ZALDETIA.LineItemConfigurator.UI.resources.Strings.lblDealerPriceCostText + ":";
                    break;
                default:
                    lblDealerPrice.Text = DealerPriceName + ":";
                    break;
            }

            // Dealer price visibility is applied last, after the row moves that depend on it.
            lblDealerPrice.Visible = ShowDealerPrice;
            textDealerPrice.Visible = ShowDealerPrice;

            // From here on, change handlers react to edits. The dealer price is treated as
            // system-set until the user types in it.
            bLoading = false;
            m_bUsesSystemSetDealerPrice = true; // by default, system sets dealer price
        }

        #endregion Public Methods

        #region Protected Methods

        /// <summary>
        /// Besides the designer components, unsubscribes the description callback that the
        /// constructor attached to the multi-level BOM control.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
			if(disposing)
            {
                multiLevelBomControl1.SetDescription -= DoSetDescription;
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        #endregion Protected Methods

        #region Private Methods

       

        /// <summary>
        /// Shared KeyPress filter for the price and cost boxes. It builds the text as it would look
        /// after the key, replacing any selection, and rejects the key if that text does not parse
        /// as a double. Example: "12.5" with the caret after "12" and key '3' gives "123.5", which
        /// is accepted; a second '.' at the end of "1.5" gives "1.5.", which is rejected.
        /// </summary>
        private void KeyPressedDouble(object sender, KeyPressEventArgs e)
        {
            TextBox tb = (TextBox)sender;
            string leftSide = "";
            string newChar = e.KeyChar.ToString();
            string wholeString = tb.Text;
            int iPos = tb.SelectionStart;
            int iLength = tb.SelectionLength;
            int iMaxLength = wholeString.Length;

            // Backspace is always let through without a parse check.
            if (e.KeyChar == 8) // backspace
            {
                return;
            } 

            // When negative prices are allowed, a minus is accepted only at the start of the text
            // and skips the parse check, since "-" alone would not parse.
            if (e.KeyChar == '-' && m_bAllowNegativePrices)
            {
                if(tb.SelectionStart>0)
                    e.Handled = true;
                return;
            }
            
            if (iPos > 0)
            {
                leftSide = wholeString.Substring(0, iPos);
            }
            leftSide += newChar;

            // Adds back the text after the selection, so a selected range is treated as replaced
            // by the key.
            int iSecondStart = iPos + iLength;
            if (iSecondStart < iMaxLength)
            {
                leftSide += wholeString.Substring(iSecondStart);
            }

            try
            {
                // double.Parse follows the current culture, so the decimal and group separators
                // accepted depend on the user's locale.
                double.Parse(leftSide);
            }
            catch
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Selects the combo item whose Name matches exactly (case-sensitive) and returns true. A
        /// null or empty name, or no match, clears the selection and returns false.
        /// </summary>
        private bool SelectProductCode(string ProductCodeName)
        {
            bool bFound = false;
            if (!String.IsNullOrEmpty(ProductCodeName))
            {
                foreach (CustomLineProductCode productCode in comboProductCode.Items)
                {
                    if (productCode.Name.Equals(ProductCodeName))
                    {
                        comboProductCode.SelectedItem = productCode;
                        bFound = true;
                        break;
                    }
                }
            }
            if (!bFound)
            {
                // Clearing the selection raises SelectedIndexChanged; during construction bLoading
                // makes that handler return at once.
                comboProductCode.SelectedIndex = -1;
            }

            return bFound;
        }

        /// <summary>
        /// Uses the caller's product code list if one was given. Otherwise it reads
        /// ProductCodes.xml from the assembly folder, making one code from the inner text of each
        /// child of the root and skipping empty ones. The file's list is kept only if it produced
        /// at least one code, so an empty file leaves the combo empty.
        /// </summary>
        private void LoadProductCodes()
        {
            if (m_oCustomLineProductCodes == null)
            {
                //load ProductCodes.xml
                string file = sAppPath + "\\" + csProductCodesFileName;
                if (File.Exists(file))
                {
                    XmlDocument xmlDoc = new XmlDocument();
                    // A file that exists but is not well-formed XML makes Load throw, and nothing
                    // here catches it.
                    xmlDoc.Load(file);
                    XmlElement root = xmlDoc.DocumentElement;
                    CustomLineProductCodeList productCodes = new CustomLineProductCodeList();
                    
                    foreach (XmlNode node in root.ChildNodes)
                    {
                        string productCode = node.InnerText;
                        if (!String.IsNullOrEmpty(productCode))
                        {
                            CustomLineProductCode customLineProductCode = new CustomLineProductCode(productCode);
                            productCodes.Add(customLineProductCode);
                        }
                    }
                    if (productCodes.Count > 0)
                        m_oCustomLineProductCodes = productCodes;
                }

            }
            if (m_oCustomLineProductCodes != null)
            {
                foreach (CustomLineProductCode productCode in m_oCustomLineProductCodes)
                {
                    comboProductCode.Items.Add(productCode); 
                }
            }
        }

        /// <summary>
        /// The dialog closes with OK only after validation passes and the data has been written. On
        /// failure the form stays open with the error already shown.
        /// </summary>
        private void butOK_Click(object sender, System.EventArgs e)
        {
            if (this.ValidData())
            {
                this.SaveData();
                this.DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Runs every field check and returns false, with a message box, if any fails. Each failing
        /// check overwrites sError, so only the message of the last failure in this order is shown.
        /// The multi-level BOM check runs only when nothing else has failed.
        /// </summary>
        private bool ValidData()
        {
            bool bRet = true;
            string sError = "";

            // Upper bound for the dealer and manufacturer prices, shown in currency format in the
            // error message.
            const double MAXPRICE = 100000000000000.00;//trillions.

            // The active BOM control checks its own grid first; later failures replace this
            // message.
            if (!oBom.ValidData())
                sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.InvalidBOMXML;
            try
            {
                if (double.Parse(textDealerPrice.Text) > MAXPRICE)
                    sError = string.Format(ZALDETIA.LineItemConfigurator.UI.resources.Strings.PriceMustBeBetween0And, "Dealer", MAXPRICE.ToString("C"));
            }
            catch
            {
                sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.InvalidDealerPrice;
            }
            try
            {
                if (double.Parse(textManufacturerPrice.Text) > MAXPRICE)
                    sError = string.Format(ZALDETIA.LineItemConfigurator.UI.resources.Strings.PriceMustBeBetween0And, "Manufacturer", MAXPRICE.ToString("C"));
            }
            catch
            {
                sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.InvalidManufacturerPrice;
            }
            try
            {
                double.Parse(textCost.Text);
            }
            catch
            {
                sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.InvalidCost;
            }
            // A description is required only when its box is visible; whitespace alone counts as
            // empty.
            if (m_DescriptionVisible)
            {
                if (textDescription.Text == null || textDescription.Text.Trim().Length == 0)
                    sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.ADescriptionIsRequired;
            }
            // A hidden lead time is not checked; SaveData still parses it, relying on the "0" or
            // the item value set in the constructor.
            if (bLeadTimeVisible)
            {
                try
                {
                    if (int.Parse(textLeadTime.Text) < 0)
                        sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.LeadTimeCannotBeNegative;
                }
                catch
                {
                    sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.InvalidLeadTime;
                }
            }
            try
            {
                // Zero is rejected here; negative quantities are held back only by the key filter.
                if (int.Parse(textQuantity.Text) == 0)
                    sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.AQuantityOf0IsNotAllowed;
            }
            catch
            {
                sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.InvalidQuantity;
            }
            if (!m_bHideProductCode)
            {
                if (comboProductCode.Text == null || comboProductCode.Text.Trim().Length == 0)
                    sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.AProductCodeIsRequired;
            }

            // Labor charge is checked only when visible; an empty box fails TryParse and is
            // reported as invalid.
            if (txtLaborCharge.Visible)
            {
                double laborChargeDouble = 0;
                if (!double.TryParse(txtLaborCharge.Text, out laborChargeDouble))
                {
                    sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.InvalidLaborCharge;
                }
            }

            //
            // Check for valid grids.
            //
            if (m_bMultiLevelBOM && m_BOMVisible && sError.Length == 0)
            {
                MultilevelBomViewer oMLB = null;
                try
                {
                    // Any exception from generating or checking the BOM XML below ends up in the
                    // catch and is reported as an invalid BOM specification.
                    String xml = this.multiLevelBomControl1.GenerateBOMXML();
                    //
                    // If your have a scheduler, use it to check the details of the configuration.
                    //
                    string scheduler = new clsApplicationConfiguration().SQLServerConnectionString;
                    // The detailed check runs only when a connection string is set and
                    // TestConnection succeeds, which also requires a manufacturer user. Building
                    // the wrappers and the viewer from the XML is the check; the viewer is never
                    // shown and is disposed in the finally block.
                    if (scheduler.Length > 0 && TestConnection(scheduler))
                    {
                        List<MultilevelBomWrapper> oWrappers = new List<MultilevelBomWrapper>();
                        oWrappers = MultilevelBom.GetMultilevelBillOfMaterialsForLine(xml);

                        oMLB = new MultilevelBomViewer(new MultiLevelBomViewerParameters()
                        {
                            Wrappers = oWrappers,
                            Editable = true,
                            SchedulerConnectionString = scheduler,
                            InternalUser = m_bManufacturer
                        });
                    }
                    else
                    {
                        //
                        // Otherwise, use a very basic test.
                        //
                        XmlDocument oDoc = new XmlDocument();
                        // Without the scheduler, the only test is that the generated BOM is
                        // well-formed XML.
                        oDoc.LoadXml(xml);
                    }
                }
                catch
                {
                    sError = ZALDETIA.LineItemConfigurator.UI.resources.Strings.InvalidBOMSpecification;
                }
                finally
                {
                    if (oMLB != null)
                        oMLB.Dispose();
                }

            }


            if (sError.Length > 0)
            {
                bRet = false;
                ZALDETIABox.Show(sError, ZALDETIA.LineItemConfigurator.UI.resources.Strings.Error);
            }
            return bRet;
        }

        /// <summary>
        /// Copies the form into the master and its first line item, creating and adding that item
        /// for a new line. It uses Parse without guards, so it depends on ValidData having passed
        /// first. Extended amounts are unit price times quantity; for example, dealer price 12.5
        /// and quantity 4 give a dealer extended price of 50.
        /// </summary>
        private void SaveData()
        {
            clsLineItem oLineItem;
            if (oLineItemMaster.LineItemCount() > 0)
            {
                oLineItem = (clsLineItem)oLineItemMaster.LineItems[0];
            }
            else
            {
                oLineItem = new clsLineItem();
                oLineItemMaster.AddLineItem(oLineItem);
            }

            oLineItemMaster.LeadTime = int.Parse(textLeadTime.Text);
            oLineItemMaster.Price = double.Parse(textManufacturerPrice.Text);
            // Quantity is parsed as an integer and stored as float, so fractional quantities can't
            // be entered here.
            oLineItemMaster.Quantity = (float)int.Parse(textQuantity.Text);
            oLineItemMaster.ConfiguratorID = gConfiguratorID;
            oLineItemMaster.ProductKnowledgeVer = 1;

            oLineItemMaster.ConfiguratorVersion = gConfiguratorVersion;
            oLineItemMaster.IsDealerQuoteLine = m_bIsDealerQuoteLine;
            oLineItemMaster.StopType = StopTypeEnum.None;
            //
            // Value of if BOM Multi level or Flat.
            //
            oLineItemMaster.UnitConfiguration = oBom.GenerateBOMXML();
            // This little block is to make sure that he right size of check digit is applied to the BOM
            oLineItemMaster.UnitConfigurationHashCheckDigit = oLineItemMaster.UnitConfiguration.Length;
            // Make sure the hash is always calculated correctly
            oLineItemMaster.UnitConfigurationHashCode = Hash.CalculateQuoteHashAsText(oLineItemMaster.UnitConfiguration, QuoteHashCodeType.MD5WithBargaining, clsQuotation.GetQuoteHashTypeVersion(this.m_oQuote));
            oLineItem.CategoryCode = comboProductCode.Text;
            // An existing customer price override is kept only when the caller asked to keep
            // overridden pricing; otherwise it is cleared.
            oLineItem.OverrideCustomerPrice = oLineItem.OverrideCustomerPrice && m_bKeepOverriddenCustomerPricing;
            // Customer price follows the dealer price unless it is overridden or locked; the
            // customer extended price then uses whichever value stands.
            if (!oLineItem.OverrideCustomerPrice && !oLineItem.CustomerPriceLocked)
            {
                oLineItem.CustomerPrice = double.Parse(textDealerPrice.Text);
            }

            oLineItem.CustomerExtendedPrice = oLineItem.CustomerPrice * int.Parse(textQuantity.Text);
            oLineItem.DealerPrice = double.Parse(textDealerPrice.Text);
            oLineItem.DealerExtendedPrice = oLineItem.DealerPrice * int.Parse(textQuantity.Text);
            oLineItem.ManufacturerPrice = double.Parse(textManufacturerPrice.Text);
            oLineItem.ManufacturerExtendedPrice = oLineItem.ManufacturerPrice * int.Parse(textQuantity.Text);
            // List price and the original list and manufacturer prices all take the manufacturer
            // price just entered.
            oLineItem.ListPrice = oLineItem.ManufacturerPrice;
            oLineItem.ManufacturerCost = double.Parse(textCost.Text);
            oLineItem.ManufacturerExtendedCost = oLineItem.ManufacturerCost * int.Parse(textQuantity.Text);
            oLineItem.OriginalDealerPrice = double.Parse(textDealerPrice.Text);
            oLineItem.OriginalListPrice = oLineItem.ManufacturerPrice;
            oLineItem.OriginalManufacturerPrice = oLineItem.ManufacturerPrice;
            oLineItem.Description = textDescription.Text.Trim();
            oLineItem.LeadTime = int.Parse(textLeadTime.Text);
            oLineItem.ProductCode = comboProductCode.Text;
            oLineItem.Quantity = (float)int.Parse(textQuantity.Text);
            oLineItem.ConfiguratorType = ConfiguratorTypes.CustomConfigurator;
            oLineItem.ConfiguratorID = gConfiguratorID;
            // The custom line is always saved as order 1, numbered with the minor line number from
            // the caller.
            oLineItem.LineItemOrder = 1;
            oLineItem.Number = m_iNextMinorLineNumber;
            if (chkInstallable.Checked)
            {
                oLineItem.Installable = Installable.Yes;
            }
            else
            {
                oLineItem.Installable = Installable.No;
            }

            // Labor charge is written only when the box has text; it goes into DealerMisc whether
            // or not the row is visible.
            if (txtLaborCharge.Text.Length > 0)
            {
                oLineItem.DealerMisc = Convert.ToDouble(txtLaborCharge.Text);
            }
            
        }

        #region Scheduler
        /// <summary>
        /// Returns true only for a manufacturer user whose connection string opens successfully.
        /// Others get false without any connection attempt, which limits the detailed BOM check to
        /// manufacturer users.
        /// </summary>
        private bool TestConnection( string scheduler )
        {
            if (!this.m_bManufacturer)
            {
                return false;
            }

            bool bTest = false;
            SqlConnection cn = new SqlConnection( scheduler );
            try
            {
                // Any failure to open, including a malformed connection string, counts as a failed
                // test rather than an error.
                cn.Open();
                bTest = true;
            }
            catch
            {
                bTest = false;
            }
            finally
            {
                if( cn != null )
                {
                    cn.Close();
                    cn.Dispose();                    
                }
            }
            return bTest;
        }
 
        #endregion Scheduler

        /// <summary>
        /// KeyPress filter for integer boxes, rejecting signs and anything that would not parse as
        /// an int. Because &amp;&amp; binds tighter than ||, the filter always runs for lead time,
        /// runs for quantity only when negatives are disallowed, and never runs for the labor
        /// charge box. A rejected key shows a message box and is dropped.
        /// </summary>
        private void KeyPressedIntNoNegative(object sender, KeyPressEventArgs e, string WhereFrom)
        {
            TextBox tb = (TextBox)sender;
            if (m_DisallowNegativeQuantity && WhereFrom == "textQuantity" || WhereFrom == "textLeadTime")
            {
                if( e.KeyChar == 8 ) // backspace
                    return;

                // Minus and parentheses are rejected up front, since int.Parse would accept a
                // leading minus.
                if( e.KeyChar == '-' || e.KeyChar == '(' || e.KeyChar == ')' )
                {
                    MessageBox.Show(this, ZALDETIA.LineItemConfigurator.UI.resources.Strings.ValueMustBeAPositiveNumberPleaseRetry, ZALDETIA.LineItemConfigurator.UI.resources.Strings.NegativeValueEncountered, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    e.Handled = true;
                    return;
                }

                // The key is inserted at the caret and replaces any selection.
                string Tmp = tb.Text.Remove(tb.SelectionStart, tb.SelectionLength).Insert(tb.SelectionStart, e.KeyChar.ToString());
                try
                {
                    // Example: "12" with the "2" selected and key '5' gives "15", which is
                    // accepted; key 'x' gives "1x", which is rejected.
                    int.Parse(Tmp);
                }
                catch
                {
                    MessageBox.Show(this, ZALDETIA.LineItemConfigurator.UI.resources.Strings.ValueMustBeAPositiveNumberPleaseRetry, ZALDETIA.LineItemConfigurator.UI.resources.Strings.NegativeValueEncountered, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    e.Handled = true;
                }
            }
        }

        private void textQuantity_KeyPress(object sender, KeyPressEventArgs e)
        {
            this.KeyPressedIntNoNegative(sender, e, "textQuantity");
        }

        private void textLeadTime_KeyPress(object sender, KeyPressEventArgs e)
        {
            this.KeyPressedIntNoNegative(sender, e, "textLeadTime");
        }

        /// <summary>
        /// Passes a source name that matches neither branch of the filter, so every key is accepted
        /// here; the labor charge is checked only in ValidData.
        /// </summary>
        private void txtLaborCharge_KeyPress(object sender, KeyPressEventArgs e)
        {
            this.KeyPressedIntNoNegative(sender, e, "txtLaborCharge");
        }

        #endregion Private Methods
        /// <summary>
        /// Each change to the manufacturer price, typed or set by code, recomputes the dealer price
        /// once loading has finished.
        /// </summary>
        private void textManufacturerPrice_TextChanged(object sender, EventArgs e)
        {
            UpdateDealerPriceFromDiscount(DealerPriceChangeSource.ManufacturerPriceChanged);
        }

        /// <summary>
        /// Selecting a different product code may apply that code's discount to the dealer price.
        /// </summary>
        private void comboProductCode_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateDealerPriceFromDiscount(DealerPriceChangeSource.ProductCodeChanged);
        }

        /// <summary>
        /// Sets the dealer price to the manufacturer price less a discount. The product code's own
        /// discount wins if it has one. Otherwise the default discount applies to manufacturer
        /// price changes, and to product code changes only while the dealer price is still
        /// system-set. Example: discount 0.25 and manufacturer price 200 give 150.
        /// </summary>
        private void UpdateDealerPriceFromDiscount(DealerPriceChangeSource Source)
        {
            // Skipped during construction, so loaded prices are not recalculated.
            if (bLoading)
            {
                return;
            }

            clsNamefValue oDiscount = null;
            if (Source == DealerPriceChangeSource.ManufacturerPriceChanged)
            {
                oDiscount = m_oDefaultDiscountToApply; // by default, use the default discount from db
            }

            if (!m_bHideProductCode)
            {
                CustomLineProductCode productCode = comboProductCode.SelectedItem as CustomLineProductCode;
                if (productCode != null)
                {
                    if (productCode.DiscountObject != null)
                    {
                        oDiscount = productCode.DiscountObject;// Replace it with the one specific to that code.
                    }
                }
            }
           
            // The default discount is used for a product code change only if the user has not
            // typed their own dealer price.
            if (Source == DealerPriceChangeSource.ProductCodeChanged)
            {
                if (oDiscount == null)
                {
                    // if no discount and prod code was changed by user, use default
                    if (m_bUsesSystemSetDealerPrice)
                    {
                        oDiscount = m_oDefaultDiscountToApply;
                    }
                }
            }
            if (oDiscount == null)
            {
                return;
            }
            double dManufacturerPrice;
            // An empty or unparseable manufacturer price leaves the dealer price as it is.
            if (!double.TryParse(textManufacturerPrice.Text, out dManufacturerPrice))
            {
                return; // invalid manuf price
            }

            double dDealerPrice = (1f - oDiscount.Value) * dManufacturerPrice;
            // A discount above 1 would give a negative price, so the dealer price is left
            // unchanged instead.
            if (dDealerPrice < 0)
            {
                return; // discounted price cannot be negative
            }
            // Bracketing the write keeps textDealerPrice_TextChanged from treating this value as a
            // user edit.
            m_bSystemMakingChanges = true;
            textDealerPrice.Text = Math.Round(dDealerPrice, 2).ToString();
            m_bSystemMakingChanges = false;
        }

        /// <summary>
        /// Records who set the dealer price: true during loading or a system write, false for any
        /// user edit. UpdateDealerPriceFromDiscount reads this on later product code changes.
        /// </summary>
        private void textDealerPrice_TextChanged(object sender, EventArgs e)
        {
            m_bUsesSystemSetDealerPrice = bLoading || m_bSystemMakingChanges;
        }

        /// <summary>
        /// Callback from the multi-level BOM control; a null or empty description leaves the
        /// current text untouched.
        /// </summary>
        private void DoSetDescription(string sDescription)
        {
            if (!string.IsNullOrEmpty(sDescription))
            {
                textDescription.Text = sDescription;
            }
        }
    }
}
