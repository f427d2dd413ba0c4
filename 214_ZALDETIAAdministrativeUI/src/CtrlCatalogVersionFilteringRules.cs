/*
 * Shows, for one brand at a time, the version filtering rules of either catalog versions or
 * product filter versions, and lets the user add, edit and delete them. Building the control loads
 * the version types the user has rights to, the brands the user may access and the grid layout.
 * Both combo boxes start on a placeholder string from the designer resources, which is removed
 * once a real item is picked; picking a version type enables the brand list, and picking a brand
 * fetches its rules through RemoteDataAccessSQL. Each grid row keeps its rule object in Tag, which
 * the edit and delete handlers read. After any saved change the control raises RuleSavedEvent and
 * refreshes the PK status window if it is open.
 */
#region

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using TenTec.Windows.iGridLib;

#endregion

namespace ZALDETIA.AdministrativeUI
{
    public partial class CtrlCatalogVersionFilteringRules : UserControl
    {
        /// <summary>
        /// Template for new rule rows, built once in BuildRuleGrid and passed to Rows.Add so every
        /// rule row gets word wrap and a white background.
        /// </summary>
        private iGRowPattern m_oRuleRowPattern;
        /// <summary>
        /// Created in code rather than in the designer and hosted in tlsMenu; it is visible only
        /// while the catalog version type is selected.
        /// </summary>
        private CheckBox m_cbEnableCVFR;
        /// <summary>
        /// Column keys used to address cells in AddEditRuleRow; the column order set in
        /// BuildRuleGrid is separate from these keys, and fGrid_CustomSort and the header update on
        /// a type change rely on that order.
        /// </summary>
        private const string COLKEY_ID = "id";
        private const string COLKEY_VERSION = "ver";
        private const string COLKEY_CONDITION = "co";
        private const string COLKEY_STARTDATE = "STARTDATE";
        private const string COLKEY_ENDDATE = "ENDDATE";
        /// <summary>
        /// Gives access to the configuration, the current user and the remote data calls used by
        /// every handler here.
        /// </summary>
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        private Icon m_oIcon;
        /// <summary>
        /// IDs of brands that have a PK list file, fetched once in LoadBrands; ReloadRules only
        /// shows catalog rules for a brand in this list.
        /// </summary>
        private List<int> m_lstBrandsWithPKReleased = new List<int>();
        /// <summary>
        /// Selected version type; it changes only when a NameID is picked in cboVersionType and is
        /// passed to every rule load and to the edit form.
        /// </summary>
        private VersionType m_eType;
        /// <summary>
        /// The single open PK status window, or null; ViewPKStatusFormClosed sets it back to null
        /// so the toolbar button can open a new one.
        /// </summary>
        private FormViewPKStatus m_oViewPKStatusForm;
        /// <summary>
        /// Raised with empty arguments after a rule is added, edited or deleted, and after the
        /// enabled flag is saved.
        /// </summary>
        public EventHandler RuleSavedEvent;
        /// <summary>
        /// Window titles for the store view and history forms, set in LoadVersionTypes from the
        /// user's rights; they stay empty if the user has neither right.
        /// </summary>
        private string m_sStoreViewTitle = string.Empty;
        private string m_sHistoryViewTitle = string.Empty;
        /// <summary>
        /// Largest width the ID column may be dragged to.
        /// </summary>
        private const int iMaxWidth_ID = 200;

        /// <summary>
        /// Access the icon from the parent form, unless m_oIcon has been set.  This is to allow this
        /// class to be instantiated without a parent form.
        /// </summary>
        /// <value>The icon.</value>
        private Icon Icon
        {
            // The first read with no icon set copies the parent form's icon and keeps it, so later
            // reads don't go back to the parent.
            get
            {
                if (m_oIcon == null)
                {
                    m_oIcon = ParentForm.Icon;
                }

                return m_oIcon;
            }
            set
            {
                m_oIcon = value;
            }
        }

        /// <summary>
        /// Constructor called from External applications
        /// </summary>
        /// <param name="config">Application configuration</param>
        /// <param name="user">Current User</param>
        /// <param name="remoteDataAccessSQL">Remote data access</param>
        public CtrlCatalogVersionFilteringRules(ApplicationConfiguration.clsApplicationConfiguration config, User.clsUser user, IDataAccess.ARemoteDataAccessSQL remoteDataAccessSQL)
        {
            // Builds a fresh application object from the supplied pieces instead of taking one
            // from a host, and hides the PK status button before LoadData runs.
            InitializeComponent();
            m_oAppObject = new clsApplicationObject(true);
            m_oAppObject.AppConfig = config;
            m_oAppObject.User = user;
            m_oAppObject.RemoteDataAccessSQL = remoteDataAccessSQL;
            tsbViewPKStatus.Visible = false;
            AddEnableCVFRCheckBox();
            // LoadData needs m_oAppObject filled in first, because it reads the configuration, the
            // user's rights and remote data.
            LoadData();
        }

