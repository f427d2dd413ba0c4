using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using PrefsGlobalChangesResources;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Windows form to make global changes to line items in a quotation based on the series that the line items use
    /// </summary>
    public class GlobalChangesSeries : Form
    {
        #region HelpFile
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// The help file name.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        /// <summary>
        /// The help file topic.
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/Global_Changes/Global_Changes_Series_Form.htm";
        #endregion
        /// <summary>
        /// The quote being changed.
        /// </summary>
        private clsQuotation oQuote;
        /// <summary>
        /// The programming points object passed to the configurator based on CallOldParadigm.
        /// </summary>
        private AProgrammingPoints oAProgrammingPoints;
        /// <summary>
        /// Keeps track of the line item that is currently on display in the hover tool tip.
        /// </summary>
        private int m_iOldIndex;
        /// <summary>
        /// The series chosen for the global change.
        /// </summary>
        private string m_sSelectedSeries;
        /// <summary>
        /// The line items numbers that the user has chosen to add product to globally.
        /// </summary>
        private List<Guid> m_oLineSubset;
        /// <summary>
        /// The Windwoset ID passed to <see cref="GlobalSeriesChangeOptions"/> when we are changing with a specific Product.
        /// </summary>
        private int m_iSpecificWSID = -1;

        /// <summary>
        /// The configurator struct.
        /// </summary>
        private ConfiguratorStruct ConfiguratorStruct { get; set; }
        /// <summary>
        /// The app object.
        /// </summary>
        private clsApplicationObject AppObject { get; set; }

        /// <summary>
        /// Line items that we can do the global changes on.
        /// </summary>
        private List<Guid> alLineItems;

        /// <summary>
        /// TooL Trip for the available lines
        /// </summary>
        private ToolTip ttpDescription;

        private Panel panel3;
        private Button butCancel;
        private Button butApply;
        private ListBox listBox2;
        private Panel panel2;
        private Panel panel5;
        private GroupBox gbLineItems;
        private ListBox listBox1;
        private CheckBox checkBox1;
        private Label lblHover;
        private TabControl tcSeriesProduct;
        private TabPage tpSeries;
        private TabPage tpProduct;
        private GroupBox gbSelectedProduct;
        private Label lblSelectedProductName;
        private Label lblName;
        private Button btSelectProduct;
        private PictureBox pbSelectedImage;
        private Button butFinish;
        private FlowLayoutPanel flowLayoutPanelButtons;
        private IContainer components;

        private GlobalChangesContext GlobalChangesContext { get; set; }
        private Dictionary<int, IConfigurator> ConfiguratorsByBrand { get; set; }


        /// <summary>
        /// Constructor for GlobalChangesSeriesForm
        /// </summary>
        /// <param name="quote">current quotation object</param>
        /// <param name="checkAllAndAllowCancel">toggle check boxes in form</param>
        /// <param name="appObject">The application object.</param>
        /// <param name="configuratorStruct"></param>
        /// <param name="globalChangesContext">context</param>
        /// <param name="lineSubset">The line of <see cref="clsLineItemMaster"/> in <see cref="clsQuotation"/> that the user has chosen. May be null indicating <see cref="clsQuotation"/>.</param>
        /// <param name="configuratorsByBrand">Configurators in process</param>
        /// <param name="programmingPoints">programming points</param>
        public GlobalChangesSeries(clsQuotation quote, bool checkAllAndAllowCancel, clsApplicationObject appObject, ConfiguratorStruct configuratorStruct, GlobalChangesContext globalChangesContext, List<Guid> lineSubset, Dictionary<int, IConfigurator> configuratorsByBrand, AProgrammingPoints programmingPoints)
        {
            InitializeComponent();

            #region Help

            // instantiate the help provider.
            hpHelpProvider = new HelpProvider();

            // show the help button in the caption bar.
            HelpButton = true;

            // set the help namespace which is the help file to use.
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            // set the help keyword which is the html within the help file to display.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

            // set the help navigator which is the type of help to display when invoked.
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);

            // enable the help provider.
            hpHelpProvider.SetShowHelp(this, true);

            #endregion

            oQuote = quote;
            oAProgrammingPoints = programmingPoints;
            AppObject = appObject;
            ConfiguratorStruct = configuratorStruct;
            GlobalChangesContext = globalChangesContext;
            ConfiguratorsByBrand = configuratorsByBrand;

            // This list is filled only by butApply_Click, and GetChosenOptions returns its
            // contents.
            alLineItems = new List<Guid>();
            m_oLineSubset = lineSubset;

            // Initialize reads oQuote, AppObject, ConfiguratorStruct and m_oLineSubset, so all of
            // them must be set before this call.
            Initialize();

            if (checkAllAndAllowCancel == true) //button pushed, so check all line items and show cancel button option
            {
                // This must follow Initialize, because the list is only filled there. Checking the
                // box selects every line through checkBox1_CheckedChanged.
                checkBox1.Checked = true;
            }
            else //window preference, do not show cancel button option
            {
                // ControlBox is off, so without this button the form closes only through Apply,
                // Finish, or the check in Load.
                butCancel.Visible = false;
            }

            FinishedMakingChanges = false;
        }

        #region Dispose code
        /// <summary>
        /// Clean up any resources being used
        /// </summary>
        /// <param name="disposing">true of managed resources should be discarded; false otherwise</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Windows Form Designer generated code
        /// <summary>
        /// Creates and lays out the controls of the form.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(GlobalChangesSeries));
            butFinish = new Button();
            butCancel = new Button();
            butApply = new Button();
            panel3 = new Panel();
            tcSeriesProduct = new TabControl();
            tpSeries = new TabPage();
            listBox2 = new ListBox();
            tpProduct = new TabPage();
            gbSelectedProduct = new GroupBox();
            pbSelectedImage = new PictureBox();
            lblSelectedProductName = new Label();
            lblName = new Label();
            btSelectProduct = new Button();
            ttpDescription = new ToolTip(components);
            panel2 = new Panel();
            panel5 = new Panel();
            gbLineItems = new GroupBox();
            listBox1 = new ListBox();
            checkBox1 = new CheckBox();
            lblHover = new Label();
            flowLayoutPanelButtons = new FlowLayoutPanel();
            panel3.SuspendLayout();
            tcSeriesProduct.SuspendLayout();
            tpSeries.SuspendLayout();
            tpProduct.SuspendLayout();
            gbSelectedProduct.SuspendLayout();
            ((ISupportInitialize)pbSelectedImage).BeginInit();
            panel2.SuspendLayout();
            panel5.SuspendLayout();
            gbLineItems.SuspendLayout();
            flowLayoutPanelButtons.SuspendLayout();
            SuspendLayout();
            // 
            // butFinish
            // 
            resources.ApplyResources(butFinish, "butFinish");
            butFinish.Name = "butFinish";
            ttpDescription.SetToolTip(butFinish, resources.GetString("butFinish.ToolTip"));
            butFinish.UseVisualStyleBackColor = true;
            butFinish.Click += new EventHandler(butFinish_Click);
            // 
            // butCancel
            // 
            resources.ApplyResources(butCancel, "butCancel");
            butCancel.DialogResult = DialogResult.Cancel;
            butCancel.Name = "butCancel";
            // 
            // butApply
            // 
            resources.ApplyResources(butApply, "butApply");
            butApply.Name = "butApply";
            ttpDescription.SetToolTip(butApply, resources.GetString("butApply.ToolTip"));
            butApply.Click += new EventHandler(butApply_Click);
            // 
            // panel3
            // 
            panel3.Controls.Add(tcSeriesProduct);
            resources.ApplyResources(panel3, "panel3");
            panel3.Name = "panel3";
            // 
            // tcSeriesProduct
            // 
            resources.ApplyResources(tcSeriesProduct, "tcSeriesProduct");
            tcSeriesProduct.Controls.Add(tpSeries);
            tcSeriesProduct.Controls.Add(tpProduct);
            tcSeriesProduct.Name = "tcSeriesProduct";
            tcSeriesProduct.SelectedIndex = 0;
            // 
            // tpSeries
            // 
            tpSeries.Controls.Add(listBox2);
            resources.ApplyResources(tpSeries, "tpSeries");
            tpSeries.Name = "tpSeries";
            tpSeries.UseVisualStyleBackColor = true;
            // 
            // listBox2
            // 
            resources.ApplyResources(listBox2, "listBox2");
            listBox2.Name = "listBox2";
            // 
            // tpProduct
            // 
            tpProduct.Controls.Add(gbSelectedProduct);
            tpProduct.Controls.Add(btSelectProduct);
            resources.ApplyResources(tpProduct, "tpProduct");
            tpProduct.Name = "tpProduct";
            tpProduct.UseVisualStyleBackColor = true;
            // 
            // gbSelectedProduct
            // 
            gbSelectedProduct.Controls.Add(pbSelectedImage);
            gbSelectedProduct.Controls.Add(lblSelectedProductName);
            gbSelectedProduct.Controls.Add(lblName);
            resources.ApplyResources(gbSelectedProduct, "gbSelectedProduct");
            gbSelectedProduct.Name = "gbSelectedProduct";
            gbSelectedProduct.TabStop = false;
            // 
            // pbSelectedImage
            // 
            resources.ApplyResources(pbSelectedImage, "pbSelectedImage");
            pbSelectedImage.Name = "pbSelectedImage";
            pbSelectedImage.TabStop = false;
            // 
            // lblSelectedProductName
            // 
            resources.ApplyResources(lblSelectedProductName, "lblSelectedProductName");
            lblSelectedProductName.Name = "lblSelectedProductName";
            // 
            // lblName
            // 
            resources.ApplyResources(lblName, "lblName");
            lblName.Name = "lblName";
            // 
            // btSelectProduct
            // 
            resources.ApplyResources(btSelectProduct, "btSelectProduct");
            btSelectProduct.Name = "btSelectProduct";
            btSelectProduct.UseVisualStyleBackColor = true;
            btSelectProduct.Click += new EventHandler(btSelectProduct_Click);
            // 
            // panel2
            // 
            panel2.Controls.Add(panel5);
            resources.ApplyResources(panel2, "panel2");
            panel2.Name = "panel2";
            // 
            // panel5
            // 
            panel5.Controls.Add(gbLineItems);
            resources.ApplyResources(panel5, "panel5");
            panel5.Name = "panel5";
            // 
            // gbLineItems
            // 
            resources.ApplyResources(gbLineItems, "gbLineItems");
            gbLineItems.Controls.Add(listBox1);
            gbLineItems.Controls.Add(checkBox1);
            gbLineItems.Controls.Add(lblHover);
            gbLineItems.Name = "gbLineItems";
            gbLineItems.TabStop = false;
            // 
            // listBox1
            // 
            resources.ApplyResources(listBox1, "listBox1");
            listBox1.Name = "listBox1";
            listBox1.SelectionMode = SelectionMode.MultiExtended;
            listBox1.SelectedValueChanged += new EventHandler(listBox1_SelectedValueChanged);
            listBox1.MouseMove += new MouseEventHandler(listBox1_MouseMove);
            // 
            // checkBox1
            // 
            resources.ApplyResources(checkBox1, "checkBox1");
            checkBox1.Name = "checkBox1";
            checkBox1.CheckedChanged += new EventHandler(checkBox1_CheckedChanged);
            // 
            // lblHover
            // 
            resources.ApplyResources(lblHover, "lblHover");
            lblHover.Name = "lblHover";
            // 
            // flowLayoutPanelButtons
            // 
            flowLayoutPanelButtons.Controls.Add(butCancel);
            flowLayoutPanelButtons.Controls.Add(butFinish);
            flowLayoutPanelButtons.Controls.Add(butApply);
            resources.ApplyResources(flowLayoutPanelButtons, "flowLayoutPanelButtons");
            flowLayoutPanelButtons.Name = "flowLayoutPanelButtons";
            // 
            // GlobalChangesSeries
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            ControlBox = false;
            Controls.Add(panel3);
            Controls.Add(panel2);
            Controls.Add(flowLayoutPanelButtons);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            Name = "GlobalChangesSeries";
            ShowIcon = false;
            ShowInTaskbar = false;
            Load += new EventHandler(GlobalChangesSeries_Load);
            panel3.ResumeLayout(false);
            tcSeriesProduct.ResumeLayout(false);
            tpSeries.ResumeLayout(false);
            tpProduct.ResumeLayout(false);
            gbSelectedProduct.ResumeLayout(false);
            gbSelectedProduct.PerformLayout();
            ((ISupportInitialize)pbSelectedImage).EndInit();
            panel2.ResumeLayout(false);
            panel5.ResumeLayout(false);
            gbLineItems.ResumeLayout(false);
            gbLineItems.PerformLayout();
            flowLayoutPanelButtons.ResumeLayout(false);
            ResumeLayout(false);
        }
        #endregion

        #region Form Methods
        /// <summary>
        /// Gets the options chosen by the user to apply the global change. The information is encapsulated into a <see cref="GlobalSeriesChangeOptions"/> struct.
        /// </summary>
        /// <returns></returns>
        public GlobalSeriesChangeOptions GetChosenOptions()
        {
            // NewWindowSetID is -1 on the series tab. On the product tab, NewSeries is the picked
            // product's series, which may be empty or null.
            var options = new GlobalSeriesChangeOptions()
            {
                NewWindowSetID = SpecificWSID,
                NewSeries = Change,
                LineItemMastersToChange = alLineItems.ToArray(),
                ConfiguratorType = (ConfiguratorTypes)ConfiguratorStruct.ConfiguratorType
            };
            return options;
        }

        /// <summary>
        /// Gets the Series for the global change.  May return null if no series is chosen or if the user is using a specific product.
        /// </summary>
        private string Change
        {
            get
            {
                // check to see if the series tab is currently showing
                if (tcSeriesProduct.SelectedTab == tpSeries)
                {
                    // This returns an empty string, not null, when nothing is picked on this tab.
                    return listBox2.SelectedItem != null ? ((Series)listBox2.SelectedItem).Name : string.Empty;
                }
                else  // return the currently selected series
                {
                    // This is null until a product is picked. After that it holds the first listed
                    // series whose WSIDList contains the product, or empty when no series does.
                    return m_sSelectedSeries;
                }
            }
        }

        /// <summary>
        /// Gets the Windowset ID for the global change if the user is using a specific product.  Returns -1 otherwise.
        /// </summary>
        private int SpecificWSID
        {
            get
            {
                // check to see if the product tab is currently active
                if (tcSeriesProduct.SelectedTab == tpProduct)
                {
                    return m_iSpecificWSID;
                }
                else // the user is using a series, not a specific product
                {
                    return -1;
                }
            }
        }

        /// <summary>
        /// Handles form initialization.
        /// </summary>
        private void Initialize()
        {
            // Keep track of the brands included.  When we add a product we will only add the brands that are included.
            var includedBrands = new HashSet<int>();

            // Initialize the line numbers
            InitializeLineNumbers(includedBrands);

            // Initialize the series
            InitializeSeries(includedBrands);

            // If the user want to hide the specific product change tab then hide it.
            if (AppObject != null && AppObject.AppConfig.ShowProductTabInSeriesChange == false)
            {
                // With this tab removed, SelectedTab is never tpProduct, so SpecificWSID always
                // yields -1.
                tcSeriesProduct.TabPages.Remove(tpProduct);
            }
        }
        /// <summary>
        /// Initialize the line numbers.
        /// </summary>
        /// <param name="includedBrands">The brands included.  This is an output of this method.  The brands of the lines added are added here.</param>
        private void InitializeLineNumbers(HashSet<int> includedBrands)
        {
            LineItemMasterList candidateLIMsToChange = null;
            // A null or empty subset means the whole quote is used. Subset IDs not found in the
            // quote are skipped.
            if (m_oLineSubset != null && m_oLineSubset.Count > 0)
            {
                candidateLIMsToChange = new LineItemMasterList();
                foreach (var limID in m_oLineSubset)
                {
                    clsLineItemMaster lim = oQuote.LineItemMasters.GetLineItemMaster(limID);
                    if (lim != null)
                    {
                        candidateLIMsToChange.Add(lim);
                    }
                }
            }
            else
            {
                candidateLIMsToChange = oQuote.LineItemMasters;
            }

            var gcWorkFlow = new GCNewWorkFlow();
            gcWorkFlow.Initialize(oQuote, null, AppObject);

            foreach (clsLineItemMaster lim in candidateLIMsToChange)
            {
                var candidates = gcWorkFlow.GetCandidateLinesForGlobalChanges(lim, ConfiguratorStruct.ConfiguratorID, (ConfiguratorTypes)ConfiguratorStruct.ConfiguratorType, false);
                if (candidates != null && candidates.Count > 0)
                {
                    foreach (var cliForGC in candidates)
                    {
                        LineItem newString = default(LineItem);
                        newString.limID = lim.LineItemMasterID;
                        newString.limNumber = lim.NumberForDisplay;
                        newString.liID = cliForGC.LineItemID;
                        newString.liNumber = AppObject.AppConfig.ShowFirstLIOnlyOnLIControl ? -1 : cliForGC.Number;
                        // Line breaks and tabs are stripped so each line's text stays on one row.
                        // Nothing is put in their place, so "A\r\nB" becomes "AB".
                        newString.liDescription = cliForGC.Description.Replace("\n", "").Replace("\r", "").Replace("\t", "");
                        listBox1.Items.Add(newString);
                        // Brands are recorded only for masters with at least one candidate line,
                        // so series of other brands are not offered.
                        includedBrands.Add(lim.BrandID);
                    }
                }
            }
        }

        /// <summary>
        /// Initialize the series available.
        /// </summary>
        /// <param name="includedBrands">The brands included.  This may only add the series that are categorized under the brands that are included.</param>
        private void InitializeSeries(HashSet<int> includedBrands)
        {
            if (ConfiguratorStruct.GlobalChangesSeries != null && ConfiguratorStruct.GlobalChangesSeries.Length > 0)
            {
                // Deserialize the SeriesList from the Configurator Struct to get the displayed series
                var seriesList = new SeriesList();
                seriesList.LoadSerialization(ConfiguratorStruct.GlobalChangesSeries, AppObject.AppConfig.UseProductGroupDates, oQuote.ClientID);

                foreach (Series tmpSeries in seriesList)
                {
                    // Series whose text is blank are left out of the list.
                    if (!string.IsNullOrWhiteSpace(tmpSeries.ToString()))
                    {
                        // A series with BrandID -1 is shown regardless of which brands the lines
                        // use.
                        if (tmpSeries.BrandID == -1 || includedBrands.Contains(tmpSeries.BrandID))
                        {
                            listBox2.Items.Add(tmpSeries);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Determine if we should check/uncheck all items
        /// </summary>
        private void checkBox1_CheckedChanged(object sender, EventArgs e)
        {
            // In WinForms an Indeterminate box still reports Checked as true, and the
            // partial-selection handler below sets Indeterminate from Unchecked, which raises this
            // event. Returning here stops a partial selection from being widened to every line.
            if (checkBox1.CheckState == CheckState.Indeterminate)
            {
                return;
            }
            if (checkBox1.Checked)
            {
                // In this multi-select list each SelectedIndex assignment adds one item to the
                // selection without clearing the others, so the loop ends with every line
                // selected. Each step raises SelectedValueChanged, which may pass the box through
                // Indeterminate but leaves it Checked at the end.
                for (int i = 0; i < listBox1.Items.Count; i++)
                {
                    listBox1.SelectedIndex = i;
                }
            }
            else
            {
                // Setting -1 clears the whole selection in a multi-select list.
                listBox1.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Apply the changes chosen and close Windows form
        /// </summary>
        private void butApply_Click(object sender, EventArgs e)
        {
            bool isSelectedItem = false;
            bool isCustomPriced = false;
            // This walks the quote, not the selection, so masters are added in quote order. The
            // break stops a second selected line of the same master from adding its ID again. For
            // example, two selected lines of one master give one entry.
            foreach (clsLineItemMaster lim in oQuote)
            {
                foreach (LineItem tmpLineItem in listBox1.SelectedItems)
                {
                    if (lim.LineItemMasterID == tmpLineItem.limID)
                    {
                        isSelectedItem = true;
                        alLineItems.Add(lim.LineItemMasterID);

                        if (lim.HasOverRiddenPrice(false))
                        {
                            isCustomPriced = true;
                        }

                        break;
                    }
                }
            }
            // Keeps alLineItems empty unless the current tab has a target (a series, or a picked
            // product) and at least one line is selected. A rejected click therefore leaves
            // nothing for GetChosenOptions to return.
            if (!((listBox2.SelectedItem != null && tcSeriesProduct.SelectedTab == tpSeries) || (m_iSpecificWSID != -1 && tcSeriesProduct.SelectedTab == tpProduct)) || !isSelectedItem)
            {
                alLineItems.Clear();
            }

            if (listBox2.SelectedItem == null && tcSeriesProduct.SelectedTab == tpSeries)
            {
                if (!isSelectedItem)
                {
                    ZALDETIABox.Show(Strings.PleaseSelectTheChangeYouWantMadeAsWellAsTheLineNumbersYouWantChanged, Strings.Error);
                    return;
                }

                ZALDETIABox.Show(Strings.PleaseSelectTheSeriesThatYouWantToChangeTo, Strings.Error);
            }
            else if (m_iSpecificWSID == -1 && tcSeriesProduct.SelectedTab == tpProduct)
            {
                if (!isSelectedItem)
                {
                    ZALDETIABox.Show(Strings.PleaseSelectTheChangeYouWantMadeAsWellAsTheLineNumbersYouWantChanged, Strings.Error);
                    return;
                }

                ZALDETIABox.Show(Strings.PleaseSelectTheProductThatYouWantChangeTo, Strings.Error);
            }
            else if (!isSelectedItem)
            {
                ZALDETIABox.Show(Strings.PleaseSelectTheLineNumbersThatYouWantTheseChangesToAffect, Strings.Error);
            }
            else
            {
                // This defaults to OK, so the prompt is shown only when a chosen master has a
                // custom price.
                DialogResult result = DialogResult.OK;

                if (isCustomPriced)
                {
                    result = ZALDETIABox.Show(Strings.OneOrMoreLineItemsHasCustomPricingAllCustomPricingOnTheseLinesWillBeLost, Strings.GlobalChangesSeries, MessageBoxButtons.OKCancel);
                }

                if (result == DialogResult.OK)
                {
                    // Setting DialogResult closes the modal form, and the caller then reads
                    // GetChosenOptions.
                    DialogResult = DialogResult.OK;
                }
                else
                {
                    // The user chose to keep the custom prices. The form stays open and the
                    // collected lines are dropped, so a later click starts empty.
                    alLineItems.Clear();
                }
            }
        }

        /// <summary>
        /// get line item for tooltip
        /// </summary>
        private void listBox1_MouseMove(object sender, MouseEventArgs e)
        {
            int curIndex = listBox1.IndexFromPoint(e.Location);

            // IndexFromPoint gives -1 when the pointer is not over an item. The tooltip text is
            // reset only when the hovered index changes, not on every mouse move.
            if (curIndex < listBox1.Items.Count && curIndex != m_iOldIndex)
            {
                m_iOldIndex = curIndex;

                if (m_iOldIndex < 0 && ttpDescription != null)
                {
                    ttpDescription.Active = false;
                }
                else
                {
                    ttpDescription.Active = true;

                    LineItem li = (LineItem)listBox1.Items[curIndex];
                    ttpDescription.SetToolTip(listBox1, li.liDescription);
                }
            }
        }

        /// <summary>
        /// When the form is loaded, cancel it if there are no lines to change.
        /// </summary>
        private void GlobalChangesSeries_Load(object sender, EventArgs e)
        {
            // Setting DialogResult during Load closes the dialog as soon as it is shown, so the
            // caller sees Cancel.
            if (listBox1.Items.Count < 1)
            {
                ZALDETIABox.Show(Strings.ThereAreNoLinesThatAllowGlobalSeriesChanges, Strings.GlobalSeriesChanges);
                DialogResult = DialogResult.Cancel;
            }
        }

        /// <summary>
        /// Call the add window form if you want to use a specific windowset ID
        /// </summary>
        private void btSelectProduct_Click(object sender, EventArgs e)
        {
            string sWindowsetDisplayName = string.Empty;
            Image oWindowsetImage = null;

            int brandID = 0;

            int iWSID = CallAddFormForWindowsetID(ref oWindowsetImage, ref sWindowsetDisplayName, ref brandID);
            // A value of -1 means no product was picked, and the previous pick and its display
            // stay as they were.
            if (iWSID > -1)
            {
                m_iSpecificWSID = iWSID;
                // This is cleared first, so an empty value after the search means no listed series
                // holds this product. The first match wins.
                m_sSelectedSeries = string.Empty;

                // figure out what series this product is in
                foreach (Series tmpSeries in listBox2.Items)
                {
                    foreach (SeriesWSID tmpWSID in tmpSeries.WSIDList)
                    {
                        if (tmpWSID.WSID == iWSID)
                        {
                            m_sSelectedSeries = tmpSeries.Name;
                            break;
                        }
                    }

                    // found the series stop looking for other series
                    if (m_sSelectedSeries != string.Empty)
                    {
                        break;
                    }
                }

                if (oWindowsetImage != null)
                {
                    // The image is scaled to the picture box's exact width and height.
                    pbSelectedImage.Image = oWindowsetImage.GetThumbnailImage(pbSelectedImage.Width, pbSelectedImage.Height, null, IntPtr.Zero);
                }

                lblSelectedProductName.Text = sWindowsetDisplayName;
            }
        }

        /// <summary>
        /// Calls the configurator's add form so the user can pick a specific windowset.
        /// </summary>
        /// <returns>The specific windowset id or -1 if cancel is pressed or no configurator is set.</returns>
        private int CallAddFormForWindowsetID(ref Image selectedWindowsetImage, ref string selectedWindowsetDisplayName, ref int currentBrandID)
        {
            int toReturn = -1;
            // The brand comes from the first master whose first line is StgArray, and stays 0 when
            // there is none.
            currentBrandID = 0;
            if (ConfiguratorStruct != null)
            {
                if (oQuote != null && oQuote.LineItemMasters.Count > 0)
                {
                    foreach (clsLineItemMaster lim in oQuote.LineItemMasters)
                    {
                        if (lim.LineItems.Count > 0 && ((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.StgArray)
                        {
                            currentBrandID = lim.BrandID;
                            break;
                        }
                    }
                }

                if (GlobalChangesContext == GlobalChangesContext.OldParadigm)
                {
                    var configList = AppObject.LocalDataAccess.GetAllConfigurators(true, false);
                    var configHash = new Hashtable();
                    foreach (ConfiguratorStruct config in configList)
                    {
                        // Hashtable.Add throws ArgumentException if two configurators share an ID.
                        configHash.Add(config.ConfiguratorID, config);
                    }
                    var callConfig = new CallConfigurator(ConfiguratorStruct, AppObject, oAProgrammingPoints, oQuote, configHash)
                    {
                        ParentWindowHandle = Handle
                    };
                    toReturn = callConfig.CallAddFormForWindowsetID(currentBrandID, ref selectedWindowsetImage, ref selectedWindowsetDisplayName);
                }
                else
                {
                    // ConfiguratorsByBrand must contain currentBrandID, including 0 when no
                    // StgArray line was found, or the indexer throws KeyNotFoundException.
                    var configurator = ConfiguratorsByBrand[currentBrandID];
                    toReturn = configurator.CallAddFormForWindowsetID(ref selectedWindowsetImage, ref selectedWindowsetDisplayName);
                }
            }
            return toReturn;
        }
        #endregion

        /// <summary>
        /// Check to see if some series and products were selected. If so, apply them and then close. If not, close without changes.
        /// </summary>
        private void butFinish_Click(object sender, EventArgs e)
        {
            FinishedMakingChanges = true;
            // FinishedMakingChanges is set before the checks and stays true even when Apply
            // rejects the input and the form stays open. With no lines selected, or no series on
            // the series tab, the form closes with OK and an empty line list.
            if (listBox1.SelectedItems.Count == 0 || (tcSeriesProduct.SelectedTab == tpSeries && listBox2.SelectedItem == null))
            {           
                alLineItems.Clear();  // Not necesessary since apply will do it, but let's be safe
                DialogResult = DialogResult.OK;
            }
            else
            {
                butApply_Click(sender, e);
            }

            return;
        }

        /// <summary>
        /// Gets if the user has selected that he was done making changes for this Configurator.
        /// </summary>
        public bool FinishedMakingChanges { get; private set; }

        /// <summary>
        /// Keeps the check all box in step with the lines that are selected.
        /// </summary>
        private void listBox1_SelectedValueChanged(object sender, EventArgs e)
        {
            // For example, 5 lines with 2 selected give Indeterminate, and 5 of 5 give Checked.
            int selectedLines = 0;
            for (var i = 0; i < listBox1.Items.Count; i++)
            {
                if (listBox1.SelectedItems.Contains(listBox1.Items[i]))
                {
                    selectedLines++;
                }
            }
            if (selectedLines == 0)
            {
                checkBox1.CheckState = CheckState.Unchecked;
            }
            else if (selectedLines == listBox1.Items.Count)
            {
                checkBox1.CheckState = CheckState.Checked;
            }
            else
            {
                checkBox1.CheckState = CheckState.Indeterminate;
            }
        }
    }
}
