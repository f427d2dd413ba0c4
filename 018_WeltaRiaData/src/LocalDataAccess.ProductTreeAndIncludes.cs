using System;
using System.IO;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using System.Data.SQLite;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRia.Data
{
    public partial class LocalDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
    {
#region OBSOLUTE CODE

        public ArrayList GetWindowSetNumberWide(int WindowSetID)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowSetNumberWide");

                DataSet ds;
                ArrayList increments = new ArrayList();

                string sql = "select NumberWide.numberwide FROM NumberWide INNER JOIN WindowSets ON NumberWide.WindowSetID = WindowSets.WindowSetID where windowsets.windowsetid = " + WindowSetID.ToString();

                // Query
                using (DbCommand command = DBFactory.GetCommand(m_ProviderType, sql, pplusConn))
                {
                    command.CommandType = CommandType.Text;
                    using (DbDataAdapter adapter = DBFactory.GetDataAdapter(m_ProviderType, command))
                    {
                        ds = new DataSet();
                        adapter.Fill(ds);

                        // Each NumberWide row is converted to an int. No rows yields an empty
                        // list.
                        if (ds.Tables[0].Rows.Count > 0)
                        {
                            // Loop through returned rows and populate arraylist
                            foreach (DataRow dr in ds.Tables[0].Rows)
                                increments.Add(Convert.ToInt32(dr["NumberWide"]));
                        }
                    }
                }

                return increments;
            }
        }