        /// <summary>
        /// Used when the host already has an application object and an icon; the icon is stored so
        /// the Icon property never needs the parent form.
        /// </summary>
        public CtrlCatalogVersionFilteringRules(clsApplicationObject appObject, Icon icon)
        {
            InitializeComponent();
            m_oAppObject = appObject;
            Icon = icon;
            AddEnableCVFRCheckBox();
            LoadData();
        }

        /// <summary>
        /// This creates and adds the Enable CVFR checkbox.
        /// </summary>
        private void AddEnableCVFRCheckBox()
        {
            // The initial checked state comes from the server flag; the checkbox is hidden here
            // and shown only when the catalog type is selected.
            m_cbEnableCVFR = new CheckBox();
            m_cbEnableCVFR.Text = AdministrativeUIresources.Strings.EnableCVFR;
            m_cbEnableCVFR.BackColor = Color.Transparent;
            m_cbEnableCVFR.Checked = m_oAppObject.RemoteDataAccessSQL.CatalogVersionFilteringRulesEnabled;
            // Bound to Click rather than CheckedChanged, so the programmatic reverts in the
            // handler don't raise it again.
            m_cbEnableCVFR.Click += m_cbEnableCVFR_CheckBoxChanged;
            // Wrapping the checkbox in a ToolStripControlHost lets a normal control sit at the end
            // of the tool strip.
            ToolStripControlHost oToolStripControlHost = new ToolStripControlHost(m_cbEnableCVFR);
            m_cbEnableCVFR.Visible = false;
            tlsMenu.Items.Add(oToolStripControlHost);
        }

        private void LoadData()
        {
            // Steps run in this order: version types first, because LoadBrands enables the brand
            // list only when a NameID is selected, and the grid must exist before any brand
            // selection clears or fills rows.
            btnStoreView.Text = string.Format(AdministrativeUIresources.Strings.ClientView, m_oAppObject.AppConfig.SystemNameClientSingular.ToTitleCase());
            LoadVersionTypes();
            LoadBrands();
            BuildRuleGrid();
            // Nothing can be added, edited or deleted until a brand with loadable rules is chosen.
            EnableDisableMenuItems(false, false);
            // Selects the placeholder string; its change handler finds no CPBrand and just clears
            // the grid.
            cboBrand.SelectedItem = cboBrand.Items[0];
        }

        /// <summary>
        /// Enable, Disable the menu items
        /// </summary>
        /// <param name="EnableAddButton">Enable, Disable the add items</param>
        /// <param name="EnableEverythingElse">Enable, Disable the edit and delete items</param>
        private void EnableDisableMenuItems(bool EnableAddButton, bool EnableEverythingElse)
        {
            // The toolbar buttons and the matching right-click menu items are kept in step, since
            // both run the same handlers.
            btnAdd.Enabled = EnableAddButton;
            btnEdit.Enabled = EnableEverythingElse;
            btnDelete.Enabled = EnableEverythingElse;
            mnuAdd.Enabled = EnableAddButton;
            mnuEdit.Enabled = EnableEverythingElse;
            mnuDelete.Enabled = EnableEverythingElse;
        }

