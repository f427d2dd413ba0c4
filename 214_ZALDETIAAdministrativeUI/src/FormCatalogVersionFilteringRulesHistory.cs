/*
 * Shows, for one brand and one version type, the change history of version filtering rules in a
 * read-only tree grid, plus a details text box for the selected entry. The constructor stores the
 * application object, brand and type, builds the grid columns, then fills the version-type combo
 * and the brand combo. Selecting an item in either combo, or toggling the inactive-rules check
 * box, re-queries LoadBrandVersionRuleHistory and passes the list to LoadHistory. LoadHistory
 * sorts the entries and nests them under their Add rows. Selecting a grid row fetches that entry's
 * details by its history ID.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using TenTec.Windows.iGridLib;

namespace ZALDETIA.AdministrativeUI
{
    public partial class FormCatalogVersionFilteringRulesHistory : Form
	{
        //help provider object to help define the namespace, link and other basic elements
        private HelpProvider hpHelpProvider;

        //change value of this string to reflect link to new help page
        private const string HELP_FILE_NAME = "CenterPoint.chm";    //name of the help file...do not change this
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";  //link to the help topic pertaining to this form. this will change as the help topic changes in the future.

        /// <summary>
        /// Shared source of the current user, configuration and the remote data access used by
        /// every load below.
        /// </summary>
        private clsApplicationObject m_oAppObject = null;
        /// <summary>
        /// Brand to preselect; when null, the first allowed brand is selected without loading
        /// history.
        /// </summary>
        private CPBrand m_oCurrentBrand = null;

        /// <summary>
        /// Column keys used both when creating the columns and when filling cells in LoadHistory,
        /// so the two must stay in step.
        /// </summary>
        const string COLKEY_ID = "id";
        const string COLKEY_PKVERSION = "pkversion";
        const string COLKEY_ACTION = "action";
        const string COLKEY_DATE = "modifieddate";
        const string COLKEY_USER = "user";
        /// <summary>
        /// Row pattern for Add entries, created in BuildRuleHistoryGrid, so that method must run
        /// before LoadHistory.
        /// </summary>
        iGRowPattern m_oHierarchyGroupRowPattern = null;

        /// <summary>
        /// Selected version type; it starts as the constructor argument and is replaced whenever
        /// the version-type combo changes.
        /// </summary>
        VersionType? m_eType = null;

        public FormCatalogVersionFilteringRulesHistory(clsApplicationObject appObject, CPBrand currentBrand, VersionType? RuleType, Icon icon, string sTitle)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();

            //add additonal help properties to the form now...this will enable the help button in CenterPoint
            HelpButton = true;      //display help button on the form

            //define the attributes of the HelpProvider object
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;          //define the namespace to use for the navigation of the help system

            //SET attributes pertaining to the help object
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);					//define the keyword or navigation...used when F1 pressed or using the HelpNavigator.KeywordIndex
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);				//define how to find the item in the .chm file
            hpHelpProvider.SetShowHelp(this, true);									//define whether or not to show the popup help in a browser context.

            m_oAppObject = appObject;
            m_oCurrentBrand = currentBrand;
            m_eType = RuleType;
            this.Icon = icon;
            this.Text = sTitle;

            // Order matters: the grid must exist before selecting a version type renames its
            // header, and that selection happens while the brand combo is still empty, so no
            // history is loaded until LoadBrands runs.
            BuildRuleHistoryGrid();
            LoadVersionTypes();
            LoadBrands();
        }

        private void LoadVersionTypes()
        {
            NameIDList oVersionTypeCollection = new NameIDList();
            // Each version type is offered only when the user passes its security check and the
            // matching feature is enabled, so the list can be empty.
            if (m_oAppObject.User.ValidateSecurity("ManageCatalogVersionFilteringRules") && (m_oAppObject.RemoteDataAccessSQL.CatalogVersionFilteringRulesEnabled))
                oVersionTypeCollection.Add(new NameID() { ID = (int)VersionType.Catalog, Name = AdministrativeUIresources.Strings.VersionType_Catalog });

            if (m_oAppObject.User.ValidateSecurity("ManageProductFilterVersionFilteringRules") && m_oAppObject.AppConfig.EnableProductFilterVersionFilteringRules)
                oVersionTypeCollection.Add(new NameID() { ID = (int)VersionType.CentralizedProductFilterVersion, Name = AdministrativeUIresources.Strings.VersionType_ProductFilter });

            cboVersionType.Items.AddRange(oVersionTypeCollection.ToArray());

            // With a preset type, the matching entry is selected; Find returns null if the user
            // was not offered that type. Otherwise the first entry is chosen, which raises the
            // SelectedIndexChanged handler.
            if (m_eType != null)
                cboVersionType.SelectedItem = oVersionTypeCollection.Find(x => x.ID == (int)m_eType);
            else if (cboVersionType.Items.Count > 0)
                cboVersionType.SelectedIndex = 0;   
        }

        private void LoadBrands()
        {
            CPBrandList oBrands = m_oAppObject.RemoteDataAccessSQL.GetCPBrands(true);
            // The allowed-brand list narrows the full brand list; a null list means no filtering.
            List<int> allowedBrands = m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, m_oAppObject.User.UserID, null, true);
            oBrands.SortByDisplayName();
            foreach (CPBrand oBrand in oBrands)
            {
                if (allowedBrands == null || allowedBrands.Contains(oBrand.BrandID))
                    cboBrand.Items.Add(oBrand);
            }

            // The handler is detached while the first brand is selected, so no history query runs
            // in this case.
            if (m_oCurrentBrand == null)
            {
                cboBrand.SelectedIndexChanged -= cboBrand_SelectedIndexChanged;
                if (cboBrand.Items.Count > 0)
                    cboBrand.SelectedItem = cboBrand.Items[0];
                cboBrand.SelectedIndexChanged += cboBrand_SelectedIndexChanged;
            }
            else
            {
                // Selecting the preset brand raises cboBrand_SelectedIndexChanged, which performs
                // the first history load.
                foreach (Object o in cboBrand.Items)
                {
                    if ((o is CPBrand) && (o as CPBrand).BrandID == m_oCurrentBrand.BrandID)
                        cboBrand.SelectedItem = o;
                }
            }
            
            // The brand combo can only be used once a version type has been chosen.
            cboBrand.Enabled = cboVersionType.SelectedItem is NameID;
        }
		
        private void cboVersionType_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboVersionType.SelectedItem is NameID)
            {
                cboBrand.Enabled = true;
                m_eType = (VersionType)((NameID)cboVersionType.SelectedItem).ID;
                // Header cell 1 is the pkversion column, so its caption follows the chosen type:
                // Catalog shows PKVersion, any other type shows ProductFilterVersion.
                grdHistorys.Header.Cells[0, 1].Value = m_eType == VersionType.Catalog ? AdministrativeUIresources.Strings.PKVersion : AdministrativeUIresources.Strings.ProductFilterVersion;
                // Reloads only when a brand is already selected; during construction the brand
                // combo is still empty.
                if (cboBrand.SelectedItem != null && cboBrand.SelectedItem is CPBrand)
                {
                    bool bIncludeInactive = chkShowInactiveRules.Checked;
                    CPBrand oBrand = cboBrand.SelectedItem as CPBrand;
                    List<VersionRuleHistory> HistoryData = m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionRuleHistory(oBrand.BrandID, bIncludeInactive, (VersionType)m_eType);
                    LoadHistory(HistoryData);
                }
            }
            else
                cboBrand.Enabled = false;
        }

        /// <summary>
        /// Reloads the history for the newly selected brand, using the current version type and the
        /// inactive-rules flag.
        /// </summary>
        private void cboBrand_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboBrand.SelectedItem != null && cboBrand.SelectedItem is CPBrand)
            {
                bool bIncludeInactive = chkShowInactiveRules.Checked;
                CPBrand oBrand = cboBrand.SelectedItem as CPBrand;
                List<VersionRuleHistory> HistoryData = m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionRuleHistory(oBrand.BrandID, bIncludeInactive, (VersionType)m_eType);
                LoadHistory(HistoryData);
            }
        }

        /// <summary>
        /// Row tags hold the VersionRuleHistory set in LoadHistory, and the ID from the first
        /// selected row is used to fetch its details text.
        /// </summary>
        private void grdHistorys_SelectionChanged(object sender, EventArgs e)
        {
            if (grdHistorys.SelectedRows.Count > 0)
            {
                VersionRuleHistory md = (VersionRuleHistory)grdHistorys.SelectedRows[0].Tag;
                int id = Convert.ToInt32(md.HistoryID);
                string sDetails = m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionRuleDetails(id);
                // Every occurrence of the MaxValueForSmallDate date, written in MM/dd/yyyy with
                // the invariant culture, is removed from the details before it is shown.
                tbDetails.Text = sDetails.Replace(DateTime.Now.MaxValueForSmallDate().ToString("MM/dd/yyyy", CultureInfo.InvariantCulture), String.Empty);
                tbDetails.ReadOnly = true;
            }
        }


        /// <summary>
        /// Replaces the five designer columns with keyed columns and prepares the row pattern used
        /// for tree parent rows.
        /// </summary>
        private void BuildRuleHistoryGrid()
        {
            grdHistorys.Rows.Clear();
            grdHistorys.Cols.Clear();

            grdHistorys.DefaultCol.AllowGrouping = false;
            grdHistorys.DefaultCol.AllowMoving = true;
            grdHistorys.DefaultCol.AllowSizing = true;
            grdHistorys.DefaultCol.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            grdHistorys.DefaultCol.CellStyle.SingleClickEdit = iGBool.True;
            grdHistorys.DefaultCol.CellStyle.EmptyStringAs = iGEmptyStringAs.Null;

            iGCol colKey = grdHistorys.Cols.Add(COLKEY_ID, AdministrativeUIresources.Strings.ID);
            colKey.MinWidth = 40; colKey.MaxWidth = 80;

            // If m_eType is null, the enum's default value is compared, so the caption comes from
            // that default.
            iGCol colName = grdHistorys.Cols.Add(COLKEY_PKVERSION, m_eType.GetValueOrDefault() == VersionType.Catalog ? AdministrativeUIresources.Strings.PKVersion : AdministrativeUIresources.Strings.ProductFilterVersion);
            colName.MinWidth = 200; colName.MaxWidth = 300;

            iGCol colDescription = grdHistorys.Cols.Add(COLKEY_ACTION, AdministrativeUIresources.Strings.Action);
            colDescription.MinWidth = 200; colDescription.MaxWidth = 300;

            iGCol colState = grdHistorys.Cols.Add(COLKEY_DATE, AdministrativeUIresources.Strings.ModifiedDate);
            colState.MinWidth = 200; colState.MaxWidth = 300;

            iGCol colCreatedBy = grdHistorys.Cols.Add(COLKEY_USER, AdministrativeUIresources.Strings.User);
            colCreatedBy.MinWidth = 128; colCreatedBy.MaxWidth = 200;

            // The ID column holds the tree buttons, so the rule hierarchy is drawn in that column.
            grdHistorys.TreeCol = colKey;
            // The clone gets its own cell style and a visible, collapsed tree button, so Add rows
            // start folded.
            m_oHierarchyGroupRowPattern = grdHistorys.DefaultRow.Clone();
            m_oHierarchyGroupRowPattern.CellStyle = new iGCellStyle();
            m_oHierarchyGroupRowPattern.TreeButton = iGTreeButtonState.Visible | iGTreeButtonState.Collapsed;
        }

        /// <summary>
        /// Clears the rows and the details text first, so a null or empty list leaves both empty.
        /// </summary>
        private void LoadHistory(List<VersionRuleHistory> historys)
        {
            grdHistorys.Rows.Clear();
            tbDetails.Clear();
            if (historys != null && historys.Count > 0)
            {
                // Sorting by rule ID, then by modified date, keeps each rule's entries together in
                // time order. For example, rule 5 sorts after every entry of rule 3.
                historys = historys.OrderBy(md => md.RuleID).ThenBy(md => md.ModifiedDate).ToList();
                foreach (VersionRuleHistory md in historys)
                {
                    iGRow row = grdHistorys.Rows.Add();
                    row.Tag = md;
                    row.Cells[COLKEY_ID].Value = md.RuleID;
                    row.Cells[COLKEY_PKVERSION].Value = md.BrandVersion;
                    row.Cells[COLKEY_ACTION].Value = md.Action;
                    row.Cells[COLKEY_DATE].Value = md.ModifiedDate.ToShortDateString();
                    row.Cells[COLKEY_USER].Value = md.User;
                    row.AutoHeight();

                    // Add entries become level-0 parents with the collapsible pattern, and every
                    // other action becomes level 1, so each one nests under the nearest Add row
                    // above it.
                    if (md.Action == CatalogVersionActionType.Add)
                    {
                        row.Level = 0;
                        row.Pattern = m_oHierarchyGroupRowPattern;
                        row.Tag = md;
                    }
                    else
                        row.Level = 1;
                }
            }
        }

        /// <summary>
        /// Re-queries the current brand's history so the check box state decides whether inactive
        /// rules are included.
        /// </summary>
        private void chkShowInactiveRules_CheckedChanged(object sender, EventArgs e)
        {
            if (cboBrand.SelectedItem != null && cboBrand.SelectedItem is CPBrand)
            {
                bool bIncludeInactive = chkShowInactiveRules.Checked;
                CPBrand oBrand = cboBrand.SelectedItem as CPBrand;
                List<VersionRuleHistory> HistoryData = m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionRuleHistory(oBrand.BrandID, bIncludeInactive, (VersionType)m_eType);
                LoadHistory(HistoryData);
            }
        }
    }
}
