/*
 * Shows the catalog-version and product-filter-version filtering rules that apply to one client or
 * client grouping, in two read-only grids that are each grouped by brand. The constructor uses the
 * user's permissions and the feature switches to decide which grids are built and shown. It also
 * fills the client dropdown, sets up the hierarchy control and loads the brand IDs the user may
 * see. The radio buttons set eSearchType and enable one picker. Submit clears both grids and runs
 * the loader that matches eSearchType; that loader fetches the rules, sorts them newest first and
 * passes them to LoadRulesIntoGrid, where LoadRule sends each rule to a grid by its type.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Linq;
using System.Data;
using ZALDETIA.CommonLibrary;
using TenTec.Windows.iGridLib;

namespace ZALDETIA.AdministrativeUI
{
    public partial class FormCatalogVersionFilteringRulesStoreView : Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private iGRowPattern m_oRuleRowPattern;
        /// <summary>
        /// Column keys shared by BuildRuleGrid, which assigns them, and by LoadRule and
        /// LoadRulesIntoGrid, which look cells and groups up by them; renaming one in only one
        /// place breaks the cell lookups.
        /// </summary>
        private const string COLKEY_BRAND = "BRAND";
        private const string COLKEY_ID = "ID";
        private const string COLKEY_VERSION = "VERSION";
        private const string COLKEY_STARTDATE = "STARTDATE";
        private const string COLKEY_ENDDATE = "ENDDATE";
        private const string COLKEY_CONDITION = "CONDITION";
        private const int iMaxWidth_ID = 200;
        /// <summary>
        /// Holds the rules from the latest search; each loader replaces the whole list before it is
        /// shown.
        /// </summary>
        List<VersionFilterRuleForStoreView> lRules = new List<VersionFilterRuleForStoreView>();
        /// <summary>
        /// Brands the user may see, filled once in the constructor. LoadRule treats a null or empty
        /// list as no brand restriction.
        /// </summary>
        List<int> lBrandIDs = new List<int>();
        ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject = null;

        public FormCatalogVersionFilteringRulesStoreView(
            ZALDETIA.ApplicationObject.clsApplicationObject oAppObject,
            System.Drawing.Icon icon,
            string sTitle)
        {
            //creates and attaches help file
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            // Shows the caption help button and opens the help file at a fixed topic; this is set
            // up before the null check, so it applies even when the constructor returns early.
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            // Returning here skips InitializeComponent, so with a null application object the form
            // has none of its designer controls.
            if (oAppObject == null)
            {
                return;
            }

            this.m_oAppObject = oAppObject;
            this.Icon = icon;

            InitializeComponent();

            this.Text = sTitle;

            // The catalog grid is built only when the user has the permission and the remote data
            // layer reports the feature as enabled; the flag set here is read again by LoadRule
            // and LoadRulesIntoGrid.
            if (m_oAppObject.User.ValidateSecurity("ManageCatalogVersionFilteringRules") && m_oAppObject.RemoteDataAccessSQL.CatalogVersionFilteringRulesEnabled)
            {
                this.m_bShowCatalogItems = true;
                this.BuildRuleGrid(this.iCatalogVersionGridItems);
            }
            // The product-filter grid needs its own permission and a config switch, so either grid
            // can be shown without the other.
            if(m_oAppObject.User.ValidateSecurity("ManageProductFilterVersionFilteringRules") && m_oAppObject.AppConfig.EnableProductFilterVersionFilteringRules)
            {
                this.m_bShowProductFilterItems = true;
                this.BuildRuleGrid(this.iProductFilterVersionGridItems);
            }
            // When exactly one grid is shown, the other split-container panel is collapsed and the
            // visible grid takes both heights (for example, 200 and 150 pixels give 350). When
            // neither grid is shown, neither branch runs and both panels stay.
            if(!this.m_bShowCatalogItems || !this.m_bShowProductFilterItems)
            {
                int paneHeight = iCatalogVersionGridItems.Height + iProductFilterVersionGridItems.Height;
  
                if(this.m_bShowCatalogItems)
                {
                    scGuidItems.Panel2Collapsed = true;
                    iCatalogVersionGridItems.Height = paneHeight;
                }
                if(this.m_bShowProductFilterItems)
                {
                    scGuidItems.Panel1Collapsed = true;
                    iProductFilterVersionGridItems.Height = paneHeight;
                }
                scGuidItems.Update();
            }

            // Both radio captions are format strings filled with the configured singular client
            // name in lower case.
            rdbClientDropdown.Text = string.Format(AdministrativeUIresources.Strings.SelectClientFromDropdown, m_oAppObject.AppConfig.SystemNameClientSingular.ToLower());
            rdbClientTree.Text = string.Format(AdministrativeUIresources.Strings.SelectClientFromTree, m_oAppObject.AppConfig.SystemNameClientSingular.ToLower());

            ctrlCGHierarchy.Initialize(m_oAppObject, false, false, false, false, false, false, false);

            // Load the list of Brands that the user can access
            lBrandIDs = m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, m_oAppObject.User.UserID, null, true);

            LoadStores();
        }

        /// <summary>
        /// Fills the dropdown with a prompt string at index 0 and then with client objects sorted
        /// by name, and selects the prompt, so no client is chosen until the user picks one.
        /// </summary>
        private void LoadStores()
        {
            cboClients.Items.Add(string.Format(AdministrativeUIresources.Strings.SelectAClient, m_oAppObject.AppConfig.SystemNameClientSingular.ToLower()));

            // Get the list of all clients
            DataSet dsClients = m_oAppObject.RemoteDataAccessSQL.GetAllClients(true, ClientFilter.USER);
            ClientsList lClients = new ClientsList();
            if (dsClients != null && dsClients.Tables.Count > 0)
            {
                // Only the first table of the data set is read; if the call returns null or no
                // tables, the dropdown holds only the prompt.
                foreach (DataRow drClient in dsClients.Tables[0].Rows)
                {
                    // If we dont have a name for the client its useless
                    if (drClient["ClientName"] != DBNull.Value)
                    {
                        Clients client = new Clients();
                        // ClientID is cast directly to Guid, so a row with a null ClientID and a
                        // non-null name would throw here.
                        client.ClientID = (Guid)drClient["ClientID"];
                        client.ClientName = drClient["ClientName"].ToString();
                        client.IntegrationID = drClient["IntegrationID"].ToString();
                        client.IntegrationID2 = drClient["IntegrationID2"].ToString();
                        lClients.Add(client);
                    }
                }
            }

            // Sort the list by name
            lClients.SortByName();
            
            // Add all clients
            foreach (Clients client in lClients)
            {
                cboClients.Items.Add(client);
            }

            // ValueMember is set after the items are added; the prompt item is a plain string and
            // has no such member.
            cboClients.ValueMember = "ClientNameIntegrationID";
            cboClients.SelectedItem = cboClients.Items[0];
        }        

        /// <summary>
        /// Rows are added first and grouping is applied afterwards, so each Group call sees the
        /// full set of rows. Only grids that were built are grouped, because only they have a BRAND
        /// column.
        /// </summary>
        private void LoadRulesIntoGrid()
        {
            foreach (VersionFilterRuleForStoreView rule in lRules)
            {
                LoadRule(rule);
            }
            // Group by Brand
            if (this.m_bShowCatalogItems)
            {
                iCatalogVersionGridItems.GroupObject.Clear();
                iCatalogVersionGridItems.GroupObject.Add(COLKEY_BRAND);
                iCatalogVersionGridItems.Group();
            }
            if (this.m_bShowProductFilterItems)
            {
                iProductFilterVersionGridItems.GroupObject.Clear();
                iProductFilterVersionGridItems.GroupObject.Add(COLKEY_BRAND);
                iProductFilterVersionGridItems.Group();
            }
        }

        /// <summary>
        /// Sets up one grid with six string columns in the fixed order brand, ID, version, start
        /// date, end date, condition. It is called once for each grid the user may see.
        /// </summary>
        private void BuildRuleGrid(iGrid grid)
        {
            //
            // iGrid defaults
            //
            grid.DefaultCol.AllowGrouping = true;
            grid.DefaultCol.AllowMoving = true;
            grid.DefaultCol.AllowSizing = true;
            grid.DefaultCol.ColHdrStyle.TextAlign = iGContentAlignment.MiddleCenter;

            grid.DefaultCol.CellStyle.SingleClickEdit = iGBool.False;
            grid.DefaultCol.CellStyle.EmptyStringAs = iGEmptyStringAs.Null;

            //
            // Rule loading pattern
            //
            m_oRuleRowPattern = grid.DefaultRow.Clone();
            m_oRuleRowPattern.CellStyle = new iGCellStyle();
            m_oRuleRowPattern.CellStyle.TextFormatFlags = iGStringFormatFlags.WordWrap;
            m_oRuleRowPattern.CellStyle.BackColor = Color.White;
            m_oRuleRowPattern.Level = 0;

            // Prepare the grid columns
            int iIdx = 0;
            // The six columns are created up front and then filled in by index; iIdx ends at 6,
            // one past the last column.
            grid.Cols.AddRange(6);
            grid.Cols[iIdx].Key = COLKEY_BRAND;
            grid.Header.Cells[0, iIdx].Value = AdministrativeUIresources.Strings.Brand;
            grid.Cols[iIdx].CellStyle.ValueType = typeof(string);
            grid.Cols[iIdx].Width = 370;
            grid.Cols[iIdx].MinWidth = 100;
            grid.Cols[iIdx].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
           
            iIdx++;
            // The ID column is made the tree column while it is set up, and TreeCol is set back to
            // null at the end, so the grid finishes with no tree column.
            grid.TreeCol = grid.Cols[iIdx];
            grid.Cols[iIdx].Key = COLKEY_ID;
            grid.Header.Cells[0, iIdx].Value = AdministrativeUIresources.Strings.ID;
            grid.Cols[iIdx].CellStyle.ValueType = typeof(string);
            grid.Cols[iIdx].Width = 40;
            grid.Cols[iIdx].MinWidth = 30;
            grid.Cols[iIdx].MaxWidth = iMaxWidth_ID;
            grid.Cols[iIdx].AllowMoving = false;
            // Freezes the first column (brand) so it stays in view while the user scrolls
            // sideways.
            grid.FrozenArea.ColCount = 1;
            grid.FrozenArea.ColsEdge.Width = 2;
            grid.Cols[iIdx].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

            iIdx++;
            grid.Cols[iIdx].Key = COLKEY_VERSION;
            grid.Header.Cells[0, iIdx].Value = AdministrativeUIresources.Strings.Version;
            grid.Cols[iIdx].CellStyle.ValueType = typeof(string);
            grid.Cols[iIdx].Width = 120;
            grid.Cols[iIdx].MinWidth = 100;
            grid.Cols[iIdx].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

            iIdx++;
            grid.Cols[iIdx].Key = COLKEY_STARTDATE;
            grid.Header.Cells[0, iIdx].Value = AdministrativeUIresources.Strings.ActiveDate;
            grid.Cols[iIdx].CellStyle.ValueType = typeof(string);
            grid.Cols[iIdx].Width = 130;
            grid.Cols[iIdx].MinWidth = 100;
            grid.Cols[iIdx].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

            iIdx++;
            grid.Cols[iIdx].Key = COLKEY_ENDDATE;
            grid.Header.Cells[0, iIdx].Value = AdministrativeUIresources.Strings.EndDate;
            grid.Cols[iIdx].CellStyle.ValueType = typeof(string);
            grid.Cols[iIdx].Width = 130;
            grid.Cols[iIdx].MinWidth = 100;
            grid.Cols[iIdx].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

            iIdx++;
            grid.Cols[iIdx].Key = COLKEY_CONDITION;
            grid.Header.Cells[0, iIdx].Value = AdministrativeUIresources.Strings.Condition;
            grid.Cols[iIdx].CellStyle.ValueType = typeof(string);
            grid.Cols[iIdx].Width = 300;
            grid.Cols[iIdx].MinWidth = 100;
            grid.Cols[iIdx].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;
            grid.Cols[iIdx].SortType = iGSortType.String;

            iIdx++;
            grid.TreeCol = null;
            grid.TreeLines.Color = SystemColors.WindowText;
        }

        /// <summary>
        /// Adds one row for a rule when its brand is allowed and its grid is shown; rules of any
        /// other type, or for a hidden grid, leave row null and are dropped.
        /// </summary>
        private void LoadRule(VersionFilterRuleForStoreView rule)
        {
            if (rule != null)
            {  
                // Contains is reached only when the list is not null; a null or empty list lets
                // every brand through.
                if ((lBrandIDs == null) || lBrandIDs.Contains(rule.BrandID) || (lBrandIDs.Count() == 0))
                {
                    iGRow row = null;
                    // Depending on the rules type, we need to add it to the approriate Grid's Rows collection
                    if (rule.RuleType == VersionType.Catalog && this.m_bShowCatalogItems)
                    {
                        row = this.iCatalogVersionGridItems.Rows.Add();
                    }
                    else if (rule.RuleType == VersionType.CentralizedProductFilterVersion && this.m_bShowProductFilterItems)
                    {
                        row = this.iProductFilterVersionGridItems.Rows.Add();
                    }
                    if(row != null)
                    {
                        row.Cells[COLKEY_BRAND].Value = rule.BrandName;
                        row.Cells[COLKEY_ID].Value = rule.RuleID;
                        row.Cells[COLKEY_VERSION].Value = rule.BrandVersion;
                        row.Cells[COLKEY_STARTDATE].Value = rule.StartDate.ToShortDateString();
                        // An end date equal to the small-date maximum returned for it is shown as
                        // a blank cell instead of that far-off date.
                        row.Cells[COLKEY_ENDDATE].Value = rule.EndDate == DateTimeExtensions.MaxValueForSmallDate(rule.EndDate) ? string.Empty : rule.EndDate.ToShortDateString();
                        row.Cells[COLKEY_CONDITION].Value = rule.ConditionDescription;
                        // Only the condition cell is left-aligned, overriding the column's
                        // centered default so long text reads from the start.
                        row.Cells[COLKEY_CONDITION].TextAlign = iGContentAlignment.MiddleLeft;
                        // The row keeps the whole rule object in its Tag.
                        row.Tag = rule;
                    }
                }
            }
        }

        
        /// <summary>
        /// loads data for a specified ClientHierarchy (Client/ClientGroupings) and populates Item Grid with the applicable data
        /// 
        /// </summary>
        private void LoadGridForClientsHierarchy()
        {
            // Runs a search only when the hierarchy control has a non-empty selection. The
            // selected type's name decides whether the ID is searched as a client or as a client
            // grouping.
            if ((ctrlCGHierarchy.CellSelectionModeSelectedID != null) && (ctrlCGHierarchy.CellSelectionModeSelectedID != Guid.Empty) && (ctrlCGHierarchy.CellSelectionModeSelectedID != null))
            {
                if (ctrlCGHierarchy.CellSelectionModeSelectedType.Name == "Clients")
                {
                    lRules = m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionFilterRulesForClient(CatalogVersionFilterRulesSearchType.CLIENT, ctrlCGHierarchy.CellSelectionModeSelectedID, chkIncludeInactiveRules.Checked);
                }
                else if (ctrlCGHierarchy.CellSelectionModeSelectedType.Name == "ClientGroupingForAdmin")
                {
                    lRules = m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionFilterRulesForClient(CatalogVersionFilterRulesSearchType.CLIENT_GROUPING, ctrlCGHierarchy.CellSelectionModeSelectedID, chkIncludeInactiveRules.Checked);
                }

                // With no rules nothing is loaded, and the grids stay empty because Submit already
                // cleared them.
                if (lRules.Count() > 0)
                {
                    // The list is sorted by start date with the most recent first before loading,
                    // so rows within each brand group appear newest first.
                    lRules = lRules.OrderByDescending(x => x.StartDate).ToList(); //reverses order so most recent is on top
                    LoadRulesIntoGrid();
                }
            }
        }

        private void LoadGridForClients()
        {
            
            // If the user selects a store
            if (cboClients.SelectedItem != null && cboClients.SelectedItem is Clients)
            {
                // Once a real client is chosen, the prompt at index 0 is removed so it cannot be
                // selected again; later calls find a client there and skip this.
                if (cboClients.Items[0] is String)
                {
                    cboClients.Items.RemoveAt(0);
                }
                Clients client = (Clients)cboClients.SelectedItem;
                lRules = m_oAppObject.RemoteDataAccessSQL.LoadBrandVersionFilterRulesForClient(CatalogVersionFilterRulesSearchType.CLIENT, client.ClientID, chkIncludeInactiveRules.Checked);

                if (lRules.Count() > 0)
                {
                    lRules = lRules.OrderByDescending(x => x.StartDate).ToList(); //reverses order so most recent is on top
                    LoadRulesIntoGrid();
                }
            }
        }

        /// <summary>
        /// Both grids are cleared before dispatching, so each Submit replaces the earlier results
        /// instead of adding to them.
        /// </summary>
        private void btnSubmit_Click(object sender, EventArgs e)
        {
            this.iCatalogVersionGridItems.Rows.Clear();
            this.iProductFilterVersionGridItems.Rows.Clear();
            switch (eSearchType)
            {
                case CatalogVersionFilterRulesSearchType.CLIENT:
                    LoadGridForClients();
                    break;

                case CatalogVersionFilterRulesSearchType.CLIENT_GROUPING:
                    LoadGridForClientsHierarchy();
                    break;
                
            }
        }



        /// <summary>
        /// Enables the hierarchy control, disables the dropdown and switches Submit to the grouping
        /// search.
        /// </summary>
        private void rdbSlctClientTree_CheckedChanged(object sender, EventArgs e)
        {
            cboClients.Enabled = false;
            ctrlCGHierarchy.Enabled = true;
            eSearchType = CatalogVersionFilterRulesSearchType.CLIENT_GROUPING;
        }

        /// <summary>
        /// Enables the dropdown, disables the hierarchy control and switches Submit to the
        /// single-client search.
        /// </summary>
        private void rdbSlctStoreDdl_CheckedChanged(object sender, EventArgs e)
        {
            cboClients.Enabled = true;
            ctrlCGHierarchy.Enabled = false;
            eSearchType = CatalogVersionFilterRulesSearchType.CLIENT;
        }

        /// <summary>
        /// Chooses the loader Submit runs; the two radio handlers set it.
        /// </summary>
        ZALDETIA.CommonLibrary.CatalogVersionFilterRulesSearchType eSearchType;

        /// <summary>
        /// Both flags are set only in the constructor and decide which grids LoadRule fills and
        /// LoadRulesIntoGrid groups.
        /// </summary>
        bool m_bShowCatalogItems = false;
        bool m_bShowProductFilterItems = false;

    }
}