        /// <summary>
        /// Builds the rule Grid
        /// </summary>
        private void BuildRuleGrid()
        {
            //
            // Set DefaultCol properties
            //
            grdRules.DefaultCol.AllowGrouping = false;
            // Columns may be moved and resized, but the ID column is pinned below by turning
            // moving off and freezing it.
            grdRules.DefaultCol.AllowMoving = true;
            grdRules.DefaultCol.AllowSizing = true;
            grdRules.DefaultCol.ColHdrStyle.TextAlign = iGContentAlignment.MiddleCenter;
            // The grid is read-only and editing happens only in the edit form, so single-click
            // cell editing is turned off.
            grdRules.DefaultCol.CellStyle.SingleClickEdit = TenTec.Windows.iGridLib.iGBool.False;
            grdRules.DefaultCol.CellStyle.EmptyStringAs = iGEmptyStringAs.Null;

            //
            // Create patterns
            //
            m_oRuleRowPattern = grdRules.DefaultRow.Clone();
            // A new cell style is given to the cloned pattern so these settings don't change the
            // default row's style.
            m_oRuleRowPattern.CellStyle = new iGCellStyle();
            m_oRuleRowPattern.CellStyle.TextFormatFlags = iGStringFormatFlags.WordWrap;
            m_oRuleRowPattern.CellStyle.BackColor = Color.White;
            m_oRuleRowPattern.Level = 0;

            //
            // Configure the Grid
            //
            // Cols
            //
            grdRules.Cols.AddRange(5);

            // Columns are set up by a running index; fGrid_CustomSort expects ID at 0, version at
            // 1, condition at 2 and the two dates at 3 and 4.
            int iIndex = 0;

            //
            // Col - Rule ID
            //
            grdRules.TreeCol = grdRules.Cols[iIndex];
            grdRules.Cols[iIndex].Key = COLKEY_ID;
            grdRules.Header.Cells[0, iIndex].Value = AdministrativeUIresources.Strings.ID;
            grdRules.Cols[iIndex].CellStyle.ValueType = typeof(string);
            grdRules.Cols[iIndex].Width = 40;
            grdRules.Cols[iIndex].MinWidth = 30;
            grdRules.Cols[iIndex].MaxWidth = iMaxWidth_ID;
            grdRules.Cols[iIndex].AllowMoving = false;
            // Freezing one column keeps the ID visible when the wide condition column scrolls
            // horizontally.
            grdRules.FrozenArea.ColCount = 1;
            grdRules.FrozenArea.ColsEdge.Width = 2;
            grdRules.Cols[iIndex].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
            // IDs are stored as strings, so without custom sorting "10" would sort before "9";
            // fGrid_CustomSort compares them as integers.
            grdRules.Cols[iIndex].SortType = iGSortType.Custom;

            iIndex++;

            //
            // Col - PK version or product filter version
            //
            grdRules.Cols[iIndex].Key = COLKEY_VERSION;
            // The header depends on m_eType at build time and is rewritten in
            // cboVersionType_SelectedIndexChanged whenever the type changes.
            grdRules.Header.Cells[0, iIndex].Value = m_eType == VersionType.Catalog ? AdministrativeUIresources.Strings.PKVersion : AdministrativeUIresources.Strings.ProductFilterVersion;
            grdRules.Cols[iIndex].CellStyle.ValueType = typeof(string);
            grdRules.Cols[iIndex].Width = 130;
            grdRules.Cols[iIndex].MinWidth = 50;
            grdRules.Cols[iIndex].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
            grdRules.Cols[iIndex].SortType = iGSortType.Custom;

            iIndex++;

            //
            // Col - Condition description
            //
            grdRules.Cols[iIndex].Key = COLKEY_CONDITION;
            grdRules.Header.Cells[0, iIndex].Value = AdministrativeUIresources.Strings.Condition;
            grdRules.Cols[iIndex].CellStyle.ValueType = typeof(string);
            grdRules.Cols[iIndex].Width = 500;
            grdRules.Cols[iIndex].MinWidth = 100;
            grdRules.Cols[iIndex].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
            // The condition is free text, so the grid's own string sort is enough.
            grdRules.Cols[iIndex].SortType = iGSortType.Default;

            iIndex++;

            //
            // Col - Start date
            //
            grdRules.Cols[iIndex].Key = COLKEY_STARTDATE;
            // Both date columns hold short date strings and use custom sorting so that they order
            // by date, not by text.
            grdRules.Header.Cells[0, iIndex].Value = AdministrativeUIresources.Strings.ActiveDate;
            grdRules.Cols[iIndex].CellStyle.ValueType = typeof(string);
            grdRules.Cols[iIndex].Width = 130;
            grdRules.Cols[iIndex].MinWidth = 100;
            grdRules.Cols[iIndex].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
            grdRules.Cols[iIndex].SortType = iGSortType.Custom;

            iIndex++;

            //
            // Col - End date
            //
            grdRules.Cols[iIndex].Key = COLKEY_ENDDATE;
            grdRules.Header.Cells[0, iIndex].Value = AdministrativeUIresources.Strings.EndDate;
            grdRules.Cols[iIndex].CellStyle.ValueType = typeof(string);
            grdRules.Cols[iIndex].Width = 130;
            grdRules.Cols[iIndex].MinWidth = 100;
            grdRules.Cols[iIndex].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
            grdRules.Cols[iIndex].SortType = iGSortType.Custom;

            iIndex++;
        }