#endregion


        public List<string> LoadMarketingTextForNode(int nodeID, InTreeTypes nodeType)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "LoadMarketingTextForNode");

                //if we are running sqlserver or sql ce; load the data off of the cache.
                List <string> mkText =DataAccessStatic.LoadMarketingTextForTreeNode(nodeID, nodeType, new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn),
                        m_eCurrentSchemaVersion, 
                       m_oAppConfig.EnableMarketingText,
                        m_bEnableTranslator, m_oTranslator, m_oCache, m_oCacheSettings);

                DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);

                return mkText;
            }
        }


        public ArrayList BuildProductTree(bool loadWindowsetsIntoTree, int tokenID)
        {
            return BuildProductTreeList(loadWindowsetsIntoTree, tokenID).ToArrayList();
        }
        /// <summary>
        /// builds the product tree list optionally setting it to prune empty branches
        /// </summary>
        /// <remarks>
        /// 	when a non-null, non-empty filteredWindowSetIDs list is included, the products in the tree
        /// will be restricted to the set enumerated in the list.
        /// </remarks>
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, bool pruneTreeNodesWithoutWindowsets, List<int> restrictToWindowSetIDs)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "BuildProductTreeList");

                // how much overhead is incurred by this method?
                HashSet<int> useableWindowSetsCache = (restrictToWindowSetIDs != null ? new HashSet<int>(restrictToWindowSetIDs) : null);
                // The lock allows only one tree build at a time per instance, since the shared
                // filtered-window-set cache is passed by ref.
                TreeNodeList retVal = DataAccessStatic.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, pruneTreeNodesWithoutWindowsets,
                    sSecurityXML, new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn), m_ProviderType, m_eCurrentSchemaVersion,
                    m_oAppConfig, this.UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups,
                    oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator,
                    useableWindowSetsCache, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules,
                    m_oCache, m_oCacheSettings);

                DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);

                return retVal;
            } // end lock on loader object so only one build process can occur at once
        }
        /// <summary>
        /// builds the product tree optionally setting it to prune empty branches
        /// </summary>
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, bool pruneTreeNodesWithoutWindowsets)
        {
            return this.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, pruneTreeNodesWithoutWindowsets, null);
        }
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID)
        {
            return this.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, false, null);
        }


        /// <summary>
        /// Produces a filtered version of a product tree based on a given window set and <see cref="CustomLocation"/>
        /// </summary>
        /// <param name="wsid">ID of window set to build upper/lower windowset filtered tree upon.</param>
        /// <param name="loadWindowsetsIntoTree">When true, window set leaf objects will be added to the tree</param>
        /// <param name="location">Upper or Lower Inclusions</param>
        /// <param name="opp">Opposite custom inclusions filter.  Instead of searching in WindowSetID, will search in WindowSetIncluded</param>
        /// <param name="tokenID">Token ID to inject into leaf nodes</param>
        /// <returns></returns>
        public ArrayList BuildProductTree(int wsid, bool loadWindowsetsIntoTree, CustomLocation location, bool opp, int tokenID)
        {
            return this.BuildProductTreeList(wsid, loadWindowsetsIntoTree, location, opp, tokenID).ToArrayList();
        }
        /// <summary>
        /// Produces a filtered version of a product tree based on a given window set and <see cref="CustomLocation"/>
        /// </summary>
        /// <param name="wsid">ID of window set to build upper/lower windowset filtered tree upon.</param>
        /// <param name="loadWindowsetsIntoTree">When true, window set leaf objects will be added to the tree</param>
        /// <param name="location">Upper or Lower Inclusions</param>
        /// <param name="opp">Opposite custom inclusions filter.  Instead of searching in WindowSetID, will search in WindowSetIncluded</param>
        /// <param name="tokenID">Token ID to inject into leaf nodes</param>
        /// <returns></returns>
        public TreeNodeList BuildProductTreeList(int wsid, bool loadWindowsetsIntoTree, CustomLocation location, bool opp, int tokenID)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "BuildProductTreeList");

                // 1. Retrieve "inclusions" for window by using the WSID.  It is important to note that at this
                //    point, the inclusions retrieved from the database are window sets that ALL of the 
                //    upper/lower window sets EXISTED at the time of the inclusion save.  Since it is possible
                //    some window sets were since deleted, we will only retain inclusions that still exist.
                //	  NOTE: Inclusions may be cached here.  If the cache is deleted, or something else changes,
                //		the cache must be flushed.
                HashSet<int> inclusions = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(wsid, location, opp),
                    new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn), m_oCache, m_oCacheSettings);

                // 2. Build a product tree from the list of inclusions
                TreeNodeList retVal = DataAccessStatic.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, true,
                    sSecurityXML, new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn), m_ProviderType, m_eCurrentSchemaVersion,
                    m_oAppConfig, this.UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups,
                    oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator,
                    inclusions, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules,
                    m_oCache, m_oCacheSettings);

                DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);

                return retVal;
            } // end lock on loader object so only one build process can occur at once
        }

        /// <summary>
        /// Produces a filtered version of a product tree based on the active stacking filters
        /// </summary>
        /// <param name="tokenID"></param>
        /// <param name="filters"></param>
        /// <param name="loadWindowsetsIntoTree">When true, window set leaf objects will be added to the tree</param>
        /// <returns></returns>
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, StackingInclusionFilterList filters)
        {
            return this.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, filters, false);
        }
        /// <summary>
        /// Produces a filtered version of a product tree based on the active stacking filters
        /// </summary>
        /// <param name="tokenID"></param>
        /// <param name="filters"></param>
        /// <param name="loadWindowsetsIntoTree">When true, window set leaf objects will be added to the tree</param>
        /// <returns></returns>
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, StackingInclusionFilterList filters, bool pruneTreeNodesWithoutWindowsets)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "BuildProductTreeList");

                // 1. Retrieve "inclusions" for window by using the WSIDs of the filters.  It is important to note that at this
                //    point, the inclusions retrieved from the database are window sets that ALL of the 
                //    upper/lower window sets EXISTED at the time of the inclusion save.  Since it is possible
                //    some window sets were since deleted, we will only retain inclusions that still exist.
                //	  NOTE: Inclusions may be cached here.  If the cache is deleted, or something else changes,
                //		the cache must be flushed.
                HashSet<int> inclusions = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(filters),
                    new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn), m_oCache, m_oCacheSettings);
                // A non-null result means filters were applied, so pruning is forced on. Without
                // this, branches holding no included window set would remain in the filtered tree.
                if (inclusions != null)
                    pruneTreeNodesWithoutWindowsets = true;

                // 2. Build a product tree from the list of inclusions
                TreeNodeList retVal = DataAccessStatic.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, pruneTreeNodesWithoutWindowsets,
                    sSecurityXML, new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn), m_ProviderType, m_eCurrentSchemaVersion,
                    m_oAppConfig, this.UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups, oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID,
                    m_bEnableTranslator, m_oTranslator, inclusions, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_oCache, m_oCacheSettings);

                DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);

                return retVal;
            } // end lock on loader object so only one build process can occur at once
        }

        /// <summary>
        /// Produces a filtered version of a product tree based on a given window set
        /// </summary>
        /// <param name="wsid">ID of window set to build upper/lower windowset filtered tree upon.</param>
        /// <param name="loadWindowsetsIntoTree">When true, window set leaf objects will be added to the tree</param>
        /// <param name="tokenID">Token ID to inject into leaf nodes</param>
        /// <returns></returns>
        public ArrayList BuildProductTree(int wsid, bool loadWindowsetsIntoTree, int tokenID)
        {
            return BuildProductTreeList(wsid, loadWindowsetsIntoTree, tokenID).ToArrayList();
        }
        /// <summary>
        /// Produces a filtered version of a product tree based on a given window set
        /// </summary>
        /// <param name="wsid">ID of window set to build upper/lower windowset filtered tree upon.</param>
        /// <param name="loadWindowsetsIntoTree">When true, window set leaf objects will be added to the tree</param>
        /// <param name="tokenID">Token ID to inject into leaf nodes</param>
        /// <returns></returns>
        public TreeNodeList BuildProductTreeList(int wsid, bool loadWindowsetsIntoTree, int tokenID)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "BuildProductTreeList");

                // 1. Retrieve "inclusions" for window by using the WSID.  It is important to note that at this
                //    point, the inclusions retrieved from the database are window sets that ALL of the 
                //    upper/lower window sets EXISTED at the time of the inclusion save.  Since it is possible
                //    some window sets were since deleted, we will only retain inclusions that still exist.
                //	  NOTE: Inclusions may be cached here.  If the cache is deleted, or something else changes,
                //		the cache must be flushed.
                HashSet<int> inclusions = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(wsid), new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn), m_oCache, m_oCacheSettings);

                // 2. Build a product tree from the list of inclusions
                TreeNodeList retVal = DataAccessStatic.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, true, sSecurityXML,
                    new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn), m_ProviderType, m_eCurrentSchemaVersion, m_oAppConfig,
                    this.UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups,
                    oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator,
                    inclusions, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, 
                    m_oCache, m_oCacheSettings);

                DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);

                return retVal;
            } // end lock on loader object so only one build process can occur at once
        }
        /// <summary>
        /// builds the root product tree node
        /// </summary>
        /// <param name="tokenID"></param>
        /// <returns></returns>
        public ArrayList BuildProductTree(int tokenID)
        {
            return BuildProductTree(false, tokenID);

        }
        /// <summary>
        /// returns the ID of the PK library with the given name
        /// </summary>
        /// <param name="Name">the PK Name</param>
        /// <returns></returns>
        public int GetPKLibraryID(String Name)
        {
            // A name with no match returns 0.
            Int32 pkid = 0;

            string sLibraryGetID =
            @"select ID from PKlibrary where name = @Name";
            using (DbCommand libraryIdCommand = DBFactory.GetCommand(m_ProviderType, sLibraryGetID, pplusConn))
            {
                libraryIdCommand.CommandType = CommandType.Text;

                // The name is passed as a Unicode parameter sized to 64 characters.
                DBFactory.AddParameterUnicodeString(libraryIdCommand, "@Name", Name, 64, false);
                using (DbDataReader reader = libraryIdCommand.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        pkid = reader.GetInt32(0);
                    }
                }
            }
            return pkid;
        }


        /*
         * INCLUSIONS
         * ==========
         */



        /// <summary>
        /// builds the product tree filtered by the inclusions of the given window set
        /// </summary>
        public ArrayList BuildProductTree(int WSID, int TokenID)
        {
            return BuildProductTree(WSID, false, TokenID);
        }

        /// <summary>
        /// gets an arraylist of window set ids from the database that are listed in the
        /// inclusions of the specified window set.
        /// </summary>
        /// <param name="wsid">windowsetid base upon which the lists will be generated.</param>
        /// <returns>The list of wsids of window sets that are included in wsid.</returns>
        public ArrayList GetIncludes(int wsid)
        {
            DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "GetIncludes");

            ArrayList incls = new ArrayList();
            foreach (int inclusion in DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(wsid), new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn), m_oCache, m_oCacheSettings))
                incls.Add(inclusion);

            DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);

            return incls;
        }

        /// <summary>
        /// Returns the union of a list of inclusions from each filter in the filter list
        /// </summary>
        /// <param name="filters"></param>
        /// <returns></returns>
        public List<int> GetIncludes(StackingInclusionFilterList filters)
        {
            DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "GetIncludes");

            List<int> incls = new List<int>();
            HashSet<int> inclusions = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(filters), new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn), m_oCache, m_oCacheSettings);
            if (inclusions != null)
            {
                foreach (int inclusion in inclusions)
                    incls.Add(inclusion);
            }

            DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);

            return incls;
        }

        #region helper methods for GetIncludes
        private string GetInclusionsQuery(int lowerWSID)
        {
            return "select WindowSetIncluded from Inclusions where windowsetid = " + lowerWSID;
        }
        private string GetInclusionsQuery(int wsid, WeltaRia.CustomLocation location, bool opp)
        {
            // Custom rows stored as Both qualify for either location, so the condition accepts
            // both values.
            if (opp)
                return "select WindowSetID from CustomInclusions where WindowSetIncluded = " + wsid + " and (location = " + Convert.ToInt32(location) + " or location = " + (int)(CustomLocation.Both) + ")";
            else
                return "select WindowSetIncluded from CustomInclusions where windowsetid = " + wsid + " and (location = " + Convert.ToInt32(location) + " or location = " + (int)(CustomLocation.Both) + ")";
        }

        private string GetInclusionsQuery(StackingInclusionFilterList filters)
        {
            // A null or empty filter list yields a null query. Callers treat the null inclusions
            // that come back as "no filter": the stacked tree overload then leaves pruning as the
            // caller asked, and GetIncludes returns an empty list.
            if (filters == null || filters.Count == 0)
                return null;

            // 1. Construct queries for each filter
            List<string> queries = new List<string>(filters.Count);
            foreach (StackingInclusionFilter filter in filters)
            {
                string query;
                // Upper reads the window sets included by the existing one. Lower reverses the
                // direction and matches the existing ID against WindowSetIncluded. Custom rows are
                // accepted when their location is the side's location or Both.
                if (filter.Side == MullingSides.Upper)
                {
                    if (filter.UseStandardInclusionsTable)
                        query = "select WindowSetIncluded as WSID from Inclusions where WindowSetID = " + filter.ExistingWSID;
                    else
                        query = "select WindowSetIncluded as WSID from CustomInclusions where (location = " + Convert.ToInt32(CustomLocation.Top) + " or location = " + (int)(CustomLocation.Both) + ") and WindowSetID = " + filter.ExistingWSID;
                }
                else if (filter.Side == MullingSides.Lower)
                {
                    if (filter.UseStandardInclusionsTable)
                        query = "select WindowSetID as WSID from Inclusions where WindowSetIncluded = " + filter.ExistingWSID;
                    else
                        query = "select WindowSetID as WSID from CustomInclusions where (location = " + Convert.ToInt32(CustomLocation.Top) + " or location = " + (int)(CustomLocation.Both) + ") and WindowSetIncluded = " + filter.ExistingWSID;
                }
                else
                    query = "select WindowSetIncluded as WSID from CustomInclusions where (location = " + Convert.ToInt32(CustomLocation.Side) + " or location = " + (int)(CustomLocation.Both) + ") and WindowSetID = " + filter.ExistingWSID;

                queries.Add(query);
            }

            if (queries.Count == 0)
                return null;
            // A single filter needs no join and runs as is, still returning its WSID alias.
            if (queries.Count == 1)
                return queries[0];

            // 2. Join the queries using INNER JOINs
            string firstTable = "t0";
            // With two or more filters, each per-filter query becomes a derived table and they are
            // INNER JOINed on WSID, so only window sets returned by every filter survive, which is
            // an intersection rather than a union. Every subquery aliases its ID column as WSID so
            // the joins and the final select can name it the same way.
            StringBuilder tables = new StringBuilder("(" + queries[0] + ") AS " + firstTable);

            // Each pass prepends one opening parenthesis and appends a closing one, nesting the
            // joins in the form the OLE DB Jet provider expects for more than one join. For three
            // filters the result is "((q0) AS t0 INNER JOIN (q1) AS inc1 ON t0.WSID = inc1.WSID)
            // INNER JOIN (q2) AS inc2 ON t0.WSID = inc2.WSID)" wrapped in one more opening
            // parenthesis. Every join compares against t0, so the join order does not change the
            // result.
            for (int i = 1; i < queries.Count; i++)
            {
                // Insert wrapping parenthesis.
                tables.Insert(0, '(');

                string table = "inc" + i.ToString();

                tables.Append(" INNER JOIN (");
                tables.Append(queries[i]);
                tables.Append(") AS ");
                tables.Append(table);
                tables.Append(" ON ");
                tables.Append(firstTable);
                tables.Append(".WSID = ");
                tables.Append(table);
                tables.Append(".WSID)");
            }
            return "SELECT " + firstTable + ".WSID FROM " + tables.ToString();
        }
        #endregion

        /*
         * CHECKS
         * ======
         */


        /// <summary>
        /// throws a file not found exception if it's not accessible
        /// </summary>
        private void VerifyDataBase(string sDataBasePath)
        {
            if (!File.Exists(sDataBasePath))
                throw new FileNotFoundException("Database " + sDataBasePath + " is missing");
        }


        /// <summary>
        /// Tries to Load the DimensionIDs.  If it fails, then we cannot use DBDriven Dims.
        /// </summary>
        public bool CannotUseDBDriven()
        {
            bool breturn = true;

            // The check needs only one row, so the row limit is written in each provider's
            // dialect: TOP for SQL Server and LIMIT for SQLite. Other providers get no limit.
            string sql = "SELECT ";
            if (m_ProviderType == DataProviderType.SqlServer)
                sql += "TOP 1 ";
            sql += "DimensionID From Dimensions";

            if (m_ProviderType == DataProviderType.SQLite)
                sql += " LIMIT 1";

            using (DbCommand tcommand = DBFactory.GetCommand(m_ProviderType, sql, pplusConn))
            {
                // Any OLE DB or SQLite error, such as a missing Dimensions table, is taken to mean
                // database-driven dimensions are unavailable. Other exception types still
                // propagate.
                try
                {
                    tcommand.ExecuteScalar();
                    breturn = false;
                }
                catch (OleDbException)
				{
					breturn = true;
				}
                catch (SQLiteException)
                {
                    breturn = true;
                }
            }

            return breturn;
        }



        /*
         * SECURITY CHANGES
         * =============== 
         */

        public string AppDomainPrivatePath
        {
            get
            {
                lock (m_oLocker)
                {
                    return this.privatepath;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    this.privatepath = value;
                    ZALDETIA.CommonLibrary.PrivateBinPathManager.AddPrivateBinPath(this.privatepath);
                }
            }
        }

        /*
         *		BUILD WINDOW
         *		============
         */


        public object GetWindowSetClass(int WSID, string monikeranddll)
        {
            return DataAccessStatic.GetWindowSetClass(WSID, monikeranddll, this);
        }

        /*
         *		GET DIMENSIONS
         *		==============
         */

        /// <param name="WSID">WindowSet ID</param>
        /// <returns>SystemSettingList</returns>
        private SystemSettingList GetWindowSetSystemSettings(int WSID)
        {
            DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "GetWindowSetSystemSettings");

            SystemSettingList systemSettings = DataAccessStatic.GetWindowSetSystemSettings(WSID, m_eCurrentSchemaVersion, false, pplusConn);

            DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);

            return systemSettings;
        }

        /// <summary>
        ///     loads the dimensions of the window into the window you provide
        /// </summary>
        /// <param name="window">the window to populate with dimensions</param>

        private void LoadWindowDimensions(AWindow window)
        {
            DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "LoadWindowDimensions");

            DimensionList dimensions = new DimensionList();

            string cmdText = @"select WindowDimensions.*, WindowsToDimensions.DefinesStandard ";
            cmdText += "FROM WindowDimensions INNER JOIN WindowsToDimensions ON WindowDimensions.DimensionID = WindowsToDimensions.DimensionID ";
            // Dimensions are read in DimensionOrder, and DefinesStandard comes from the link
            // table, which is why each window's own flag is set after the shared reader load.
            cmdText += "where WindowsToDimensions.WindowID = " + window.WID + " ";
            cmdText += "order by DimensionOrder";

            using (DbCommand tcommand = DBFactory.GetCommand(m_ProviderType, cmdText, pplusConn))
            {
                tcommand.CommandType = CommandType.Text;
                using (DbDataReader dr = tcommand.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        Dimension d = LoadDimensionReader(dr, TranslationTables.WindowDimensions, true);
                        // The flag is true only when the stored value equals 1.
                        d.DefinesStandard = Convert.ToInt32(dr["DefinesStandard"]) == 1;
                        dimensions.Add(d);
                    }
                }
            }

            // Make sure the WSP's for the current version are loaded.
            DataAccessStatic.LoadDimensionAnswers(window.WID, dimensions, TranslationTables.WindowDimensionAnswers, false, pplusConn,
                m_eCurrentSchemaVersion, m_bEnableTranslator, m_oTranslator);

            // The dimension list is assigned only after its answers are loaded, so the window
            // never sees a list missing its answers.
            window.Dimensions = dimensions;

            DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);
        }

        private DimensionList GetWindowSetDimensions(int WSID)
        {
            DimensionList dimensions = new DimensionList();

            string cmdTxt2 = @"select Dimensions.* ";
            cmdTxt2 += "FROM Dimensions INNER JOIN WindowSetsToDimensions as wstd ON Dimensions.DimensionID = wstd.DimensionID ";
            cmdTxt2 += "WHERE wstd.WindowSetID = " + WSID + " ";
            cmdTxt2 += "order by DimensionOrder";

            using (DbCommand tcommand = DBFactory.GetCommand(m_ProviderType, cmdTxt2, pplusConn))
            {
                using (DbDataReader dr = tcommand.ExecuteReader())
                {
                    while (dr.Read())
                        dimensions.Add(LoadDimensionReader(dr, TranslationTables.Dimensions, false));
                }
            }

            // Make sure the WSP's for the current version are loaded.
            DataAccessStatic.LoadDimensionAnswers(WSID, dimensions, TranslationTables.DimensionAnswers, false, pplusConn, m_eCurrentSchemaVersion,
                m_bEnableTranslator, m_oTranslator);
            return dimensions;
        }

        DimensionList IInternalDataAccess.GetWindowGroupDimensions(int WGID)
        {
            DimensionList dimensions = new DimensionList();

            string cmdTxt2 = @"select WindowGroupDimensions.* ";
            cmdTxt2 += "FROM WindowGroupDimensions INNER JOIN WindowGroupsToDimensions as wgtd ON WindowGroupDimensions.DimensionID = wgtd.DimensionID ";
            cmdTxt2 += "WHERE wgtd.WindowGroupID = " + WGID + " ";
            cmdTxt2 += "order by DimensionOrder";

            using (DbCommand tcommand = DBFactory.GetCommand(m_ProviderType, cmdTxt2, pplusConn))
            {
                using (DbDataReader dr = tcommand.ExecuteReader())
                {
                    while (dr.Read())
                        dimensions.Add(LoadDimensionReader(dr, TranslationTables.WindowGroupDimensions, false));
                }
            }

            // Make sure the WSP's for the current version are loaded.
            DataAccessStatic.LoadDimensionAnswers(1, dimensions, TranslationTables.WindowGroupDimensionAnswers, false, pplusConn, m_eCurrentSchemaVersion,
                m_bEnableTranslator, m_oTranslator);
            return dimensions;
        }

        /// <summary>
        /// Load a dimension from the reader.
        /// </summary>
        /// <param name="reader"></param>
        /// <returns></returns>
        private Dimension LoadDimensionReader(IDataReader reader, TranslationTables eTranslationTable, bool LoadRequireAllUnits)
        {
            Dimension d = new Dimension();

            // ID
            d.DimensionID = new Guid(reader["DimensionID"].ToString());

            d.ConvertUOM = Convert.ToBoolean(Convert.ToInt32(reader["uomConvert"]));
            d.DisplayName = DataAccessStatic.Translate(reader["DisplayName"].ToString(), eTranslationTable, d.DimensionID.ToString(), "DisplayName", m_bEnableTranslator, m_oTranslator);
            d.Locked = Convert.ToBoolean(Convert.ToInt32(reader["locked"]));
            d.MeasurementKind = (MeasurementTypes)Convert.ToInt32(reader["MeasurementType"]);
            d.QuestionType = (QuestionTypes)Convert.ToInt32(reader["QuestionType"]);

            if (reader["CommonLogicValue"] != DBNull.Value)
                d.CommonLogicValue = (CommonLogicValues)Convert.ToInt32(reader["CommonLogicValue"]);

            // Each optional column is read only when the schema version is high enough to contain
            // it. Reading it on an older schema would throw for a missing column.
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.IncludeInAttributeDisplay)
            {
                if (reader["IncludeInAttributeDisplay"] != DBNull.Value)
                    d.IncludeInAttributeDisplay = Convert.ToBoolean(reader["IncludeInAttributeDisplay"]);
            }

            if (m_eCurrentSchemaVersion >= DBSchemaVersions.ConsistencyChecks)
            {
                if (reader["ConsistencyCheck"] != DBNull.Value)
                    d.CheckConsistency = Convert.ToBoolean(reader["ConsistencyCheck"]);
                if (reader["ConsistencyCheckLockedForExternal"] != DBNull.Value)
                    d.InconsistencyCheckLocked = Convert.ToBoolean(reader["ConsistencyCheckLockedForExternal"]);
            }

            if (LoadRequireAllUnits && m_eCurrentSchemaVersion >= DBSchemaVersions.HelpImages)
                if (reader["RequireAllUnitsInWindowSetSelected"] != DBNull.Value)
                    d.RequireAllUnitsInWindowSetSelected = Convert.ToBoolean(reader["RequireAllUnitsInWindowSetSelected"]);

            // Older databases may have no BackendName column at all. The catch then falls back to
            // the display name, the same value used when the column is null.
            try
            {
                if (reader["BackendName"] != DBNull.Value)
                    d.BackendName = (string)reader["BackendName"];
                else
                    d.BackendName = reader["DisplayName"].ToString();
            }
            catch // for backwards compatibility
            {
                d.BackendName = reader["DisplayName"].ToString();
            }

            if (m_eCurrentSchemaVersion >= DBSchemaVersions.DimensionStopTypes)
            {
                if (reader["UnansweredStopType"] != DBNull.Value)
                    d.UnansweredStopType = (StopTypeEnum)Convert.ToInt32(reader["UnansweredStopType"]);
            }
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShowAlternateUOM)
            {
                if (reader["ShowAlternateUOM"] != DBNull.Value)
                    d.ShowAlternateUOM = Convert.ToBoolean(reader["ShowAlternateUOM"]);
            }

            // dimension infolinks
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
            {
                DataAccessStatic.AddInfoLinks(d, reader, eTranslationTable, d.DimensionID.ToString(), m_bEnableTranslator, m_oTranslator);
            }


            // The value is read as a double and narrowed to float. It is recorded as answered by
            // the user.
            var value = Convert.ToDouble(reader["DimensionValue"]);
            d.SetValueAndAnsweredBy((float)value, AnsweredBy.User);
            d.Visible = Convert.ToBoolean(Convert.ToInt32(reader["Visible"]));
            d.Order = Convert.ToInt32(reader["DimensionOrder"]);

            return d;
        }

        private void LoadDimensionAnswerRows(Dimension dimension, DataRowCollection Rows)
        {
            foreach (DataRow row in Rows)
            {
                Answer answer = new Answer();
                answer.ID = new Guid(row["AnswerID"].ToString());
                answer.DisplayName = (string)row["DisplayName"];
                if (!row.IsNull("BackendName"))
                    answer.BackendName = (string)row["BackendName"];
                else
                    answer.BackendName = (string)row["DisplayName"];
                // AnswerOrder may be null, in which case the answer keeps its default order.
                if (row["AnswerOrder"] != DBNull.Value) answer.Order = (Convert.ToInt32(row["AnswerOrder"]));
                var value = Convert.ToDouble(row["FloatValue"]);
                answer.FloatValue = (float)value;
                bool isVisible = Convert.ToBoolean(Convert.ToInt32(row["Visible"]));
                answer.Visible = isVisible;
                // The initial visibility is also kept as the default, so a later reset can restore
                // it.
                answer.DefaultVisible = isVisible;

                dimension.Answers.Add(answer);

                if (m_eCurrentSchemaVersion >= DBSchemaVersions.HelpImages)
                {
                    if (row["HelpImage"] != DBNull.Value) answer.HelpImage = (string)row["HelpImage"];
                    if (row["HelpDescription"] != DBNull.Value) answer.HelpDescription = (string)row["HelpDescription"];
                }
            }
        }



        /// <summary>
        /// 	gets the string that should be used when printing the current window set object for
        /// the specified WindowSetId from the database
        /// </summary>
        /// <param name="WindowSetID"></param>
        /// <returns></returns>
        public string GetWindowSetFullName(int WindowSetID)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "GetWindowSetFullName");

                // Localization
                // for this window set get the display name
                string locs = DataAccessStatic.GetWindowSetAltDescription(m_gClientID, WindowSetID, new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn),
                    m_eCurrentSchemaVersion, m_ProviderType, m_oCache, m_oCacheSettings);

                // If translation exists then return it else return display name + column name.
                if (locs != null)
                {
                    return locs;
                }

                // No translation.  Proceed.
                string sql = "select Name from windowsets where windowsetID = @WindowsetID";
                string str = "";
                using (DbCommand command = DBFactory.GetCommand(m_ProviderType, sql, pplusConn))
                {
                    command.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@WindowSetID", WindowSetID.ToString()));
                    command.CommandType = CommandType.Text;

                    using (DbDataReader reader = command.ExecuteReader())
                    {
                        // An unknown ID gives an empty string, not null.
                        if (reader.Read())
                            str = (string)reader["NAME"];
                    }
                }

                DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);

                return str;
            }
        }

        public string GetWindowSetName(int WindowSetID)
        {
            lock (m_oLocker)
            {
                DataAccessTraceHelper.AddDebugTrace(this.m_oAppConfig, LocalDataAccess.m_cTracePrefix, "GetWindowSetName");

                // for this window set get the display name
                string locs = DataAccessStatic.GetWindowSetAltDescription(m_gClientID, WindowSetID, new FENMERO.ParadigmSqlRetry.OnDemandConnection(pplusConn),
                    m_eCurrentSchemaVersion, m_ProviderType, m_oCache, m_oCacheSettings);

                // If translation exists then return it else return display name + column name.
                if (locs != null)
                {
                    return locs;
                }

                // No translation.  Proceed.
                string wsName = "";
                // The DISPNAME column is returned here, while GetWindowSetFullName returns Name.
                string sql = "select DISPNAME, Name from windowsets where windowsetID = " + WindowSetID;
                using (DbCommand command = DBFactory.GetCommand(m_ProviderType, sql, pplusConn))
                {
                    command.CommandType = CommandType.Text;

                    using (DbDataReader reader = command.ExecuteReader())
                    {
                        if (reader.Read())
                            wsName = (string)reader["DISPNAME"];
                    }
                }
                DataAccessTraceHelper.EndDebugTrace(this.m_oAppConfig);

                return wsName;
            }
        }

        /// <summary>
        /// 	gets the WindowSet represented by this id
        /// </summary>
        /// <param name="WSID"></param>
        /// <returns></returns>
        public object GetWindowSet(int WSID)
        {
            return GetWindowSet(WSID, false);
        }
    }
}
