/*
 * A Windows Forms dialog that builds PK test groups and test cases for a client. The user picks a
 * brand, optional attributes, one or more window sets, a configurator context, and either the
 * standard frame sizes or a custom width-by-height grid. Run first counts the expected test cases,
 * times one sample build, and asks for confirmation. A worker thread then creates one test group
 * per checked window set, and test cases for each frame size and attribute combination, posting
 * progress to a modal progress box. The attribute combinations in m_oGlobalChangeCombos and the
 * shared parameter object tie the UI thread and the worker together, and on cancel, error or
 * warning the user may delete the groups that were created.
 */
using System.IO;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.PKTesting
{
    public partial class FormCreateSizingGrids : System.Windows.Forms.Form
    {
        #region Constants
        /// <summary>
        /// Help file and topic that the constructor attaches to the form's help button through
        /// hpHelpProvider.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Testing.htm";
        #endregion

        /// <summary>
        /// Created in the constructor rather than by the designer, so it has no entry in
        /// InitializeComponent.
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;

        private System.Windows.Forms.Panel pnlCustomSize;
        private System.Windows.Forms.GroupBox gbCustomSize;
        private System.Windows.Forms.GroupBox gbCustomHeight;
        private System.Windows.Forms.Label lblIncHeight;
        /// <summary>
        /// The six numeric boxes for custom sizes are read as floats by both the count estimate and
        /// the worker, so their Min, Max and Inc values must agree between the two.
        /// </summary>
        private System.Windows.Forms.NumericUpDown numIncHeight;
        private System.Windows.Forms.Label lblMaxHeight;
        private System.Windows.Forms.NumericUpDown numMaxHeight;
        private System.Windows.Forms.Label lblMinHeight;
        private System.Windows.Forms.NumericUpDown numMinHeight;
        private System.Windows.Forms.GroupBox gbCustomWidth;
        private System.Windows.Forms.Label lblIncWidth;
        private System.Windows.Forms.NumericUpDown numIncWidth;
        private System.Windows.Forms.Label lblMaxWidth;
        private System.Windows.Forms.NumericUpDown numMaxWidth;
        private System.Windows.Forms.Label lblMinWidth;
        private System.Windows.Forms.NumericUpDown numMinWidth;
        private System.Windows.Forms.Panel pnlWindowsets;
        private System.Windows.Forms.GroupBox gbxWindowsets;
        /// <summary>
        /// Each row's Text is the window set ID and its first subitem is the name. Tag holds the
        /// NameID that Run copies into the thread parameters.
        /// </summary>
        private System.Windows.Forms.ListView lvWindowsets;
        private System.Windows.Forms.ColumnHeader columnHeaderWSName;
        private System.Windows.Forms.Button btnSelectNone;
        private System.Windows.Forms.Button btnSelectAll;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button btnRun;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Panel pnlGroupNamePrefix;
        private System.Windows.Forms.Panel pnlAttributes;
        private System.Windows.Forms.Panel pnlPKVersion;
        private System.Windows.Forms.TextBox txtPKVersion;
        private System.Windows.Forms.Label lblPKVersion;
        private System.Windows.Forms.Panel pnlMarketSegment;
        private System.Windows.Forms.TextBox txtMarketSegment;
        private System.Windows.Forms.Label lblMarketSegment;
        private System.Windows.Forms.Panel pnlBusinessSegment;
        private System.Windows.Forms.TextBox txtBusinessSegment;
        private System.Windows.Forms.Label lblBusinessSegment;
        private System.Windows.Forms.Panel pnlClient;
        private System.Windows.Forms.TextBox txtClient;
        private System.Windows.Forms.TextBox txtGroupNamePrefix;
        private System.Windows.Forms.Panel pnlBrand;
        private System.Windows.Forms.Button btnSelectBrand;
        private System.Windows.Forms.TextBox txtBrand;
        private System.Windows.Forms.Label lblBrand;
        private System.Windows.Forms.Button btnSelectAttributes;
        private System.Windows.Forms.TextBox txtAttributes;
        private System.Windows.Forms.Label lblAttributes;
        private System.Windows.Forms.Panel pnlCustomSizeCheckbox;
        private System.Windows.Forms.CheckBox cbCustomSize;
        private System.Windows.Forms.Panel pnlConfiguratorContext;
        /// <summary>
        /// Bound to a map from localized description to WebConfiguratorContext value, so
        /// SelectedValue is the int that Run casts back to the enum.
        /// </summary>
        private System.Windows.Forms.ComboBox cboContext;
        private System.Windows.Forms.Label lblConfiguratorContext;

        /// <summary>
        /// Application object giving access to local data, PK test data, user security and app
        /// configuration. It is used on both the UI thread and the worker thread.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Null until Load applies the default brand (only when brand filtering is off) or the user
        /// picks one. Loading window sets, loading attributes and building parameters all read its
        /// BrandID.
        /// </summary>
        private Brand m_oSelectedBrand;
        /// <summary>
        /// Resolved once in Load. GetBlankLIM dereferences it, so every build depends on it being
        /// non-null.
        /// </summary>
        private ConfiguratorStruct m_oVersionInfo;

        /// <summary>
        /// Client whose ID keys the quotes, security lookup and test groups. Its Name fills the
        /// read-only client box.
        /// </summary>
        private NameGUID m_oClient;
        /// <summary>
        /// Either segment may be null. The code substitutes empty text or an empty ID, or skips the
        /// group's segment field.
        /// </summary>
        private BusinessSegment m_oBSeg;
        private MarketSegment m_oMSeg;

        /// <summary>
        /// Starts as an empty list, becomes null when the brand changes, and is replaced by the
        /// attribute dialog's result. ConvertToGlobalChanges treats null as no attributes.
        /// </summary>
        private clsPreferencesList m_oChosenAttributes;
        /// <summary>
        /// Attribute list cached for the current brand so the service is asked only once. Clearing
        /// it on a brand change forces a reload.
        /// </summary>
        private PreferenceGroup m_oAttributeGroup;

        /// <summary>
        /// -1 means no column has been sorted yet, so the first click on any column sorts
        /// ascending.
        /// </summary>
        private int m_iSortColumn;

        /// <summary>
        /// When false, Load applies the default brand at once. When true, the window set list stays
        /// empty until a brand is chosen.
        /// </summary>
        private bool m_bEnableBrandFiltering;

        //Used in the overall loops to force any possible global changes in pre-distinct combinations
        private List<GlobalChangeList> m_oGlobalChangeCombos;

        /// <summary>
        /// Backing cache for LatestPKVersion. An empty value makes the getter query again.
        /// </summary>
        private string _LatestPKVersion;

        //Limitation level that only raises a soft warning
        private const int LIMITATIONLEVEL_SOFTWARNING = 3;

        /// <summary>
        /// Lazily fetches the newest core configurator version and caches its PKVersion as text.
        /// GetConfiguratorStruct parses it back to an int.
        /// </summary>
        private string LatestPKVersion
        {
            get
            {
                if (string.IsNullOrEmpty(_LatestPKVersion))
                {
                    _LatestPKVersion = m_oAppObject.LocalDataAccess.GetNewestVersion(m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.Core), true, false).PKVersion.ToString();
                }
                return _LatestPKVersion;
            }
        }

        #region ctor and Form Overrides
        /// <summary>
        /// Stores the context passed in by the caller. The brand, version and window sets are
        /// filled later in Load.
        /// </summary>
        public FormCreateSizingGrids(clsApplicationObject appObject, NameGUID client, BusinessSegment bseg, MarketSegment mseg, bool EnableBrandFiltering)
        {
            // Must run first, because every following line touches controls that it creates.
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // The custom size grid stays hidden until cbCustomSize is checked, and its
            // CheckedChanged handler toggles it.
            pnlCustomSize.Hide();

            // Wired here instead of in the designer. -1 makes the first click on a column an
            // ascending sort.
            lvWindowsets.ColumnClick += lvWindowsets_ColumnClick;
            m_iSortColumn = -1;
            m_oAppObject = appObject;
            m_oClient = client;
            m_oBSeg = bseg;
            m_oMSeg = mseg;
            m_bEnableBrandFiltering = EnableBrandFiltering;
            // Starts with an empty selection, so the attribute dialog and ConvertToGlobalChanges
            // have a list to work with before any brand change sets it to null.
            m_oChosenAttributes = new clsPreferencesList();
        }

        /// <summary>
        /// Order matters here. Version info is resolved before LoadWindowsets, which skips the
        /// configurator call when m_oVersionInfo is null. Security XML is also loaded before any
        /// configurator is created.
        /// </summary>
        private void FormCreateSizingGrids_Load(object sender, EventArgs e)
        {
            // Without brand filtering the default brand is taken as-is, so the window set list can
            // load at once below.
            if (!m_bEnableBrandFiltering)
            {
                //Add defaults
                m_oSelectedBrand = BrandsHelper.GetDefaultBrand(null);
                txtBrand.Text = m_oSelectedBrand.ToString();
            }
            // Attribute count shown to the user, kept in step with m_oChosenAttributes.
            txtAttributes.Text = "0";

            int iPKVersion;
            // The test harness uses version -1. Otherwise the latest valid core PK version is
            // shown and used.
            if (m_oAppObject.RunningFromTestHarness)
            {
                iPKVersion = -1;
                txtPKVersion.Text = "Test (-1)";
            }
            else
            {
                var coreConfiguratorID = m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.Core);
                iPKVersion = m_oAppObject.LocalDataAccess.GetLatestValidPKVersion(coreConfiguratorID, false, false);
                txtPKVersion.Text = iPKVersion.ToString();
            }
            // Version info for the chosen PK version. All later configurator calls and blank line
            // item masters are built from it.
            m_oVersionInfo = CommonFunctions.GetVersionInfo(this, m_oAppObject, iPKVersion, ConfiguratorTypes.Core);

            //PO Segments
            txtClient.Text = m_oClient.Name;
            txtBusinessSegment.Text = m_oBSeg == null ? string.Empty : m_oBSeg.ToString();
            txtMarketSegment.Text = m_oMSeg == null ? string.Empty : m_oMSeg.ToString();

            //Preload security settings
            m_oAppObject.User.ConfiguratorSecurityXML = m_oAppObject.DataAccess.GetUserClientSecurity(m_oClient.ID);

            // With brand filtering on, no brand is set yet, so the list is filled only after
            // btnSelectBrand_Click.
            if (m_oSelectedBrand != null)
            {
                LoadWindowsets();
            }

            //Determine whether they want to create test cases off of custom dimensions
            cbCustomSize.Visible = m_oAppObject.AppConfig.AllowCustomDimensionTestCaseCreation;

            // Segment panels are hidden when PO functionality is off, but the segment values are
            // still passed to quotes and test groups.
            if (!m_oAppObject.AppConfig.EnablePOFunctionality)
            {
                pnlBusinessSegment.Visible = false;
                pnlMarketSegment.Visible = false;
            }

            // Fills the context drop-down last, after the other fields are set up.
            FillConfiguratorContext();
        }

        /// <summary>
        /// Lists every WebConfiguratorContext except None under its localized name. Two values with
        /// the same localized name would make Dictionary.Add throw.
        /// </summary>
        private void FillConfiguratorContext ()
        {
            // Clears any items left in the combo before it is bound to the new map.
            cboContext.Items.Clear();
            Dictionary<string, int> configuratorContextDescriptionToValueMap = new Dictionary<string, int>();
            foreach (int value in Enum.GetValues(typeof(WebConfiguratorContext)))
            {
                if (value != (int)WebConfiguratorContext.None)
                {
                    configuratorContextDescriptionToValueMap.Add(EnumUIStaticLibrary.GetLocalizedName((WebConfiguratorContext)value, CommonLibraryResources.Strings.ResourceManager), value);
                }
            }
            // A BindingSource over a dictionary exposes KeyValuePair items, so Key is shown and
            // Value becomes SelectedValue.
            cboContext.DataSource = new BindingSource(configuratorContextDescriptionToValueMap, null);
            cboContext.DisplayMember = "Key";
            cboContext.ValueMember = "Value";
        }
        #endregion

        #region Windowset Data Load
        /// <summary>
        /// Asks the configurator for the current brand's window sets and shows them unchecked. If
        /// the call reports failure, the list is emptied. If version info is null, wsList stays
        /// null and the list is only cleared.
        /// </summary>
        private void LoadWindowsets()
        {
            //Load the list of windowsets for the given brand
            NameIDList wsList = null;
            // The quote is built with no segments, just for this lookup. GetWindowsetsForPKTesting
            // fills wsList by reference and returns false on failure.
            if (m_oVersionInfo != null &&
                !CommonFunctions.GetCallConfigurator(m_oVersionInfo, m_oAppObject, CommonFunctions.GetQuote(m_oAppObject, m_oClient.ID, null, null, false), Handle).GetWindowsetsForPKTesting(m_oSelectedBrand.BrandID, ref wsList))
            {
                // A failed lookup gives an empty list rather than the previous brand's rows.
                wsList = new NameIDList();
            }

            // BeginUpdate/EndUpdate batch the changes. Sorting and the sorter are cleared so rows
            // appear in the order the service returned them.
            lvWindowsets.BeginUpdate();
            lvWindowsets.Items.Clear();
            // m_iSortColumn is not reset here. After a reload, a click on the last sorted column
            // finds Sorting None and so starts ascending.
            lvWindowsets.Sorting = SortOrder.None;
            lvWindowsets.ListViewItemSorter = null;

            // A null list just leaves the view empty.
            if (wsList != null)
            {
                foreach (NameID ws in wsList)
                {
                    ListViewItem li = new ListViewItem();
                    // The ID is stored as text. The comparer parses it as an int for column 0, and
                    // GetTestConfigurationSeconds parses the first checked row's Text.
                    li.Text = ws.ID.ToString();
                    li.SubItems.Add(ws.Name);
                    li.Checked = false;
                    // The Tag keeps the full NameID, so Run and the count estimate read ID and
                    // Name without parsing the row.
                    li.Tag = ws;
                    lvWindowsets.Items.Add(li);
                }
            }
            lvWindowsets.EndUpdate();
        }

        /// <summary>
        /// Clicking the same column flips the direction. Clicking another column starts ascending.
        /// For example, two clicks on the Name column give ascending, then descending.
        /// </summary>
        private void lvWindowsets_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            //Determine if clicked column is already the column that is being sorted.
            SortOrder order;
            // Comparing against the stored column decides whether this is a repeat click.
            if (e.Column == m_iSortColumn)
            {
                //Reverse the current sort direction for this column.
                order = lvWindowsets.Sorting == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending;
            }
            else
            {
                //Set the column number that is to be sorted; default to ascending.
                order = SortOrder.Ascending;
            }
            // Remembered so the next click on this column reverses the order.
            m_iSortColumn = e.Column;
            //Initialize TaskListViewItemComparer object with column and order
            //and call the sort.
            lvWindowsets.ListViewItemSorter = new WindowsetListViewItemComparer(e.Column, order);
            // Sorting is set so the next repeat click can read the current direction. Sort()
            // applies the new comparer at once.
            lvWindowsets.Sorting = order;
            lvWindowsets.Sort();
        }

        //Column sorting and data retrieval for listview
        private class WindowsetListViewItemComparer : IComparer
        {
            /// <summary>
            /// Defaults to the ID column, ascending.
            /// </summary>
            public WindowsetListViewItemComparer()
                : this(0, SortOrder.Ascending)
            {
            }
            /// <summary>
            /// Column index into SubItems (0 is the row text) and the direction applied at the end
            /// of Compare.
            /// </summary>
            public WindowsetListViewItemComparer(int column, SortOrder order)
            {
                m_iColumn = column;
                m_eOrder = order;
            }
            /// <summary>
            /// Column 0 compares numerically, so "9" sorts before "10", whereas text order would
            /// put "10" first. Text that is not a number becomes int.MinValue and goes first when
            /// ascending. Other columns use string CompareTo, which depends on the current culture.
            /// </summary>
            public int Compare(object x, object y)
            {
                int retVal;
                string sValueX = ((ListViewItem)x).SubItems[m_iColumn].Text;
                string sValueY = ((ListViewItem)y).SubItems[m_iColumn].Text;
                // Only the ID column holds numbers. Every other column is compared as text.
                if (m_iColumn == 0)
                {
                    int i;
                    if (!int.TryParse(sValueX, out i))
                    {
                        i = int.MinValue;
                    }
                    int j;
                    if (!int.TryParse(sValueY, out j))
                    {
                        j = int.MinValue;
                    }
                    retVal = i.CompareTo(j);
                }
                else
                {
                    // Culture-aware string comparison for the name column.
                    retVal = sValueX.CompareTo(sValueY);
                }

                // Determine whether the sort order is descending.
                if (m_eOrder == SortOrder.Descending)
                {
                    // Invert the value returned by compare method.
                    retVal *= -1;
                }

                // The result has already been negated above for descending order.
                return retVal;
            }

            /// <summary>
            /// Set once in the constructor. A new comparer is created for each header click.
            /// </summary>
            private int m_iColumn;
            private SortOrder m_eOrder;
        }

        /// <summary>
        /// Lets the user pick a brand. Because attributes belong to a brand, a new brand drops the
        /// cached attribute group and the chosen attributes, then reloads the window sets.
        /// </summary>
        private void btnSelectBrand_Click(object sender, EventArgs e)
        {
            // The finally block restores the cursor even if brand selection or the reload throws.
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                Brand brand = CommonFunctions.SelectBrand(this, m_oAppObject, m_oClient.ID, m_oVersionInfo, m_bEnableBrandFiltering);
                // A null result means nothing was picked, so the current brand, attributes and
                // list stay as they are.
                if (brand != null)
                {
                    m_oSelectedBrand = brand;
                    txtBrand.Text = m_oSelectedBrand.ToString();
                    // Both are cleared so the next attribute click reloads the list for the new
                    // brand.
                    m_oAttributeGroup = null;
                    m_oChosenAttributes = null;
                    txtAttributes.Text = "0";
                    // Reloading also unchecks every window set, because the rows are rebuilt.
                    LoadWindowsets();
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Checks every row inside one BeginUpdate/EndUpdate pair, so the list redraws once.
        /// </summary>
        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            lvWindowsets.BeginUpdate();
            foreach (ListViewItem li in lvWindowsets.Items)
            {
                li.Checked = true;
            }
            lvWindowsets.EndUpdate();
        }

        /// <summary>
        /// Unchecks every row, redrawing once as in btnSelectAll_Click.
        /// </summary>
        private void btnSelectNone_Click(object sender, EventArgs e)
        {
            lvWindowsets.BeginUpdate();
            foreach (ListViewItem li in lvWindowsets.Items)
            {
                li.Checked = false;
            }
            lvWindowsets.EndUpdate();
        }
        #endregion

        #region Custom Sizing
        /// <summary>
        /// Shows the width/height grid only in custom size mode. The count estimate and the worker
        /// read the same checkbox.
        /// </summary>
        private void cbCustomSize_CheckedChanged(object sender, EventArgs e)
        {
            pnlCustomSize.Visible = cbCustomSize.Checked;
        }

        /// <summary>
        /// Shared Enter handler for the six size boxes. It selects from the start of the text,
        /// using the length of Value.ToString() plus 4 when that string has no decimal point. For
        /// example, a value of 20 gives "20", so 6 characters are selected.
        /// </summary>
        private void customDim_Enter(object sender, EventArgs e)
        {
            //Be sure to always select all of the text
            NumericUpDown numValue = (NumericUpDown)sender;
            // Value.ToString() reflects the decimal's own scale, not the DecimalPlaces shown in
            // the box.
            string textValue = numValue.Value.ToString();
            int charCount = numValue.Value.ToString().Length;
            if (!textValue.Contains("."))
            {
                charCount = charCount + 4;  //Allows for enough of the decimal places (.#####) 
            }
            // The selection length is computed from the value's string form, not from the
            // control's displayed text.
            numValue.Select(0, charCount);
        }
        #endregion

        #region Select Attributes
        /// <summary>
        /// Needs a brand first. On first use for a brand, only manufacturer users may load the
        /// attribute list, which is then cached. The selection dialog opens with the current
        /// choices, and OK replaces them and updates the count.
        /// </summary>
        private void btnSelectAttributes_Click(object sender, EventArgs e)
        {
            //First check if any attributes exist
            if (txtBrand.Text.Length > 0)
            {

                // The permission check and the service call happen only when nothing is cached. A
                // cached list opens the dialog directly.
                if (m_oAttributeGroup == null)
                {
                    //Load the attribute group only once (at this point since we can't bring it up til after brand and wsid are chosen)
                    //This function is only available to internal users
                    if (!m_oAppObject.User.Manufacturer)
                    {
                        // Non-manufacturer users are stopped here, before any service call.
                        MessageBox.Show(this, PKTestingResources.Strings.FeatureNotAvailableForExternalUsers, Text, MessageBoxButtons.OK);
                        return;
                    }

                    PreferenceGroup preferenceGroup = null;
                    // The configurator is switched to PK testing data access before the attribute
                    // request.
                    CallConfigurator oCC = CommonFunctions.GetCallConfigurator(m_oVersionInfo, m_oAppObject, CommonFunctions.GetQuote(m_oAppObject, m_oClient.ID, null, null, false), Handle);
                    oCC.DataAccessMode = WeltaRia.ConfiguratorDataAccessModes.PKTesting;
                    // Fills preferenceGroup by reference. Any failure shows an error and leaves
                    // the cache empty, so the next click tries again.
                    if (!oCC.GetAttributeListForPKTesting(m_oSelectedBrand.BrandID, ref preferenceGroup))
                    {
                        MessageBox.Show(this, PKTestingResources.Strings.FailedToLoadTheAttributeList, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return;
                    }
                    m_oAttributeGroup = preferenceGroup;
                }

                // Guards against a call that reported success but returned no group.
                if (m_oAttributeGroup == null)
                {
                    return;
                }

                // Receives the current selection so the dialog opens with it; this may be null
                // after a brand change.
                FormSelectAttributes dlg = new FormSelectAttributes(m_oAttributeGroup, m_oChosenAttributes, false, true);
                dlg.Icon = Icon;
                if (DialogResult.OK == dlg.ShowDialog(this))
                {
                    // OK replaces the whole selection. Cancel keeps the previous one.
                    m_oChosenAttributes = dlg.GetSelectedAttributes();
                    txtAttributes.Text = m_oChosenAttributes.Count.ToString();
                }

            }
            else
            {
                MessageBox.Show(this, PKTestingResources.Strings.BrandBeforeAttributes, Text, MessageBoxButtons.OK);
            }

        }
        #endregion

        //This method performs the creation of test cases
        #region Test Driver
        private void btnRun_Click(object sender, EventArgs e)
        {
            //Data before thread creation

            if (txtGroupNamePrefix.Text.Length == 0)
            {
                // The prefix starts every test group name, so an empty prefix stops the run.
                MessageBox.Show(this, PKTestingResources.Strings.EnterAGroupNamePrefix, Text, MessageBoxButtons.OK);
                return;
            }
            // At least one window set must be checked. The count estimate and
            // GetTestConfigurationSeconds both rely on this.
            if (lvWindowsets.CheckedIndices.Count == 0)
            {
                MessageBox.Show(this, PKTestingResources.Strings.ChooseOneOrMoreWindowSets, Text, MessageBoxButtons.OK);
                return;
            }

            //Determine maximum number of test cases to generate. This is based on information given (i.e. # of WS and standard dimensions or custom dimensions)
            //Used to abort if the test case count will be quite large, if desired.
            if (!CalculateTestCaseGenerationMetrics())
            {
                // The estimate returns false when inputs are invalid, the limit is exceeded, or
                // the user declines. It also builds m_oGlobalChangeCombos, which the worker uses.
                return;
            }


            // Modal progress box. The worker posts status lines to it and checks its Canceled
            // flag.
            ZALDETIAThreadBox3 threadedUI = new ZALDETIAThreadBox3(PKTestingResources.Strings.GeneratingTestCases, Text, Icon, true);
            // Built on the UI thread because it reads controls and the window Handle.
            GenerateTestCaseThreadParams oParams = GetGenerateTestCaseThreadParams(threadedUI);

            //Also, add in selected ws and frame size information
            foreach (ListViewItem li in lvWindowsets.CheckedItems)
            {
                // Only checked rows are copied, in their current list order. That order is the
                // order in which groups are created.
                oParams.WindowSets.Add((NameID)li.Tag);
            }
            // Makes sure a space separates the prefix from the window set text. For example,
            // "Nightly" becomes "Nightly ", and the group is named "Nightly 12 - Name".
            if (!oParams.GroupNamePrefix.EndsWith(" "))
            {
                oParams.GroupNamePrefix += " ";
            }
            // One slot per window set. A slot stays 0 unless that window set's group was saved,
            // which is how cleanup tells created groups apart.
            oParams.TestGroupIDs = new int[oParams.WindowSets.Count];

            // Get configurator context
            oParams.ConfiguratorContext = (WebConfiguratorContext)cboContext.SelectedValue;

            // The worker runs every window set while this thread waits in the modal progress box
            // below.
            Thread generateTestCaseThread = new Thread((c) => GenerateTestCases(oParams, cbCustomSize.Checked));
            generateTestCaseThread.Start();

            //Show the progress box that (based on thread's results) can remove the test cases if one of them failed
            bool bCancelTaken = false;
            // Any result other than OK counts as a cancel. Abort is then requested on the worker,
            // and any exception from that request is ignored.
            if (threadedUI.ShowDialog() != DialogResult.OK)
            {
                bCancelTaken = true;
                try
                {
                    generateTestCaseThread.Abort();
                }
                catch { }
            }

            // Cleanup is offered when the run was cancelled, any build failed, or any warning was
            // raised.
            if (bCancelTaken || oParams.AnyError || oParams.AnyWarnings)
            {
                // Zero slots mean no group was created for that window set, so they are skipped.
                List<int> testGroupIDsToDelete = new List<int>(oParams.TestGroupIDs.Length);
                for (int i = 0; i < oParams.TestGroupIDs.Length; i++)
                {
                    if (oParams.TestGroupIDs[i] != 0)
                    {
                        testGroupIDsToDelete.Add(oParams.TestGroupIDs[i]);
                    }
                }

                // Answering No to keeping the groups deletes every created group. Yes, or having
                // no groups, leaves everything in place.
                if (testGroupIDsToDelete.Count > 0 && DialogResult.No == MessageBox.Show(this, PKTestingResources.Strings.KeepTestGroups, Text, MessageBoxButtons.YesNo))
                {
                    Cursor.Current = Cursors.WaitCursor;
                    try
                    {
                        //Remove them all
                        foreach (int testGroupID in testGroupIDsToDelete)
                        {
                            // Each saved group is deleted by ID, one call per group, inside the
                            // try so the cursor is restored afterwards.
                            m_oAppObject.PKTestDataAccess.DeletePKTestGroup(testGroupID);
                        }
                    }
                    finally
                    {
                        Cursor.Current = Cursors.Default;
                    }
                }
            }
        }

        /// <summary>
        /// Groups the chosen attributes by question name and crosses the groups. For example,
        /// Color=White, Color=Tan and Grid=Yes give [White, Tan] and [Yes], so two combinations:
        /// (White, Yes) and (Tan, Yes). The result is stored in m_oGlobalChangeCombos.
        /// </summary>
        private void StartCreateGlobalChangeCombinations()
        {
            //Build GlobalChangeCombos based on chosen attributes
            GlobalChangeList chosenAttributesGC = ConvertToGlobalChanges(m_oChosenAttributes);

            //There are cases when a given question equals several different answers; it is expected
            //to generate a single test case having all of those. All different answers associated to
            //the same question must be identified.
            Dictionary<string, GlobalChangeList> QuestionToGCGroup = new Dictionary<string, GlobalChangeList>();
            // The key is the global change Name, which already reflects any override name, so
            // attributes that share a name fall into the same group.
            foreach (GlobalChange gc in chosenAttributesGC)
            {

                //Question name can be overriden by rule
                if (QuestionToGCGroup.ContainsKey(gc.Name))
                {
                    GlobalChangeList ChosenAnswers = QuestionToGCGroup[gc.Name];
                    ChosenAnswers.Add(gc);
                    QuestionToGCGroup[gc.Name] = ChosenAnswers;
                }
                else
                {
                    GlobalChangeList ChosenAnswers = new GlobalChangeList();
                    ChosenAnswers.Add(gc);
                    QuestionToGCGroup[gc.Name] = ChosenAnswers;
                }
            }

            // Flattens the groups into the list of dimensions that CreateGlobalChangesCombinations
            // crosses.
            List<GlobalChangeList> GlobalChangeListCollection = new List<GlobalChangeList>();
            foreach (string questionName in QuestionToGCGroup.Keys)
            {
                GlobalChangeListCollection.Add(QuestionToGCGroup[questionName]);
            }

            // Each group holds at least one answer, which the combination builder needs for
            // indexing.
            m_oGlobalChangeCombos = CreateGlobalChangesCombinations(GlobalChangeListCollection);
            // With no attributes, one empty combination is added so each frame size still yields
            // one base-unit test case.
            if (m_oGlobalChangeCombos.Count == 0)
            {
                //Since there are no global changes associated to this question, still want to test the base unit
                m_oGlobalChangeCombos.Add(new GlobalChangeList());
            }
        }

        /// <summary>
        /// Estimates the number of test cases, rejects counts over the configured maximum, times
        /// one sample build, and asks the user to confirm. Only Yes returns true. Building
        /// m_oGlobalChangeCombos here is a side effect the worker relies on.
        /// </summary>
        private bool CalculateTestCaseGenerationMetrics()
        {
            // Every exit path sets the cursor back to Default before it shows a message box.
            this.Cursor = Cursors.WaitCursor;
            bool bReturn = false;

            //Determine maximum number of test cases to generate. This is based on information given (i.e. # of WS and standard dimensions or custom dimensions)
            //Used to abort if the test case count will be quite large, if desired.
            int iMaximumNumberOfTestCases = 0;
            //First get numerical values from controls
            float fMinWidth = (float)numMinWidth.Value;
            // These are the same six values that the worker later steps through, so the count
            // matches its grid.
            float fMaxWidth = (float)numMaxWidth.Value;
            float fIncrWidth = (float)numIncWidth.Value;
            float fMinHeight = (float)numMinHeight.Value;
            float fMaxHeight = (float)numMaxHeight.Value;
            float fIncrHeight = (float)numIncHeight.Value;
            float fCurrWidth = fMinWidth;
            float fCurrHeight = fMinHeight;
            //Build GlobalChangeCombos based on chosen attributes
            StartCreateGlobalChangeCombinations();

            // Custom mode needs all six boxes to be non-zero. A zero increment would never advance
            // the counting loop below.
            if (cbCustomSize.Checked)
            {
                //Check to be sure that all of the frame sizes have been set to some value
                if (fMinHeight == 0 || fMinWidth == 0 || fMaxHeight == 0 || fMaxWidth == 0 || numIncHeight.Value == 0 || numIncWidth.Value == 0)
                {
                    this.Cursor = Cursors.Default;
                    MessageBox.Show(this, PKTestingResources.Strings.FrameSizesMustBeSelected, Text, MessageBoxButtons.OK);
                    return bReturn;
                }

                //Then figure out how many total custom sizes we have
                //Calculate number of width widths, and then height heights
                while (fCurrWidth <= fMaxWidth)
                {
                    while (fCurrHeight <= fMaxHeight)
                    {
                        iMaximumNumberOfTestCases = iMaximumNumberOfTestCases + 1;
                        fCurrHeight = fCurrHeight + fIncrHeight;
                    }
                    //Reset the height each time through
                    fCurrHeight = fMinHeight;
                    fCurrWidth = fCurrWidth + fIncrWidth;
                }
            }
            else
            {
                //Then figure out how many total standard sizes we have
                foreach (ListViewItem li in lvWindowsets.CheckedItems)
                {
                    // Standard mode asks the configurator per checked window set. The running
                    // total is passed by reference for each one.
                    NameID nIDWindowset = (NameID)li.Tag;
                    // A quote with segments is built for each window set, matching the worker's
                    // setup.
                    clsQuotation oQuote = CommonFunctions.GetQuote(m_oAppObject, m_oClient.ID, m_oBSeg, m_oMSeg == null ? string.Empty : m_oMSeg.ID, false);
                    CallConfigurator oCC = CommonFunctions.GetCallConfigurator(m_oVersionInfo, m_oAppObject, oQuote, Handle);
                    clsLineItemMaster blankLIM = GetBlankLIM(m_oSelectedBrand.BrandID, m_oVersionInfo);
                    oCC.CalculateNumberOfStandardFrameSizeAvailable(m_oClient.ID, nIDWindowset.ID, blankLIM, IsRunNomenclature(), ref iMaximumNumberOfTestCases);
                }
            }

            //Multiply by the # of global changes (if any)
            if (m_oGlobalChangeCombos.Count() > 0)
            {
                if (cbCustomSize.Checked)
                {
                    iMaximumNumberOfTestCases = iMaximumNumberOfTestCases * lvWindowsets.CheckedItems.Count * m_oGlobalChangeCombos.Count();
                }
                else
                {
                    iMaximumNumberOfTestCases = iMaximumNumberOfTestCases * m_oGlobalChangeCombos.Count();
                }
            }
            else if (cbCustomSize.Checked)
            {
                iMaximumNumberOfTestCases = iMaximumNumberOfTestCases * lvWindowsets.CheckedItems.Count;
            }


            // Counts over the configured maximum are refused with a message, and false is
            // returned.
            if (iMaximumNumberOfTestCases > m_oAppObject.AppConfig.MaximumTestCasesAllowed)
            {
                //Need to abort; tell the user why
                this.Cursor = Cursors.Default;
                MessageBox.Show(this, string.Format(PKTestingResources.Strings.MaximumTestCases, m_oAppObject.AppConfig.MaximumTestCasesAllowed, iMaximumNumberOfTestCases), Text, MessageBoxButtons.OK);
            }
            else
            {
                //If we got to this point, then we should have the approximate amount of test cases that will be produced if we create them all.
                //From here, we then get the amount of seconds for the 'average' test configuration and use that as the point of failure.
                //That way we don't need to round and get the right # of seconds.
                GenerateTestCaseThreadParams testParam = GetGenerateTestCaseThreadParams(null);
                // Despite its name, the returned value is in milliseconds.
                double dblSecondsForOneConfiguration = GetTestConfigurationSeconds(testParam);
                // Milliseconds × count × 4 ÷ 1000 gives seconds. For example, 250 ms × 81 cases ×
                // 4 / 1000 = 81 s, which is shown as 1 minute 21 seconds.
                TimeSpan t = new TimeSpan(0, 0, (int)(dblSecondsForOneConfiguration * iMaximumNumberOfTestCases * 4 / 1000));
                this.Cursor = Cursors.Default;
                DialogResult dlgTestCases;
                // Picks a message by size: seconds under a minute, minutes and seconds under an
                // hour, otherwise hours and minutes.
                if (t.TotalSeconds < 60)
                {
                    dlgTestCases = MessageBox.Show(this, string.Format(PKTestingResources.Strings.FrameSizeLessThan60Seconds, iMaximumNumberOfTestCases), Text, MessageBoxButtons.YesNo);
                }
                else if (t.TotalMinutes < 60)
                {
                    dlgTestCases = MessageBox.Show(this, string.Format(PKTestingResources.Strings.FrameSizeLessThan60Minutes, Math.Round(Convert.ToDecimal(t.Minutes), 0), Math.Round(Convert.ToDecimal(t.Seconds), 0), iMaximumNumberOfTestCases), Text, MessageBoxButtons.YesNo);
                }
                else
                {
                    dlgTestCases = MessageBox.Show(this, string.Format(PKTestingResources.Strings.FrameSizeGreaterThan60Minutes, Math.Round(Convert.ToDecimal(t.Hours), 0), t.Minutes, iMaximumNumberOfTestCases), Text, MessageBoxButtons.YesNo);
                }

                // Any answer other than Yes leaves the method returning false.
                if (dlgTestCases == DialogResult.Yes)
                {
                    bReturn = true;
                }
            }
            return bReturn;
        }
        /// <summary>
        /// Builds the first checked window set's base unit twice with no attributes, timing only
        /// the second build. Whatever the first call sets up is left out of the measurement. The
        /// elapsed milliseconds are returned.
        /// </summary>
        private double GetTestConfigurationSeconds(GenerateTestCaseThreadParams param)
        {
            //Build a single test configuration and return the amount of seconds it takes to make it
            //Bare minimum is to take 1st item from base unit, and starting width and height from custom param
            int iWSID = int.Parse(lvWindowsets.CheckedItems[0].Text);
            // Uses the same quote and configurator setup as the worker, so the sample matches a
            // real build.
            clsQuotation oQuote = CommonFunctions.GetQuote(m_oAppObject, param.ClientID, param.BSegment, param.MSegment == null ? string.Empty : param.MSegment.ID, false);
            CallConfigurator oCC = CommonFunctions.GetCallConfigurator(param.VersionInfo, m_oAppObject, oQuote, param.ParentWindowHandle);
            string sDummy = null;
            // Custom mode times the smallest grid point. Standard mode leaves the width and height
            // strings null, as the worker does for its first standard size.
            float fWidth = Convert.ToSingle(numMinWidth.Value);
            float fHeight = Convert.ToSingle(numMinHeight.Value);
            clsLineItemMaster oBlankLIM = GetBlankLIM(param.BrandID, param.VersionInfo);
            GlobalChangesResultInfoList oResults = null;
            // An empty global change list times the plain base unit.
            GlobalChangeList oGC = new GlobalChangeList();
            NomenclaturePKTestResultData oNomenclatureResultData = new NomenclaturePKTestResultData();
            string sNextWidth=null;
            string sNextHeight=null;
            string sCurrWidth=null;
            string sCurrHeight=null;

            if (cbCustomSize.Checked)
            {
                // This untimed build is the warm-up call before the stopwatch starts.
                oCC.NewLineItemMasterFromFrameSize(iWSID, oGC, ref oBlankLIM, ref fWidth, ref fHeight, out oResults, out sDummy, ref oNomenclatureResultData, param.NomenclatureExists);
            }
            else
            {
                oCC.NewLineItemMasterFromStandardSize(iWSID, oGC, ref oBlankLIM, ref sCurrWidth, ref sCurrHeight, out sNextWidth, out sNextHeight, out oResults, out sDummy, ref oNomenclatureResultData, param.NomenclatureExists);
            }
            // Only the second, identical build is measured.
            Stopwatch oTimer = new Stopwatch();
            oTimer.Start();

            if (cbCustomSize.Checked)
            {
                oCC.NewLineItemMasterFromFrameSize(iWSID, oGC, ref oBlankLIM, ref fWidth, ref fHeight, out oResults, out sDummy, ref oNomenclatureResultData, param.NomenclatureExists);
            }
            else
            {
                oCC.NewLineItemMasterFromStandardSize(iWSID, oGC, ref oBlankLIM, ref sCurrWidth, ref sCurrHeight, out sNextWidth, out sNextHeight, out oResults, out sDummy, ref oNomenclatureResultData, param.NomenclatureExists);
            }
            oTimer.Stop();

            // TotalMilliseconds, which the caller scales to seconds.
            return oTimer.Elapsed.TotalMilliseconds;

        }
        #endregion


        #region PK Testing Functions 

        /// <summary>
        /// True when any brand available for the latest core PK version defines nomenclature. It is
        /// queried fresh on each call.
        /// </summary>
        private bool NomenclatureExists()
        {
            // Guid.Empty is passed as the client. GetConfiguratorStruct may return null when no
            // latest version is known.
            return CommonFunctions.GetAvailableBrands(this, m_oAppObject, Guid.Empty, GetConfiguratorStruct()).Any(brand => brand.DefinesNomenclature);
        }

        /// <summary>
        /// Version info for the latest core PK version, or null when that version text is empty.
        /// The test harness forces version -1.
        /// </summary>
        private ConfiguratorStruct GetConfiguratorStruct()
        {
            if (!string.IsNullOrEmpty(LatestPKVersion))
            {
                // LatestPKVersion is cached text, so it is parsed back to an int here.
                int iPKVersion = m_oAppObject.RunningFromTestHarness ? -1 : int.Parse(LatestPKVersion);
                return CommonFunctions.GetVersionInfo(this, m_oAppObject, iPKVersion, ConfiguratorTypes.Core);
            }
            return null;       
        }

        /// <summary>
        /// Turns chosen attribute preferences into global changes, dropping the "All Answers" and
        /// "No Change" entries. Override names and answers win over the plain ones. A null list
        /// gives an empty list.
        /// </summary>
        private static GlobalChangeList ConvertToGlobalChanges(clsPreferencesList attributes)
        {
            GlobalChangeList oRetVal = new GlobalChangeList();
            if (attributes != null)
            {
                foreach (clsPreferences oP in attributes)
                {
                    // Entries with either answer name produce no change at all.
                    if (oP.AnswerName != "All Answers" && oP.AnswerName != "No Change")
                    {
                        GlobalChange oGC = new GlobalChange();
                        // MatchUnanswered is set on every change built here.
                        oGC.MatchUnanswered = true;
                        // A non-blank override name replaces the question name. This name is also
                        // the grouping key in StartCreateGlobalChangeCombinations.
                        oGC.Name = !string.IsNullOrWhiteSpace(oP.OverrideName) ? oP.OverrideName : oP.Name;
                        oGC.ReplacementValue = !string.IsNullOrWhiteSpace(oP.OverrideQuestionAnswerName) ? oP.OverrideQuestionAnswerName : oP.AnswerName;
                        oGC.BrandID = oP.BrandID;
                        oGC.GroupBackendName = oP.BackendGroupName;

                        oRetVal.Add(oGC);
                    }
                }
            }
            return oRetVal;
        }

        /// <summary>
        /// Same brand query as NomenclatureExists, evaluated again on each call. The worker uses it
        /// for its first standard-size build.
        /// </summary>
        private bool IsRunNomenclature()
        {
            return CommonFunctions.GetAvailableBrands(this, m_oAppObject, Guid.Empty, GetConfiguratorStruct()).Any(brand => brand.DefinesNomenclature);
        }

        //Used to create the # of combinations of attributes to run through, one per world
        private List<GlobalChangeList> CreateGlobalChangesCombinations(List<GlobalChangeList> globalChangeList)
        {
            // Works like an odometer over the groups. For group sizes [2, 1], the indexes go from
            // [0, 0] to [1, 0], then both wrap and the loop returns two combinations. With no
            // groups, the single empty combination is not added and an empty list is returned.
            List<GlobalChangeList> retval = new List<GlobalChangeList>();

            //Will be used to track through dimensions of gcList
            var n = new int[globalChangeList.Count];
            // Every dimension starts at its first answer.
            for (int i = 0; i < globalChangeList.Count; i++)
            {
                n[i] = 0;
            }

            int j;
            while (true)
            {
                //Get current combination from gclist
                GlobalChangeList combo = new GlobalChangeList();
                // Takes the current answer from each group. Each group must be non-empty for this
                // indexing to work.
                for (j = 0; j < globalChangeList.Count; j++)
                {
                    combo.Add(globalChangeList[j][n[j]]);
                }
                // Skips the empty combination that arises only when there are no groups.
                if (combo.Count > 0)
                {
                    retval.Add(combo);
                }

                //Increment through dimensions, starting at the first
                for (j = 0; j < globalChangeList.Count; j++)
                {
                    // Advances the first dimension and carries into the next when it passes its
                    // group's count.
                    n[j]++;
                    //If incrementing this dimension in the array goes out of bounds, loop to the next
                    if (n[j] < globalChangeList[j].Count)
                    {
                        // No carry is needed, so the next combination is ready.
                        break;
                    }
                    // This dimension wraps to its first answer and the carry moves on.
                    n[j] = 0;
                }

                //Every dimension wrapped around, so all combinations are done
                if (j >= globalChangeList.Count)
                {
                    // Reached only when every dimension wrapped, meaning all combinations were
                    // emitted. It also returns at once when there are no groups.
                    return retval;
                }
            }

        }

        /// <summary>
        /// Builds the suffix for test names and status lines. For example, [Color:White, Grid:Yes]
        /// becomes " (Color:White, Grid:Yes)". An empty list gives a single space.
        /// </summary>
        private string GetGlobalChangeText(GlobalChangeList globalChangeList)
        {
            string strGC = " ";

            if (globalChangeList.Count > 0)
            {
                strGC = " (";
                foreach (GlobalChange oGC in globalChangeList)
                {
                    strGC += oGC.Name + ":" + oGC.ReplacementValue + ", ";
                }
                // Removes the trailing ", " left by the loop.
                strGC = strGC.Substring(0, strGC.Length - 2);
                strGC += ")";
            }
            return strGC;
        }

        /// <summary>
        /// Formats a size label. With nullMeansFirst, an empty width gives the first-standard-size
        /// text and an empty height gives the first-height text. Otherwise a null width shows
        /// "NULL". Examples: ("36", "24") gives "36 x 24", and ("36", "") with false gives "36".
        /// </summary>
        private string GetWidthByHeight(string width, string height, bool nullMeansFirst)
        {
            // Checked before the height, so a missing width wins regardless of the height.
            if (nullMeansFirst && string.IsNullOrEmpty(width))
            {
                return PKTestingResources.Strings.FirstStandardSize;
            }
            if (nullMeansFirst && string.IsNullOrEmpty(height))
            {
                height = PKTestingResources.Strings.FirstStandardHeight;
            }
            // Only a null width becomes "NULL". An empty width stays empty.
            if (width == null)
            {
                width = "NULL";
            }
            // Without a height, only the width is shown.
            if (string.IsNullOrEmpty(height))
            {
                return width;
            }

            return width + " x " + height;
        }

        /// <summary>
        /// Copies a finished line item master into a new, unsaved PKTest (ID -1). The name looks
        /// like "WSID12: 36 x 24 (Color:White)", cut to 100 characters. Product code and part
        /// number come from the first line item, so the master must have one.
        /// </summary>
        private PKTest CreateTestCaseFromLIM(int groupID, clsLineItemMaster lim, string bomXML, int wsid, string width, string height, NomenclaturePKTestResultData nomenclatureInfo, string globalChangeText, WebConfiguratorContext context)
        {
            PKTest test = new PKTest();
            test.PKTestGroupID = groupID;
            test.PKTestID = -1;
            test.WidthDisplayName = width;
            test.HeightDisplayName = height;
            test.BrandID = lim.BrandID;
            // nullMeansFirst is false here, so a null width shows as "NULL" rather than the
            // first-size text.
            test.Name = "WSID" + wsid + ": " + GetWidthByHeight(width, height, false) + globalChangeText;
            // Name length is capped at 100 characters, matching the test group name cap.
            if (test.Name.Length > 100)
            {
                test.Name = test.Name.Substring(0, 100);
            }
            test.PKVersion = lim.ProductKnowledgeVer;
            // Only the first line item supplies product code and part number.
            test.ProductCode = ((clsLineItem)lim.LineItems[0]).ProductCode;
            test.PartNumber = ((clsLineItem)lim.LineItems[0]).PartNumber;
            test.UnitConfigurationNative = lim.UnitConfigurationNative;
            test.DrawingNative = lim.SerializedDrawingPrimesNative;
            test.MaxRunTime = 0;
            // Copies the master's PK attributes into the test case through CommonFunctions.
            CommonFunctions.SetupLinePKAttributes(lim, test.LinePKAttributes, 1);
            //Create comment for the test case we just created
            test.Comment = string.Empty;
            // Prices are taken from the master here, with SyncPrice set.
            test.SyncPrice = true;
            test.Price = CommonFunctions.GetPrice(lim);
            test.PriceMods = CommonFunctions.GetPriceMods(lim);
            test.PriceCustomer = CommonFunctions.GetPriceCustomer(lim);
            test.PriceModsCustomer = CommonFunctions.GetPriceModsCustomer(lim);
            test.BOM = bomXML;
            test.NomenclaturePKTestData = nomenclatureInfo;
            test.ConfiguratorContext = context;

            return test;
        }

        #endregion

        #region Test Generation and Management

        /// <summary>
        /// State shared between the UI thread and the worker. The UI fills the inputs before the
        /// thread starts. The worker writes TestGroupIDs, AnyError and AnyWarnings, and the UI
        /// reads them after the progress box closes.
        /// </summary>
        private class GenerateTestCaseThreadParams
        {
            public clsPreferencesList ChosenAttributes;
            public GlobalChangeList ChosenAttributesAsGC;
            public NameIDList WindowSets;
            public string GroupNamePrefix;
            public int BrandID;
            public ConfiguratorStruct VersionInfo;
            public BusinessSegment BSegment;
            public MarketSegment MSegment;
            public Guid ClientID;
            public ZALDETIAThreadBox3 ThreadedUI;
            /// <summary>
            /// One slot per window set, indexed like WindowSets, and filled with the saved group
            /// ID.
            /// </summary>
            public int[] TestGroupIDs;
            /// <summary>
            /// Set when any build fails.
            /// </summary>
            public bool AnyError;
            /// <summary>
            /// Set when attributes fail to apply or hard-stop limitations are found.
            /// </summary>
            public bool AnyWarnings;
            public IntPtr ParentWindowHandle;
            /// <summary>
            /// Computed on the UI thread when the parameters are built.
            /// </summary>
            public bool NomenclatureExists;
            public WebConfiguratorContext ConfiguratorContext;
        }

        // Called from the worker thread of the Generate button: the test group and cases of each checked window set in
        // turn, until the user cancels the progress box.
        private void GenerateTestCases(GenerateTestCaseThreadParams param, bool IsCustomFrameSize)
        {
            // Canceled is checked only here, between window sets.
            for (int wsIdx = 0; wsIdx < param.WindowSets.Count && !param.ThreadedUI.Canceled; wsIdx++)
            {
                GenerateTestCasesForWSAndFrameSize(param, wsIdx, IsCustomFrameSize);
            }
        }

        //Generates the test group and all test cases of a single window set
        private void GenerateTestCasesForWSAndFrameSize(GenerateTestCaseThreadParams param, int wsIdx, bool IsCustomFrameSize)
        {
            // First builds the window set's first size with all chosen attributes as one change
            // list. Only after that succeeds are the group and its first test case saved. Custom
            // mode then walks the width/height grid, and standard mode follows the chain of next
            // sizes, each producing one test per attribute combination.
            GlobalChangesResultInfoList oResults = null;
            string strBOM = null;
            // The ID and name also form the group name and the status header, such as " 12 - Name
            // - ".
            int iWSID = param.WindowSets[wsIdx].ID;

            //String in messages:
            string strWSMessageDisplay = iWSID + " - " + param.WindowSets[wsIdx].Name;
            string strMessageHeader = " " + strWSMessageDisplay + " - ";

            // Each window set gets its own quote and configurator, with the chosen web context
            // applied before any build.
            clsQuotation oQuote = CommonFunctions.GetQuote(m_oAppObject, param.ClientID, param.BSegment, param.MSegment == null ? string.Empty : param.MSegment.ID, false);
            CallConfigurator oCC = CommonFunctions.GetCallConfigurator(param.VersionInfo, m_oAppObject, oQuote, param.ParentWindowHandle);
            oCC.WebContext = param.ConfiguratorContext;

            //Declare input/output variables
            bool bSuccess;
            clsLineItemMaster oLIM;
            string strCurrWidth = null;
            string strCurrHeight = null;
            string strNextWidth = null;
            string strNextHeight = null;

            //Create Values from dialog
            float fMinWidth = (float)numMinWidth.Value;
            float fMaxWidth = (float)numMaxWidth.Value;
            float fIncWidth = (float)numIncWidth.Value;
            float fMinHeight = (float)numMinHeight.Value;
            float fMaxHeight = (float)numMaxHeight.Value;
            float fIncHeight = (float)numIncHeight.Value;
            float fCurrWidth = fMinWidth;
            float fCurrHeight = fMinHeight;

            // Blank base unit that the first build fills through the ref argument.
            oLIM = GetBlankLIM(param.BrandID, param.VersionInfo);

            NomenclaturePKTestResultData nomenclatureInfo = new NomenclaturePKTestResultData();
            // The first custom build starts at the minimum width and height. The first standard
            // build starts with null sizes and gets back the next size to build.
            if (IsCustomFrameSize)
            {
                AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.Begin + strMessageHeader + GetWidthByHeight(fCurrWidth.ToString(), fCurrHeight.ToString(), true));
                bSuccess = oCC.NewLineItemMasterFromFrameSize(iWSID, param.ChosenAttributesAsGC, ref oLIM, ref fCurrWidth, ref fCurrHeight, out oResults, out strBOM, ref nomenclatureInfo, param.NomenclatureExists);
            }
            else
            {
                AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.Begin + strMessageHeader + GetWidthByHeight(strCurrWidth, strCurrHeight, true));
                bSuccess = oCC.NewLineItemMasterFromStandardSize(iWSID, param.ChosenAttributesAsGC, ref oLIM, ref strCurrWidth, ref strCurrHeight, out strNextWidth, out strNextHeight, out oResults, out strBOM, ref nomenclatureInfo, IsRunNomenclature());
            }

            // If the first build fails, no group is created, so this window set's slot stays 0 and
            // nothing exists to delete.
            if (!bSuccess)
            {
                param.AnyError = true;
                AddStatusMessage(param.ThreadedUI, IsCustomFrameSize ? PKTestingResources.Strings.WindowSetFailedForFirstFrameSize : PKTestingResources.Strings.WindowSetFailedForFirstStandardSize);
                return;
            }

            // Warnings from the first build are reported before the group is saved.
            ProcessAttributeResults(param, oResults);
            ProcessHardStops(param, oLIM);

            PKTestGroup oTestGroup = new PKTestGroup();
            // -1 marks the group as new until AddPKTestGroup returns the real ID.
            oTestGroup.PKTestGroupID = -1;
            oTestGroup.PKTestGroupType = IsCustomFrameSize ? PKTestGroupTypes.CustomFrameSize : PKTestGroupTypes.StandardFrameSize;
            oTestGroup.ConfiguratorClass = ConfiguratorClasses.PKLIM;
            oTestGroup.ConfiguratorType = ConfiguratorTypes.Core;
            oTestGroup.Manufacturer = m_oAppObject.User.Manufacturer;
            oTestGroup.Name = param.GroupNamePrefix + strWSMessageDisplay;
            // Group names are capped at 100 characters.
            if (oTestGroup.Name.Length > 100)
            {
                oTestGroup.Name = oTestGroup.Name.Substring(0, 100);
            }

            oTestGroup.ClientID = param.ClientID;
            if (param.BSegment != null)
            {
                oTestGroup.BusinessSegmentID = param.BSegment.ID;
            }
            if (param.MSegment!=null)
            {
                oTestGroup.MarketSegmentID = param.MSegment.ID;
            }

            // The ID is stored in the shared array right away, so the UI's cleanup can find this
            // group even if later builds fail or the run is aborted.
            oTestGroup.PKTestGroupID = m_oAppObject.PKTestDataAccess.AddPKTestGroup(oTestGroup);
            param.TestGroupIDs[wsIdx] = oTestGroup.PKTestGroupID;
            // Attributes are saved with the group only when some were chosen.
            if (param.ChosenAttributes != null && param.ChosenAttributes.Count > 0)
            {
                m_oAppObject.PKTestDataAccess.AddEditPKTestGroupAttributes(oTestGroup.PKTestGroupID, param.ChosenAttributes);
            }

            AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.CreatedTestGroup + " " + oTestGroup.PKTestGroupID + " - " + oTestGroup.Name);

            // Saves the first build as a test case with no attribute suffix in its name.
            if (IsCustomFrameSize)
            {
                m_oAppObject.PKTestDataAccess.AddPKTest(CreateTestCaseFromLIM(oTestGroup.PKTestGroupID, oLIM, strBOM, iWSID, fCurrWidth.ToString(), fCurrHeight.ToString(), nomenclatureInfo, string.Empty, param.ConfiguratorContext));
                AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.End + strMessageHeader + GetWidthByHeight(fCurrWidth.ToString(), fCurrHeight.ToString(), false));
            }
            else
            {
                m_oAppObject.PKTestDataAccess.AddPKTest(CreateTestCaseFromLIM(oTestGroup.PKTestGroupID, oLIM, strBOM, iWSID, strCurrWidth, strCurrHeight, nomenclatureInfo, string.Empty, param.ConfiguratorContext));
                AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.End + strMessageHeader + GetWidthByHeight(strCurrWidth, strCurrHeight, false));
            }

            //Custom Sizing
            if (IsCustomFrameSize)
            {
                //Float values for testing
                while (bSuccess && fCurrWidth <= fMaxWidth)
                {
                    while (bSuccess && fCurrHeight <= fMaxHeight)
                    {
                        AddStatusMessage(param.ThreadedUI, string.Empty);
                        // Sizes pass to the callee as strings, which it may rewrite with the sizes
                        // the configurator actually used.
                        strCurrWidth = fCurrWidth.ToString();
                        strCurrHeight = fCurrHeight.ToString();
                        bSuccess = CreateTestCasesForWSAndFrameSize(param, iWSID, IsCustomFrameSize, oCC, oTestGroup, ref oLIM, ref nomenclatureInfo, ref strBOM, ref strCurrWidth, ref strCurrHeight, ref strNextWidth, ref strNextHeight, strMessageHeader);
                        // The possibly rewritten sizes are parsed back, and the next step
                        // continues from them.
                        float.TryParse(strCurrWidth, out fCurrWidth);
                        float.TryParse(strCurrHeight, out fCurrHeight);

                        fCurrHeight += fIncHeight;
                    }

                    // Height restarts for each new width.
                    fCurrHeight = fMinHeight;
                    fCurrWidth += fIncWidth;
                }
            }
            else
            {
                // Follows the next-size chain the configurator returns. It stops when no next
                // width comes back or a build fails.
                while (bSuccess && !string.IsNullOrEmpty(strNextWidth))
                {
                    // The size returned by the previous build becomes the current one, and the
                    // callee overwrites the next size.
                    strCurrWidth = strNextWidth;
                    strCurrHeight = strNextHeight;
                    AddStatusMessage(param.ThreadedUI, string.Empty);
                    bSuccess = CreateTestCasesForWSAndFrameSize(param, iWSID, IsCustomFrameSize, oCC, oTestGroup, ref oLIM, ref nomenclatureInfo, ref strBOM, ref strCurrWidth, ref strCurrHeight, ref strNextWidth, ref strNextHeight, strMessageHeader);
                }
            }
        }

        //Perform all tests to produce a Test Case given a WSID and given a particular frame size
        private bool CreateTestCasesForWSAndFrameSize(GenerateTestCaseThreadParams param, int iWSID, bool IsCustomFrameSize, CallConfigurator oCC, PKTestGroup oTestGroup, ref clsLineItemMaster oLIM,
            ref NomenclaturePKTestResultData nomenclatureInfo, ref string sBOM, ref string sCurrentWidth, ref string sCurrentHeight, ref string sNextWidth, ref string sNextHeight, string sWSMessageDisplay)
        {
            // Builds and saves one test case per attribute combination for a single frame size,
            // each from a fresh blank line item master. It stops at the first failed build and
            // returns false so the caller's loop ends. Custom sizes go through floats and are
            // written back as strings.
            bool bSuccess = false;

            float fWidth = 0f;
            float fHeight = 0f;
            if (IsCustomFrameSize)
            {
                bool bWidthParsed = Single.TryParse(sCurrentWidth, out fWidth);
                bool bHeightParsed = Single.TryParse(sCurrentHeight, out fHeight);
                // Returns false without building only when neither size parses. If just one fails
                // to parse, it is used as 0.
                if (!bWidthParsed && !bHeightParsed)
                {
                    return bSuccess;
                }
            }

            GlobalChangesResultInfoList oResults = null;
            // One test per combination from StartCreateGlobalChangeCombinations. There is always
            // at least the empty one.
            foreach (GlobalChangeList gc in m_oGlobalChangeCombos)
            {
                string sGCInfo = GetGlobalChangeText(gc);

                AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.Begin + sWSMessageDisplay + GetWidthByHeight(sCurrentWidth, sCurrentHeight, true) + sGCInfo);

                // Get a copy of base unit for each test
                oLIM = GetBlankLIM(param.BrandID, param.VersionInfo);

                if (IsCustomFrameSize)
                {
                    // Width and height are passed by reference, and any change made by the
                    // configurator is written back to the caller after the loop.
                    bSuccess = oCC.NewLineItemMasterFromFrameSize(iWSID, gc, ref oLIM, ref fWidth, ref fHeight, out oResults, out sBOM, ref nomenclatureInfo, param.NomenclatureExists);
                }
                else
                {
                    // Each combination's call overwrites the next size outputs, so the value left
                    // by the last call drives the caller's chain.
                    bSuccess = oCC.NewLineItemMasterFromStandardSize(iWSID, gc, ref oLIM, ref sCurrentWidth, ref sCurrentHeight, out sNextWidth, out sNextHeight, out oResults, out sBOM, ref nomenclatureInfo, param.NomenclatureExists);
                }

                // The first failure stops the remaining combinations and marks the run as failed.
                if (!bSuccess)
                {
                    param.AnyError = true;
                    AddStatusMessage(param.ThreadedUI, IsCustomFrameSize ? PKTestingResources.Strings.WindowSetFailedForFrameSize : PKTestingResources.Strings.WindowSetFailedForStandardSize);
                    break;
                }

                // Both checks only add warnings. The test case is still saved.
                ProcessAttributeResults(param, oResults);
                ProcessHardStops(param, oLIM);

                // Saved under the same group, with the combination's text appended to the name.
                m_oAppObject.PKTestDataAccess.AddPKTest
                    (CreateTestCaseFromLIM
                        (oTestGroup.PKTestGroupID, oLIM, sBOM, iWSID, sCurrentWidth, sCurrentHeight, nomenclatureInfo, sGCInfo, param.ConfiguratorContext)
                    );

                AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.End + sWSMessageDisplay + GetWidthByHeight(sCurrentWidth, sCurrentHeight, false) + sGCInfo);
            }

            // Hands back the sizes as the configurator left them, so the grid loop continues from
            // those values.
            if (IsCustomFrameSize)
            {
                sCurrentWidth = fWidth.ToString();
                sCurrentHeight = fHeight.ToString();
            }

            return bSuccess;
        }

        /// <summary>
        /// Any result entry means some attribute was not applied. It raises the warning flag and
        /// posts each question with its status text.
        /// </summary>
        private void ProcessAttributeResults(GenerateTestCaseThreadParams param, GlobalChangesResultInfoList Results)
        {
            if (Results != null && Results.Count > 0)
            {
                param.AnyWarnings = true;
                AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.WarningAttributesNotApplied);
                foreach (GlobalChangesResultInfo oResult in Results)
                {
                    AddStatusMessage(param.ThreadedUI, oResult.Question + " - " + GlobalChangeResultStatic.GetStatusMessage(oResult.ResultCode, oResult.Message));
                }
            }
        }

        /// <summary>
        /// Raises warnings for a hard-stop-ignorable-accessory stop and for limitation messages on
        /// any line item. Each &lt;limitation&gt; element's &lt;message&gt; is reported when its
        /// &lt;limitationlevel&gt; is 0 or more and not the soft-warning level 3.
        /// </summary>
        private void ProcessHardStops(GenerateTestCaseThreadParams param, clsLineItemMaster lim)
        {
            if (lim.StopType == StopTypeEnum.HardStopIgnorableAccessory)
            {
                param.AnyWarnings = true;
                AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.WarningTestCaseHardStopTypes);
            }

            foreach (clsLineItem item in lim.LineItems)
            {
                string limitationXML = item.Limitations;
                if (!string.IsNullOrEmpty(limitationXML))
                {
                    List<string> limitationMessgaes = new List<string>();
                    // Limitation XML is read as a stream, one node at a time.
                    using (XmlTextReader reader = new XmlTextReader(new StringReader(limitationXML)))
                    {
                        // With no resolver set, external resources referenced in the limitation
                        // XML are not fetched.
                        reader.XmlResolver = null;
                        int iLimitationLevel = -1;
                        string sLimitationMessage = null;
                        // bRead tracks whether the reader still has nodes. The content-reading
                        // calls below already move past their element, so the next Read is skipped
                        // for them.
                        bool bRead = reader.Read();
                        while (bRead)
                        {
                            bool bSkipRead = false;
                            switch (reader.NodeType)
                            {
                                case XmlNodeType.Element:
                                    switch (reader.Name)
                                    {
                                        case "limitation":
                                            // Each new limitation starts with no level and no
                                            // message, so values never leak from the previous one.
                                            iLimitationLevel = -1;
                                            sLimitationMessage = null;
                                            break;
                                        case "limitationlevel":
                                            // Throws if the level text is not an integer. It
                                            // leaves the reader on the node after the element.
                                            iLimitationLevel = reader.ReadElementContentAsInt();
                                            bSkipRead = true; bRead = true; //This call moves along the element, so make sure to loop accordingly
                                            break;
                                        case "message":
                                            sLimitationMessage = reader.ReadElementContentAsString();
                                            bSkipRead = true; bRead = true; //This call moves along the element, so make sure to loop accordingly
                                            break;
                                    }
                                    break;
                                case XmlNodeType.EndElement:
                                    // A limitation is judged only when its closing tag is reached,
                                    // after both child values have been read.
                                    if (reader.Name == "limitation")
                                    {
                                        if (!string.IsNullOrEmpty(sLimitationMessage))
                                        {
                                            bool bAdd=false;
                                            // Levels 0, 1, 2 and 4 are kept, 3 is the soft warning
                                            // and is dropped, and a missing level stays -1 and is
                                            // dropped.
                                            if (iLimitationLevel >= 0 && iLimitationLevel != LIMITATIONLEVEL_SOFTWARNING)
                                            {
                                                bAdd = true;
                                            }
                                            if (bAdd)
                                            {
                                                limitationMessgaes.Add(sLimitationMessage);
                                            }

                                        }
                                    }
                                    break;
                            }
                            if (!bSkipRead)
                            {
                                bRead = reader.Read();
                            }
                        }
                    }

                    // Each line item with kept messages posts a heading followed by the messages.
                    if (limitationMessgaes.Count > 0)
                    {
                        param.AnyWarnings = true;
                        AddStatusMessage(param.ThreadedUI, PKTestingResources.Strings.WarningTestCaseHardStopLimitations);
                        foreach (string sLimitationResult in limitationMessgaes)
                        {
                            AddStatusMessage(param.ThreadedUI, sLimitationResult);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// New, empty base unit for the given brand, with PK version, configurator ID, version and
        /// class taken from versionInfo. versionInfo must not be null.
        /// </summary>
        private clsLineItemMaster GetBlankLIM(int brandID, ConfiguratorStruct versionInfo)
        {
            return new clsLineItemMaster()
            {
                BrandID = brandID,
                ProductKnowledgeVer = versionInfo.PKVersion,
                ConfiguratorID = versionInfo.ConfiguratorID,
                ConfiguratorVersion = versionInfo.Version,
                ConfiguratorClass = versionInfo.ClassToLoad,
                IsUnitConfigurationLoaded = true,
            };
        }

        /// <summary>
        /// Captures the current dialog state for a run. WindowSets starts empty and is filled by
        /// Run. The timing path passes a null progress box. m_oSelectedBrand must be set, since its
        /// BrandID is read here.
        /// </summary>
        private GenerateTestCaseThreadParams GetGenerateTestCaseThreadParams(ZALDETIAThreadBox3 threadedUI)
        {
            // The attributes are stored both as preferences, for saving with the group, and as
            // global changes, for the first build.
            var testCaseParams = new GenerateTestCaseThreadParams()
            {
                ChosenAttributes = m_oChosenAttributes,
                ChosenAttributesAsGC = ConvertToGlobalChanges(m_oChosenAttributes),
                BrandID = m_oSelectedBrand.BrandID,
                WindowSets = new NameIDList(),
                GroupNamePrefix = txtGroupNamePrefix.Text,
                VersionInfo = m_oVersionInfo,
                BSegment = m_oBSeg,
                MSegment = m_oMSeg,
                ClientID = m_oClient.ID,
                ParentWindowHandle = Handle,
                NomenclatureExists = NomenclatureExists(),
                ThreadedUI = threadedUI
            };

            return testCaseParams;
        }

        /// <summary>
        /// Sends one status line to the progress box on its own thread through
        /// SetTextByDelegateOnly.
        /// </summary>
        private void AddStatusMessage(ZALDETIAThreadBox3 messageBox, string message)
        {
            ZALDETIAThreadBox3.UpdateStatusMessageDelegate asDelegate = messageBox.SetTextByDelegateOnly;
            RunDelegateOnThreadedUI(messageBox, asDelegate, new object[] { message });
        }

        /// <summary>
        /// Runs the delegate on the dialog's thread only once its UI exists and it has not been
        /// cancelled. Otherwise the message is dropped. Invoke waits until the dialog's thread has
        /// run it.
        /// </summary>
        private void RunDelegateOnThreadedUI(ZALDETIAThreadBox3 threadedDialog, Delegate inputDelegate, object[] options)
        {
            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                // Null options call the delegate with no arguments.
                if (options != null)
                {
                    threadedDialog.Invoke(inputDelegate, options);
                }
                else
                {
                    threadedDialog.Invoke(inputDelegate);
                }
            }
        }
        #endregion


        #region Designer Generated Code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here. hpHelpProvider is not added to it.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            // The base Form releases the window and its child controls.
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormCreateSizingGrids));
            this.pnlCustomSize = new System.Windows.Forms.Panel();
            this.gbCustomSize = new System.Windows.Forms.GroupBox();
            this.gbCustomHeight = new System.Windows.Forms.GroupBox();
            this.lblIncHeight = new System.Windows.Forms.Label();
            this.numIncHeight = new System.Windows.Forms.NumericUpDown();
            this.lblMaxHeight = new System.Windows.Forms.Label();
            this.numMaxHeight = new System.Windows.Forms.NumericUpDown();
            this.lblMinHeight = new System.Windows.Forms.Label();
            this.numMinHeight = new System.Windows.Forms.NumericUpDown();
            this.gbCustomWidth = new System.Windows.Forms.GroupBox();
            this.lblIncWidth = new System.Windows.Forms.Label();
            this.numIncWidth = new System.Windows.Forms.NumericUpDown();
            this.lblMaxWidth = new System.Windows.Forms.Label();
            this.numMaxWidth = new System.Windows.Forms.NumericUpDown();
            this.lblMinWidth = new System.Windows.Forms.Label();
            this.numMinWidth = new System.Windows.Forms.NumericUpDown();
            this.pnlWindowsets = new System.Windows.Forms.Panel();
            this.gbxWindowsets = new System.Windows.Forms.GroupBox();
            this.lvWindowsets = new System.Windows.Forms.ListView();
            System.Windows.Forms.ColumnHeader columnHeaderWSID = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderWSName = new System.Windows.Forms.ColumnHeader();
            this.btnSelectNone = new System.Windows.Forms.Button();
            this.btnSelectAll = new System.Windows.Forms.Button();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.btnRun = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.pnlGroupNamePrefix = new System.Windows.Forms.Panel();
            this.txtGroupNamePrefix = new System.Windows.Forms.TextBox();
            System.Windows.Forms.Label lblGroupNamePrefix = new System.Windows.Forms.Label();
            this.pnlClient = new System.Windows.Forms.Panel();
            this.txtClient = new System.Windows.Forms.TextBox();
            System.Windows.Forms.Label lblClient = new System.Windows.Forms.Label();
            this.pnlBusinessSegment = new System.Windows.Forms.Panel();
            this.txtBusinessSegment = new System.Windows.Forms.TextBox();
            this.lblBusinessSegment = new System.Windows.Forms.Label();
            this.pnlBrand = new System.Windows.Forms.Panel();
            this.btnSelectBrand = new System.Windows.Forms.Button();
            this.txtBrand = new System.Windows.Forms.TextBox();
            this.lblBrand = new System.Windows.Forms.Label();
            this.pnlPKVersion = new System.Windows.Forms.Panel();
            this.txtPKVersion = new System.Windows.Forms.TextBox();
            this.lblPKVersion = new System.Windows.Forms.Label();
            this.pnlMarketSegment = new System.Windows.Forms.Panel();
            this.txtMarketSegment = new System.Windows.Forms.TextBox();
            this.lblMarketSegment = new System.Windows.Forms.Label();
            this.pnlAttributes = new System.Windows.Forms.Panel();
            this.btnSelectAttributes = new System.Windows.Forms.Button();
            this.txtAttributes = new System.Windows.Forms.TextBox();
            this.lblAttributes = new System.Windows.Forms.Label();
            this.pnlConfiguratorContext = new System.Windows.Forms.Panel();
            this.cboContext = new System.Windows.Forms.ComboBox();
            this.lblConfiguratorContext = new System.Windows.Forms.Label();
            this.pnlCustomSizeCheckbox = new System.Windows.Forms.Panel();
            this.cbCustomSize = new System.Windows.Forms.CheckBox();
            this.pnlCustomSize.SuspendLayout();
            this.gbCustomSize.SuspendLayout();
            this.gbCustomHeight.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numIncHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMaxHeight)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMinHeight)).BeginInit();
            this.gbCustomWidth.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numIncWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMaxWidth)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMinWidth)).BeginInit();
            this.pnlWindowsets.SuspendLayout();
            this.gbxWindowsets.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.pnlGroupNamePrefix.SuspendLayout();
            this.pnlClient.SuspendLayout();
            this.pnlBusinessSegment.SuspendLayout();
            this.pnlBrand.SuspendLayout();
            this.pnlPKVersion.SuspendLayout();
            this.pnlMarketSegment.SuspendLayout();
            this.pnlAttributes.SuspendLayout();
            this.pnlConfiguratorContext.SuspendLayout();
            this.pnlCustomSizeCheckbox.SuspendLayout();
            this.SuspendLayout();
            // 
            // columnHeaderWSID
            // 
            resources.ApplyResources(columnHeaderWSID, "columnHeaderWSID");
            // 
            // lblGroupNamePrefix
            // 
            resources.ApplyResources(lblGroupNamePrefix, "lblGroupNamePrefix");
            lblGroupNamePrefix.Name = "lblGroupNamePrefix";
            // 
            // lblClient
            // 
            resources.ApplyResources(lblClient, "lblClient");
            lblClient.Name = "lblClient";
            // 
            // pnlCustomSize
            // 
            this.pnlCustomSize.Controls.Add(this.gbCustomSize);
            resources.ApplyResources(this.pnlCustomSize, "pnlCustomSize");
            this.pnlCustomSize.Name = "pnlCustomSize";
            // 
            // gbCustomSize
            // 
            resources.ApplyResources(this.gbCustomSize, "gbCustomSize");
            this.gbCustomSize.Controls.Add(this.gbCustomHeight);
            this.gbCustomSize.Controls.Add(this.gbCustomWidth);
            this.gbCustomSize.Name = "gbCustomSize";
            this.gbCustomSize.TabStop = false;
            // 
            // gbCustomHeight
            // 
            resources.ApplyResources(this.gbCustomHeight, "gbCustomHeight");
            this.gbCustomHeight.Controls.Add(this.lblIncHeight);
            this.gbCustomHeight.Controls.Add(this.numIncHeight);
            this.gbCustomHeight.Controls.Add(this.lblMaxHeight);
            this.gbCustomHeight.Controls.Add(this.numMaxHeight);
            this.gbCustomHeight.Controls.Add(this.lblMinHeight);
            this.gbCustomHeight.Controls.Add(this.numMinHeight);
            this.gbCustomHeight.Name = "gbCustomHeight";
            this.gbCustomHeight.TabStop = false;
            // 
            // lblIncHeight
            // 
            resources.ApplyResources(this.lblIncHeight, "lblIncHeight");
            this.lblIncHeight.Name = "lblIncHeight";
            // 
            // numIncHeight
            // 
            this.numIncHeight.DecimalPlaces = 5;
            this.numIncHeight.Increment = new decimal(new int[] {
            3125,
            0,
            0,
            327680});
            resources.ApplyResources(this.numIncHeight, "numIncHeight");
            this.numIncHeight.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.numIncHeight.Name = "numIncHeight";
            this.numIncHeight.Value = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.numIncHeight.Enter += new System.EventHandler(this.customDim_Enter);
            // 
            // lblMaxHeight
            // 
            resources.ApplyResources(this.lblMaxHeight, "lblMaxHeight");
            this.lblMaxHeight.Name = "lblMaxHeight";
            // 
            // numMaxHeight
            // 
            this.numMaxHeight.DecimalPlaces = 5;
            this.numMaxHeight.Increment = new decimal(new int[] {
            3125,
            0,
            0,
            327680});
            resources.ApplyResources(this.numMaxHeight, "numMaxHeight");
            this.numMaxHeight.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.numMaxHeight.Name = "numMaxHeight";
            this.numMaxHeight.Value = new decimal(new int[] {
            60,
            0,
            0,
            0});
            this.numMaxHeight.Enter += new System.EventHandler(this.customDim_Enter);
            // 
            // lblMinHeight
            // 
            resources.ApplyResources(this.lblMinHeight, "lblMinHeight");
            this.lblMinHeight.Name = "lblMinHeight";
            // 
            // numMinHeight
            // 
            this.numMinHeight.DecimalPlaces = 5;
            this.numMinHeight.Increment = new decimal(new int[] {
            3125,
            0,
            0,
            327680});
            resources.ApplyResources(this.numMinHeight, "numMinHeight");
            this.numMinHeight.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.numMinHeight.Name = "numMinHeight";
            this.numMinHeight.Value = new decimal(new int[] {
            20,
            0,
            0,
            0});
            this.numMinHeight.Enter += new System.EventHandler(this.customDim_Enter);
            // 
            // gbCustomWidth
            // 
            resources.ApplyResources(this.gbCustomWidth, "gbCustomWidth");
            this.gbCustomWidth.Controls.Add(this.lblIncWidth);
            this.gbCustomWidth.Controls.Add(this.numIncWidth);
            this.gbCustomWidth.Controls.Add(this.lblMaxWidth);
            this.gbCustomWidth.Controls.Add(this.numMaxWidth);
            this.gbCustomWidth.Controls.Add(this.lblMinWidth);
            this.gbCustomWidth.Controls.Add(this.numMinWidth);
            this.gbCustomWidth.Name = "gbCustomWidth";
            this.gbCustomWidth.TabStop = false;
            // 
            // lblIncWidth
            // 
            resources.ApplyResources(this.lblIncWidth, "lblIncWidth");
            this.lblIncWidth.Name = "lblIncWidth";
            // 
            // numIncWidth
            // 
            this.numIncWidth.DecimalPlaces = 5;
            this.numIncWidth.Increment = new decimal(new int[] {
            3125,
            0,
            0,
            327680});
            resources.ApplyResources(this.numIncWidth, "numIncWidth");
            this.numIncWidth.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.numIncWidth.Name = "numIncWidth";
            this.numIncWidth.Value = new decimal(new int[] {
            5,
            0,
            0,
            0});
            this.numIncWidth.Enter += new System.EventHandler(this.customDim_Enter);
            // 
            // lblMaxWidth
            // 
            resources.ApplyResources(this.lblMaxWidth, "lblMaxWidth");
            this.lblMaxWidth.Name = "lblMaxWidth";
            // 
            // numMaxWidth
            // 
            this.numMaxWidth.DecimalPlaces = 5;
            this.numMaxWidth.Increment = new decimal(new int[] {
            3125,
            0,
            0,
            327680});
            resources.ApplyResources(this.numMaxWidth, "numMaxWidth");
            this.numMaxWidth.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.numMaxWidth.Name = "numMaxWidth";
            this.numMaxWidth.Value = new decimal(new int[] {
            60,
            0,
            0,
            0});
            this.numMaxWidth.Enter += new System.EventHandler(this.customDim_Enter);
            // 
            // lblMinWidth
            // 
            resources.ApplyResources(this.lblMinWidth, "lblMinWidth");
            this.lblMinWidth.Name = "lblMinWidth";
            // 
            // numMinWidth
            // 
            this.numMinWidth.DecimalPlaces = 5;
            this.numMinWidth.Increment = new decimal(new int[] {
            3125,
            0,
            0,
            327680});
            resources.ApplyResources(this.numMinWidth, "numMinWidth");
            this.numMinWidth.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.numMinWidth.Name = "numMinWidth";
            this.numMinWidth.Value = new decimal(new int[] {
            20,
            0,
            0,
            0});
            this.numMinWidth.Enter += new System.EventHandler(this.customDim_Enter);
            // 
            // pnlWindowsets
            // 
            this.pnlWindowsets.Controls.Add(this.gbxWindowsets);
            resources.ApplyResources(this.pnlWindowsets, "pnlWindowsets");
            this.pnlWindowsets.Name = "pnlWindowsets";
            // 
            // gbxWindowsets
            // 
            resources.ApplyResources(this.gbxWindowsets, "gbxWindowsets");
            this.gbxWindowsets.Controls.Add(this.lvWindowsets);
            this.gbxWindowsets.Controls.Add(this.btnSelectNone);
            this.gbxWindowsets.Controls.Add(this.btnSelectAll);
            this.gbxWindowsets.Name = "gbxWindowsets";
            this.gbxWindowsets.TabStop = false;
            // 
            // lvWindowsets
            // 
            resources.ApplyResources(this.lvWindowsets, "lvWindowsets");
            this.lvWindowsets.CheckBoxes = true;
            this.lvWindowsets.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            columnHeaderWSID,
            this.columnHeaderWSName});
            this.lvWindowsets.Name = "lvWindowsets";
            this.lvWindowsets.UseCompatibleStateImageBehavior = false;
            this.lvWindowsets.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderWSName
            // 
            resources.ApplyResources(this.columnHeaderWSName, "columnHeaderWSName");
            // 
            // btnSelectNone
            // 
            resources.ApplyResources(this.btnSelectNone, "btnSelectNone");
            this.btnSelectNone.Name = "btnSelectNone";
            this.btnSelectNone.UseVisualStyleBackColor = true;
            this.btnSelectNone.Click += new System.EventHandler(this.btnSelectNone_Click);
            // 
            // btnSelectAll
            // 
            resources.ApplyResources(this.btnSelectAll, "btnSelectAll");
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.UseVisualStyleBackColor = true;
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.btnRun);
            this.pnlBottom.Controls.Add(this.btnClose);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // btnRun
            // 
            resources.ApplyResources(this.btnRun, "btnRun");
            this.btnRun.Name = "btnRun";
            this.btnRun.UseVisualStyleBackColor = true;
            this.btnRun.Click += new System.EventHandler(this.btnRun_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // pnlGroupNamePrefix
            // 
            this.pnlGroupNamePrefix.Controls.Add(this.txtGroupNamePrefix);
            this.pnlGroupNamePrefix.Controls.Add(lblGroupNamePrefix);
            resources.ApplyResources(this.pnlGroupNamePrefix, "pnlGroupNamePrefix");
            this.pnlGroupNamePrefix.Name = "pnlGroupNamePrefix";
            // 
            // txtGroupNamePrefix
            // 
            resources.ApplyResources(this.txtGroupNamePrefix, "txtGroupNamePrefix");
            this.txtGroupNamePrefix.Name = "txtGroupNamePrefix";
            // 
            // pnlClient
            // 
            this.pnlClient.Controls.Add(this.txtClient);
            this.pnlClient.Controls.Add(lblClient);
            resources.ApplyResources(this.pnlClient, "pnlClient");
            this.pnlClient.Name = "pnlClient";
            // 
            // txtClient
            // 
            resources.ApplyResources(this.txtClient, "txtClient");
            this.txtClient.Name = "txtClient";
            this.txtClient.ReadOnly = true;
            // 
            // pnlBusinessSegment
            // 
            this.pnlBusinessSegment.Controls.Add(this.txtBusinessSegment);
            this.pnlBusinessSegment.Controls.Add(this.lblBusinessSegment);
            resources.ApplyResources(this.pnlBusinessSegment, "pnlBusinessSegment");
            this.pnlBusinessSegment.Name = "pnlBusinessSegment";
            // 
            // txtBusinessSegment
            // 
            resources.ApplyResources(this.txtBusinessSegment, "txtBusinessSegment");
            this.txtBusinessSegment.Name = "txtBusinessSegment";
            this.txtBusinessSegment.ReadOnly = true;
            // 
            // lblBusinessSegment
            // 
            resources.ApplyResources(this.lblBusinessSegment, "lblBusinessSegment");
            this.lblBusinessSegment.Name = "lblBusinessSegment";
            // 
            // pnlBrand
            // 
            this.pnlBrand.Controls.Add(this.btnSelectBrand);
            this.pnlBrand.Controls.Add(this.txtBrand);
            this.pnlBrand.Controls.Add(this.lblBrand);
            resources.ApplyResources(this.pnlBrand, "pnlBrand");
            this.pnlBrand.Name = "pnlBrand";
            // 
            // btnSelectBrand
            // 
            resources.ApplyResources(this.btnSelectBrand, "btnSelectBrand");
            this.btnSelectBrand.Name = "btnSelectBrand";
            this.btnSelectBrand.UseVisualStyleBackColor = true;
            this.btnSelectBrand.Click += new System.EventHandler(this.btnSelectBrand_Click);
            // 
            // txtBrand
            // 
            resources.ApplyResources(this.txtBrand, "txtBrand");
            this.txtBrand.Name = "txtBrand";
            this.txtBrand.ReadOnly = true;
            // 
            // lblBrand
            // 
            resources.ApplyResources(this.lblBrand, "lblBrand");
            this.lblBrand.Name = "lblBrand";
            // 
            // pnlPKVersion
            // 
            this.pnlPKVersion.Controls.Add(this.txtPKVersion);
            this.pnlPKVersion.Controls.Add(this.lblPKVersion);
            resources.ApplyResources(this.pnlPKVersion, "pnlPKVersion");
            this.pnlPKVersion.Name = "pnlPKVersion";
            // 
            // txtPKVersion
            // 
            resources.ApplyResources(this.txtPKVersion, "txtPKVersion");
            this.txtPKVersion.Name = "txtPKVersion";
            this.txtPKVersion.ReadOnly = true;
            // 
            // lblPKVersion
            // 
            resources.ApplyResources(this.lblPKVersion, "lblPKVersion");
            this.lblPKVersion.Name = "lblPKVersion";
            // 
            // pnlMarketSegment
            // 
            this.pnlMarketSegment.Controls.Add(this.txtMarketSegment);
            this.pnlMarketSegment.Controls.Add(this.lblMarketSegment);
            resources.ApplyResources(this.pnlMarketSegment, "pnlMarketSegment");
            this.pnlMarketSegment.Name = "pnlMarketSegment";
            // 
            // txtMarketSegment
            // 
            resources.ApplyResources(this.txtMarketSegment, "txtMarketSegment");
            this.txtMarketSegment.Name = "txtMarketSegment";
            this.txtMarketSegment.ReadOnly = true;
            // 
            // lblMarketSegment
            // 
            resources.ApplyResources(this.lblMarketSegment, "lblMarketSegment");
            this.lblMarketSegment.Name = "lblMarketSegment";
            // 
            // pnlAttributes
            // 
            this.pnlAttributes.Controls.Add(this.btnSelectAttributes);
            this.pnlAttributes.Controls.Add(this.txtAttributes);
            this.pnlAttributes.Controls.Add(this.lblAttributes);
            resources.ApplyResources(this.pnlAttributes, "pnlAttributes");
            this.pnlAttributes.Name = "pnlAttributes";
            // 
            // btnSelectAttributes
            // 
            resources.ApplyResources(this.btnSelectAttributes, "btnSelectAttributes");
            this.btnSelectAttributes.Name = "btnSelectAttributes";
            this.btnSelectAttributes.UseVisualStyleBackColor = true;
            this.btnSelectAttributes.Click += new System.EventHandler(this.btnSelectAttributes_Click);
            // 
            // txtAttributes
            // 
            resources.ApplyResources(this.txtAttributes, "txtAttributes");
            this.txtAttributes.Name = "txtAttributes";
            this.txtAttributes.ReadOnly = true;
            // 
            // lblAttributes
            // 
            resources.ApplyResources(this.lblAttributes, "lblAttributes");
            this.lblAttributes.Name = "lblAttributes";
            // 
            // pnlConfiguratorContext
            // 
            this.pnlConfiguratorContext.Controls.Add(this.cboContext);
            this.pnlConfiguratorContext.Controls.Add(this.lblConfiguratorContext);
            resources.ApplyResources(this.pnlConfiguratorContext, "pnlConfiguratorContext");
            this.pnlConfiguratorContext.Name = "pnlConfiguratorContext";
            // 
            // cboContext
            // 
            this.cboContext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboContext.FormattingEnabled = true;
            resources.ApplyResources(this.cboContext, "cboContext");
            this.cboContext.Name = "cboContext";
            // 
            // lblConfiguratorContext
            // 
            resources.ApplyResources(this.lblConfiguratorContext, "lblConfiguratorContext");
            this.lblConfiguratorContext.Name = "lblConfiguratorContext";
            // 
            // pnlCustomSizeCheckbox
            // 
            this.pnlCustomSizeCheckbox.Controls.Add(this.cbCustomSize);
            resources.ApplyResources(this.pnlCustomSizeCheckbox, "pnlCustomSizeCheckbox");
            this.pnlCustomSizeCheckbox.Name = "pnlCustomSizeCheckbox";
            // 
            // cbCustomSize
            // 
            resources.ApplyResources(this.cbCustomSize, "cbCustomSize");
            this.cbCustomSize.Name = "cbCustomSize";
            this.cbCustomSize.UseVisualStyleBackColor = true;
            this.cbCustomSize.CheckedChanged += new System.EventHandler(this.cbCustomSize_CheckedChanged);
            // 
            // FormCreateSizingGrids
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlBottom);
            this.Controls.Add(this.pnlWindowsets);
            this.Controls.Add(this.pnlCustomSize);
            this.Controls.Add(this.pnlCustomSizeCheckbox);
            this.Controls.Add(this.pnlAttributes);
            this.Controls.Add(this.pnlBrand);
            this.Controls.Add(this.pnlPKVersion);
            this.Controls.Add(this.pnlMarketSegment);
            this.Controls.Add(this.pnlBusinessSegment);
            this.Controls.Add(this.pnlClient);
            this.Controls.Add(this.pnlConfiguratorContext);
            this.Controls.Add(this.pnlGroupNamePrefix);
            this.Name = "FormCreateSizingGrids";
            this.Load += new System.EventHandler(this.FormCreateSizingGrids_Load);
            this.pnlCustomSize.ResumeLayout(false);
            this.gbCustomSize.ResumeLayout(false);
            this.gbCustomHeight.ResumeLayout(false);
            this.gbCustomHeight.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numIncHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMaxHeight)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMinHeight)).EndInit();
            this.gbCustomWidth.ResumeLayout(false);
            this.gbCustomWidth.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numIncWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMaxWidth)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numMinWidth)).EndInit();
            this.pnlWindowsets.ResumeLayout(false);
            this.gbxWindowsets.ResumeLayout(false);
            this.pnlBottom.ResumeLayout(false);
            this.pnlGroupNamePrefix.ResumeLayout(false);
            this.pnlGroupNamePrefix.PerformLayout();
            this.pnlClient.ResumeLayout(false);
            this.pnlClient.PerformLayout();
            this.pnlBusinessSegment.ResumeLayout(false);
            this.pnlBusinessSegment.PerformLayout();
            this.pnlBrand.ResumeLayout(false);
            this.pnlBrand.PerformLayout();
            this.pnlPKVersion.ResumeLayout(false);
            this.pnlPKVersion.PerformLayout();
            this.pnlMarketSegment.ResumeLayout(false);
            this.pnlMarketSegment.PerformLayout();
            this.pnlAttributes.ResumeLayout(false);
            this.pnlAttributes.PerformLayout();
            this.pnlConfiguratorContext.ResumeLayout(false);
            this.pnlConfiguratorContext.PerformLayout();
            this.pnlCustomSizeCheckbox.ResumeLayout(false);
            this.pnlCustomSizeCheckbox.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