        /// <summary>
        /// Choose to display either Catalog Version or Product Filter Version filtering rules.
        /// </summary>
        private void LoadVersionTypes()
        {
            // The catalog type needs only its security right, while the product filter type also
            // needs EnableProductFilterVersionFilteringRules in the configuration.
            bool bHasCatalogRight = false;
            bool bHasProductFilterRight = false;

            ApplicationConfiguration.clsApplicationConfiguration appConfig = m_oAppObject.AppConfig;

            NameIDList lstVersionType = new NameIDList();
            if (m_oAppObject.User.ValidateSecurity("ManageCatalogVersionFilteringRules"))
            {
                bHasCatalogRight = true;
                lstVersionType.Add(new NameID { ID = (int)VersionType.Catalog, Name = AdministrativeUIresources.Strings.VersionType_Catalog });
            }
            {
                if (m_oAppObject.User.ValidateSecurity("ManageProductFilterVersionFilteringRules") && appConfig.EnableProductFilterVersionFilteringRules)
                {
                    bHasProductFilterRight = true;
                    lstVersionType.Add(new NameID { ID = (int)VersionType.CentralizedProductFilterVersion, Name = AdministrativeUIresources.Strings.VersionType_ProductFilter });
                }
            }

            // The new types are added after the placeholder string the designer put in the list.
            cboVersionType.Items.AddRange(lstVersionType.ToArray());
            // Index 0 is that placeholder, so m_eType is not set here; it is set only when the
            // user picks a real type.
            cboVersionType.SelectedIndex = 0;

            // Set the form title and version type.
            if (bHasCatalogRight && bHasProductFilterRight)
            {
                // The title set matches the rights found: a combined title when both types are
                // available, otherwise the title of the single type.
                Text = AdministrativeUIresources.Strings.VersionFilteringRuleTitle;
                m_sStoreViewTitle = string.Format(AdministrativeUIresources.Strings.VersionFilteringRulesStoreViewTitle, m_oAppObject.AppConfig.SystemNameClientSingular);
                m_sHistoryViewTitle = string.Format("{0}: {1}", AdministrativeUIresources.Strings.VersionFilteringRuleTitle, AdministrativeUIresources.Strings.HistoryViewText);
            }
            else if (bHasCatalogRight)
            {
                Text = AdministrativeUIresources.Strings.CatalogVersionFilteringRulesTitle;
                m_sStoreViewTitle = string.Format(AdministrativeUIresources.Strings.CatalogVersionFilterRuleStoreViewTitle, m_oAppObject.AppConfig.SystemNameClientSingular);
                m_sHistoryViewTitle = string.Format("{0}: {1}", AdministrativeUIresources.Strings.CatalogVersionFilteringRulesTitle, AdministrativeUIresources.Strings.HistoryViewText);
            }
            else if (bHasProductFilterRight)
            {
                Text = AdministrativeUIresources.Strings.ProductFilterVersionFilteringRulesTitle;
                m_sStoreViewTitle = string.Format(AdministrativeUIresources.Strings.ProductFilterVersionRuleStoreViewTitle, m_oAppObject.AppConfig.SystemNameClientSingular);
                m_sHistoryViewTitle = string.Format("{0}: {1}", AdministrativeUIresources.Strings.ProductFilterVersionFilteringRulesTitle, AdministrativeUIresources.Strings.HistoryViewText);
            }
        }

        private void LoadBrands()
        {
            //
            // Load Brands accessible by the user in the Brand filter and the list of Brands the user is allowed to access.
            //
            CPBrandList oBrands = m_oAppObject.RemoteDataAccessSQL.GetCPBrands(true);
            // A null list from GetBrandsAllowed is treated as no restriction, so every brand is
            // added.
            List<int> oBrandsAllowed = m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, m_oAppObject.User.UserID, null, true);
            oBrands.SortByDisplayName();
            foreach (CPBrand oBrand in oBrands)
            {
                if (oBrandsAllowed == null || oBrandsAllowed.Contains(oBrand.BrandID))
                {
                    cboBrand.Items.Add(oBrand);//don't select the brand automatically may rule version will conflict
                }
            }
            // The brand list stays disabled until a version type is picked, since rules are always
            // loaded for a brand and a type together.
            cboBrand.Enabled = (cboVersionType.SelectedItem is NameID);

            m_lstBrandsWithPKReleased = m_oAppObject.RemoteDataAccessSQL.GetBrandIDsHasPKDLLListFile();
        }

