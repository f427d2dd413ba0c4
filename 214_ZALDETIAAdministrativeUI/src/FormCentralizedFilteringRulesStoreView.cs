/*
 * Displays centralized product filter rules for a client picked from a dropdown, or for a client
 * or client grouping picked in a hierarchy control. The constructor sets up help, builds the
 * grid's columns, initializes the hierarchy control, fetches the allowed brand IDs and fills the
 * client dropdown. The radio button handlers set eSearchType. The submit button clears the grid
 * and uses eSearchType to choose the dropdown or hierarchy loader. Both loaders put rules into
 * lRules, then LoadRulesIntoGrid adds a row for each rule that passes the brand filter and groups
 * the rows by brand.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;

using ZALDETIA.AdministrativeUI.AdministrativeUIresources;

using TenTec.Windows.iGridLib;

namespace ZALDETIA.AdministrativeUI
{
    public partial class FormCentralizedFilteringRulesStoreView : Form
    {
        #region "Help File Tags"

        /// <summary>
        /// The constructor binds this provider to the form with the Topic navigator, so asking for
        /// help opens HELP_FILE_TOPIC inside HELP_FILE_NAME.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";

        #endregion

        #region "Object: Grid Patterns"

        /// <summary>
        /// Cloned from the grid's default row in BuildRuleGrid; LoadRule passes it to Rows.Add so
        /// every rule row gets the same white, ellipsis-trimmed style at level 0.
        /// </summary>
        iGRowPattern m_oRuleRowPattern;

        #endregion

        #region "Object: iGrid ColKeys"

        /// <summary>
        /// Keys address cells in LoadRule and the grouping column in LoadRulesIntoGrid, so they
        /// must match the Key values assigned in BuildRuleGrid.
        /// </summary>
        const string COLKEY_ID = "ID";
        const string COLKEY_TARGETACTION = "TAR";
        const string COLKEY_CONDITION = "CO";
        const string COLKEY_BRAND = "BRAND";

        #endregion

        #region "Object: ColWidths"

        const int iMaxWidth_ID = 200;

        #endregion

        #region "Object: Variables"

        /// <summary>
        /// Stays null when the constructor receives a null application object.
        /// </summary>
        clsApplicationObject m_oAppObject;
        /// <summary>
        /// Set by the radio button handlers and read by btnSubmit_Click; LoadGridForClients also
        /// passes it to the rule query.
        /// </summary>
        CentralizedProductFilterRulesSearchType eSearchType;
        /// <summary>
        /// Replaced by each load call and read by LoadRulesIntoGrid.
        /// </summary>
        List<CentralizedProductFilterRuleForStoreView> lRules = new List<CentralizedProductFilterRuleForStoreView>();
        /// <summary>
        /// Filled from GetBrandsAllowed in the constructor; LoadRule treats null or empty as no
        /// brand restriction.
        /// </summary>
        List<int> lBrandIDs = new List<int>();

        #endregion

        #region Constructor

        public FormCentralizedFilteringRulesStoreView(clsApplicationObject oAppObject, Icon icon)
        {
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;

            //Set up help information for this form
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // With a null application object the constructor stops after the help setup, so
            // InitializeComponent, grid building and data loading are all skipped.
            if (oAppObject == null)
            {
                return;
            }

            m_oAppObject = oAppObject;
            this.Icon = icon;
            InitializeComponent();

            this.Text = string.Format(AdministrativeUIresources.Strings.FormCaption, m_oAppObject.AppConfig.SystemNameClientSingular);

            BuildRuleGrid();

            rdbClientDropdown.Text = string.Format(AdministrativeUIresources.Strings.SelectClientFromDropdown, m_oAppObject.AppConfig.SystemNameClientSingular.ToLower());
            rdbClientTree.Text = string.Format(AdministrativeUIresources.Strings.SelectClientFromTree, m_oAppObject.AppConfig.SystemNameClientSingular.ToLower());

            ctrlCGHierarchy.Initialize(m_oAppObject, false, false, false, false, false, false, false);

            //Get allowed brands.
            lBrandIDs = m_oAppObject.RemoteDataAccessSQL.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, m_oAppObject.User.UserID, null, true);

            // Runs last because it needs m_oAppObject and the combo box created by
            // InitializeComponent.
            LoadStores();
        }

        #endregion

        private void LoadStores()
        {
            // The first item is a placeholder string, not a Clients object. TrimEnd('s') removes
            // every trailing 's', so "clients" becomes "client".
            cboClients.Items.Add(string.Format(AdministrativeUIresources.Strings.SelectAClient, m_oAppObject.AppConfig.SystemNameClientSingular.ToLower().TrimEnd('s')));
            System.Data.DataSet clientsDS = m_oAppObject.RemoteDataAccessSQL.GetAllClients(true, ClientFilter.ShowActive);

            ClientsList clientsFilteredList = new ClientsList();
            if (clientsDS != null && clientsDS.Tables.Count > 0)
            {
                foreach (System.Data.DataRow rowItem in clientsDS.Tables[0].Rows)
                {
                    // Rows with a null client name are skipped; the remaining rows must hold a
                    // Guid in ClientID or the cast below throws.
                    if (rowItem["ClientName"] != System.DBNull.Value)
                    {
                        Clients clients = new Clients();
                        clients.ClientID = (Guid)rowItem["ClientID"];
                        clients.ClientName = rowItem["ClientName"].ToString();
                        clients.IntegrationID = rowItem["IntegrationID"].ToString();
                        clients.IntegrationID2 = rowItem["IntegrationID2"].ToString();
                        clientsFilteredList.Add(clients);
                    }
                }
            }

            //Sort and display
            clientsFilteredList.SortByName();
            foreach (Clients item in clientsFilteredList)
            {
                cboClients.Items.Add(item);
            }
            cboClients.ValueMember = "ClientNameIntegrationID";
            // Selecting the placeholder means submitting in dropdown mode loads nothing until a
            // real client is chosen, because LoadGridForClients requires a Clients item.
            cboClients.SelectedItem = cboClients.Items[0];

        }

        private void LoadRulesIntoGrid()
        {
            foreach (CentralizedProductFilterRuleForStoreView rule in lRules)
            {
                LoadRule(rule);
            }

            //Group on brand name
            iGridItems.GroupObject.Clear();
            iGridItems.GroupObject.Add(COLKEY_BRAND);
            iGridItems.Group();
        }

        private void BuildRuleGrid()
        {
            // Allow grouping, moving, sizing on all columns by default
            this.iGridItems.DefaultCol.AllowGrouping = true;
            this.iGridItems.DefaultCol.AllowMoving = true;
            this.iGridItems.DefaultCol.AllowSizing = true;

            // Center-align Column Header Text
            this.iGridItems.DefaultCol.ColHdrStyle.TextAlign = iGContentAlignment.MiddleCenter;

            // Set default EmptyStringAs property
            this.iGridItems.DefaultCol.CellStyle.SingleClickEdit = iGBool.NotSet;
            this.iGridItems.DefaultCol.CellStyle.EmptyStringAs = iGEmptyStringAs.DBNull;

            // Create our Rule Row Pattern
            m_oRuleRowPattern = iGridItems.DefaultRow.Clone();

            // Set default Row.CellStyle, and assign properties for our Rule Row
            m_oRuleRowPattern.CellStyle = new iGCellStyle();
            m_oRuleRowPattern.CellStyle.TextFormatFlags = iGStringFormatFlags.EndEllipsis;
            m_oRuleRowPattern.CellStyle.BackColor = Color.White;

            m_oRuleRowPattern.Level = 0;

            // Create Cols and capture index into constant
            const int nCol_ID = 0;
            const int nCol_TgtAct = nCol_ID + 1;
            const int nCol_Cond = nCol_TgtAct + 1;
            const int nCol_Brand = nCol_Cond + 1;
            // nCol_Brand + 1 is 4, so four columns are created, in the order ID, target action,
            // condition, brand.
            iGridItems.Cols.AddRange(nCol_Brand + 1);
            // i walks the columns in the same order as the constants above, and each setup block
            // ends with i++.
            int i = 0;

            // Set TreeCol
            iGridItems.TreeCol = iGridItems.Cols[i];

            // Set up Rule ID col
            iGridItems.Cols[i].Key = COLKEY_ID;
            iGridItems.Header.Cells[0, i].Value = AdministrativeUIresources.Strings.ID;
            iGridItems.Cols[i].CellStyle.ValueType = typeof(string);
            iGridItems.Cols[i].Width = 40;
            iGridItems.Cols[i].MinWidth = 30;
            iGridItems.Cols[i].MaxWidth = iMaxWidth_ID;
            iGridItems.Cols[i].AllowMoving = false;

            // Freezes the first column, the ID column, so it stays visible while the other columns
            // scroll sideways.
            iGridItems.FrozenArea.ColCount = 1;
            iGridItems.FrozenArea.ColsEdge.Width = 2;

            iGridItems.Cols[i].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

            i++;

            // Set up Target Action Description col
            iGridItems.Cols[i].Key = COLKEY_TARGETACTION;
            iGridItems.Header.Cells[0, i].Value = AdministrativeUIresources.Strings.TargetAction;
            iGridItems.Cols[i].CellStyle.ValueType = typeof(string);
            iGridItems.Cols[i].Width = 450;
            iGridItems.Cols[i].MinWidth = 100;
            iGridItems.Cols[i].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

            i++;

            // Set up Condition Description col
            iGridItems.Cols[i].Key = COLKEY_CONDITION;
            iGridItems.Header.Cells[0, i].Value = AdministrativeUIresources.Strings.Condition;
            iGridItems.Cols[i].CellStyle.ValueType = typeof(string);
            iGridItems.Cols[i].Width = 342;
            iGridItems.Cols[i].MinWidth = 100;
            iGridItems.Cols[i].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

            i++;

            // Set up Brand Info col
            iGridItems.Cols[i].Key = COLKEY_BRAND;
            iGridItems.Header.Cells[0, i].Value = AdministrativeUIresources.Strings.Brand;
            iGridItems.Cols[i].CellStyle.ValueType = typeof(string);
            iGridItems.Cols[i].Width = 370;
            iGridItems.Cols[i].MinWidth = 100;
            iGridItems.Cols[i].CellStyle.TextAlign = iGContentAlignment.MiddleCenter;

            // Hidden, yet still filled in LoadRule and used as the grouping column.
            iGridItems.Cols[i].Visible = false;

            i++;

            // TreeCol was set to the ID column above and is cleared here, so the grid ends with no
            // tree column.
            iGridItems.TreeCol = null; // Reset TreeCol

            // Set TreeLines color.
            iGridItems.TreeLines.Color = SystemColors.WindowText;
        }

        /// <summary>
        /// Adds one grid row for a rule unless the brand filter rejects it. With lBrandIDs {3, 7},
        /// a rule with BrandID 5 is skipped, while a null or empty list lets every rule through.
        /// The row's Tag keeps the rule object itself.
        /// </summary>
        private void LoadRule(CentralizedProductFilterRuleForStoreView rule)
        {
            // Skip null rules
            if (rule != null)
            {
                //Only add rules for allowed brands
                if (lBrandIDs == null || lBrandIDs.Contains(rule.BrandID) || (lBrandIDs.Count() == 0))
                {
                    iGRow oRow = iGridItems.Rows.Add(m_oRuleRowPattern);

                    oRow.Cells[COLKEY_ID].Value = rule.RuleID;
                    oRow.Cells[COLKEY_TARGETACTION].Value = rule.TargetActionDescription;
                    oRow.Cells[COLKEY_CONDITION].Value = rule.ConditionDescription;
                    oRow.Cells[COLKEY_BRAND].Value = rule.BrandName;

                    // Add Object To Tag
                    oRow.Tag = rule;
                }
            }
        }

        /// <summary>
        /// The Type name of the hierarchy selection picks the search type: "Clients" queries a
        /// single client, "ClientGroupingForAdmin" queries a grouping, and both pass the same
        /// selected ID. Nothing is loaded while the selected ID is Guid.Empty.
        /// </summary>
        private void LoadGridForClientsHierarchy()
        {
            if (ctrlCGHierarchy.CellSelectionModeSelectedID != null &&
                ctrlCGHierarchy.CellSelectionModeSelectedID != Guid.Empty)
            {
                if (ctrlCGHierarchy.CellSelectionModeSelectedType.Name == "Clients")
                {
                    lRules = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRulesForClient(ctrlCGHierarchy.CellSelectionModeSelectedID, CentralizedProductFilterRulesSearchType.Clients);
                }
                else if (ctrlCGHierarchy.CellSelectionModeSelectedType.Name == "ClientGroupingForAdmin")
                {
                    lRules = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRulesForClient(ctrlCGHierarchy.CellSelectionModeSelectedID, CentralizedProductFilterRulesSearchType.ClientGrouping);
                }

                //If data is there...
                if (lRules != null && lRules.Count() > 0)
                {
                    LoadRulesIntoGrid();
                }
            }
        }

        /// <summary>
        /// Runs only when the selected dropdown item is a real Clients object, not the placeholder
        /// string.
        /// </summary>
        private void LoadGridForClients()
        {
            if (cboClients.SelectedItem != null && cboClients.SelectedItem is Clients)
            {
                // Remove Default No Client elemet
                if (cboClients.Items[0] is string)
                {
                    cboClients.Items.RemoveAt(0);
                }

                Clients clients = (Clients)cboClients.SelectedItem;
                // eSearchType is Clients here, because btnSubmit_Click calls this method only in
                // that case.
                lRules = m_oAppObject.RemoteDataAccessSQL.LoadCentralizedProductFilterRulesForClient(clients.ClientID, eSearchType);

                //If data is there...
                if (lRules.Count() > 0)
                {
                    LoadRulesIntoGrid();
                }
            }
        }

        #region Gui ActionS

        /// <summary>
        /// Rows are cleared first so each submit replaces the previous results. With an empty
        /// result the grid stays blank.
        /// </summary>
        private void btnSubmit_Click(object sender, EventArgs e)
        {
            iGridItems.Rows.Clear();

            switch (eSearchType)
            {
                case CentralizedProductFilterRulesSearchType.Clients:
                    LoadGridForClients();
                    break;
                case CentralizedProductFilterRulesSearchType.ClientGrouping:
                    LoadGridForClientsHierarchy();
                    break;
                // Any other eSearchType value leaves the grid empty.
                default:
                    break;
            }
        }
        #endregion

        /// <summary>
        /// Switches to hierarchy mode: the dropdown is disabled, the hierarchy control is enabled,
        /// and the next submit goes to LoadGridForClientsHierarchy.
        /// </summary>
        private void rdbSlctClientTree_CheckedChanged(object sender, EventArgs e)
        {
            cboClients.Enabled = false;
            ctrlCGHierarchy.Enabled = true;

            eSearchType = CentralizedProductFilterRulesSearchType.ClientGrouping;
        }

        /// <summary>
        /// Switches to dropdown mode: the hierarchy control is disabled, the dropdown is enabled,
        /// and the next submit goes to LoadGridForClients.
        /// </summary>
        private void rdbSlctStoreDdl_CheckedChanged(object sender, EventArgs e)
        {
            cboClients.Enabled = true;
            ctrlCGHierarchy.Enabled = false;

            eSearchType = CentralizedProductFilterRulesSearchType.Clients;
        }

        
    }
}
