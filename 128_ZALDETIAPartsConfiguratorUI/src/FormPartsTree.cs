/*
 * Lets the user pick one part from a tree, a number search or a search dialog, shows that part's
 * details and price, and on Accept writes the entered cut length, installable flag, labor charge
 * and cost onto the part before closing with OK. Most selection paths lead to ChangeSelectedPart.
 * It stores m_SelectedPart, reclassifies stock and non-stock when filtering is on, and calls
 * DisplaySelectedPart, which fills one of two detail panels and builds the price through
 * UpdatePriceDisplay. The price then passes through SetPriceString(string), where a programming
 * point may replace it, and SetPriceString() places it. The constructor must run
 * InitializeComponent before any setter touches a control, and an initial search set by the caller
 * is only used when the form is first shown. While selection is locked, the edit handlers enable
 * Accept only when an edited value differs from the part.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.PartsConfigurator.Data;
using ZALDETIA.User;

namespace ZALDETIA.PartsConfigurator.UI
{
    /// <summary>
    /// The primary form for the parts configurator.
    /// </summary>
    public class FormPartsTree : Form
    {
        #region Fields

        /// <summary>
        /// Created in the constructor, where it ties the form's help button to one topic in the
        /// help file named by the two constants below.
        /// </summary>
        HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Parts_Configurator/The_Parts_Configurator1.htm";

        // data access
        private IDataAccess m_DA;

        // selected part
        private Part m_SelectedPart;

        // read-only status
        private bool m_ReadOnly;

        //selected status
        private bool m_PartSelectionLocked;

        // search
        private PartSearchResults m_InitialSearch;

        // path to where images are stored
        private string m_sImagesPath;

        // configuration data
        private PartsAppConfig m_AppConfig;

        /// <summary>
        /// True only when the user is a manufacturer, an inventory connection string is set and the
        /// schema check on that string passes. It controls whether the on-hand labels are visible
        /// and whether GetOnHandQuantity queries at all.
        /// </summary>
        private bool m_bGetOnHandQuantity;

        // programming points
        private AProgrammingPoints m_oProgrammingPoints;

        /// <summary>
        /// Application Object
        /// </summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// Passed to Part.GetProgrammingPointsPart when the price-display override is built; it is
        /// separate from the public Client property used for stock classification.
        /// </summary>
        private ClientInfo m_oClientInfo;

        /// <summary>
        /// Null means no client is chosen; number search and the search dialog only scope by it
        /// when UsePartFiltering is also on.
        /// </summary>
        private Guid? m_oClientID;

        /// <summary>
        /// caches whether to Mask the Price based on parameter
        /// </summary>
        private bool m_bMaskPrice;

        /// <summary>
        /// Backing store for AvailableClients; its pairs become the location combo's items, with
        /// the Guid as value and the string as display text.
        /// </summary>
        private IEnumerable<KeyValuePair<Guid, string>> m_oAvailableClients;

        /// <summary>
        /// caches whether part filtering is used
        /// </summary>
        private bool m_bUsePartFiltering;

        /// <summary>
        /// caches whether to the user is allowed to create custom parts
        /// </summary>
        private bool m_bAllowCustomParts;

        /// <summary>
        /// Passed on to the tree, both search dialogs and the price-display override; this form
        /// never reads it directly.
        /// </summary>
        private clsQuotation m_oQuote;

        #endregion

        #region Designer Fields

        /// <summary>
        /// Owns the error provider and is disposed in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.SplitContainer splitContainer1;
        /// <summary>
        /// Raises PartSelected and CustomPartSelected, which this form handles, and holds the
        /// current custom part in its CustomPart property.
        /// </summary>
        private PartsTreeControl partsTree;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonAccept;
        private System.Windows.Forms.GroupBox groupBoxPartDetail;
        private System.Windows.Forms.Label lblPartNumText;
        private System.Windows.Forms.Label lblPartNum;
        private System.Windows.Forms.Label lblDesc;
        private System.Windows.Forms.Label lblAvailDateText;
        private System.Windows.Forms.Label lblAvailDate;
        private System.Windows.Forms.Label lblDescText;
        private System.Windows.Forms.Label lblObsoleteDtText;
        private System.Windows.Forms.Label lblObsoleteDt;
        private System.Windows.Forms.Label lblEndMfgDtText;
        private System.Windows.Forms.Label lblEndMfgDt;
        private System.Windows.Forms.Label lblCutLenUnit;
        private System.Windows.Forms.TextBox txtCutLen;
        private System.Windows.Forms.Label lblCutLen;
        private System.Windows.Forms.Label lblPrice;
        private System.Windows.Forms.Label lblUOM;
        private System.Windows.Forms.Label lblUOMText;
        private System.Windows.Forms.Label lblProductText;
        private System.Windows.Forms.Label lblProduct;
        private System.Windows.Forms.Label lblCatalogText;
        private System.Windows.Forms.Label lblCatalog;
        private System.Windows.Forms.Label lblBrandText;
        private System.Windows.Forms.Label lblBrand;
        private System.Windows.Forms.Label lblStyleText;
        private System.Windows.Forms.Label lblStyle;
        private System.Windows.Forms.PictureBox pbPartImage;
        private System.Windows.Forms.Label lblOnHandQuantityText;
        private System.Windows.Forms.Label lblOnHandQuantity;
        private System.Windows.Forms.Label lblReplacementCodeText;
        private System.Windows.Forms.Label lblReplacementCode;
        private System.Windows.Forms.TextBox txtLaborCharge;
        private System.Windows.Forms.CheckBox chkInstallable;
        private System.Windows.Forms.Label lblLaborCharge;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.ToolStrip toolStrip1;
        private System.Windows.Forms.ToolStripButton tsbShowNonStockItems;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripLabel lblSearchByNumber;
        private System.Windows.Forms.ToolStripTextBox txtSearch;
        private System.Windows.Forms.ToolStripButton buttonSearchByNumber;
        private System.Windows.Forms.ToolStripButton buttonExtendedSearch;
        private System.Windows.Forms.ToolStripButton tsbCreateCustomPart;
        private System.Windows.Forms.ToolStripLabel toolStripLabel1;
        private System.Windows.Forms.ToolStripComboBox tscLocation;
        private System.Windows.Forms.Label lblPriceText;
        private System.Windows.Forms.ToolStripButton tsbShowPrices;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private System.Windows.Forms.Panel panel2;
        /// <summary>
        /// Detail panel used when the configuration does not turn on part filtering;
        /// DisplaySelectedPart shows exactly one of this panel and pnlPBPartDetail.
        /// </summary>
        private System.Windows.Forms.Panel pnlStandardPartDetail;
        /// <summary>
        /// Holds the cost box's validation message; buttonAccept_Click will not close the form
        /// while this provider has text for tbPBCost.
        /// </summary>
        private System.Windows.Forms.ErrorProvider m_oErrorProvider;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel pnlGroupBox;
        private System.Windows.Forms.Label lblLeadTime;
        /// <summary>
        /// Detail panel used when the configuration turns on part filtering; SetPriceString adds
        /// its price row back or removes it and moves the cost controls inside it.
        /// </summary>
        private System.Windows.Forms.Panel pnlPBPartDetail;
        /// <summary>
        /// Cost entry for custom and non-stock parts. Its Validating handler writes CustomPartCost,
        /// and it is hidden whenever CostIsReadonly is set.
        /// </summary>
        private System.Windows.Forms.TextBox tbPBCost;
        private System.Windows.Forms.Label lblPBItemNumberlbl;
        private System.Windows.Forms.Label lblPBCategorylbl;
        private System.Windows.Forms.Label lblPBDescriptionlbl;
        private System.Windows.Forms.Label lblPBCategory;
        private System.Windows.Forms.Label lblPBPartPricelbl;
        private System.Windows.Forms.Label lblPBUnitOfMeasure;
        private System.Windows.Forms.Label lblPBCost;
        private System.Windows.Forms.Label lblPBPartPrice;
        private System.Windows.Forms.Label lblPBUOMlbl;
        private System.Windows.Forms.Label lblPBDescription;
        private System.Windows.Forms.Label lblPBItemNumber;
        private System.Windows.Forms.Label lblLeadTimeText;

        #endregion

        /// <summary>
        /// Setting the same value does nothing. On a change, the tree is repointed and reloaded
        /// only if it was still following this form's old client. For example, with the form and
        /// tree both on A, setting B moves the tree to B and reloads it, but if the tree was on C
        /// it is left alone.
        /// </summary>
        public Guid? ClientID
        {
            get { return m_oClientID; }
            set
            {
                if (m_oClientID != value)
                {
                    // When parts tree's Client changes, reload tree
                    if (partsTree.ClientID != value && partsTree.ClientID == m_oClientID)
                    {
                        partsTree.ClientID = value;
                        partsTree.LoadTree();
                    }

                    // The field is updated before the combo is synced. The location handler is
                    // detached around the sync so that choosing the matching item does not raise
                    // tscLocation_SelectedIndexChanged and come back into this setter.
                    m_oClientID = value;

                    // Update Displayed Client
                    tscLocation.SelectedIndexChanged -= tscLocation_SelectedIndexChanged;
                    if(tscLocation!=null && tscLocation.Items.Count>0)
                    {
                        // Linear match on the Guid key; if no item matches, for example when the
                        // value is null, the combo keeps its current selection.
                        foreach (KeyValuePair<System.Guid, string> item in tscLocation.ComboBox.Items)
                        {
                            if (item.Key == value)
                            {
                                tscLocation.ComboBox.SelectedItem = item;
                                break;
                            }
                        }
                    }

                    // Reattached whether or not an item matched, so later user choices still reach
                    // the handler.
                    tscLocation.SelectedIndexChanged += tscLocation_SelectedIndexChanged;
                }
            }
        }

        /// <summary>
        /// ChangeSelectedPart asks data access whether the part is stock for Client.ClientID; while
        /// this is null, the part keeps the stock or non-stock type it arrived with.
        /// </summary>
        public ClientInfo Client { get; set; }

        /// <summary>
        /// Sets whether the cot is Readonly or not and that's all it does
        /// This does not affect visibility or usage.  
        /// for that, use a mix of this and pricing security like this
        /// if(pricingSecurity)
        ///     CostIsReadonly = true
        /// else
        ///     CostIsReadonly = false
        /// This enables role by role removal of the cost box
        /// </summary>
        public bool CostIsReadonly { get; set; }

        /// <summary>
        /// Copied into the special order part parameters and into the category information passed
        /// to programming points in GetComboBoxData.
        /// </summary>
        public ConfiguratorTypes? ParentConfiguratorType { get; set; }

        /// <summary>
        /// Shows or hides the cost label and box in the filtering panel, with CostIsReadonly
        /// forcing them hidden even when true is passed. SetPriceString then runs so the price row
        /// and cost controls are laid out for the new state.
        /// </summary>
        private void EnablePriceEdit(bool value)
        {
            if (CostIsReadonly)
                value = false;

            lblPBCost.Visible = value;
            tbPBCost.Visible = value;
            SetPriceString();
        }

        /// <summary>
        /// Sets whether price should be masked or not.
        /// </summary>
        public bool MaskPrice
        {
            get { return m_bMaskPrice; }
            // Both branches redraw the price at once so masking takes effect immediately. The
            // show-prices toggle appears only while masking is on, because IsPriceMasked can only
            // be relaxed through that toggle.
            set
            {
                m_bMaskPrice = value;
                if (value)
                {
                    tsbShowPrices.Visible = true;
                    SetPriceString();

                }
                else
                {
                    tsbShowPrices.Visible = false;
                    SetPriceString();

                }
                // The separator's visibility depends on the toggle just changed, so it is
                // recomputed.
                ShowHideSeperator();
            }
        }

        /// <summary>
        /// Read by the constructor when it initializes the tree; nothing else in this form reads
        /// it.
        /// </summary>
        public List<String> ProductGroupName { get; set; }

        /// <summary>
        /// A non-null value shows the location label and combo, binds the pairs through a
        /// BindingSource with Key as value and Value as display text, and preselects the current
        /// ClientID. Null hides both controls and unbinds the combo, which is how the constructor
        /// starts.
        /// </summary>
        public IEnumerable<KeyValuePair<Guid, string>> AvailableClients
        {
            get { return m_oAvailableClients; }
            set
            {
                m_oAvailableClients = value;
                if(value!=null)
                {
                    toolStripLabel1.Visible = true;
                    tscLocation.Visible = true;
                    // Detached while the data source is assigned, because binding can change the
                    // selection and the handler would then overwrite ClientID with whichever item
                    // became selected first.
                    tscLocation.SelectedIndexChanged -= tscLocation_SelectedIndexChanged;
                    tscLocation.ComboBox.ValueMember = "Key";
                    tscLocation.ComboBox.DisplayMember = "Value";
                    tscLocation.ComboBox.DataSource = new BindingSource(value, null);

                    // With no current client, the combo shows whatever item binding left selected,
                    // and ClientID stays null until the user picks a location.
                    if (ClientID != null)
                    {
                        foreach (KeyValuePair<System.Guid, string> item in tscLocation.ComboBox.Items)
                        {
                            if (item.Key == ClientID)
                            {
                                tscLocation.ComboBox.SelectedItem = item;
                                break;
                            }
                        }
                    }

                    tscLocation.SelectedIndexChanged += tscLocation_SelectedIndexChanged;
                }
                else
                {
                    toolStripLabel1.Visible = false;
                    tscLocation.Visible = false;
                    // Unbinding leaves the combo empty, so the ClientID setter's sync loop is
                    // skipped by its item-count check.
                    tscLocation.ComboBox.DataSource = null;
                }
            }
        }

        /// <summary>
        /// Passes straight through to the combo's Enabled state; it does not hide the combo.
        /// </summary>
        public bool AllowClientSelection { get { return tscLocation.Enabled; } set { tscLocation.Enabled = value; } }

        /// <summary>
        /// Keeps the tree's filter and the toolbar toggle's checked state together, and rechecks
        /// the separator.
        /// </summary>
        public bool ShowNonStockItems
        {
            get
            {
                return partsTree.ShowNonStockItems;
            }
            set
            {
                partsTree.ShowNonStockItems = value;
                tsbShowNonStockItems.Checked = value;
                ShowHideSeperator();
            }
        }

        /// <summary>
        /// Sets whether part filtering is used.
        /// </summary>
        public bool UsePartFiltering
        {
            get { return m_bUsePartFiltering; }
            // This property is separate from m_AppConfig.UsePartFiltering, which picks the detail
            // panel. This one decides client-scoped searches, the non-stock toggle's visibility,
            // tree images, stock reclassification in ChangeSelectedPart and cost capture on
            // Accept.
            set
            {
                m_bUsePartFiltering = value;
                tsbShowNonStockItems.Visible = value;
                partsTree.ShowImages = value;
                ShowHideSeperator();
            }
        }

        /// <summary>
        /// Sets whether the user should be able to create custom parts.
        /// </summary>
        public bool AllowCustomParts
        {
            get { return m_bAllowCustomParts; }
            set
            {
                // Only controls whether the create or edit special order part button is visible;
                // the flag is not checked again when that button is clicked.
                m_bAllowCustomParts = value;
                tsbCreateCustomPart.Visible = value;
                ShowHideSeperator();
            }
        }

        /// <summary>
        /// The separator is visible when at least one of the four items to its left is visible, so
        /// the search group never starts with a stray separator.
        /// </summary>
        private void ShowHideSeperator()
        {
            toolStripSeparator1.Visible = tsbCreateCustomPart.Visible
                || tsbShowNonStockItems.Visible
                || tsbShowPrices.Visible
                || tscLocation.Visible;
        }

        /// <summary>
        /// The last price text after any programming point override. Only SetPriceString(string)
        /// writes it, and SetPriceString() copies it into whichever price label is in use.
        /// </summary>
        private string m_sPriceString = string.Empty;

        #region Constructors and Setup

        /// <summary>
        /// Options MUST be specified in order to instantiate the configurator form.
        /// </summary>
        /// <param name="dataAccess"></param>
        /// <param name="programmingPoints"></param>
        /// <param name="imagesPath"></param>
        /// <param name="readOnly"></param>
        /// <param name="appConfig"></param>
        /// <param name="user"></param>
        /// <param name="productGroupName"></param>
        public FormPartsTree(IDataAccess dataAccess, AProgrammingPoints programmingPoints,
            string imagesPath, bool readOnly, PartsAppConfig appConfig, clsUser user,
            bool partsLineAllowInstallableFlag, string partsLineInstallableFlagName, bool partsLineAllowLaborCharge, bool partsLineShowInstallableFlag, clsApplicationObject appObject,
            ClientInfo clientInfo, List<String> productGroupName, clsQuotation quote)
        {
            m_DA = dataAccess;
            m_ReadOnly = readOnly;
            // The lock starts equal to the read-only flag; the PartSelectionLocked setter can
            // change it later only for a form that is not read-only.
            m_PartSelectionLocked = readOnly;  // intially part selection and readonly is the same
            m_sImagesPath = imagesPath;
            m_AppConfig = appConfig;
            m_oProgrammingPoints = programmingPoints;
            m_oAppObject = appObject;
            m_oClientInfo = clientInfo;

            ProductGroupName = productGroupName;
            m_oQuote = quote;

            // Must run before any control is touched; every property setter and control assignment
            // below dereferences controls it creates.
            InitializeComponent();

            // initialize help
            hpHelpProvider = new HelpProvider();
            // Adds the caption help button; the provider settings that follow open the given topic
            // of the help file for this form.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);  

            // These setters run for their side effects: the show-prices toggle, the location
            // controls and the custom part button all start hidden, and each setter rechecks the
            // separator.
            MaskPrice = false;
            AvailableClients = null;
            AllowCustomParts = false;

            // wire events
            txtSearch.GotFocus += new System.EventHandler(this.txtSearch_GotFocus);
            txtSearch.LostFocus += new System.EventHandler(this.txtSearch_LostFocus);
            txtCutLen.TextChanged += new System.EventHandler(this.txtCutLen_TextChanged);
            // The tree's selection events are wired before the tree is initialized below.
            partsTree.PartSelected += new PartsTreeControl.PartSelectedHandler(partsTree_PartSelected);
            partsTree.CustomPartSelected += new PartsTreeControl.CustomPartSelectedHandler(partsTree_CustomPartSelected);

            // Removing the parts browser in configuration disables the stock tree. The second
            // argument is true only in inventory selection mode.
            bool isStockPartTreeEnabled = !m_AppConfig.RemovePartsBrowser;
            partsTree.Initialize(m_DA, System.Convert.ToBoolean
                (m_AppConfig.PartConfiguratorBehaviorType == PartConfiguratorBehaviorType.InventorySelectionTool),
                isStockPartTreeEnabled, ProductGroupName, m_AppConfig, m_oProgrammingPoints, m_oQuote, m_oAppObject);
            // Read-only disables cut length, Accept and the cost box up front; DisplaySelectedPart
            // also keeps cut length disabled for read-only forms.
            if (readOnly) 
            { // read only
                txtCutLen.Enabled = false;
                this.buttonAccept.Enabled = false;
                tbPBCost.Enabled = false;
            }

            // On-hand lookups need all three conditions; when any fails, both on-hand labels stay
            // hidden and DisplaySelectedPart never writes a quantity.
            m_bGetOnHandQuantity = user.Manufacturer && !String.IsNullOrEmpty(m_AppConfig.InventoryConnectionString) &&
                ApplicationDatabaseSchema.IsCalnovioEnvironment(m_AppConfig.InventoryConnectionString);
            lblOnHandQuantity.Visible = m_bGetOnHandQuantity;
            lblOnHandQuantityText.Visible = m_bGetOnHandQuantity;

            // The labor charge row follows the caller's flag, while the installable box needs both
            // the allow and the show flags and takes its caption from the caller.
            this.txtLaborCharge.Visible = this.lblLaborCharge.Visible = partsLineAllowLaborCharge;
            this.chkInstallable.Visible = partsLineAllowInstallableFlag && partsLineShowInstallableFlag;
            this.chkInstallable.Text = partsLineInstallableFlagName;

            // show part detail (nothing selected at this time)
            DisplaySelectedPart();

            // Runs after the blank initial display. The handler consumes a pending StartWithSearch
            // or redisplays a part that was assigned before the form appeared.
            this.Shown += new System.EventHandler(FormPartsTree_Shown);

            // Either the configuration or the user's security right hides the price row of the
            // standard panel; the filtering panel's price is not affected here.
            if (m_AppConfig.HidePrice == true || user.ValidateSecurity("HidePricingInPartsConfigurator"))
            {
                lblPrice.Visible = false;
                lblPriceText.Visible = false;
            }

            #region client-specific modifications
            // apply any client-specific modifications here by switch statement
            switch (m_AppConfig.PartConfiguratorBehaviorType)
            {
                case PartConfiguratorBehaviorType.ProductCatalog:
                    this.Text = Strings.PartsConfiguratorTitle;
                    break;

                // Inventory selection mode retitles the form, removes the search dialog button,
                // hides the unit of measure, cut length, life-cycle dates, catalog, product and
                // style rows, and moves price and description up into rows left empty.
                case PartConfiguratorBehaviorType.InventorySelectionTool:

                    this.Text = Strings.StockUnits;
                    this.buttonExtendedSearch.Enabled = false;
                    lblUOM.Visible = false;
                    lblUOMText.Visible = false;
                    this.lblSearchByNumber.Text = Strings.SearchByStockUnitNumber;
                    buttonExtendedSearch.Visible = false;
                    // The caption label's width is measured before and after the new text, and the
                    // value label moves right by the difference. For example, growing from 70 to
                    // 110 pixels moves lblPartNumText 40 pixels right so the two labels do not
                    // overlap.
                    int offset = lblPartNum.Width;
                    lblPartNum.Text = Strings.StockUnitNumber;
                    offset = lblPartNum.Width - offset;
                    lblPartNumText.Left += offset;
                    this.groupBoxPartDetail.Text = Strings.SelectedStockUnit;
                    lblCutLen.Visible = false;
                    lblCutLenUnit.Visible = false;
                    txtCutLen.Visible = false;
                    lblAvailDate.Visible = false;
                    lblAvailDateText.Visible = false;
                    lblEndMfgDt.Visible = false;
                    lblEndMfgDtText.Visible = false;
                    lblObsoleteDt.Visible = false;
                    lblObsoleteDtText.Visible = false;
                    lblCatalog.Visible = false;
                    lblCatalogText.Visible = false;
                    lblProduct.Visible = false;
                    lblProductText.Visible = false;
                    lblStyle.Visible = false;
                    lblStyleText.Visible = false;
                    // Price takes the catalog row's position and description takes the product
                    // row's, both rows having been hidden just above.
                    lblPrice.Top = lblPriceText.Top = lblCatalogText.Top;
                    lblDesc.Top = lblDescText.Top = lblProductText.Top;
                    break;
            }
            #region Product Point Setup
            // With filtering configured, the filtering panel starts blank with the cost entry
            // hidden and the standard panel hidden; the Shown handler hides both again until a
            // part is displayed.
            if (m_AppConfig.UsePartFiltering)
            {
                this.lblPBItemNumberlbl.Text = Strings.ItemNumber;
                this.lblPBCategory.Text = string.Empty;
                this.lblPBDescription.Text = string.Empty;
                this.lblPBItemNumber.Text = string.Empty;
                this.lblPBPartPrice.Text = string.Empty;
                this.lblPBUnitOfMeasure.Text = string.Empty;
                EnablePriceEdit(false);
                pnlPBPartDetail.Visible = true;
                pnlStandardPartDetail.Visible = false;
            }
            #endregion
            #endregion
            // Applied last, after every layout change above, as a fixed form height.
            this.Height = 732;
            
        }

        /// <summary>
        /// Opens the configurator tree to the specified tree-window-set combination.
        /// </summary>
        /// <param name="WindowTreeID"></param>
        /// <param name="WindowSetID"></param>
        public void OpenTreeTo(string WindowTreeID, string WindowSetID)
        {
            // Passes straight to the tree; no selection event is handled here as a result of this
            // call.
            partsTree.OpenTreeTo(WindowTreeID, WindowSetID);
        }

        /// <summary>
        /// Set the ability to press enter to accept.
        /// </summary>
        private void txtSearch_LostFocus(object sender, EventArgs e)
        {
            // Leaving the search box makes Enter accept the dialog again; the GotFocus handler
            // below turns this off while typing a number.
            this.AcceptButton = this.buttonAccept;
        }

        /// <summary>
        /// Set to enter to exit search mode. <see cref="txtSearch_KeyDown"/>.
        /// </summary>
        private void txtSearch_GotFocus(object sender, EventArgs e)
        {
            // With no default button, Enter in the search box reaches txtSearch_KeyDown, which
            // runs the search instead of closing the form.
            this.AcceptButton = null;
        }

        /// <summary>
        /// Perform the search if the search button is clicked. <see cref="SearchByNumber"/>.
        /// </summary>
        private void buttonSearchByNumber_Click(object sender, EventArgs e)
        {
            SearchByNumber();
        }

        /// <summary>
        /// Search for a part by number.
        /// </summary>
        private void SearchByNumber()
        {
            // verify something valid is entered
            string sNumber = txtSearch.Text.Trim();
            // The trimmed text is written back so the box shows exactly what was searched; input
            // that is only whitespace becomes empty and is rejected below.
            txtSearch.Text = sNumber;

            // The prompt is worded for stock units in inventory mode and for parts otherwise, and
            // focus returns to the box.
            if (sNumber.Length < 1)
            {
                if (m_AppConfig.PartConfiguratorBehaviorType == PartConfiguratorBehaviorType.InventorySelectionTool)

                    MessageBox.Show(Strings.EnterAStockUnitNumber);
                else
                    MessageBox.Show(Strings.EnterAPartNumber);
                txtSearch.Focus();

                return;
            }

            Part foundPart = null;
            List<Part> resultParts;
            String sNumberToSearch = sNumber;

            // The search is scoped to the client, honoring the non-stock toggle, only when a
            // client is set and filtering is on; otherwise it searches by number alone.
            if (ClientID != null && UsePartFiltering)
                resultParts = m_DA.SelectByNumber(sNumberToSearch, ClientID.Value, tsbShowNonStockItems.Checked);
            else
                resultParts = m_DA.SelectByNumber(sNumberToSearch);

            // Only the first match is used; for example, three matching parts select the one at
            // index 0.
            if (resultParts != null && resultParts.Count > 0)
                foundPart = resultParts[0];
            else
                foundPart = null;

            // When nothing is found the current selection is left unchanged and the user is
            // prompted to try again.
            if (foundPart == null)
            {
                if (m_AppConfig.PartConfiguratorBehaviorType == PartConfiguratorBehaviorType.InventorySelectionTool)
                    MessageBox.Show(Strings.StockUnitNumberNotFound);
                else
                    MessageBox.Show(Strings.PartNumberNotFound);
                txtSearch.Focus();
                return;
            }

            // Goes through the overload that also selects the found part in the tree.
            ChangeSelectedPart(foundPart);
        }

        #endregion

        #region Public Methods and Properties

        /// <summary>
        /// Gets or sets the selected part.
        /// </summary>
        public Part SelectedPart
        {
            get { return m_SelectedPart; }
            // Assigning runs the full selection path immediately, including display and tree
            // selection. The setter reads value.PartType, so it expects a non-null part.
            set { ChangeSelectedPart(value); }
        }

        /// <summary>
        /// Element to ensure the selected part will not be changed.
        /// </summary>
        public bool PartSelectionLocked
        {
            // Ignored for a read-only form, whose lock stays on from construction.
            set 
            { 
                //Can't lock a part that is readonly.
                //Otherwise user won't be able to search or select another part.
                //Even thought if it is a read only part, user can't select nor save another part.
                if (!m_ReadOnly)
                {
                    m_PartSelectionLocked = value;
                    ToggleSelectionLock();
                }
            }
        }

        /// <summary>
        /// Element to prevent the changing of the selected part.
        /// </summary>
        private void ToggleSelectionLock()
        {
            // Locking disables searching, the tree, the toolbar, the cost box and Accept. The edit
            // handlers later enable Accept when a value differs from the part.
            txtSearch.Enabled = !m_PartSelectionLocked;
            buttonExtendedSearch.Enabled = !m_PartSelectionLocked;
            buttonSearchByNumber.Enabled = !m_PartSelectionLocked;
            partsTree.Enabled = !m_PartSelectionLocked;
            this.buttonAccept.Enabled = !m_PartSelectionLocked;
            // Setting Checked does not raise the toggle's Click handler, so the tree's non-stock
            // filter is not changed by locking.
            this.tsbShowNonStockItems.Checked = m_PartSelectionLocked;
            toolStrip1.Enabled = !m_PartSelectionLocked;
            tbPBCost.Enabled = !m_PartSelectionLocked;
        }

        /// <summary>
        /// Invoke the select part form and change the part based on that form.
        /// </summary>
        private void buttonExtendedSearch_Click(object sender, System.EventArgs e)
        {
            FormExtendedSearch search = new FormExtendedSearch(m_DA, UsePartFiltering, m_oQuote, m_oProgrammingPoints, m_oAppObject);
            // The dialog is scoped to the client only under filtering with a non-empty client
            // Guid.
            if (UsePartFiltering && ClientID != null && ClientID != Guid.Empty)
            {
               search.ClientID = ClientID;
            }
            
            if (this.Icon != null)
                search.Icon = this.Icon;
            if (search.ShowDialog() == DialogResult.OK)
            {
                // The part is reloaded by id and database id, and the dialog's part type is copied
                // on. A custom type sends the part to the tree in ChangeSelectedPart instead of
                // selecting it here.
                Part oTempPart = m_DA.GetPart(search.ChosenPartID, search.AdditionalDatabaseID);
                oTempPart.PartType = search.PartType;
                this.ChangeSelectedPart(oTempPart);
            }
        }

        /// <summary>
        /// Allows the caller to set the inital search pop-up.  Must be set before the form shows up.
        /// Use in context where selection result needs to be read and user doesn't need to search again.  
        /// </summary>
        /// <param name="Results">The parts to present as the initial results.</param>
        public void StartWithSearch(PartSearchResults Results)
        {
            // Only read by the Shown handler, so a call after the form has appeared has no effect.
            m_InitialSearch = Results;
        }

        #endregion

        #region Private Methods

        private void FormPartsTree_Shown(object sender, EventArgs e)
        {
            // Both panels start hidden. They stay hidden until a part is displayed, for example
            // when the initial search is cancelled and no part was preset.
            pnlPBPartDetail.Visible = false;
            pnlStandardPartDetail.Visible = false;
            // A pending initial search opens the search dialog over this form with those results.
            // Unlike the search button path, the chosen part's type is not copied from the dialog.
            if (m_InitialSearch != null)
            {
                FormExtendedSearch _search = new FormExtendedSearch(m_DA, UsePartFiltering, m_oQuote, m_oProgrammingPoints, m_oAppObject);
                if (this.Icon != null)
                    _search.Icon = this.Icon;
                _search.InitialResults = m_InitialSearch;
                if (_search.ShowDialog() == DialogResult.OK)
                {
                    Part oTempPart = m_DA.GetPart(_search.ChosenPartID, _search.AdditionalDatabaseID);
                    this.ChangeSelectedPart(oTempPart);
                }
            }
            else if (m_SelectedPart != null)
            {
                // A part assigned before the form appeared is run through selection again so a
                // panel and the tree reflect it now that the form is showing.
                ChangeSelectedPart(m_SelectedPart);
            }
            // Rechecked once the form is visible, because the toolbar items' Visible values follow
            // whether the strip itself is shown.
            ShowHideSeperator();
        }

        /// <summary>
        /// The tree's part as been changed.  Set both the selected part and change the tree to point to that part.
        /// </summary>
        /// <param name="part">The new selected part.</param>
        private void ChangeSelectedPart(Part part)
        {
            // Callers outside the tree use this overload so the tree moves to the new part.
            ChangeSelectedPart(part, true);
        }

        /// <summary>
        /// The tree's part as been changed.  Set both the selected part and change the tree to point to that part.
        /// </summary>
        /// <param name="part">The new selected part.</param>
        /// <param name="selectInTree">True to ensure the tree points to the new part.</param>
        private void ChangeSelectedPart(Part part, bool selectInTree)
        {
            // Custom parts are handed to the tree and not stored here; m_SelectedPart and the
            // display are left unchanged by this path.
            if (part.PartType == PartType.Custom)
            {
                partsTree.CustomPart = part;
                return;
            }
            m_SelectedPart = part;
            // The client is stamped on the part only once the location combo has a selection.
            if(tscLocation.SelectedItem!=null)
            {
                m_SelectedPart.SelectedClientID = this.ClientID;
            }
            // Under filtering, a non-stock part turns on non-stock display so the tree can show
            // it. When Client is set, the type is then recomputed from data access, so a part the
            // tree called NonStock becomes Stock if it is stock for that client.
            if (UsePartFiltering)
            {
                if (m_SelectedPart.PartType == PartType.NonStock)
                {
                    ShowNonStockItems = true;
                }
                if (Client != null)
                {
                    if (m_DA.IsPartStockPart(Client.ClientID, m_SelectedPart))
                    {
                        m_SelectedPart.PartType = PartType.Stock;
                    }
                    else
                    {
                        m_SelectedPart.PartType = PartType.NonStock;
                    }
                }
            }
            // Display comes before tree selection; the tree handler passes false because the tree
            // already points at the part.
            DisplaySelectedPart();
            
            if (selectInTree) partsTree.SelectPart(m_SelectedPart);

            // These two fields only ever set the controls, never clear them. For example, a part
            // with no labor charge leaves the previous part's labor text, such as 25, in the box.
            if (part.Installable == Installable.Yes)
                chkInstallable.Checked = true;
            if (part.LaborCharge > 0)
                txtLaborCharge.Text = part.LaborCharge.ToString();
        }


        /// <summary>
        /// Close the form when cancel is clicked.
        /// </summary>
        private void buttonCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Close the form when accept is clicked and an item selected.
        /// </summary>
        private void buttonAccept_Click(object sender, EventArgs e)
        {
            // Checks run in order and each failure returns with the dialog still open and the part
            // only partly updated.
            if (m_SelectedPart == null)
            {
                MessageBox.Show(Strings.SelectAPartBeforeAccepting);
                return;
            }

            // Clearing and then setting the same message makes the provider treat it as a new
            // error and show its icon again beside the cost box.
            var errorText = this.m_oErrorProvider.GetError(tbPBCost);
            if (!string.IsNullOrEmpty(errorText))
            {
                m_oErrorProvider.SetError(tbPBCost, null);
                m_oErrorProvider.SetError(tbPBCost, errorText);
                return;
            }

            // The client is stamped even when it is null, replacing any value set during
            // selection.
            m_SelectedPart.SelectedClientID = ClientID;

            // Under filtering, non-stock and custom parts take their cost from the box.
            if (UsePartFiltering)
            {
                if (m_SelectedPart.PartType == PartType.NonStock || m_SelectedPart.PartType == PartType.Custom)
                {
                    float temp = 0;
                    // The text is parsed as currency in the current culture, so in a US culture
                    // "$12.50" gives 12.5.
                    if (this.tbPBCost.Text != null && float.TryParse(this.tbPBCost.Text, System.Globalization.NumberStyles.Currency, System.Globalization.CultureInfo.CurrentCulture, out temp))
                    {
                        m_SelectedPart.CustomPartCost = temp;
                    }
                    else
                    {
                        m_SelectedPart.CustomPartCost = 0;
                    }
                    // An empty or unparseable box stores 0, and a cost of 0 marks pricing
                    // incomplete while still accepting.
                    if (m_SelectedPart.CustomPartCost == 0)
                    {
                        m_SelectedPart.PricingComplete = false;
                    }
                }
            }

            // Cut length is required for cut-length parts; an empty box prompts and stays open.
            if (m_SelectedPart.AllowsCutLength)
            {
                float fCutVal = -1;
                String sCutVal = this.txtCutLen.Text;
                if (sCutVal.Length == 0)
                {
                    MessageBox.Show(Strings.EnterACutLength);
                    return;
                }
                try
                {
                    // A conversion failure is swallowed and leaves -1, so badly formatted text
                    // gets the same message as zero or a negative value.
                    fCutVal = System.Convert.ToSingle(sCutVal);
                }
                catch { }

                // Zero and negative values are rejected. The upper bound applies only when the
                // part has a stock length: with a stock length of 120 and unit "in", 150 is
                // refused with a message naming 120 and "in".
                if (fCutVal <= 0)
                {
                    MessageBox.Show(Strings.TheCutLengthIsNotProperlyFormattedEnterAPositiveNumber);
                    return;
                }
                else if (m_SelectedPart.StockLength != null && fCutVal > m_SelectedPart.StockLength)
                {
                    MessageBox.Show(Strings.TheEnteredCutLengthExceedsTheStockLengthOf + m_SelectedPart.StockLength.ToString() + (m_SelectedPart.CutLengthUnitOfMeasure == null ? "." : " " + m_SelectedPart.CutLengthUnitOfMeasure + ".") + " " + Strings.EnterALowerNumber);
                    return;
                }

                m_SelectedPart.CutLength = fCutVal;

            }

            // A visible labor box must parse as a double, so an empty visible box is rejected; a
            // hidden box skips this check.
            if (txtLaborCharge.Visible)
            {
                double testPrice = 0;
                if (!double.TryParse(txtLaborCharge.Text, out testPrice))
                {
                    MessageBox.Show(Strings.TheLaborChargeIsNotProperlyFormattedEnterANumber);
                    return;
                }
            }

            // The checkbox always overwrites the part's flag, so an unchecked box sets
            // Installable.No.
            if (chkInstallable.Checked)
            {
                m_SelectedPart.Installable = Installable.Yes;
            }
            else
            {
                m_SelectedPart.Installable = Installable.No;
            }

            // Any remaining labor text is written even when the box is hidden, for example text
            // left by ChangeSelectedPart.
            if (txtLaborCharge.Text.Length > 0)
                m_SelectedPart.LaborCharge = Convert.ToDouble(txtLaborCharge.Text);

            // Setting OK closes the modal form; the caller reads SelectedPart afterwards.
            this.DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Used to select aexisting part.
        /// </summary>
        /// <param name="PartID">The part to look for.</param>
        /// <param name="AdditionalDatabaseID">The database id for the part.</param>
        private void partsTree_PartSelected(int PartID, int AdditionalDatabaseID, bool isStockPart, List<String> AssociatedProductGroups)
        {
            //if there is no selected part (which means the dialog is operating in inventory selection mode), 
            //or the selected part is different from the one that has been selected, then create a new selected part based
            //on the tree selection
            if (!m_PartSelectionLocked &&
                (m_SelectedPart == null || PartID != m_SelectedPart.PartID ||
                AdditionalDatabaseID != m_SelectedPart.AdditionalDatabaseID))
            {
                // Reached only when unlocked and the id or database id differs from the current
                // part, so reselecting the same node does nothing. A fresh copy is loaded, and the
                // tree's product groups and stock flag are applied before selection.
                Part oTempPart = m_DA.GetPart(PartID, AdditionalDatabaseID);
                oTempPart.AssociatedProductGroups = AssociatedProductGroups;
                if (isStockPart)
                {
                    oTempPart.PartType = PartType.Stock;
                }
                else
                {
                    oTempPart.PartType = PartType.NonStock;
                }
                // Passes false because the tree already shows this node, and selecting it again
                // would be redundant.
                this.ChangeSelectedPart(oTempPart, false);
            }
        }

        /// <summary>
        /// Choose a custom part in the tree.
        /// </summary>
        /// <param name="part">The custom part to choose.</param>
        private void partsTree_CustomPartSelected(Part part)
        {
            // Stores and shows the tree's custom part directly. This skips ChangeSelectedPart's
            // client stamping, stock reclassification and tree selection.
            m_SelectedPart = part;
            DisplaySelectedPart();
        }

        /// <summary>
        /// Calculate the price of the current selected part
        /// based on the current cut length and cut price multiplier.
        /// </summary>
        /// <returns>The price of the selected part with the cut length,
        /// returns empty string if could no calculate.</returns>
        private string CalculateCutLengthPrice()
        {
            // Unparseable or empty text leaves a cut length of 0, which is still priced. The
            // method reads m_SelectedPart, so a part must be selected.
            float cutLength = 0;
            if (txtCutLen.Text.Length != 0)
            {
                try
                {
                    cutLength = System.Convert.ToSingle(txtCutLen.Text);
                }
                catch { }
            }

            // A null price from the part gives an empty string; otherwise the price is formatted
            // as currency in the current culture.
            float? retVal = m_SelectedPart.CalculateListPrice(cutLength);
            if (retVal != null)
                return retVal.Value.ToString("C");

            return "";
        }

        /// <summary>
        /// Display the updated price if the cut length is changed.
        /// </summary>
        private void txtCutLen_TextChanged(object sender, EventArgs e)
        {
            // if any of this variables are null stop, if not go on

            if (m_SelectedPart != null && m_SelectedPart.AllowsCutLength)
            {
                // Only precise mode reprices as the user types; the other modes show text that
                // does not depend on the cut length entered.
                if (m_AppConfig.CutLengthPriceDisplay == CutLengthPriceDisplayOption.Precise)
                {
                    String s = CalculateCutLengthPrice();
                    if (s != lblPriceText.Text)
                        SetPriceString(s);
                }
            }

            // While locked, Accept is enabled only when the typed length differs from the part.
            // For example, with a stored length of 10, typing 12 enables it and typing 10 again
            // disables it, and unparseable text counts as 0.
            if (m_PartSelectionLocked)
            {
                //Check if the cut length was changed, if so, enable accept button.
                float fCutVal = 0;
                String sCutVal = this.txtCutLen.Text;
                if (sCutVal.Length != 0)
                {
                    try
                    {
                        fCutVal = System.Convert.ToSingle(sCutVal);
                    }
                    catch { }
                }
                if (m_SelectedPart.CutLength != fCutVal)
                {
                    buttonAccept.Enabled = true;
                }
                else
                {
                    buttonAccept.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Display part information.
        /// </summary>
        private void DisplaySelectedPart()
        {
            // The configuration flag, not the UsePartFiltering property, picks which panel is
            // filled and shown.
            if (!m_AppConfig.UsePartFiltering)
            {
                // With no part, every standard field is blanked, cut length is cleared and
                // disabled, and the image is removed before returning.
                if (m_SelectedPart == null)
                {
                    // reset text
                    this.lblBrandText.Text = String.Empty;
                    this.lblCatalogText.Text = String.Empty;
                    this.lblProductText.Text = String.Empty;
                    this.lblStyleText.Text = String.Empty;
                    this.lblPartNumText.Text = String.Empty;
                    this.lblDescText.Text = String.Empty;
                    this.lblUOMText.Text = String.Empty;
                    this.SetPriceString(String.Empty);
                    this.lblAvailDateText.Text = String.Empty;
                    this.lblEndMfgDtText.Text = String.Empty;
                    this.lblObsoleteDtText.Text = String.Empty;
                    this.lblCutLenUnit.Text = String.Empty;
                    this.lblOnHandQuantityText.Text = String.Empty;
                    this.lblReplacementCodeText.Text = String.Empty;
                    this.lblLeadTimeText.Text = String.Empty;

                    // reset cut length
                    this.txtCutLen.Clear();
                    this.txtCutLen.Enabled = false;

                    // clear image location
                    this.pbPartImage.ImageLocation = null;

                    return;
                }

                // These fields are copied as they are, so a null property shows an empty label.
                lblPartNumText.Text = m_SelectedPart.PartNumber;
                lblDescText.Text = m_SelectedPart.Description;
                lblUOMText.Text = m_SelectedPart.UnitOfMeasure;

                // part behavior
                lblBrandText.Text = m_SelectedPart.Brand;
                lblCatalogText.Text = m_SelectedPart.Catalog;
                lblProductText.Text = m_SelectedPart.Product;
                lblStyleText.Text = m_SelectedPart.StyleShape;
                this.lblReplacementCodeText.Text = m_SelectedPart.ReplacementItemMasterCode;

                // life cycle
                if (m_SelectedPart.AvailableDate == DateTime.MinValue)
                    lblAvailDateText.Text = String.Empty;
                else
                    lblAvailDateText.Text = m_SelectedPart.AvailableDate.ToShortDateString();

                // DateTime.MinValue for the available date and MaxValue for the end and obsolete
                // dates mean the date is not set, so the label is left blank.
                if (m_SelectedPart.EndManufactureDate == DateTime.MaxValue)
                    lblEndMfgDtText.Text = String.Empty;
                else
                    lblEndMfgDtText.Text = m_SelectedPart.EndManufactureDate.ToShortDateString();

                if (m_SelectedPart.ObsoleteDate == DateTime.MaxValue)
                    lblObsoleteDtText.Text = String.Empty;
                else
                    lblObsoleteDtText.Text = m_SelectedPart.ObsoleteDate.ToShortDateString();

                // cut length info
                if (m_SelectedPart.AllowsCutLength)
                {
                    this.lblCutLenUnit.Text = m_SelectedPart.CutLengthUnitOfMeasure;
                    this.txtCutLen.Text = m_SelectedPart.CutLength.ToString();
                    // Cut length is editable only for cut-length parts on a form that is not
                    // read-only.
                    this.txtCutLen.Enabled = ((!m_ReadOnly) ? true : false);
                }
                else
                {
                    this.lblCutLenUnit.Text = String.Empty;
                    // reset cut length
                    this.txtCutLen.Clear();
                    this.txtCutLen.Enabled = false;
                } 

                // UpdatePriceDisplay reads m_SelectedPart, so it must stay after the null return
                // above.
                UpdatePriceDisplay();
                // The brand name selects a sibling image folder. For example, images path
                // "C:\Img\", brand "X" and file "a.png" give "C:\Img\..\XImages\a.png"; with no
                // brand name the file sits in the images path itself.
                string brandName = m_DA.GetPKBrandName(m_SelectedPart.BrandID, m_SelectedPart.AdditionalDatabaseID);

                // The SVG field is used only when its name does not end in SVG or SVGZ; for
                // example "p.svg" falls through to the PNG field, and with no PNG name the image
                // is cleared.
                string imageSubDir = brandName != null && brandName.Length > 0 ? ("..\\" + brandName + "Images\\") : String.Empty;

                // if image file parameters
                if (m_SelectedPart.ImageFileNameSVG != null && m_SelectedPart.ImageFileNameSVG.Length > 0
                    && !m_SelectedPart.ImageFileNameSVG.EndsWith("SVGZ", StringComparison.OrdinalIgnoreCase)
                    && !m_SelectedPart.ImageFileNameSVG.EndsWith("SVG", StringComparison.OrdinalIgnoreCase))
                {
                    //Part Configurator control doesn't support SVGZ and SVG. So if relative SVGZ or SVG file is existing, don't draw it.
                    string imagePath = m_sImagesPath + imageSubDir + m_SelectedPart.ImageFileNameSVG;
                    this.pbPartImage.ImageLocation = imagePath;
                }
                else if (m_SelectedPart.ImageFileNamePNG != null && m_SelectedPart.ImageFileNamePNG.Length > 0)
                {
                    string imagePath = m_sImagesPath + imageSubDir + m_SelectedPart.ImageFileNamePNG;
                    this.pbPartImage.ImageLocation = imagePath;
                }
                else
                {
                    pbPartImage.ImageLocation = null;
                }
                // A successful lookup shows the quantity just read into the part. A failed lookup
                // shows a fixed placeholder only when lookups are enabled, and the label is hidden
                // otherwise.
                if (GetOnHandQuantity(m_SelectedPart))
                {
                    this.lblOnHandQuantityText.Text = m_SelectedPart.OnHandQuantity.ToString();
                }
                else
                {
                    if (m_bGetOnHandQuantity)
                    {
                        this.lblOnHandQuantityText.Text = "XX";
                    }
                }

                // A negative lead time blanks the label; otherwise the days value is formatted
                // into the localized lead-time text.
                this.lblLeadTimeText.Text = m_SelectedPart.LeadTime >= 0 ? String.Format(Strings.LeadTimeDays, m_SelectedPart.LeadTime) : String.Empty;

                pnlPBPartDetail.Visible = false;
                pnlStandardPartDetail.Visible = true;
            }
            else
            {
                // In the filtering panel, no part blanks every field, clears the image and hides
                // the cost entry before returning.
                if (this.SelectedPart == null)
                {
                    this.lblPBItemNumberlbl.Text = Strings.ItemNumber;
                    this.lblPBCategory.Text = string.Empty;
                    this.lblPBDescription.Text = string.Empty;
                    this.lblPBItemNumber.Text = string.Empty;
                    this.lblPBPartPrice.Text = string.Empty;
                    this.lblPBUnitOfMeasure.Text = string.Empty;
                    this.tbPBCost.Text = string.Empty;
                    this.pbPartImage.ImageLocation = null;
                    EnablePriceEdit(false);
                    return;
                }
                else if (m_SelectedPart.PartType == PartType.Custom)
                {
                    // For a custom part, the description moves into the category slot under a
                    // Description caption, the description row is hidden, and the cost box is
                    // cleared and offered unless CostIsReadonly.
                    this.lblPBItemNumberlbl.Text = Strings.Description;
                    this.lblPBCategory.Text = m_SelectedPart.Description;
                    this.lblPBItemNumber.Text = m_SelectedPart.PartNumber;
                    this.lblPBDescription.Visible = false;
                    this.lblPBDescriptionlbl.Visible = false;
                    this.tbPBCost.Text = string.Empty;
                    this.pbPartImage.ImageLocation = null;
                    EnablePriceEdit(true);
                }
                else
                {
                    this.lblPBItemNumberlbl.Text = Strings.ItemNumber;
                    this.lblPBItemNumber.Text = m_SelectedPart.PartNumber;
                    // Joins brand, catalog, product and style with dots, for example "B.C.P.S".
                    // This is the same dotted shape the special order part handler splits back
                    // apart.
                    this.lblPBCategory.Text = $"{m_SelectedPart.Brand}.{m_SelectedPart.Catalog}.{m_SelectedPart.Product}.{m_SelectedPart.StyleShape}";
                    this.lblPBDescription.Visible = true;
                    this.lblPBDescriptionlbl.Visible = true;
                    this.lblPBDescription.Text = m_SelectedPart.Description;
                    this.tbPBCost.Text = string.Empty;
                    // The cost box is cleared, then offered only for non-stock parts;
                    // SetPriceString refills it from CustomPartCost when one is set.
                    EnablePriceEdit(m_SelectedPart.PartType == PartType.NonStock);
                    string brandName = m_DA.GetPKBrandName(m_SelectedPart.BrandID, m_SelectedPart.AdditionalDatabaseID);

                    string imageSubDir = brandName != null && brandName.Length > 0 ? ("..\\" + brandName + "Images\\") : String.Empty;

                    // if image file parameters
                    if (m_SelectedPart.ImageFileNameSVG != null && m_SelectedPart.ImageFileNameSVG.Length > 0
                        && !m_SelectedPart.ImageFileNameSVG.EndsWith("SVGZ", StringComparison.OrdinalIgnoreCase)
                        && !m_SelectedPart.ImageFileNameSVG.EndsWith("SVG", StringComparison.OrdinalIgnoreCase))
                    {
                        //Part Configurator control doesn't support SVGZ and SVG. So if relative SVGZ or SVG file is existing, don't draw it.
                        string imagePath = m_sImagesPath + imageSubDir + m_SelectedPart.ImageFileNameSVG;
                        this.pbPartImage.ImageLocation = imagePath;
                    }
                    else if (m_SelectedPart.ImageFileNamePNG != null && m_SelectedPart.ImageFileNamePNG.Length > 0)
                    {
                        string imagePath = m_sImagesPath + imageSubDir + m_SelectedPart.ImageFileNamePNG;
                        this.pbPartImage.ImageLocation = imagePath;
                    }
                    else
                    {
                        pbPartImage.ImageLocation = null;
                    }
                }
                // Set for every part reaching here, including custom parts.
                this.lblPBUnitOfMeasure.Text = m_SelectedPart.UnitOfMeasure;

                // Builds the price text, and through SetPriceString lays out the price row and
                // cost box for this part type.
                this.UpdatePriceDisplay();

                pnlPBPartDetail.Visible = true;
                pnlStandardPartDetail.Visible = false;
            }

        }

        /// <summary>
        /// Change the price string.
        /// </summary>
        private void UpdatePriceDisplay()
        {
            // custom parts show their custom cost if it has been set,
            // configurable parts show a helper message unless stock units are selected,
            // cut length parts follow the cut length price display option,
            // all other parts show the list price plus the price adder
            if (m_SelectedPart.PartType == PartType.Custom)
            {
                // A custom part with no cost yet keeps the last price string rather than replacing
                // it.
                if (SelectedPart.CustomPartCost.HasValue)
                    SetPriceString(SelectedPart.CustomPartCost.Value.ToString("C"));
                else
                    SetPriceString();
            }
            else if (m_SelectedPart.Configurable == true)
            {
                // In inventory mode configurable parts show list price plus adder; for example 10
                // plus 2.5 shows "$12.50" in a US culture.
                if(this.m_AppConfig.PartConfiguratorBehaviorType != PartConfiguratorBehaviorType.InventorySelectionTool)
                    SetPriceString(Strings.PriceDisplayForConfigurablePart);
                else
                    SetPriceString((m_SelectedPart.ListPricePerUnit + m_SelectedPart.ListPriceAdder).ToString("c"));
            }
            else if (m_SelectedPart.AllowsCutLength == true)
            {
                string s;
                switch (this.m_AppConfig.CutLengthPriceDisplay)
                {
                    // Normal mode shows the per-unit price, a per-length suffix when pricing
                    // follows cut length, and the adder only when it is positive.
                    case CutLengthPriceDisplayOption.Normal:
                        s = m_SelectedPart.ListPricePerUnit.ToString("c");
                        if (m_SelectedPart.PricingUnitOfMeasureSource == PartUnitOfMeasureSource.CutLength)
                        {
                            if (m_SelectedPart.CutLengthUnitOfMeasure == null)
                                s += " " + Strings.PerUnitLength;
                            else
                                s += " " + Strings.Per + " " + m_SelectedPart.CutLengthUnitOfMeasure;
                        }
                        // For example, a per-unit price of 3 and an adder of 5 append ", ", the
                        // localized plus word and "$5.00" after the "$3.00" and its suffix.
                        if (m_SelectedPart.ListPriceAdder > 0.0f)
                            s += ", " + Strings.Plus + " " + m_SelectedPart.ListPriceAdder.ToString("c");
                        break;

                    case CutLengthPriceDisplayOption.Precise:
                        s = CalculateCutLengthPrice();
                        break;

                    // Any other display option shows a fixed message that the price depends on the
                    // cut length.
                    default:
                        s = Strings.DependsOnCutLength;
                        break;
                }
                SetPriceString(s);
            }
            else
            {
                // Plain parts show list price plus adder; an adder of 0 shows the list price
                // alone.
                float fPrice = m_SelectedPart.ListPricePerUnit + m_SelectedPart.ListPriceAdder;
                SetPriceString(fPrice.ToString("c"));
            }


        }

        /// <summary>
        /// Get the quantity on hand for a given part.
        /// </summary>
        /// <param name="oPart">The part in question.</param>
        private bool GetOnHandQuantity(Part oPart)
        {
            bool bRetVal = false;

            // Returns false without querying when lookups are disabled or the part is null.
            // Otherwise a new remote accessor is created for each call, and its result is
            // returned.
            if (m_bGetOnHandQuantity && oPart != null)
            {
                var oAddOnData = new ApplicationRemoteDataAccess(m_AppConfig.InventoryConnectionString);

                bRetVal = oAddOnData.GetOnHandQuantity(oPart);
            }

            return bRetVal;
        }

        /// <summary>
        /// Determines if the key pressed is proper for a valid nonnegative integer, suppresses key press if not nonnegative.
        /// </summary>
        private void txtLaborCharge_KeyPress(object sender, KeyPressEventArgs e)
        {
            KeyPressedIntNoNegative(sender, e, "txtLaborCharge");
        }

        private void KeyPressedIntNoNegative(object sender, KeyPressEventArgs e, String WhereFrom)
        {
            TextBox txt = (TextBox)sender;

            // Backspace is always allowed so the user can delete characters.
            if (e.KeyChar != '\b')
            {
                // int.Parse accepts a leading minus sign, so '-' and the parentheses are rejected
                // here explicitly before the parse check below.
                if (e.KeyChar == '-' || e.KeyChar == '(' || e.KeyChar == ')')
                {
                    MessageBox.Show(this, Strings.ValueMustBeAPositiveNumberPleaseRetry, Strings.NegativeValueEncountered, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    e.Handled = true;
                    return;
                }

                // The key is typed at the caret over any selection before parsing. For example,
                // '5' typed after "12" gives "125" and is allowed, while '.' typed there is rejected.
                // int.Parse also rejects values above 2147483647, so typed labor charges are whole
                // numbers only.
                string s = txt.Text.Remove(txt.SelectionStart, txt.SelectionLength).Insert(txt.SelectionStart, e.KeyChar.ToString());
                try { int i = int.Parse(s); }
                catch
                {
                    MessageBox.Show(this, Strings.ValueMustBeAPositiveNumberPleaseRetry, Strings.NegativeValueEncountered, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    e.Handled = true;
                    return;
                }
            }
        }

        /// <summary>
        /// While locked, Accept is enabled only when the typed charge differs from the part's;
        /// unparseable or empty text counts as 0.
        /// </summary>
        private void txtLaborCharge_TextChanged(object sender, EventArgs e)
        {
            if (m_PartSelectionLocked)
            {
                //Check if the labor charge was changed, if so, enable accept button.
                float fValue = 0;
                try { fValue = System.Convert.ToSingle(txtLaborCharge.Text); }
                catch { }
                if (m_SelectedPart.LaborCharge != fValue)
                {
                    buttonAccept.Enabled = true;
                }
                else
                {
                    buttonAccept.Enabled = false;
                }
            }
        }

        private void chkInstallable_CheckedChanged(object sender, EventArgs e)
        {
            // While locked, Accept is enabled only when the box differs from the part's
            // installable flag, so toggling it back disables Accept again.
            if (m_PartSelectionLocked)
            {
                //Check if installable was changed, if so, enable accept button.
                bool bValue = false;
                if (m_SelectedPart.Installable == Installable.Yes)
                {
                    bValue = true;
                }

                if (bValue != chkInstallable.Checked)
                {
                    buttonAccept.Enabled = true;
                }
                else
                {
                    buttonAccept.Enabled = false;
                }
            }
        }
        #endregion

        /// <summary>
        /// Perform a search if the Enter key is pressed.  This is an unfortunate workaround becuase there is no possibility to have two buttons with the same default.
        /// </summary>
        private void txtSearch_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter runs the number search, and marking the key handled stops it going further.
            if (e.KeyCode == Keys.Return)
            {
                buttonSearchByNumber.PerformClick();
                e.Handled = true;
            }
        }

        /// <summary>
        /// Show all non-stock parts.
        /// </summary>
        private void toolStripButton1_Click(object sender, EventArgs e)
        {
            // CheckOnClick has already flipped Checked before Click fires, so the new state goes
            // to the tree and the caption switches between show and hide.
            partsTree.ShowNonStockItems = tsbShowNonStockItems.Checked;
            if (tsbShowNonStockItems.Checked)
                tsbShowNonStockItems.Text = Strings.HideNonStockItems;
            else
                tsbShowNonStockItems.Text = Strings.ShowNonStockItems;
            // Reselects the current part so the tree shows it under the new filter.
            partsTree.SelectPart(SelectedPart);
        }

        /// <summary>
        /// Create a special order part.
        /// </summary>
        private void toolStripButton2_Click(object sender, EventArgs e)
        {
            // Creates or edits the single special order part held by the tree.
            EditSpecialOrderPartParameter parms = new EditSpecialOrderPartParameter(m_oAppObject);

            // An existing custom part prefills the parameters with its number, units and
            // description.
            if (partsTree.CustomPart != null)
            {
                parms.PartNumber = partsTree.CustomPart.PartNumber;
                parms.UOM = partsTree.CustomPart.UnitOfMeasure;
                parms.PricingUOM = partsTree.CustomPart.PricingUnitOfMeasure;
                parms.Description = partsTree.CustomPart.Description;
                parms.SentToPE = false;

                // When that part is the current selection, a non-empty cost box must parse as a
                // non-negative currency value or the edit is cancelled with a message.
                if (m_SelectedPart == partsTree.CustomPart)
                {
                    if (!string.IsNullOrEmpty(tbPBCost.Text))
                    {
                        float temp = 0;
                        if (float.TryParse(tbPBCost.Text, System.Globalization.NumberStyles.Currency, System.Globalization.CultureInfo.CurrentCulture, out temp) && temp >= 0)
                        {
                            partsTree.CustomPart.CustomPartCost = temp;
                        }
                        else
                        {
                            MessageBox.Show(Strings.EnterANumericCurrencyGreaterOrEqualToZero);
                            return;
                        }
                    }
                }

                // The price is passed only when the custom part has a cost; otherwise the
                // parameter keeps its default.
                parms.PartType = WeltaRia.ProgrammingPoints.PartConfiguratorPartType.Custom;
                if (partsTree.CustomPart.CustomPartCost != null)
                    parms.Price = partsTree.CustomPart.CustomPartCost.Value;
            }
            else
            {
                // With no custom part yet, the parameters start empty with a price of 0.
                parms.PartNumber = null;
                parms.UOM = null;
                parms.PricingUOM = null;
                parms.Description = null;
                parms.Price = 0;
                parms.SentToPE = false;
                parms.PartType = WeltaRia.ProgrammingPoints.PartConfiguratorPartType.Custom;
            }

            // The parent window handle lets the programming point open its own window over this
            // form.
            parms.ParentConfiguratorType = this.ParentConfiguratorType;
            parms.ParentWindowHandle = this.Handle;

            parms.IsSOPart = true;
            parms.PartCreated = false;

            // The programming point edits the parameters in place and sets PartCreated to report
            // success.
            m_oProgrammingPoints.EditSpecialOrderPart(parms);

            // On success a new part with id 0 is built from the returned fields, and its type is
            // converted from the programming point's part type.
            if (parms.PartCreated)
            {
                Part oTemp = new Part(0);

                oTemp.PartType = PartTypeUtils.PartConfiguratorPartTypeToPartType(parms.PartType);
                oTemp.PartNumber = parms.PartNumber;
                oTemp.Description = parms.Description;
                oTemp.UnitOfMeasure = parms.UOM;
                oTemp.PricingUnitOfMeasure = parms.PricingUOM;

                // Splits the description on dots and reads four segments, so it expects at least
                // three dots. For example "B.C.P.S" gives brand B, catalog C, product P and style
                // S, while "B..P.S" leaves catalog unset.
                string[] arrSplit = parms.Description.Split(new char[] { '.' });
                if (arrSplit[0] != string.Empty)
                    oTemp.Brand = arrSplit[0];
                if (arrSplit[1] != string.Empty)
                    oTemp.Catalog = arrSplit[1];
                if (arrSplit[2] != string.Empty)
                    oTemp.Product = arrSplit[2];
                if (arrSplit[3] != string.Empty)
                    oTemp.StyleShape = arrSplit[3];
                oTemp.CustomPartCost = parms.Price;

                // The new part goes to the tree, not to m_SelectedPart, and the button caption
                // changes to the edit wording.
                partsTree.CustomPart = oTemp;
                this.tsbCreateCustomPart.Text = Strings.EditSpecialOrderPart;
            }
        }

        /// <summary>
        /// Binds the id into a parameterless call and defers to the overload below.
        /// </summary>
        private IEnumerable<ComboBoxItemData> GetComboBoxData(String category,
            int id, Action<PartConfiguratorCategoryInformation> programmingPoint, _Func<int, IEnumerable<ComboBoxItemData>> dataAccess)
        {
            // The data access call is wrapped in a lambda, so it runs only if the programming
            // point supplies no items.
            return GetComboBoxData(category, programmingPoint, () => { return dataAccess(id); });
        }

        private IEnumerable<ComboBoxItemData> GetComboBoxData(String category,
            Action<PartConfiguratorCategoryInformation> programmingPoint, _Func<IEnumerable<ComboBoxItemData>> dataAccess)
        {
            IEnumerable<ComboBoxItemData> data = new ComboBoxItemData[0];
            // A programming point is asked for the choices for this category first, and the data
            // access function is the fallback.
            if (programmingPoint != null)//We call this if we need a special set of choices, which we call from a provided pnt
            {
                PartConfiguratorCategoryInformation arg = new PartConfiguratorCategoryInformation();
                arg.ParentConfiguratorType = this.ParentConfiguratorType;
                arg.CurrentCategory = category;
                programmingPoint(arg);

                // Each supplied string becomes an item with Value 0, so callers cannot tell these
                // items apart by value.
                if (arg.HasData)//IF data was provided, Great, use it. Else fallback to the DA
                {
                    List<ComboBoxItemData> comboData = new List<ComboBoxItemData>();
                    foreach (String s in arg.AvailableItems)
                    {
                        comboData.Add(new ComboBoxItemData { Value = 0, Display = s });
                    }
                    data = comboData;
                }
                else//If there was no data provided by the pnt, then Do our datasource
                {
                    data = dataAccess();
                }
            }
            else//get data from the DA.
            {
                data = dataAccess();
            }
            return data;
        }

        /// <summary>
        /// The price is redrawn first because IsPriceMasked reads the new checked state; the
        /// caption then switches between show and hide cost.
        /// </summary>
        private void tsbShowPrices_CheckedChanged(object sender, EventArgs e)
        {
            SetPriceString();
            if (tsbShowPrices.Checked)
                tsbShowPrices.Text = Strings.HideCost;
            else
                tsbShowPrices.Text = Strings.ShowCost;
        }

        private void tscLocation_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedValue is the bound Guid key. Setting ClientID may reload the tree, and the
            // current part is then run through selection again so the new client is stamped on it
            // and it is selected in the tree.
            this.ClientID = (Guid)tscLocation.ComboBox.SelectedValue;
            if (m_SelectedPart != null)
                ChangeSelectedPart(m_SelectedPart);
        }

        private void SetPriceString()
        {
            // In the filtering panel, custom and non-stock parts get cost handling, other parts
            // get a Price row, and no part gets a blank price.
            if (m_AppConfig.UsePartFiltering)
            {
                if (m_SelectedPart != null && (m_SelectedPart.PartType == PartType.Custom || m_SelectedPart.PartType == PartType.NonStock))
                {
                    // When a cost exists and cannot be edited, the price row is relabelled Cost
                    // and shows it, masked when required.
                    if (m_SelectedPart.CustomPartCost.HasValue && CostIsReadonly)
                    {
                        lblPBPartPricelbl.Text = Strings.Cost;
                        if (IsPriceMasked())
                        {
                            // The mask is one star per character of the unformatted cost; for
                            // example, 12.5 gives "****".
                            lblPBPartPrice.Text = new string('*', m_SelectedPart.CustomPartCost.Value.ToString().Length);
                        }
                        else
                        {
                            lblPBPartPrice.Text = m_sPriceString;
                        }
                    }
                    else
                    {
                        // The price row is removed from the panel outright. The branch for other
                        // parts below adds it back.
                        if (pnlPBPartDetail.Contains(lblPBPartPricelbl))
                        {
                            pnlPBPartDetail.Controls.Remove(lblPBPartPricelbl);
                            pnlPBPartDetail.Controls.Remove(lblPBPartPrice);
                        }

                        // The cost controls are placed 4 pixels below the category row when the
                        // description row is hidden, and below the description row otherwise. For
                        // example, a category label at Y 40 with height 15 puts the cost label at
                        // Y 59.
                        if (!lblPBDescriptionlbl.Visible && pnlPBPartDetail.Visible)
                        {
                            Point costLblLbl = new Point(lblPBCategorylbl.Location.X, lblPBCategorylbl.Location.Y + lblPBCategorylbl.Height + 4);
                            lblPBCost.Location = costLblLbl;

                            Point costTxtLbl = new Point(lblPBCategory.Location.X, lblPBCategory.Location.Y + lblPBCategory.Height + 4);
                            tbPBCost.Location = costTxtLbl;
                        }
                        else
                        {
                            Point costLblLbl = new Point(lblPBDescriptionlbl.Location.X, lblPBDescriptionlbl.Location.Y + lblPBDescriptionlbl.Height + 4);
                            lblPBCost.Location = costLblLbl;

                            Point costTxtLbl = new Point(lblPBDescription.Location.X, lblPBDescription.Location.Y + lblPBDescription.Height + 4);
                            tbPBCost.Location = costTxtLbl;
                        }

                    }
                    // The password character hides typed cost while masking is on; the box is then
                    // refilled with the stored cost formatted as currency.
                    tbPBCost.UseSystemPasswordChar = IsPriceMasked();
                    if (m_SelectedPart.CustomPartCost.HasValue)
                        tbPBCost.Text = m_SelectedPart.CustomPartCost.Value.ToString("c");
                    
                }
                else
                {
                    this.lblPBPartPricelbl.Text = Strings.Price;

                    if (m_SelectedPart != null)
                    {
                        // The price row is restored if a custom or non-stock part removed it
                        // earlier.
                        if (!pnlPBPartDetail.Contains(lblPBPartPricelbl))
                        {
                            pnlPBPartDetail.Controls.Add(lblPBPartPricelbl);
                            pnlPBPartDetail.Controls.Add(lblPBPartPrice);
                        }
                        this.lblPBPartPrice.Text = m_sPriceString;

                        // Cost controls are repositioned with the same 4-pixel rule so they follow
                        // whichever row ends the panel.
                        if (!lblPBDescriptionlbl.Visible)
                        {
                            Point costLblLbl = new Point(lblPBCategorylbl.Location.X, lblPBCategorylbl.Location.Y + lblPBCategorylbl.Height + 4);
                            this.lblPBCost.Location = costLblLbl;

                            Point costTxtLbl = new Point(lblPBCategory.Location.X, lblPBCategory.Location.Y + lblPBCategory.Height + 4);
                            tbPBCost.Location = costTxtLbl;
                        }
                        else
                        {
                            Point costLblLbl = new Point(lblPBDescriptionlbl.Location.X, lblPBDescriptionlbl.Location.Y + lblPBDescriptionlbl.Height + 4);
                            this.lblPBCost.Location = costLblLbl;

                            Point costTxtLbl = new Point(lblPBDescription.Location.X, lblPBDescription.Location.Y + lblPBDescription.Height + 4);
                            tbPBCost.Location = costTxtLbl;
                        }
                    }
                    else
                    {
                        this.lblPBPartPrice.Text = string.Empty;
                    }
                }
            }
            else
            {
                // Without filtering, only the standard panel's price label is set.
                this.lblPriceText.Text = m_sPriceString;
            }
        }

        private bool IsPriceMasked()
        {
            // Masking applies only while MaskPrice is on and the user has not switched the
            // show-prices toggle on.
            return MaskPrice && !tsbShowPrices.Checked;
        }

        private void SetPriceString(string price)
        {
            // With a part and programming points present, the programming point may replace the
            // display text. A null reply keeps the text that was passed in.
            if (m_SelectedPart != null && m_oProgrammingPoints != null)
            {
                string overrriden = m_oProgrammingPoints.OverridePartsTreePriceDisplay(new OverridePartsTreePriceDisplayParam(Part.GetProgrammingPointsPart(m_SelectedPart, m_oClientInfo), price, m_oAppObject, m_oQuote));
                if (overrriden != null)
                {
                    m_sPriceString = overrriden;
                }
                else
                {
                    m_sPriceString = price;
                }
            }
            else
            {
                m_sPriceString = price;
            }
            // Always lays the stored string out, so callers need not call the parameterless
            // overload themselves.
            SetPriceString();
        }

        private void tbPBCost_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Any earlier error is cleared, so only a failure in this pass leaves a message.
            m_oErrorProvider.SetError(tbPBCost, null);
            // Only custom and non-stock parts store a cost; for other parts the text is ignored.
            if (m_SelectedPart != null && (this.m_SelectedPart.PartType == PartType.Custom || this.m_SelectedPart.PartType == PartType.NonStock))
            {
                float priceUpdate = 0;
                // A non-negative currency value is stored immediately; for example "$7.25" stores
                // 7.25 in a US culture.
                if (float.TryParse(this.tbPBCost.Text, System.Globalization.NumberStyles.Currency, System.Globalization.CultureInfo.CurrentCulture, out priceUpdate) && priceUpdate >= 0)
                {
                    this.SelectedPart.CustomPartCost = priceUpdate;
                    SetPriceString();
                }
                else if(tbPBCost.Text == string.Empty)
                {
                    // An empty box stores a cost of 0.
                    this.SelectedPart.CustomPartCost = 0;
                    SetPriceString();
                }
                else
                {
                    // e.Cancel is not set, so focus may still leave; buttonAccept_Click refuses to
                    // close while this message is present.
                    m_oErrorProvider.SetError(tbPBCost, Strings.EnterANumericCurrencyGreaterOrEqualToZero);
                }
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // The components container disposes the error provider it owns.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Builds the control tree and wires most control events, including cost validation, labor
        /// key filtering, the installable box, Accept, location and the toolbar buttons. It also
        /// makes Accept and Cancel the form's default and cancel buttons.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPartsTree));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.pnlGroupBox = new System.Windows.Forms.Panel();
            this.groupBoxPartDetail = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.pnlStandardPartDetail = new System.Windows.Forms.Panel();
            this.pnlPBPartDetail = new System.Windows.Forms.Panel();
            this.tbPBCost = new System.Windows.Forms.TextBox();
            this.lblPBItemNumberlbl = new System.Windows.Forms.Label();
            this.lblPBCategorylbl = new System.Windows.Forms.Label();
            this.lblPBDescriptionlbl = new System.Windows.Forms.Label();
            this.lblPBCategory = new System.Windows.Forms.Label();
            this.lblPBPartPricelbl = new System.Windows.Forms.Label();
            this.lblPBUnitOfMeasure = new System.Windows.Forms.Label();
            this.lblPBCost = new System.Windows.Forms.Label();
            this.lblPBPartPrice = new System.Windows.Forms.Label();
            this.lblPBUOMlbl = new System.Windows.Forms.Label();
            this.lblPBDescription = new System.Windows.Forms.Label();
            this.lblPBItemNumber = new System.Windows.Forms.Label();
            this.lblDescText = new System.Windows.Forms.Label();
            this.txtLaborCharge = new System.Windows.Forms.TextBox();
            this.lblLeadTime = new System.Windows.Forms.Label();
            this.lblPartNum = new System.Windows.Forms.Label();
            this.chkInstallable = new System.Windows.Forms.CheckBox();
            this.lblDesc = new System.Windows.Forms.Label();
            this.lblLaborCharge = new System.Windows.Forms.Label();
            this.lblPartNumText = new System.Windows.Forms.Label();
            this.lblReplacementCodeText = new System.Windows.Forms.Label();
            this.lblAvailDate = new System.Windows.Forms.Label();
            this.lblReplacementCode = new System.Windows.Forms.Label();
            this.lblAvailDateText = new System.Windows.Forms.Label();
            this.lblLeadTimeText = new System.Windows.Forms.Label();
            this.lblOnHandQuantityText = new System.Windows.Forms.Label();
            this.lblEndMfgDt = new System.Windows.Forms.Label();
            this.lblOnHandQuantity = new System.Windows.Forms.Label();
            this.lblEndMfgDtText = new System.Windows.Forms.Label();
            this.lblObsoleteDt = new System.Windows.Forms.Label();
            this.lblStyleText = new System.Windows.Forms.Label();
            this.lblObsoleteDtText = new System.Windows.Forms.Label();
            this.lblStyle = new System.Windows.Forms.Label();
            this.lblCutLen = new System.Windows.Forms.Label();
            this.lblProductText = new System.Windows.Forms.Label();
            this.lblUOM = new System.Windows.Forms.Label();
            this.lblProduct = new System.Windows.Forms.Label();
            this.txtCutLen = new System.Windows.Forms.TextBox();
            this.lblCatalogText = new System.Windows.Forms.Label();
            this.lblPrice = new System.Windows.Forms.Label();
            this.lblCatalog = new System.Windows.Forms.Label();
            this.lblCutLenUnit = new System.Windows.Forms.Label();
            this.lblBrandText = new System.Windows.Forms.Label();
            this.lblPriceText = new System.Windows.Forms.Label();
            this.lblBrand = new System.Windows.Forms.Label();
            this.lblUOMText = new System.Windows.Forms.Label();
            this.pbPartImage = new System.Windows.Forms.PictureBox();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.buttonAccept = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.tscLocation = new System.Windows.Forms.ToolStripComboBox();
            this.tsbShowNonStockItems = new System.Windows.Forms.ToolStripButton();
            this.tsbShowPrices = new System.Windows.Forms.ToolStripButton();
            this.tsbCreateCustomPart = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.lblSearchByNumber = new System.Windows.Forms.ToolStripLabel();
            this.txtSearch = new System.Windows.Forms.ToolStripTextBox();
            this.buttonSearchByNumber = new System.Windows.Forms.ToolStripButton();
            this.buttonExtendedSearch = new System.Windows.Forms.ToolStripButton();
            this.m_oErrorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.partsTree = new PartsTreeControl();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.pnlGroupBox.SuspendLayout();
            this.groupBoxPartDetail.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.panel2.SuspendLayout();
            this.pnlStandardPartDetail.SuspendLayout();
            this.pnlPBPartDetail.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbPartImage)).BeginInit();
            this.pnlButtons.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.toolStrip1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_oErrorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.pnlPBPartDetail);
            this.splitContainer1.Panel1.Controls.Add(this.partsTree);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.pnlGroupBox);
            this.splitContainer1.Panel2.Controls.Add(this.pnlButtons);
            this.splitContainer1.TabStop = false;
            // 
            // pnlGroupBox
            // 
            this.pnlGroupBox.Controls.Add(this.groupBoxPartDetail);
            resources.ApplyResources(this.pnlGroupBox, "pnlGroupBox");
            this.pnlGroupBox.Name = "pnlGroupBox";
            // 
            // groupBoxPartDetail
            // 
            this.groupBoxPartDetail.Controls.Add(this.tableLayoutPanel2);
            resources.ApplyResources(this.groupBoxPartDetail, "groupBoxPartDetail");
            this.groupBoxPartDetail.Name = "groupBoxPartDetail";
            this.groupBoxPartDetail.TabStop = false;
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.panel2, 0, 0);
            this.tableLayoutPanel2.Controls.Add(this.pbPartImage, 0, 1);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.pnlStandardPartDetail);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // pnlStandardPartDetail
            // 
            this.pnlStandardPartDetail.Controls.Add(this.lblDescText);
            this.pnlStandardPartDetail.Controls.Add(this.txtLaborCharge);
            this.pnlStandardPartDetail.Controls.Add(this.lblLeadTime);
            this.pnlStandardPartDetail.Controls.Add(this.lblPartNum);
            this.pnlStandardPartDetail.Controls.Add(this.chkInstallable);
            this.pnlStandardPartDetail.Controls.Add(this.lblDesc);
            this.pnlStandardPartDetail.Controls.Add(this.lblLaborCharge);
            this.pnlStandardPartDetail.Controls.Add(this.lblPartNumText);
            this.pnlStandardPartDetail.Controls.Add(this.lblReplacementCodeText);
            this.pnlStandardPartDetail.Controls.Add(this.lblAvailDate);
            this.pnlStandardPartDetail.Controls.Add(this.lblReplacementCode);
            this.pnlStandardPartDetail.Controls.Add(this.lblAvailDateText);
            this.pnlStandardPartDetail.Controls.Add(this.lblLeadTimeText);
            this.pnlStandardPartDetail.Controls.Add(this.lblOnHandQuantityText);
            this.pnlStandardPartDetail.Controls.Add(this.lblEndMfgDt);
            this.pnlStandardPartDetail.Controls.Add(this.lblOnHandQuantity);
            this.pnlStandardPartDetail.Controls.Add(this.lblEndMfgDtText);
            this.pnlStandardPartDetail.Controls.Add(this.lblObsoleteDt);
            this.pnlStandardPartDetail.Controls.Add(this.lblStyleText);
            this.pnlStandardPartDetail.Controls.Add(this.lblObsoleteDtText);
            this.pnlStandardPartDetail.Controls.Add(this.lblStyle);
            this.pnlStandardPartDetail.Controls.Add(this.lblCutLen);
            this.pnlStandardPartDetail.Controls.Add(this.lblProductText);
            this.pnlStandardPartDetail.Controls.Add(this.lblUOM);
            this.pnlStandardPartDetail.Controls.Add(this.lblProduct);
            this.pnlStandardPartDetail.Controls.Add(this.txtCutLen);
            this.pnlStandardPartDetail.Controls.Add(this.lblCatalogText);
            this.pnlStandardPartDetail.Controls.Add(this.lblPrice);
            this.pnlStandardPartDetail.Controls.Add(this.lblCatalog);
            this.pnlStandardPartDetail.Controls.Add(this.lblCutLenUnit);
            this.pnlStandardPartDetail.Controls.Add(this.lblBrandText);
            this.pnlStandardPartDetail.Controls.Add(this.lblPriceText);
            this.pnlStandardPartDetail.Controls.Add(this.lblBrand);
            this.pnlStandardPartDetail.Controls.Add(this.lblUOMText);
            resources.ApplyResources(this.pnlStandardPartDetail, "pnlStandardPartDetail");
            this.pnlStandardPartDetail.Name = "pnlStandardPartDetail";
            // 
            // pnlPBPartDetail
            // 
            this.pnlPBPartDetail.Controls.Add(this.tbPBCost);
            this.pnlPBPartDetail.Controls.Add(this.lblPBItemNumberlbl);
            this.pnlPBPartDetail.Controls.Add(this.lblPBCategorylbl);
            this.pnlPBPartDetail.Controls.Add(this.lblPBDescriptionlbl);
            this.pnlPBPartDetail.Controls.Add(this.lblPBCategory);
            this.pnlPBPartDetail.Controls.Add(this.lblPBPartPricelbl);
            this.pnlPBPartDetail.Controls.Add(this.lblPBUnitOfMeasure);
            this.pnlPBPartDetail.Controls.Add(this.lblPBCost);
            this.pnlPBPartDetail.Controls.Add(this.lblPBPartPrice);
            this.pnlPBPartDetail.Controls.Add(this.lblPBUOMlbl);
            this.pnlPBPartDetail.Controls.Add(this.lblPBDescription);
            this.pnlPBPartDetail.Controls.Add(this.lblPBItemNumber);
            resources.ApplyResources(this.pnlPBPartDetail, "pnlPBPartDetail");
            this.pnlPBPartDetail.Name = "pnlPBPartDetail";
            // 
            // tbPBCost
            // 
            resources.ApplyResources(this.tbPBCost, "tbPBCost");
            this.tbPBCost.Name = "tbPBCost";
            this.tbPBCost.Validating += new System.ComponentModel.CancelEventHandler(this.tbPBCost_Validating);
            // 
            // lblPBItemNumberlbl
            // 
            resources.ApplyResources(this.lblPBItemNumberlbl, "lblPBItemNumberlbl");
            this.lblPBItemNumberlbl.Name = "lblPBItemNumberlbl";
            // 
            // lblPBCategorylbl
            // 
            resources.ApplyResources(this.lblPBCategorylbl, "lblPBCategorylbl");
            this.lblPBCategorylbl.Name = "lblPBCategorylbl";
            // 
            // lblPBDescriptionlbl
            // 
            resources.ApplyResources(this.lblPBDescriptionlbl, "lblPBDescriptionlbl");
            this.lblPBDescriptionlbl.Name = "lblPBDescriptionlbl";
            // 
            // lblPBCategory
            // 
            resources.ApplyResources(this.lblPBCategory, "lblPBCategory");
            this.lblPBCategory.Name = "lblPBCategory";
            // 
            // lblPBPartPricelbl
            // 
            resources.ApplyResources(this.lblPBPartPricelbl, "lblPBPartPricelbl");
            this.lblPBPartPricelbl.Name = "lblPBPartPricelbl";
            // 
            // lblPBUnitOfMeasure
            // 
            resources.ApplyResources(this.lblPBUnitOfMeasure, "lblPBUnitOfMeasure");
            this.lblPBUnitOfMeasure.Name = "lblPBUnitOfMeasure";
            // 
            // lblPBCost
            // 
            resources.ApplyResources(this.lblPBCost, "lblPBCost");
            this.lblPBCost.Name = "lblPBCost";
            // 
            // lblPBPartPrice
            // 
            resources.ApplyResources(this.lblPBPartPrice, "lblPBPartPrice");
            this.lblPBPartPrice.Name = "lblPBPartPrice";
            // 
            // lblPBUOMlbl
            // 
            resources.ApplyResources(this.lblPBUOMlbl, "lblPBUOMlbl");
            this.lblPBUOMlbl.Name = "lblPBUOMlbl";
            // 
            // lblPBDescription
            // 
            resources.ApplyResources(this.lblPBDescription, "lblPBDescription");
            this.lblPBDescription.Name = "lblPBDescription";
            // 
            // lblPBItemNumber
            // 
            resources.ApplyResources(this.lblPBItemNumber, "lblPBItemNumber");
            this.lblPBItemNumber.Name = "lblPBItemNumber";
            // 
            // lblDescText
            // 
            resources.ApplyResources(this.lblDescText, "lblDescText");
            this.lblDescText.Name = "lblDescText";
            // 
            // txtLaborCharge
            // 
            resources.ApplyResources(this.txtLaborCharge, "txtLaborCharge");
            this.txtLaborCharge.Name = "txtLaborCharge";
            this.txtLaborCharge.TextChanged += new System.EventHandler(this.txtLaborCharge_TextChanged);
            this.txtLaborCharge.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtLaborCharge_KeyPress);
            // 
            // lblLeadTime
            // 
            resources.ApplyResources(this.lblLeadTime, "lblLeadTime");
            this.lblLeadTime.Name = "lblLeadTime";
            // 
            // lblPartNum
            // 
            resources.ApplyResources(this.lblPartNum, "lblPartNum");
            this.lblPartNum.Name = "lblPartNum";
            // 
            // chkInstallable
            // 
            resources.ApplyResources(this.chkInstallable, "chkInstallable");
            this.chkInstallable.Name = "chkInstallable";
            this.chkInstallable.UseVisualStyleBackColor = true;
            this.chkInstallable.CheckedChanged += new System.EventHandler(this.chkInstallable_CheckedChanged);
            // 
            // lblDesc
            // 
            resources.ApplyResources(this.lblDesc, "lblDesc");
            this.lblDesc.Name = "lblDesc";
            // 
            // lblLaborCharge
            // 
            resources.ApplyResources(this.lblLaborCharge, "lblLaborCharge");
            this.lblLaborCharge.Name = "lblLaborCharge";
            // 
            // lblPartNumText
            // 
            resources.ApplyResources(this.lblPartNumText, "lblPartNumText");
            this.lblPartNumText.Name = "lblPartNumText";
            // 
            // lblReplacementCodeText
            // 
            resources.ApplyResources(this.lblReplacementCodeText, "lblReplacementCodeText");
            this.lblReplacementCodeText.Name = "lblReplacementCodeText";
            // 
            // lblAvailDate
            // 
            resources.ApplyResources(this.lblAvailDate, "lblAvailDate");
            this.lblAvailDate.Name = "lblAvailDate";
            // 
            // lblReplacementCode
            // 
            resources.ApplyResources(this.lblReplacementCode, "lblReplacementCode");
            this.lblReplacementCode.Name = "lblReplacementCode";
            // 
            // lblAvailDateText
            // 
            resources.ApplyResources(this.lblAvailDateText, "lblAvailDateText");
            this.lblAvailDateText.Name = "lblAvailDateText";
            // 
            // lblLeadTimeText
            // 
            this.lblLeadTimeText.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.lblLeadTimeText, "lblLeadTimeText");
            this.lblLeadTimeText.Name = "lblLeadTimeText";
            // 
            // lblOnHandQuantityText
            // 
            resources.ApplyResources(this.lblOnHandQuantityText, "lblOnHandQuantityText");
            this.lblOnHandQuantityText.BackColor = System.Drawing.SystemColors.Control;
            this.lblOnHandQuantityText.Name = "lblOnHandQuantityText";
            // 
            // lblEndMfgDt
            // 
            resources.ApplyResources(this.lblEndMfgDt, "lblEndMfgDt");
            this.lblEndMfgDt.Name = "lblEndMfgDt";
            // 
            // lblOnHandQuantity
            // 
            resources.ApplyResources(this.lblOnHandQuantity, "lblOnHandQuantity");
            this.lblOnHandQuantity.Name = "lblOnHandQuantity";
            // 
            // lblEndMfgDtText
            // 
            resources.ApplyResources(this.lblEndMfgDtText, "lblEndMfgDtText");
            this.lblEndMfgDtText.Name = "lblEndMfgDtText";
            // 
            // lblObsoleteDt
            // 
            resources.ApplyResources(this.lblObsoleteDt, "lblObsoleteDt");
            this.lblObsoleteDt.Name = "lblObsoleteDt";
            // 
            // lblStyleText
            // 
            resources.ApplyResources(this.lblStyleText, "lblStyleText");
            this.lblStyleText.Name = "lblStyleText";
            // 
            // lblObsoleteDtText
            // 
            resources.ApplyResources(this.lblObsoleteDtText, "lblObsoleteDtText");
            this.lblObsoleteDtText.Name = "lblObsoleteDtText";
            // 
            // lblStyle
            // 
            resources.ApplyResources(this.lblStyle, "lblStyle");
            this.lblStyle.Name = "lblStyle";
            // 
            // lblCutLen
            // 
            resources.ApplyResources(this.lblCutLen, "lblCutLen");
            this.lblCutLen.Name = "lblCutLen";
            // 
            // lblProductText
            // 
            resources.ApplyResources(this.lblProductText, "lblProductText");
            this.lblProductText.Name = "lblProductText";
            // 
            // lblUOM
            // 
            resources.ApplyResources(this.lblUOM, "lblUOM");
            this.lblUOM.Name = "lblUOM";
            // 
            // lblProduct
            // 
            resources.ApplyResources(this.lblProduct, "lblProduct");
            this.lblProduct.Name = "lblProduct";
            // 
            // txtCutLen
            // 
            resources.ApplyResources(this.txtCutLen, "txtCutLen");
            this.txtCutLen.Name = "txtCutLen";
            // 
            // lblCatalogText
            // 
            resources.ApplyResources(this.lblCatalogText, "lblCatalogText");
            this.lblCatalogText.Name = "lblCatalogText";
            // 
            // lblPrice
            // 
            resources.ApplyResources(this.lblPrice, "lblPrice");
            this.lblPrice.Name = "lblPrice";
            // 
            // lblCatalog
            // 
            resources.ApplyResources(this.lblCatalog, "lblCatalog");
            this.lblCatalog.Name = "lblCatalog";
            // 
            // lblCutLenUnit
            // 
            resources.ApplyResources(this.lblCutLenUnit, "lblCutLenUnit");
            this.lblCutLenUnit.Name = "lblCutLenUnit";
            // 
            // lblBrandText
            // 
            resources.ApplyResources(this.lblBrandText, "lblBrandText");
            this.lblBrandText.Name = "lblBrandText";
            // 
            // lblPriceText
            // 
            resources.ApplyResources(this.lblPriceText, "lblPriceText");
            this.lblPriceText.Name = "lblPriceText";
            // 
            // lblBrand
            // 
            resources.ApplyResources(this.lblBrand, "lblBrand");
            this.lblBrand.Name = "lblBrand";
            // 
            // lblUOMText
            // 
            resources.ApplyResources(this.lblUOMText, "lblUOMText");
            this.lblUOMText.Name = "lblUOMText";
            // 
            // pbPartImage
            // 
            resources.ApplyResources(this.pbPartImage, "pbPartImage");
            this.pbPartImage.Name = "pbPartImage";
            this.pbPartImage.TabStop = false;
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.buttonAccept);
            this.pnlButtons.Controls.Add(this.buttonCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // buttonAccept
            // 
            resources.ApplyResources(this.buttonAccept, "buttonAccept");
            this.buttonAccept.Name = "buttonAccept";
            this.buttonAccept.UseVisualStyleBackColor = true;
            this.buttonAccept.Click += new System.EventHandler(this.buttonAccept_Click);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.splitContainer1, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.toolStrip1, 0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // toolStrip1
            // 
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripLabel1,
            this.tscLocation,
            this.tsbShowNonStockItems,
            this.tsbShowPrices,
            this.tsbCreateCustomPart,
            this.toolStripSeparator1,
            this.lblSearchByNumber,
            this.txtSearch,
            this.buttonSearchByNumber,
            this.buttonExtendedSearch});
            this.toolStrip1.Name = "toolStrip1";
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
            // 
            // tscLocation
            // 
            this.tscLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.tscLocation.Name = "tscLocation";
            resources.ApplyResources(this.tscLocation, "tscLocation");
            this.tscLocation.SelectedIndexChanged += new System.EventHandler(this.tscLocation_SelectedIndexChanged);
            // 
            // tsbShowNonStockItems
            // 
            this.tsbShowNonStockItems.CheckOnClick = true;
            resources.ApplyResources(this.tsbShowNonStockItems, "tsbShowNonStockItems");
            this.tsbShowNonStockItems.Name = "tsbShowNonStockItems";
            this.tsbShowNonStockItems.Click += new System.EventHandler(this.toolStripButton1_Click);
            // 
            // tsbShowPrices
            // 
            this.tsbShowPrices.CheckOnClick = true;
            resources.ApplyResources(this.tsbShowPrices, "tsbShowPrices");
            this.tsbShowPrices.Name = "tsbShowPrices";
            this.tsbShowPrices.CheckedChanged += new System.EventHandler(this.tsbShowPrices_CheckedChanged);
            // 
            // tsbCreateCustomPart
            // 
            resources.ApplyResources(this.tsbCreateCustomPart, "tsbCreateCustomPart");
            this.tsbCreateCustomPart.Name = "tsbCreateCustomPart";
            this.tsbCreateCustomPart.Click += new System.EventHandler(this.toolStripButton2_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // lblSearchByNumber
            // 
            this.lblSearchByNumber.Name = "lblSearchByNumber";
            resources.ApplyResources(this.lblSearchByNumber, "lblSearchByNumber");
            // 
            // txtSearch
            // 
            this.txtSearch.Name = "txtSearch";
            resources.ApplyResources(this.txtSearch, "txtSearch");
            this.txtSearch.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtSearch_KeyDown);
            // 
            // buttonSearchByNumber
            // 
            resources.ApplyResources(this.buttonSearchByNumber, "buttonSearchByNumber");
            this.buttonSearchByNumber.Name = "buttonSearchByNumber";
            this.buttonSearchByNumber.Click += new System.EventHandler(this.buttonSearchByNumber_Click);
            // 
            // buttonExtendedSearch
            // 
            resources.ApplyResources(this.buttonExtendedSearch, "buttonExtendedSearch");
            this.buttonExtendedSearch.Name = "buttonExtendedSearch";
            this.buttonExtendedSearch.Click += new System.EventHandler(this.buttonExtendedSearch_Click);
            // 
            // m_oErrorProvider
            // 
            this.m_oErrorProvider.ContainerControl = this;
            // 
            // partsTree
            // 
            resources.ApplyResources(this.partsTree, "partsTree");
            this.partsTree.ClientID = null;
            this.partsTree.CustomPart = null;
            this.partsTree.Name = "partsTree";
            this.partsTree.ShowImages = false;
            this.partsTree.ShowNonStockItems = false;
            // 
            // FormPartsTree
            // 
            this.AcceptButton = this.buttonAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "FormPartsTree";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.pnlGroupBox.ResumeLayout(false);
            this.groupBoxPartDetail.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.pnlStandardPartDetail.ResumeLayout(false);
            this.pnlStandardPartDetail.PerformLayout();
            this.pnlPBPartDetail.ResumeLayout(false);
            this.pnlPBPartDetail.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbPartImage)).EndInit();
            this.pnlButtons.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_oErrorProvider)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