        /// <summary>
        /// A null Row appends a new row built from the pattern; a given Row is overwritten in
        /// place, which is how edits update the grid.
        /// </summary>
        private void AddEditRuleRow(VersionFilterRuleForAdmin Rule, iGRow Row)
        {
            //
            // If we are not editing an existing row, create one.
            //
            if (Row == null)
            {
                Row = grdRules.Rows.Add(m_oRuleRowPattern);
            }

            //
            // Update the information in the rule row.
            //
            Row.Tag = Rule;
            // Tag carries the whole rule so that edit and delete can read RuleID,
            // ClientHierarchyID and AllClients from the selected row.
            Row.Cells[COLKEY_ID].Value = Rule.RuleID.ToString();
            Row.Cells[COLKEY_VERSION].Value = Rule.BrandVersion.ToString();

            // The condition gets one blank line before and two after, so the auto-sized row leaves
            // space around the wrapped text.
            string sLineEnding = Environment.NewLine + Environment.NewLine;

            // Adding line ending to give the condition cell some padding.
            Row.Cells[COLKEY_CONDITION].Value = Environment.NewLine + Rule.ConditionDescription + sLineEnding;
            Row.Cells[COLKEY_CONDITION].TextAlign = iGContentAlignment.MiddleLeft;
            Row.Cells[COLKEY_STARTDATE].Value = Rule.StartDate.ToShortDateString();
            // An end date equal to the small-date maximum means the rule has no end, so the cell
            // is left blank; fGrid_CustomSort then treats blank as DateTime.MinValue.
            Row.Cells[COLKEY_ENDDATE].Value = Rule.EndDate == DateTimeExtensions.MaxValueForSmallDate(Rule.EndDate) ? string.Empty : Rule.EndDate.ToShortDateString();

            // Makes the row tall enough for the wrapped, padded condition text.
            Row.AutoHeight();
        }

        private void ReloadRules(List<VersionFilterRuleForAdmin> oRuleList)
        {
            // A null list means fetch the rules for the selected brand and the current m_eType;
            // callers passing null must have a CPBrand selected.
            if (oRuleList == null)
            {
                CPBrand oSelectedBrand = (CPBrand)cboBrand.SelectedItem;
                oRuleList = m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionFilterRulesForBrand(oSelectedBrand.BrandID, m_eType);
            }

            // All rows are cleared and rebuilt, so an edited row's place in the grid is not kept
            // across a reload.
            grdRules.Rows.Clear();
            foreach (VersionFilterRuleForAdmin ruleForAdmin in oRuleList)
            {
                AddEditRuleRow(ruleForAdmin, null);
            }
        }

