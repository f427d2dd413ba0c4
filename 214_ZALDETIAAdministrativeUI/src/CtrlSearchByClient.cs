using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

using TenTec.Windows.iGridLib;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.AdministrativeUI
{
    /// <summary>
    /// Search by Client tool for the Catalog Management Tool
    /// </summary>
    public partial class CtrlSearchByClient : UserControl
    {
        /// <summary>
        /// Remote data access for calling methods to setup the list of Clients and retrieving specific Catalog and Machine data.
        /// </summary>
        ARemoteDataAccessSQL m_oRDASQL;
        /// <summary>
        /// Application configuration for the Catalog Management Tool.
        /// </summary>
        clsApplicationConfiguration m_oAppConfig;
        /// <summary>
        /// Dictionary storing all Clients for retrieving their specific information when needed.
        /// </summary>
        Dictionary<Guid, Clients> m_dClients;
        /// <summary>
        /// Dictionary indexed by BrandIDs to a list of available BrandPK versions for that Brand.
        /// </summary>
        Dictionary<int, VersionFilterRuleList> m_dBrandIDsToAllowedVersions;
        /// <summary>
        /// Dictionary indexed by BrandIDs to Brand Display Names
        /// </summary>
        Dictionary<int, string> m_dBrandIDsToBrandNames;
        /// <summary>
        /// The currently selected Machine and the Machine at the root of the Machine to Downloaded Catalog Version tree for the currently selected Client.
        /// </summary>
        Guid m_gCurrentMachineID;
        /// <summary>
        /// Dictionary indexed by MachineID for download data for a set of Machines. The overall dataset is refreshed with each Client Search.
        /// </summary>
        Dictionary<Guid, MachineDownloadInformation> m_dMachineDownloadData;

        /// <summary>
        /// string for Catalog column for both Client available Catalogs control and Machine downloaded Catalogs control.
        /// </summary>
        const string COLKEY_CATALOG = "CA";
        /// <summary>
        /// string for Catalog related PK Version column for both Client available Catalogs control and Machine downloaded Catalogs control.
        /// </summary>
        const string COLKEY_BRANDPKVERSION = "BPKV";
        /// <summary>
        /// string for Catalog related Publish Version column for both Client available Catalogs control and Machine downloaded Catalogs control.
        /// </summary>
        const string COLKEY_PUBLISHVERSION = "PV";
        /// <summary>
        /// string for Machine column in Machine downloaded Catalogs control.
        /// </summary>
        const string COLKEY_MACHINE = "MA";
        /// <summary>
        /// string for Machine last update/started column in Machine downloaded Catalogs control.
        /// </summary>
        const string COLKEY_LASTUPDATE = "LU";
        /// <summary>
        /// string for downloaded CPFR (CP File Retriever) version column in Machine downloaded Catalogs control.
        /// </summary>
        const string COLKEY_CPFRVERSION = "CPFR";
        /// <summary>
        /// Client name used in this instance.
        /// </summary>
        string m_sClientStringSingular = AdministrativeUIresources.Strings.Client;
        /// <summary>
        /// Clients name used in this instance.
        /// </summary>
        string m_sClientStringPlural = AdministrativeUIresources.Strings.Clients;

        /// <summary>
        /// Constructs the control.
        /// </summary>
        public CtrlSearchByClient()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Takes a data access object and the application configuration of the Catalog Management Tool so that it can be initilaized after construction.
        /// </summary>
        /// <param name="remoteDataAccess">Remote data access (via the CP Windows Services) to use when querying for Client, Brand, and Machine data.</param>
        /// <param name="config">Configuration from the Catalog Management Tool which details language preferences for Client/Clients and User/Users.</param>
        public void Initialize(ARemoteDataAccessSQL remoteDataAccess, clsApplicationConfiguration config)
        {
            // Initialize must be called before the control is used. The grids and the client list
            // are filled here, not in the constructor.
            m_oRDASQL = remoteDataAccess;
            m_oAppConfig = config;

            //set the strings for Client, Clients and User, Users
            if (!string.IsNullOrEmpty(m_oAppConfig.SystemNameClientSingular))
            {
                m_sClientStringSingular = m_oAppConfig.SystemNameClientSingular;
            }
            if (!string.IsNullOrEmpty(m_oAppConfig.SystemNameClientPlural))
            {
                m_sClientStringPlural = m_oAppConfig.SystemNameClientPlural;
            }

            gbClient.Text = m_sClientStringSingular;
            gbMachines.Text = string.Format(AdministrativeUIresources.Strings.ClientMachines, m_sClientStringSingular);

            InitializeCatalogGrid();
            InitializeMachinesGrid();
            IntializeClientComboBox();
        }

        /// <summary>
        /// Initializes the Catalog available to the selected Client and their published Version information.
        /// </summary>
        private void InitializeCatalogGrid()
        {
            igCatalogs.Rows.Clear();
            igCatalogs.Cols.Clear();
            igCatalogs.Header.AutoHeightFlags = iGHdrAutoHeightFlags.All;

            igCatalogs.AutoWidthColMode = iGAutoWidthColMode.ColHeader;

            iGCol colCatalog = igCatalogs.Cols.Add(COLKEY_CATALOG, AdministrativeUIresources.Strings.Catalog);
            colCatalog.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            colCatalog.ColHdrStyle.TextFormatFlags |= iGStringFormatFlags.WordWrap;
            colCatalog.MinWidth = 65;
            colCatalog.AllowMoving = true;

            iGCol colPK = igCatalogs.Cols.Add(COLKEY_BRANDPKVERSION, AdministrativeUIresources.Strings.PKVersion);
            colPK.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            colPK.ColHdrStyle.TextFormatFlags |= iGStringFormatFlags.WordWrap;
            colPK.MinWidth = 50;
            colPK.SortType = iGSortType.ByValue;
            colPK.AllowMoving = true;

            iGCol colPublished = igCatalogs.Cols.Add(COLKEY_PUBLISHVERSION, AdministrativeUIresources.Strings.PublishVersion);
            colPublished.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            colPublished.ColHdrStyle.TextFormatFlags |= iGStringFormatFlags.WordWrap;
            colPublished.MinWidth = 50;
            colPublished.SortType = iGSortType.ByValue;
            colPublished.AllowMoving = true;

            igCatalogs.Header.AutoHeight();

            //auto resize columns
            igCatalogs.AutoResizeCols = true;
        }

        /// <summary>
        /// Initializes the Machines/Catalogs grid with columns for Machines, Catalogs, CPFR Version, Download Time, PK Version, and PublishVersion.
        /// </summary>
        private void InitializeMachinesGrid()
        {
            igMachines.Rows.Clear();
            igMachines.Cols.Clear();
            igMachines.Header.AutoHeightFlags = iGHdrAutoHeightFlags.All;

            iGCol col = igMachines.Cols.Add(COLKEY_MACHINE, AdministrativeUIresources.Strings.Machine);
            col.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            col.ColHdrStyle.TextFormatFlags |= iGStringFormatFlags.WordWrap;
            col.MinWidth = 115;
            col.SortType = iGSortType.Custom;
            col.AllowMoving = false;

            iGCol col2 = igMachines.Cols.Add(COLKEY_CATALOG, AdministrativeUIresources.Strings.Catalog);
            col2.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            col2.ColHdrStyle.TextFormatFlags |= iGStringFormatFlags.WordWrap;
            col2.MinWidth = 65;
            col2.SortType = iGSortType.Custom;
            col2.AllowMoving = true;

            iGCol col3 = igMachines.Cols.Add(COLKEY_BRANDPKVERSION, AdministrativeUIresources.Strings.PKVersion);
            col3.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            col3.ColHdrStyle.TextFormatFlags |= iGStringFormatFlags.WordWrap;
            col3.MinWidth = 50;
            col3.SortType = iGSortType.ByValue;
            col3.AllowMoving = true;

            iGCol col4 = igMachines.Cols.Add(COLKEY_PUBLISHVERSION, AdministrativeUIresources.Strings.PublishVersion);
            col4.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            col4.ColHdrStyle.TextFormatFlags |= iGStringFormatFlags.WordWrap;
            col4.MinWidth = 50;
            col4.SortType = iGSortType.ByValue;
            col4.AllowMoving = true;

            iGCol col5 = igMachines.Cols.Add(COLKEY_LASTUPDATE, AdministrativeUIresources.Strings.LastUpdated);
            col5.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            col5.ColHdrStyle.TextFormatFlags |= iGStringFormatFlags.WordWrap;
            col5.MinWidth = 115;
            col5.SortType = iGSortType.ByValue;
            col5.AllowMoving = true;

            iGCol col6 = igMachines.Cols.Add(COLKEY_CPFRVERSION, AdministrativeUIresources.Strings.CPFRVersion);
            col6.ColHdrStyle.TextAlign = iGContentAlignment.MiddleLeft;
            col6.ColHdrStyle.TextFormatFlags |= iGStringFormatFlags.WordWrap;
            col6.MinWidth = 50;
            col6.SortType = iGSortType.ByValue;
            col6.AllowMoving = true;

            igMachines.Header.AutoHeight();

            // Machines form the tree level. With SortByLevels, sorting reorders catalog rows only
            // within their own machine.
            igMachines.TreeCol = col;
            igMachines.SortByLevels = true;
            igMachines.AutoResizeCols = true;
        }

        /// <summary>
        /// Initializes the Client combobox populating with all Clients and storing Client objects for selection by name.
        /// </summary>
        private void IntializeClientComboBox()
        {
            //get ALL clients from data layer -- this is what is shown in the combo box
            List<Clients> allClientsList = new List<Clients>();

            using (DataSet ds = m_oRDASQL.GetAllClients(true, ClientFilter.ReportManagementEnabled, false))
            {
                m_dClients = new Dictionary<Guid, Clients>(ds.Tables[0].Rows.Count);

                foreach (DataRow curRow in ds.Tables[0].Rows)
                {
                    Clients aClient = new Clients();

                    aClient.ClientID = (Guid)curRow["ClientID"];
                    //determine which fields are null and set to empty string instead

                    object tempObj = curRow["ClientName"];
                    if (tempObj != DBNull.Value)
                    {
                        aClient.ClientName = (string)tempObj;
                    }

                    tempObj = curRow["IntegrationID"];
                    if (tempObj != DBNull.Value)
                    {
                        aClient.IntegrationID = (string)tempObj;
                    }

                    tempObj = curRow["IntegrationID2"];
                    if (tempObj != DBNull.Value)
                    {
                        aClient.IntegrationID2 = (string)tempObj;
                    }
                    allClientsList.Add(aClient);
                    // Add throws if the data set returns the same ClientID twice.
                    m_dClients.Add(aClient.ClientID, aClient);
                }
            }

            //add ALL clients to combo box -- user can select the client they wish and then select edit
            foreach (Clients aClient in allClientsList)
            {
                // A null IntegrationID or ClientName concatenates as empty text, giving for
                // example " - Name".
                cbClients.Items.Add(new KeyValuePair<Guid, string>(aClient.ClientID, aClient.IntegrationID + " - " + aClient.ClientName));
            }

            // These settings replace the designer's DisplayMember of ClientName, which
            // KeyValuePair does not have. The combo box shows the Value text.
            cbClients.ValueMember = "Key";
            cbClients.DisplayMember = "Value";
        }

        /// <summary>
        /// Searches for Client defined Catalogs and downloaded Machine information when the search button is clicked.
        /// </summary>
        /// <param name="sender">Sender object for event firing.</param>
        /// <param name="e">Event arguments for event firing</param>
        private void btnSearch_Click(object sender, EventArgs e)
        {
            try
            {
                // The finally block re-enables the button and restores the cursor on every exit,
                // including the early return when no client is selected.
                btnSearch.Enabled = false;
                Cursor.Current = Cursors.WaitCursor;

                if (cbClients.SelectedIndex < 0)
                {
                    MessageBox.Show(string.Format(AdministrativeUIresources.Strings.PleaseSelectAClientBeforeSearching,
                                                  m_sClientStringSingular.ToLower()),
                                                  AdministrativeUIresources.Strings.CatalogManagementTool
                                    );
                    return;
                }

                // Items are KeyValuePair entries built in IntializeClientComboBox, so the key is
                // the ClientID.
                Guid gClientID = ((KeyValuePair<Guid, string>)cbClients.SelectedItem).Key;

                // The order matters. DisplayMachineData reads the catalog grid filled by
                // LoadBrandsForClient, and ShowHideMachineData filters the rows that
                // DisplayMachineData has just added.
                LoadBrandsForClient(gClientID);
                m_dMachineDownloadData = m_oRDASQL.GetMachinePKDownloadInformationFromClient(gClientID);

                DisplayMachineData();
                ShowHideMachineData();
            }
            finally
            {
                btnSearch.Enabled = true;
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Loads the Catalogs/Brands for the Client.
        /// </summary>
        /// <param name="clientID">ClientID to load brands for.</param>
        private void LoadBrandsForClient(Guid clientID)
        {
            igCatalogs.Rows.Clear();

            // Only brands in this list can get a catalog row. For a repeated BrandID, the first
            // display name is kept.
            CPBrandList allBrands = m_oRDASQL.GetAllBrands(true);
            Dictionary<int, string> dBrandIDToDisplayNames = new Dictionary<int, string>();
            foreach (CPBrand oBrand in allBrands)
            {
                if (!dBrandIDToDisplayNames.ContainsKey(oBrand.BrandID))
                {
                    dBrandIDToDisplayNames.Add(oBrand.BrandID, oBrand.DisplayName);
                }
            }

            CPBrandList clientBrands = m_oRDASQL.GetBrandsAndVersionsForClient(clientID);
            // When filtering rules are on, the rows come from the rules for brands the client has.
            // Otherwise the rows come from the client's brands and versions directly. The
            // allowed-version dictionary is rebuilt only on the filtering path.
            if (m_oRDASQL.CatalogVersionFilteringRulesEnabled)
            {
                VersionFilterRuleList vfrlAllInformation = m_oRDASQL.GetBrandVersionFilteringRules(clientID, VersionType.Catalog);
                m_dBrandIDsToAllowedVersions = new Dictionary<int, VersionFilterRuleList>();
                foreach (VersionFilterRule rule in vfrlAllInformation)
                {
                    if (dBrandIDToDisplayNames.ContainsKey(rule.BrandID) &&
                        clientBrands.Any(item => item.BrandID == rule.BrandID))
                    {
                        VersionFilterRuleList vfrlBrandInformation = m_oRDASQL.GetAvailableBrandVersionsByClient(clientID, rule.BrandID, rule.BrandVersion);
                        // The rule's own version is added to the list, so it is always a
                        // candidate. The descending sort puts the newest version first, which
                        // DisplayMachineData relies on when it picks the best filtered fit.
                        vfrlBrandInformation.Add(rule);
                        vfrlBrandInformation.Sort((x, y) => y.BrandVersion.CompareTo(x.BrandVersion));
                        // Each BrandID may appear in only one rule. A repeat makes Add throw.
                        m_dBrandIDsToAllowedVersions.Add(rule.BrandID, vfrlBrandInformation);

                        int row = igCatalogs.Rows.Count;
                        igCatalogs.Rows.Add();

                        int publishedVersion = m_oRDASQL.GetPublishVersion(rule.BrandID, rule.BrandVersion);
                        igCatalogs.Rows[row].Tag = rule.BrandID;
                        igCatalogs.Rows[row].Cells[COLKEY_CATALOG].Value = dBrandIDToDisplayNames[rule.BrandID];
                        igCatalogs.Rows[row].Cells[COLKEY_BRANDPKVERSION].Value = rule.BrandVersion;
                        // A negative published version is shown as NA. DisplayMachineData converts
                        // NA back to -1.
                        igCatalogs.Rows[row].Cells[COLKEY_PUBLISHVERSION].Value = (publishedVersion < 0 ? AdministrativeUIresources.Strings.NA : publishedVersion.ToString());
                    }
                }
            }
            else
            {
                foreach (CPBrand oBrand in clientBrands)
                {

                    if (dBrandIDToDisplayNames.ContainsKey(oBrand.BrandID))
                    {
                        int row = igCatalogs.Rows.Count;
                        igCatalogs.Rows.Add();

                        int publishedVersion = m_oRDASQL.GetPublishVersion(oBrand.BrandID, oBrand.BrandPKVersion);
                        igCatalogs.Rows[row].Tag = oBrand.BrandID;
                        igCatalogs.Rows[row].Cells[COLKEY_CATALOG].Value = dBrandIDToDisplayNames[oBrand.BrandID];
                        igCatalogs.Rows[row].Cells[COLKEY_BRANDPKVERSION].Value = oBrand.BrandPKVersion;
                        igCatalogs.Rows[row].Cells[COLKEY_PUBLISHVERSION].Value = (publishedVersion < 0 ? AdministrativeUIresources.Strings.NA : publishedVersion.ToString());

                    }
                }
            }

            // Catalog rows are sorted by display name after all rows are added.
            igCatalogs.Cols[COLKEY_CATALOG].DoDefaultSort(Keys.LButton, iGSortOrder.Ascending);
            igCatalogs.DoAutoResizeCols();
        }

        /// <summary>
        /// Displays data for Client machines and their downloaded Catalogs.
        /// </summary>
        private void DisplayMachineData()
        {
            // The data is null until the first search has run.
            if (m_dMachineDownloadData == null) return;

            // Resetting to Empty makes the first machine get a parent row, even if its ID equals
            // the last machine of the previous search.
            m_gCurrentMachineID = Guid.Empty;
            igMachines.Rows.Clear();

            Dictionary<int, int> catalogPublishVersion = new Dictionary<int, int>();
            Dictionary<int, int> catalogBrandPKVersion = new Dictionary<int, int>();
            // Rebuilds the client's expected versions from the catalog grid, so
            // LoadBrandsForClient must run first. The row Tag holds the BrandID, and Add throws if
            // two rows share one.
            foreach (iGRow row in igCatalogs.Rows)
            {
                int brandID = (int)row.Tag;

                string sPublishVersion = row.Cells[COLKEY_PUBLISHVERSION].Value.ToString();
                int iPublishVersion;
                // NA in the grid is turned back into -1. This matches the sentinel that
                // LoadBrandsForClient turned into NA.
                if (sPublishVersion == AdministrativeUIresources.Strings.NA)
                {
                    iPublishVersion = -1;
                }
                else
                {
                    iPublishVersion = Convert.ToInt32(sPublishVersion);
                }
                catalogPublishVersion.Add(brandID, iPublishVersion);

                // The PK cell holds the int set by LoadBrandsForClient. It is read back through
                // its string form.
                int iCorrectBrandPKVersion = Convert.ToInt32(row.Cells[COLKEY_BRANDPKVERSION].Value.ToString());
                catalogBrandPKVersion.Add(brandID, iCorrectBrandPKVersion);
            }

            CPBrandList clientBrands = m_oRDASQL.GetAllBrands(true);
            clientBrands.SortByDisplayName();

            m_dBrandIDsToBrandNames = new Dictionary<int, string>();
            // Trims the sorted brand list to the catalogs shown in the client grid. The i--
            // revisits the same index after RemoveAt shifts the next item into it. After this step
            // every remaining BrandID is a key of both version dictionaries, so the lookups below
            // cannot miss. The display-name sort fixes the order of catalog rows under each
            // machine.
            for (int i = 0; i < clientBrands.Count; i++)
            {
                if (catalogPublishVersion.ContainsKey(clientBrands[i].BrandID))
                {
                    m_dBrandIDsToBrandNames.Add(clientBrands[i].BrandID, clientBrands[i].DisplayName);
                }
                else
                {
                    clientBrands.RemoveAt(i);
                    i--;
                }
            }

            foreach (KeyValuePair<Guid, MachineDownloadInformation> kvp in m_dMachineDownloadData)
            {
                MachineDownloadInformation mdiValue = kvp.Value;

                // A machine gets one row per client catalog, so a machine with no matching
                // catalogs adds no rows and does not appear. All rows for one machine are added in
                // sequence, which lets AddDownloadLogToGrid start a new parent row only when the
                // MachineID changes.
                foreach (CPBrand oBrand in clientBrands)
                {
                    int iCorrectBrandPKVersion = catalogBrandPKVersion[oBrand.BrandID];
                    int iCorrectPublishVersion = catalogPublishVersion[oBrand.BrandID];

                    if (mdiValue.BrandsToDownloads.ContainsKey(oBrand.BrandID))
                    {
                        // Keeps only downloads at or below the client's PK version. For example,
                        // with a client PK of 12 and downloads of 9, 11 and 14, the 14 is dropped
                        // and 9 and 11 remain as candidates.
                        var downloadedCorrectBrandPKInfos = from x in mdiValue.BrandsToDownloads[oBrand.BrandID]
                                                            where (x.BrandPKVersion <= iCorrectBrandPKVersion)
                                                            select x;

                        if (downloadedCorrectBrandPKInfos.Any()) // at least one downloaded Catalog PK matches or is less than the client specified Catalog PK
                        {
                            // Check for the "correct" PK entry as defined by the Client
                            var clientCorrectDownloaded = from x in downloadedCorrectBrandPKInfos
                                                          where (x.BrandPKVersion == iCorrectBrandPKVersion)
                                                          select x;

                            if (clientCorrectDownloaded.Any())
                            {
                                // Add Log: 1) has client correct PK; WE'RE GOOD
                                AddDownloadLogToGrid(clientCorrectDownloaded.First(), mdiValue, false);
                            }
                            else // 2a) or fiter on client catalog filtered PKs if applicable either way, so we can determine WE"RE GOOD or INCONSISTENT
                            {
                                if (m_oRDASQL.CatalogVersionFilteringRulesEnabled)
                                {
                                    // This dictionary has an entry for every catalog row only when
                                    // filtering rules were on during LoadBrandsForClient.
                                    VersionFilterRuleList vRuleList = m_dBrandIDsToAllowedVersions[oBrand.BrandID];
                                    // Walks the allowed versions newest first, because the list
                                    // was sorted descending when it was loaded. The first allowed
                                    // version the machine downloaded is used. With allowed
                                    // versions 12, 10 and 9 and candidates 9 and 11, the row shows
                                    // 9, since 11 is not an allowed version.
                                    AutoloaderDownloadInformation bestFilteredPKFit = null;
                                    foreach (VersionFilterRule oRule in vRuleList)
                                    {
                                        if (downloadedCorrectBrandPKInfos.Where(x => x.BrandPKVersion == oRule.BrandVersion).Any()) // the catalog version filtering rule is an allowed (downloaded) catalog version
                                        {
                                            bestFilteredPKFit = downloadedCorrectBrandPKInfos.Where(x => x.BrandPKVersion == oRule.BrandVersion).First();
                                            break;
                                        }
                                    }

                                    if (bestFilteredPKFit != null)
                                    {
                                        // The row is inconsistent when its publish version differs
                                        // from the client's. When the client's published version
                                        // is NA (-1), any real publish version counts as
                                        // inconsistent.
                                        AddDownloadLogToGrid(bestFilteredPKFit, mdiValue, (bestFilteredPKFit.PublishVersion != iCorrectPublishVersion));
                                    }
                                    else
                                    {
                                        // None of the allowed versions was downloaded. A
                                        // placeholder row with NA values is shown and marked
                                        // inconsistent.
                                        bestFilteredPKFit = new AutoloaderDownloadInformation();
                                        bestFilteredPKFit.BrandID = oBrand.BrandID;
                                        bestFilteredPKFit.BrandPKVersion = -1;
                                        bestFilteredPKFit.CPFRVersion = -1;
                                        bestFilteredPKFit.PublishVersion = -1;

                                        AddDownloadLogToGrid(bestFilteredPKFit, mdiValue, true);
                                    }
                                }
                                else //3) else there is no filter, get the max downloaded catalog version and check for consistency
                                {
                                    // Takes the highest candidate PK, which is 11 in the example
                                    // of 9 and 11. Aggregate has no seed, but the Any check above
                                    // ensures the sequence is never empty here.
                                    AutoloaderDownloadInformation maxDownloaded = downloadedCorrectBrandPKInfos.Aggregate((max, cur) => cur.BrandPKVersion > max.BrandPKVersion ? cur : max);
                                    AddDownloadLogToGrid(maxDownloaded, mdiValue, (maxDownloaded.PublishVersion != iCorrectPublishVersion));
                                }
                            }
                        }
                        else // no downloaded Catalog PK that matches or is less than the client specified Catalog PK -- INCONSISTENT
                        {
                            // Every download is newer than the client's PK version. A placeholder
                            // NA row is marked inconsistent.
                            AutoloaderDownloadInformation alNone = new AutoloaderDownloadInformation();
                            alNone.BrandID = oBrand.BrandID;
                            alNone.BrandPKVersion = -1;
                            alNone.CPFRVersion = -1;
                            alNone.PublishVersion = -1;

                            AddDownloadLogToGrid(alNone, mdiValue, true);
                        }
                    }
                    else // 0) THEY HAVE DOWNLOADED SOMETHING BUT NOT THIS CLIENT SPECIFIED CATALOG -- INCONSISTENT
                    {
                        // The machine has downloads, but none for this catalog. A placeholder NA
                        // row is marked inconsistent.
                        AutoloaderDownloadInformation alNone = new AutoloaderDownloadInformation();
                        alNone.BrandID = oBrand.BrandID;
                        alNone.BrandPKVersion = -1;
                        alNone.CPFRVersion = -1;
                        alNone.PublishVersion = -1;

                        AddDownloadLogToGrid(alNone, mdiValue, true);
                    }
                } // END foreach (CPBrand oBrand in clientBrands)
            } // END foreach (KeyValuePair<Guid, MachineDownloadInformation> kvp in m_dMachineDownloadData)

            // With SortByLevels on, this sort orders catalogs within each machine and keeps them
            // under their parent row.
            igMachines.Cols[COLKEY_CATALOG].DoDefaultSort(Keys.None, iGSortOrder.Ascending); // Datatable data pull is index by MachineID so sort secondary by Brand name
            igMachines.Cols[COLKEY_LASTUPDATE].AutoWidth();
        }

        /// <summary>
        /// Adds a grid row for a Catalog and its update/download information for a specific Machine. We differentiate here between Machine parent rows and Catalog child rows.
        /// </summary>
        /// <param name="downloadInfo">Download information for the specific Catalog.</param>
        /// <param name="machineInfo">Machine informaion.</param>
        /// <param name="isInconsitent">Whether the Catalog Version used is consistent with the Client defined Catalog Version. Tags rows that can be filtered out when the inconsitent filter is used.</param>
        private void AddDownloadLogToGrid(AutoloaderDownloadInformation downloadInfo, MachineDownloadInformation machineInfo, bool isInconsitent)
        {
            int row = igMachines.Rows.Count;
            igMachines.Rows.Add();

            // A parent row is added only when the machine changes. Parent rows carry a Guid Tag
            // and child rows carry a bool Tag, and ShowHideMachineData tells them apart by these
            // tag types.
            if (machineInfo.MachineID != m_gCurrentMachineID)
            {
                m_gCurrentMachineID = machineInfo.MachineID;
                igMachines.Rows[row].Tag = m_gCurrentMachineID;
                igMachines.Rows[row].Cells[COLKEY_MACHINE].Value = machineInfo.MachineName;
                igMachines.Rows[row].Cells[COLKEY_LASTUPDATE].Value = machineInfo.AutoloaderLastStarted.ToShortDateString() + " " + machineInfo.AutoloaderLastStarted.ToShortTimeString();
                igMachines.Rows[row].TreeButton = iGTreeButtonState.Visible | iGTreeButtonState.Collapsed;
                foreach (iGCell cell in igMachines.Rows[row].Cells)
                {
                    cell.BackColor = System.Drawing.Color.LightGray;
                }
                // The catalog for this call goes on a second, new row below the parent.
                row++;

                igMachines.Rows.Add();
            }

            // This fallback text is used when the BrandID has no display name.
            string displayName = "NOT FOUND";
            if (m_dBrandIDsToBrandNames.ContainsKey(downloadInfo.BrandID))
            {
                displayName = m_dBrandIDsToBrandNames[downloadInfo.BrandID];
            }
            igMachines.Rows[row].Tag = isInconsitent;
            // Row 0 is always the first parent row, so every catalog row sits one level below the
            // machine rows.
            igMachines.Rows[row].Level = igMachines.Rows[0].Level + 1;
            igMachines.Rows[row].Cells[COLKEY_CATALOG].Value = displayName;
            igMachines.Rows[row].Cells[COLKEY_BRANDPKVERSION].Value = (downloadInfo.BrandPKVersion < 0 ? AdministrativeUIresources.Strings.NA : downloadInfo.BrandPKVersion.ToString()); ;
            igMachines.Rows[row].Cells[COLKEY_PUBLISHVERSION].Value = (downloadInfo.PublishVersion < 0 ? AdministrativeUIresources.Strings.NA : downloadInfo.PublishVersion.ToString()); ;
            igMachines.Rows[row].Cells[COLKEY_CPFRVERSION].Value = (downloadInfo.CPFRVersion < 0 ? AdministrativeUIresources.Strings.NA : downloadInfo.CPFRVersion.ToString());
        }

        /// <summary>
        /// Shows or hide machine/catalog download data dependent on the status of the inconsistent filter.
        /// </summary>
        private void ShowHideMachineData()
        {
            if (cbInconsitentFilter.Checked)
            {
                bool bHasInconsistentVersion = false;

                // A machine is judged only when the loop reaches the next parent row. The previous
                // machine's parent is then hidden if none of its catalog rows was inconsistent,
                // and the flag is reset for the next machine. At index 0 there is no earlier
                // machine to judge.
                for (int i = 0; i < igMachines.Rows.Count; i++)
                {
                    iGRow curRow = igMachines.Rows[i];

                    if (curRow.Tag is bool)
                    {
                        if ((bool)curRow.Tag)
                        {
                            curRow.Visible = true;
                            bHasInconsistentVersion = true;
                        }
                        else
                        {
                            curRow.Visible = false;
                        }
                    }
                    else if (i > 0)
                    {
                        if (!bHasInconsistentVersion)
                        {
                            for (int j = i - 1; j >= 0; j--)
                            {
                                if (igMachines.Rows[j].Tag is Guid)
                                {
                                    igMachines.Rows[j].Visible = false;
                                    break;
                                }
                            }
                        }
                        bHasInconsistentVersion = false;
                    }
                }

                //THE FIRST MACHINE NOT SHOWN IF INCONSISTENT
                if (!bHasInconsistentVersion)
                {
                    for (int i = igMachines.Rows.Count - 1 ; i >= 0; i--)
                    {
                        if (igMachines.Rows[i].Tag is Guid)
                        {
                            igMachines.Rows[i].Visible = false;
                            break;
                        }
                    }
                }
            }
            else
            {
                // With the filter off, every row is shown again, including parent rows hidden by
                // an earlier filtered pass.
                foreach (iGRow curRow in igMachines.Rows)
                {
                    curRow.Visible = true;
                }
            }
        }

        /// <summary>
        /// Handles how machines and catalogs are either shown or hidden.
        /// </summary>
        /// <param name="sender">Sender object for event firing.</param>
        /// <param name="e">Event arguments for event firing.</param>
        private void cbInconsitentFilter_CheckedChanged(object sender, EventArgs e)
        {
            // Without a selected client there are no rows to filter.
            if (cbClients.SelectedIndex >= 0)
            {
                ShowHideMachineData();
            }
        }

        /// <summary>
        /// Hanldes the Client combobox dropdown on key down event.
        /// </summary>
        /// <param name="sender">Sender object for event firing.</param>
        /// <param name="e">Event arguments for event firing.</param>
        private void cbClients_KeyDown(object sender, KeyEventArgs e)
        {
            // Any key press closes the dropdown list, so typed text goes to the SuggestAppend
            // autocompletion set in the designer.
            cbClients.DroppedDown = false;
        }

        /// <summary>
        /// Clears out the control if a new client is selected.
        /// </summary>
        /// <param name="sender">Sender object for event firing.</param>
        /// <param name="e">Event arguments for event firing.</param>
        private void cbClients_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Both grids are cleared so that results of the previous client are not shown under a
            // new selection. A new search is needed to fill them again.
            igCatalogs.Rows.Clear();
            igMachines.Rows.Clear();
        }

        /// <summary>
        /// Handles Machine/Catalog grid expanding all Machines.
        /// </summary>
        /// <param name="sender">Sender object for event firing.</param>
        /// <param name="e">Event arguments for event firing.</param>
        private void tsbExpandAll_Click(Object sender, EventArgs e)
        {
            igMachines.Rows.ExpandAll();
        }

        /// <summary>
        /// Handles Machine/Catalog grid collapsing all Machines.
        /// </summary>
        /// <param name="sender">Sender object for event firing.</param>
        /// <param name="e">Event arguments for event firing.</param>
        private void tsbCollapseAll_Click(Object sender, EventArgs e)
        {
            igMachines.Rows.CollapseAll();
        }
    }
}