        private void ReloadRules(int brandID)
        {
            // Product filter rules don't depend on PK files, so they load without the checks
            // below.
            if (m_eType == VersionType.CentralizedProductFilterVersion)
            {
                ReloadRules(null);
                // Edit and delete are enabled only when at least one rule was loaded.
                EnableDisableMenuItems(true, grdRules.Rows.Count > 0);

                return;
            }

            // Catalog rules are shown only when the server reports PK list files for all brands
            // and this brand is in the list fetched at startup; in every other case the user is
            // warned and the grid is emptied.
            if (m_oAppObject.RemoteDataAccessSQL.AllBandsHasPKDLLListFile())
            {
                if (m_lstBrandsWithPKReleased.Contains(brandID))
                {
                    ReloadRules(null);
                    EnableDisableMenuItems(true, grdRules.Rows.Count > 0);
                }
                else
                {
                    MessageBox.Show(this, AdministrativeUIresources.Strings.SelectedBrandDoesNotHaveAPKAvailable, Text, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    EnableDisableMenuItems(false, false);
                    grdRules.Rows.Clear();
                }
            }
            else
            {
                MessageBox.Show(this, AdministrativeUIresources.Strings.SelectedBrandDoesNotHaveAPKAvailable, Text, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                EnableDisableMenuItems(false, false);
                grdRules.Rows.Clear();
            }
        }

        /// <summary>
        /// Event raised when the value of the Brand combo box has changed.
        /// </summary>
        /// <param name="sender">Reference to the control that raised the event.</param>
        /// <param name="e">Event arguments</param>
        private void cboBrand_SelectedIndexChanged(object sender, EventArgs e)
        {
            //
            // Reload the Rules for the brand selected in the combo box.
            //
            CPBrand oSelectedBrand = cboBrand.SelectedItem as CPBrand;
            if (cboBrand.SelectedItem != null && oSelectedBrand != null)
            {
                // The first real brand choice removes the placeholder string so it can't be picked
                // again.
                if (cboBrand.Items[0] is string)
                {
                    cboBrand.Items.RemoveAt(0);
                }
                ReloadRules(oSelectedBrand.BrandID);
            }
            else
            {
                // Reached for the placeholder selection during LoadData, leaving an empty grid.
                grdRules.Rows.Clear();
            }
        }

        /// <summary>
        /// Modify the Brands list according to the selected VersionType.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cboVersionType_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboVersionType.SelectedItem is NameID)
            {
                // As with brands, the placeholder is removed on the first real choice.
                if (cboVersionType.Items[0] is string)
                {
                    cboVersionType.Items.RemoveAt(0);
                }
                cboBrand.Enabled = true;

                m_eType = (VersionType)(cboVersionType.SelectedItem as NameID).ID;
                // Column 1 is the version column, so its header follows the chosen type.
                grdRules.Header.Cells[0, 1].Value = m_eType == VersionType.Catalog ? AdministrativeUIresources.Strings.PKVersion : AdministrativeUIresources.Strings.ProductFilterVersion;
                // The PK status window and the enable checkbox apply only to catalog rules, so
                // they are hidden for product filter versions.
                if (m_eType == VersionType.CentralizedProductFilterVersion)
                {
                    tsbViewPKStatus.Visible = false;
                    m_cbEnableCVFR.Visible = false;
                }
                else
                {
                    tsbViewPKStatus.Visible = true;
                    m_cbEnableCVFR.Visible = true;
                }

                // Rules are reloaded only if a real brand is already chosen; before that, choosing
                // a type only enables the brand list.
                if (cboBrand.SelectedItem != null)
                {
                    CPBrand oSelectedBrand = cboBrand.SelectedItem as CPBrand;
                    if (oSelectedBrand != null)
                    {
                        ReloadRules(oSelectedBrand.BrandID);
                    }
                }
            }
        }

        private void btnAdd_Click(object sender, EventArgs e)
        {
            if (cboBrand.SelectedItem != null)
            {
                // The add form gets -1 for rule ID and client hierarchy, which marks a new rule.
                int iBrandID = (cboBrand.SelectedItem as CPBrand).BrandID;
                Cursor = Cursors.WaitCursor;
                FormCatalogVersionFilteringRuleEdit oRuleAdd = new FormCatalogVersionFilteringRuleEdit(m_oAppObject, Icon, iBrandID, -1, -1, false, false, m_eType);
                Cursor = Cursors.Default;

                if (oRuleAdd.ShowDialog(this) == DialogResult.OK)
                {
                    // AddEditRuleRow appends at the end, so the new rule is the last row and is
                    // selected and made current.
                    AddEditRuleRow(oRuleAdd.RuleForAdmin, null);

                    iGRow Row = grdRules.Rows[grdRules.Rows.Count - 1];
                    Row.Selected = true;
                    grdRules.SetCurCell(Row.Index, COLKEY_ID);

                    // A count of 1 means the grid was empty before, so edit and delete are enabled
                    // now.
                    if (grdRules.Rows.Count == 1)
                    {
                        EnableDisableMenuItems(true, true);
                    }

                    if (RuleSavedEvent != null)
                    {
                        RuleSavedEvent(this, new EventArgs());
                    }

                    // The PK status window is refreshed so it reflects the saved change.
                    if (m_oViewPKStatusForm != null)
                    {
                        m_oViewPKStatusForm.RefreshGrid();
                    }
                }
            }
        }

        private void btnEdit_Click(object sender, EventArgs e)
        {
            if (cboBrand.SelectedItem != null && grdRules.SelectedRows.Count > 0)
            {
                Cursor = Cursors.WaitCursor;

                int iBrandID = (cboBrand.SelectedItem as CPBrand).BrandID;
                VersionFilterRuleForAdmin rule = (VersionFilterRuleForAdmin)grdRules.SelectedRows[0].Tag;
                // The rule list is fetched again from the server so that a rule deleted elsewhere
                // since the grid loaded is caught before the edit form opens.
                VersionFilterRuleForAdmin ruleForAdmin = m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionFilterRulesForBrand(iBrandID, m_eType).Find(match => match.RuleID == rule.RuleID);
                if (ruleForAdmin == null)
                {
                    // The cursor is reset on this early return too, or it would stay as the wait
                    // cursor.
                    MessageBox.Show(this, AdministrativeUIresources.Strings.RuleHasBeenDeleted, Text, MessageBoxButtons.OK);
                    Cursor = Cursors.Default;

                    return;
                }

                rule = ruleForAdmin;

                // The fresh server copy, not the grid's Tag, supplies the client hierarchy and
                // all-clients values passed to the edit form.
                FormCatalogVersionFilteringRuleEdit oRuleEdit = new FormCatalogVersionFilteringRuleEdit(m_oAppObject, Icon, iBrandID, rule.RuleID, rule.ClientHierarchyID,
                    rule.AllClients, false, m_eType);
                Cursor = Cursors.Default;

                if (oRuleEdit.ShowDialog(this) == DialogResult.OK)
                {
                    // The saved rule overwrites the selected row and its Tag in place.
                    AddEditRuleRow(oRuleEdit.RuleForAdmin, grdRules.SelectedRows[0]);

                    if (RuleSavedEvent != null)
                    {
                        RuleSavedEvent(this, new EventArgs());
                    }

                    if (m_oViewPKStatusForm != null)
                    {
                        m_oViewPKStatusForm.RefreshGrid();
                    }
                }
            }
        }

        private void btnDelete_Click(object sender, EventArgs e)
        {
            // Nothing happens unless a row is selected and the user confirms.
            if (grdRules.SelectedRows.Count > 0 && MessageBox.Show(this, AdministrativeUIresources.Strings.AreYouSureYouWantToDeleteTheSelectedRule, Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) == DialogResult.OK)
            {
                this.Cursor = Cursors.WaitCursor;

                //
                // Delete the selected Rule.
                //
                VersionFilterRuleForAdmin oRule = (VersionFilterRuleForAdmin)(grdRules.SelectedRows[0].Tag);
                // The server delete gets the user's name along with the rule ID; the row is then
                // removed by index from the grid without a reload.
                m_oAppObject.RemoteDataAccessSQL.DeleteBrandVersionFilterRule(oRule.RuleID, m_oAppObject.User.UserName);

                //
                // Remove the Rule from the Grid.
                //
                int iIndex = grdRules.SelectedRows[0].Index;
                grdRules.Rows.RemoveAt(iIndex);
                this.Cursor = Cursors.Default;

                if (RuleSavedEvent != null)
                {
                    RuleSavedEvent(this, new EventArgs());
                }

                if (m_oViewPKStatusForm != null)
                {
                    m_oViewPKStatusForm.RefreshGrid();
                }
            }
        }

        private void grdRules_CellDoubleClick(object sender, iGCellDoubleClickEventArgs e)
        {
            // A double-click opens the same edit path, which checks itself for a selected brand
            // and row.
            btnEdit_Click(sender, e);
        }

        private void btnStoreView_Click(object sender, EventArgs e)
        {
            Cursor = Cursors.WaitCursor;

            FormCatalogVersionFilteringRulesStoreView oStoreView = new FormCatalogVersionFilteringRulesStoreView(m_oAppObject, Icon, m_sStoreViewTitle);
            Cursor = Cursors.Default;

            // The store view is modeless and owned by this control's form; it doesn't depend on
            // the selected brand or type.
            oStoreView.Show(this);
        }

        private void tsbHistory_Click(object sender, EventArgs e)
        {
            // Either value may be null when only a placeholder is selected, and the history form
            // gets it as is.
            CPBrand oSelectedBrand = cboBrand.SelectedItem as CPBrand;
            VersionType? oSelectedType = null;
            if (cboVersionType.SelectedItem is NameID)
            {
                oSelectedType = (VersionType)(cboVersionType.SelectedItem as NameID).ID;
            }

            // If this is null, all brands will be displayed.
            FormCatalogVersionFilteringRulesHistory oHistoryView = new FormCatalogVersionFilteringRulesHistory(m_oAppObject, oSelectedBrand, oSelectedType, Icon, m_sHistoryViewTitle);
            oHistoryView.Show();
        }

        /// <summary>
        /// Sorts the Version numbers and dates.
        /// </summary>
        private void fGrid_CustomSort(object sender, iGCustomSortEventArgs e)
        {
            // Columns 0 and 1 hold ID and version as strings and are compared as integers, for
            // example 9 before 10.
            if (e.ColIndex == 0 || e.ColIndex == 1)
            {
                int iValue1 = Int32.Parse(e.Value1.ToString());
                int iValue2 = Int32.Parse(e.Value2.ToString());
                e.Result = iValue1.CompareTo(iValue2);
            }
            else if (e.ColIndex == 3 || e.ColIndex == 4)
            {
                // Blank dates stay DateTime.MinValue, so an open-ended end date sorts before every
                // real date in ascending order.
                DateTime oValue1 = DateTime.MinValue;
                DateTime oValue2 = DateTime.MinValue;
                if (!string.IsNullOrEmpty(e.Value1.ToString()))
                {
                    // The strings were written by ToShortDateString and are parsed with
                    // DateTime.Parse, both using the current culture.
                    oValue1 = DateTime.Parse(e.Value1.ToString());
                }
                if (!string.IsNullOrEmpty(e.Value2.ToString()))
                {
                    oValue2 = DateTime.Parse(e.Value2.ToString());
                }
                e.Result = oValue1.CompareTo(oValue2);
            }
        }

        /// <summary>
        /// Displays the enable CVFR confirmation dialog.
        /// User input triggers the update of the CVFR enabled flag.
        /// </summary>
        /// <param name="sender">The checkbox object.</param>
        /// <param name="e">EventArgs object.</param>
        private void m_cbEnableCVFR_CheckBoxChanged(object sender, EventArgs e)
        {
            string sMessage;
            // By the time Click fires, Checked already holds the new state, so the message asks
            // about the change just made.
            if (m_cbEnableCVFR.Checked)
            {
                sMessage = AdministrativeUIresources.Strings.EnableCVFRDialog;
            }
            else
            {
                sMessage = AdministrativeUIresources.Strings.DisableCVFRDialog;
            }

            if (MessageBox.Show(sMessage, AdministrativeUIresources.Strings.SaveChanges, MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                // On a failed save or a No answer, Checked is flipped back so the checkbox matches
                // the server flag again; setting Checked in code doesn't raise Click, so this
                // can't loop.
                bool bSuccess = m_oAppObject.RemoteDataAccessSQL.SetCatalogVersionFilteringRulesEnabled(m_cbEnableCVFR.Checked);
                if (!bSuccess)
                {
                    m_cbEnableCVFR.Checked = !m_cbEnableCVFR.Checked;
                }
                else
                {
                    if (RuleSavedEvent != null)
                    {
                        RuleSavedEvent(this, new EventArgs());
                    }

                    if (m_oViewPKStatusForm != null)
                    {
                        m_oViewPKStatusForm.RefreshGrid();
                    }
                }
            }
            else
            {
                m_cbEnableCVFR.Checked = !m_cbEnableCVFR.Checked;
            }
        }

        private void tsbViewPKStatus_Click(object sender, EventArgs e)
        {
            // The button toggles: it opens the single PK status window and relabels itself, or
            // closes the open window.
            if (m_oViewPKStatusForm == null)
            {
                // The window gets the brand combo's item list and selected index, so it starts on
                // the same brand.
                m_oViewPKStatusForm = new FormViewPKStatus(Icon, AdministrativeUIresources.Strings.ViewPKStatus, cboBrand.Items, cboBrand.SelectedIndex, m_oAppObject);
                m_oViewPKStatusForm.StartPosition = FormStartPosition.CenterScreen;
                tsbViewPKStatus.Text = AdministrativeUIresources.Strings.ClosePKStatus;
                // The closed handler resets the button text and the field, whichever way the
                // window is closed.
                m_oViewPKStatusForm.FormClosed += ViewPKStatusFormClosed;
                // The window is owned by the parent form's owner, not the parent form, so
                // ParentForm_FormClosing closes it explicitly.
                m_oViewPKStatusForm.Show(ParentForm.Owner);
            }
            else
            {
                m_oViewPKStatusForm.Close();
            }
        }

        /// <summary>
        /// Called when a window is first displayed.
        /// </summary>
        protected override void OnCreateControl()
        {
            // The parent form is known only once the control is created, so the closing hook is
            // attached here rather than in a constructor.
            base.OnCreateControl();
            ParentForm.FormClosing += ParentForm_FormClosing;
        }

        /// <summary>
        /// This event is fired just before the parent form closes.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ParentForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closes the PK status window along with the parent form; its FormClosed handler then
            // clears the field.
            if (m_oViewPKStatusForm != null)
            {
                m_oViewPKStatusForm.Close();
            }
        }

        private void ViewPKStatusFormClosed(object sender, FormClosedEventArgs e)
        {
            tsbViewPKStatus.Text = AdministrativeUIresources.Strings.ViewPKStatus;
            // Clearing the field lets the next click open a new window and stops refresh calls on
            // a closed form.
            m_oViewPKStatusForm = null;
        }

        /// <summary>
        /// Reloads the rules for the selected brand.
        /// </summary>
        public override void Refresh()
        {
            // Refresh reloads the selected brand's rules through the same checks as a brand change
            // and does not call the base Refresh; with no real brand selected it does nothing.
            CPBrand oSelectedBrand = cboBrand.SelectedItem as CPBrand;
            if (oSelectedBrand != null)
            {
                ReloadRules(oSelectedBrand.BrandID);
            }
        }
    }
}
