/*
 * Window-set images, product trees and inclusion ID sets are looked up here, and parametric
 * objects are loaded and cached. Most public methods lock m_sLocker and run their work inside
 * m_Retry.ExecuteWithRetry, which supplies the connection. Inside, an inclusions SQL string from
 * one of the GetInclusionsQuery overloads is turned into a HashSet of window-set IDs by
 * DataAccessStatic.RunInclusionsQuery. That set goes to a DataAccessStatic builder together with
 * this instance's security, user, brand, translator and cache state, and m_FilteredWindowSetsCache
 * is passed by ref. GetParametric looks for a parametric first in the PK data cache, then in
 * oParametricCache keyed by the class name's hash code, and only then in the database.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Linq;
using System.Resources;
using System.Security.Cryptography;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ProductGroups;
using WeltaRia.Data.Cache;
using ZALDETIA.User;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace WeltaRia.Data
{
	public partial class RemoteDataAccess: IInternalDataAccess
	{
        #region Implement public methods

        #region public WindowSetImagesList GetWindowSetImages(int treeID, int wsid)

        /// <summary>
        /// Returns the images for treeID, limited to the window sets that wsid includes through the
        /// standard Inclusions table; the lock and retry wrapper match the tree builders so
        /// m_FilteredWindowSetsCache is only passed by ref under m_sLocker.
        /// </summary>
        public WindowSetImagesList GetWindowSetImages(int treeID, int wsid)
        {
            lock (m_sLocker)
            {
                return m_Retry.ExecuteWithRetry (pplusConn =>
                            {

                                // The inclusion set is queried on the same retried connection as
                                // the image load, so a retry repeats both steps together.
                                HashSet<int> filteredWindowSetIDs = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(wsid), pplusConn, m_oCache, m_oCacheSettings); ;

                                // The same field arguments are passed here as in the tree
                                // builders, so the image list is filtered by the same security
                                // XML, product groups, brand, centralized filter rules and
                                // translator as the product tree.
                                return DataAccessStatic.GetWindowSetImages(treeID,  filteredWindowSetIDs, true, sSecurityXML, null, pplusConn, m_oAppConfig, UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups, oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator, CurrentSchemaVersion, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_oCache, m_oCacheSettings);
                            });
            }
        }

        #endregion

	#region public WindowSetImagesList GetWindowSetImages(int treeID, int wsid, CustomLocation location, bool opp)
        /// <summary>
        /// Variant of the wsid overload that reads CustomInclusions instead of Inclusions,
        /// restricted to the given location or Both; opp reverses which side of the inclusion wsid
        /// sits on.
        /// </summary>
        public WindowSetImagesList  GetWindowSetImages(int treeID, int wsid, CustomLocation location, bool opp)
        {
            lock (m_sLocker)
            {
                return m_Retry.ExecuteWithRetry (pplusConn =>
                        {

                            // With opp false the set holds window sets that wsid includes; with
                            // opp true it holds window sets that include wsid (see the
                            // location-aware GetInclusionsQuery).
                            HashSet<int> filteredWindowSetIDs = DataAccessStatic.RunInclusionsQuery (GetInclusionsQuery(wsid, location, opp),
                                    pplusConn, m_oCache, m_oCacheSettings);
                            
                            return DataAccessStatic.GetWindowSetImages(treeID, filteredWindowSetIDs, true, sSecurityXML, null, pplusConn, m_oAppConfig, UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups, oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator, CurrentSchemaVersion, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_oCache, m_oCacheSettings);
                        });
            }

        }
	#endregion

        #region public WindowSetImagesList GetWindowSetImages(int treeID, StackingInclusionFilterList filters) 

        /// <summary>
        /// This overload takes the lock on m_sLocker, like the wsid overloads, because it passes
        /// m_FilteredWindowSetsCache by ref.
        /// </summary>
        public WindowSetImagesList GetWindowSetImages(int treeID, StackingInclusionFilterList filters)
        {
            lock (m_sLocker)
            {
                return m_Retry.ExecuteWithRetry(pplusConn =>
                {
                    // The filters are combined into one query whose rows must satisfy every
                    // filter; for a null or empty filter list GetInclusionsQuery returns null, and
                    // that null query is handed to RunInclusionsQuery as is.
                    HashSet<int> filteredWindowSetIDs = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(filters), pplusConn, m_oCache, m_oCacheSettings);
                    return DataAccessStatic.GetWindowSetImages(treeID, filteredWindowSetIDs, true, sSecurityXML, null, pplusConn, m_oAppConfig, UsedProductGroupObjectFilterTypes, m_oProductGroupHelper, ProductGroups, oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator, CurrentSchemaVersion, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_oCache, m_oCacheSettings);
                });
            }
        }

        #endregion

        #region public List<string> LoadMarketingTextForNode(int nodeID, InTreeTypes nodeType)
        
        /// <summary>
        /// Returns the marketing text lines for one tree node, read with the current schema version
        /// and passed through the translator when it is enabled.
        /// </summary>
        public List<string> LoadMarketingTextForNode(int nodeID, InTreeTypes nodeType)
        {
            lock (m_sLocker)
            {
                // Starts as an empty list and is replaced inside the retried delegate, because
                // this ExecuteWithRetry call returns no value and the result has to leave the
                // lambda through the captured local.
                List<string> oRet = new List<string>();
                m_Retry.ExecuteWithRetry (pplusConn =>
                            {
                                // m_oAppConfig.EnableMarketingText is passed through rather than
                                // checked here, so the static loader decides what is returned when
                                // marketing text is off.
                                oRet = DataAccessStatic.LoadMarketingTextForTreeNode(nodeID, nodeType, pplusConn, m_eCurrentSchemaVersion, m_oAppConfig.EnableMarketingText, m_bEnableTranslator, m_oTranslator, m_oCache, m_oCacheSettings);
                            });

                return oRet;
            }
        }
        #endregion

        #region public ArrayList BuildProductTree(bool loadWindowsetsIntoTree, int tokenID)
                
        /// <summary>
        /// ArrayList form of the unfiltered tree: it goes through BuildProductTreeList(bool, int),
        /// so pruning is off and no window-set restriction applies.
        /// </summary>
        public ArrayList BuildProductTree(bool loadWindowsetsIntoTree, int tokenID)
        { 
            return BuildProductTreeList(loadWindowsetsIntoTree, tokenID).ToArrayList();
        }

        #endregion

        #region public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, bool pruneTreeNodesWithoutWindowsets, List<int> restrictToWindowSetIDs)

        /// <summary>
        /// Main unfiltered tree builder: the caller chooses pruning directly, and
        /// restrictToWindowSetIDs, when given, plays the role that the inclusion query result plays
        /// in the other overloads.
        /// </summary>
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, bool pruneTreeNodesWithoutWindowsets, List<int> restrictToWindowSetIDs)
        {
            lock (m_sLocker)
            {
                return m_Retry.ExecuteWithRetry(pplusConn =>
                            {
                                // A null list stays null rather than becoming an empty set, so "no
                                // restriction" and "restrict to nothing" are passed on as
                                // different values; duplicate IDs in the list collapse into one
                                // entry.
                                HashSet<int> filteredWindowSetIDs = restrictToWindowSetIDs == null ? null : new HashSet<int>(restrictToWindowSetIDs);

                                // The fourth argument (null) and the schema version field are
                                // passed in the same positions as in the other tree builders, so
                                // changes to the static signature must be made in all of these
                                // calls.
                                return DataAccessStatic.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, pruneTreeNodesWithoutWindowsets,
                                    sSecurityXML, pplusConn, null, m_eCurrentSchemaVersion, m_oAppConfig, UsedProductGroupObjectFilterTypes,
                                    m_oProductGroupHelper, ProductGroups, 
                                    oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator,
                                    filteredWindowSetIDs,ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_oCache, m_oCacheSettings);
                            });
            }
        }
        #endregion

        #region public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, bool pruneTreeNodesWithoutWindowsets)
        
        /// <summary>
        /// Same as the four-argument overload with no window-set restriction.
        /// </summary>
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, bool pruneTreeNodesWithoutWindowsets)
        {
            return this.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, pruneTreeNodesWithoutWindowsets, null);
        }
        #endregion

        #region public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID)

        /// <summary>
        /// Defaults to no pruning and no restriction, e.g. BuildProductTreeList(true, 5) runs
        /// BuildProductTreeList(true, 5, false, null).
        /// </summary>
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID)
        {
            return this.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, false, null);
        }
        #endregion

        #region public ArrayList BuildProductTree(int wsid, bool loadWindowsetsIntoTree, int tokenID)
        
        /// <summary>
        /// ArrayList form of BuildProductTreeList(wsid, loadWindowsetsIntoTree, tokenID).
        /// </summary>
        public ArrayList BuildProductTree(int wsid, bool loadWindowsetsIntoTree, int tokenID)
        {
            return BuildProductTreeList(wsid, loadWindowsetsIntoTree, tokenID).ToArrayList();
        }
        #endregion

        #region public TreeNodeList BuildProductTreeList(int wsid, bool loadWindowsetsIntoTree, int tokenID)

        /// <summary>
        /// Builds the tree of window sets included by wsid in the standard Inclusions table.
        /// </summary>
        public TreeNodeList BuildProductTreeList(int wsid, bool loadWindowsetsIntoTree, int tokenID)
        {
                lock (m_sLocker)
                {
                    return m_Retry.ExecuteWithRetry(pplusConn =>
                    {

                        HashSet<int> filteredWindowSetIDs = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(wsid), pplusConn, m_oCache, m_oCacheSettings);

                        // Pruning is fixed to true here, so nodes left without window sets after
                        // filtering by wsid's inclusions are dropped; the caller cannot turn this
                        // off.
                        return DataAccessStatic.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, true,
                                sSecurityXML, pplusConn, null, m_eCurrentSchemaVersion, m_oAppConfig, UsedProductGroupObjectFilterTypes,
                                m_oProductGroupHelper, ProductGroups,
                                oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator
                                , filteredWindowSetIDs, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_oCache, m_oCacheSettings);
                    });
                }
        }
        #endregion

        #region public ArrayList BuildProductTree(int wsid, bool loadWindowsetsIntoTree, CustomLocation location, bool opp, int tokenID)
      
        /// <summary>
        /// ArrayList form of the location-aware tree builder.
        /// </summary>
        public ArrayList BuildProductTree(int wsid, bool loadWindowsetsIntoTree, CustomLocation location,
                bool opp, int tokenID)
        {
            return BuildProductTreeList(wsid, loadWindowsetsIntoTree, location, opp, tokenID).ToArrayList();
        }
        #endregion

        #region public TreeNodeList BuildProductTreeList(int wsid, bool loadWindowsetsIntoTree, CustomLocation location, bool opp, int tokenID)

        /// <summary>
        /// Same as the wsid tree builder but driven by CustomInclusions for the given location (or
        /// Both), with opp choosing the direction of the inclusion; pruning is likewise always on.
        /// </summary>
        public TreeNodeList BuildProductTreeList(int wsid, bool loadWindowsetsIntoTree, CustomLocation location, bool opp, int tokenID)
        {
            lock (m_sLocker)
            {
                return m_Retry.ExecuteWithRetry(pplusConn =>
                {

                    HashSet<int> filteredWindowSetIDs = DataAccessStatic.RunInclusionsQuery (GetInclusionsQuery(wsid, location, opp), pplusConn, m_oCache, m_oCacheSettings);

                    return DataAccessStatic.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, true,
                            sSecurityXML, pplusConn, null, m_eCurrentSchemaVersion, m_oAppConfig, UsedProductGroupObjectFilterTypes,
                            m_oProductGroupHelper, ProductGroups,
                            oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator
                            , filteredWindowSetIDs, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_oCache, m_oCacheSettings );
                });
            }

        }
        #endregion

        #region public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, StackingInclusionFilterList filters)
        /// <summary>
        /// Filter-based tree with pruning requested off; the four-argument overload still switches
        /// pruning on whenever the inclusion set is not null.
        /// </summary>
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, StackingInclusionFilterList filters)
        {
            return BuildProductTreeList(loadWindowsetsIntoTree, tokenID, filters, false);
        }

        #endregion

        #region public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, StackingInclusionFilterList filters, bool pruneTreeNodesWithoutWindowsets)

        /// <summary>
        /// pruneTreeNodesWithoutWindowsets is only the caller's choice when the inclusion set comes
        /// back null; any non-null set, even an empty one, forces pruning.
        /// </summary>
        public TreeNodeList BuildProductTreeList(bool loadWindowsetsIntoTree, int tokenID, StackingInclusionFilterList filters, bool pruneTreeNodesWithoutWindowsets)
        {
            lock (m_sLocker)
            {
                return m_Retry.ExecuteWithRetry(pplusConn =>
                {

                    // Get a list of inclusions to use for filtering. If no inclusions are found, filteredWindowSetID will be empty
                    HashSet<int> filteredWindowSetIDs = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(filters), pplusConn, m_oCache, m_oCacheSettings);

                    // If the inclusions only select those involved in the added window set types, then we want to make sure the tree 
                    // nodes, the excludes, and the containers are all correct and not "extraneous", so in this case we actually want to 
                    // prune the tree
                    if (filteredWindowSetIDs != null)
                        pruneTreeNodesWithoutWindowsets = true;

                    // The flag may have been overwritten just above, so the value passed here is
                    // the effective pruning setting, not necessarily the argument.
                    return DataAccessStatic.BuildProductTreeList(loadWindowsetsIntoTree, tokenID, pruneTreeNodesWithoutWindowsets,
                            sSecurityXML, pplusConn, null, m_eCurrentSchemaVersion, m_oAppConfig, UsedProductGroupObjectFilterTypes,
                            m_oProductGroupHelper, ProductGroups,
                            oClientInfo, oUser, m_eWebContext, m_sBizSegmentCode, m_iCurrentBrandID, m_bEnableTranslator, m_oTranslator
                            , filteredWindowSetIDs, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_oCache, m_oCacheSettings);
                });
            }
        }
        #endregion

        #region public ArrayList BuildProductTree(int tokenID)

        /// <summary>
        /// Shortest form: no window sets loaded into the tree, no pruning, no restriction.
        /// </summary>
        public ArrayList BuildProductTree(int tokenID)
        {

        return BuildProductTree(false, tokenID);

        }
        #endregion

        #region public ArrayList BuildProductTree(int wsid, int tokenID)
      
        /// <summary>
        /// Tree limited by wsid's standard inclusions without loading window sets into it; goes
        /// through the wsid overload, so pruning is on.
        /// </summary>
        public ArrayList BuildProductTree(int wsid, int tokenID)
        {
            return BuildProductTree(wsid, false, tokenID);

        }
        #endregion

        #region public ArrayList GetIncludes(int wsid)
    
        /// <summary>
        /// Returns the IDs of window sets that wsid includes in the standard Inclusions table,
        /// boxed into an ArrayList; unlike the tree and image methods it does not take m_sLocker.
        /// </summary>
        public ArrayList GetIncludes(int wsid)
        {
            return m_Retry.ExecuteWithRetry(pplusConn =>
            {
                ArrayList oRet = new ArrayList();

                // The set comes from RunInclusionsQuery, so each ID appears at most once and the
                // ArrayList has no duplicates; its order is whatever the HashSet enumerates.
                HashSet<int> loadedWindowSetIDs = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(wsid), pplusConn, m_oCache, m_oCacheSettings);

                foreach (int iNode in loadedWindowSetIDs)
                {
                    oRet.Add(iNode);
                }

                return oRet;
            });
        }
        #endregion

        #region public List<int> GetIncludes(StackingInclusionFilterList filters)
        /// <summary>
        /// Typed counterpart for stacking filters: returns the IDs that satisfy every filter in the
        /// list, with no lock taken.
        /// </summary>
        public List<int> GetIncludes(StackingInclusionFilterList filters)
        {
            return m_Retry.ExecuteWithRetry(pplusConn => 
            {
                List<int> oRet = new List<int>();

                // A null or empty filter list gives a null query string here; what
                // RunInclusionsQuery returns for it decides what this method does next.
                HashSet<int> loadedWindowSetIDs = DataAccessStatic.RunInclusionsQuery(GetInclusionsQuery(filters), pplusConn, m_oCache, m_oCacheSettings);

                foreach (int iWSID in loadedWindowSetIDs)
                {
                    oRet.Add(iWSID);
                }

                return oRet;
            });
        }
        #endregion

        #region private string GetInclusionsQuery(int lowerWSID)

        /// <summary>
        /// Builds the SQL text for the window sets that lowerWSID includes; the value is an int, so
        /// only digits and an optional minus sign enter the string, e.g. 42 gives "...where
        /// WindowSetID = 42".
        /// </summary>
        private string GetInclusionsQuery(int lowerWSID)
        {
            return "select WindowSetIncluded from Inclusions where WindowSetID = " + lowerWSID;
        }

        #endregion

        #region String GetInclusionsQuery(int wsid, CustomLocation location, bool opp)

        
        /// <summary>
        /// Builds a CustomInclusions query matching rows for the given location or for
        /// CustomLocation.Both, so an inclusion stored as Both is found from any location.
        /// </summary>
        private String GetInclusionsQuery(int wsid, CustomLocation location, bool opp)
        {
		// opp swaps both the selected column and the filtered column: true returns the WindowSetID
		// rows whose WindowSetIncluded equals wsid, false returns the WindowSetIncluded rows whose
		// WindowSetID equals wsid; locations are written as their underlying integer values.
		if(opp)
			return "select WindowSetID from CustomInclusions where WindowSetIncluded = " + wsid + " and (location = " + Convert.ToInt32(location) + " or location = " + Convert.ToInt32(CustomLocation.Both) + ")";
		else
			return "select WindowSetIncluded from CustomInclusions where windowsetid = " + wsid + " and (location = " + Convert.ToInt32(location) + " or location = " + Convert.ToInt32(CustomLocation.Both) + ")";
        }

        #endregion

        #region private string GetInclusionsQuery(StackingInclusionFilterList filters)

        /// <summary>
        /// Turns each stacking filter into a subquery returning a column named WSID, then
        /// intersects them by joining on WSID so only IDs produced by every filter remain.
        /// </summary>
        private string GetInclusionsQuery(StackingInclusionFilterList filters)
        {
            // Returning null signals "no filtering" to callers; null and empty lists are treated
            // the same.
            if (filters == null || filters.Count == 0)
                return null;

            // Build a list of subqueries that return a list of window sets with the correct hierarchy
            List<string> subQueries = new List<string>(filters.Count);
            foreach (StackingInclusionFilter filter in filters)
            {
                string subQuery;
                // Lower side selects WindowSetIncluded where WindowSetID is the existing window
                // set; Upper side selects WindowSetID where WindowSetIncluded is the existing one;
                // any other side reads custom Side or Both rows. Custom Lower and Upper rows use
                // Top or Both.
                if (filter.Side == MullingSides.Lower)
                {
                    // Find all window sets that include the upper window set (filter.ExistingWSID)
                    if (filter.UseStandardInclusionsTable)
                        subQuery = "select WindowSetIncluded as WSID from Inclusions where WindowSetID = " + filter.ExistingWSID;
                    else
                        subQuery = "select WindowSetIncluded as WSID from CustomInclusions where (location = " + Convert.ToInt32(CustomLocation.Top) + " or location = " + Convert.ToInt32(CustomLocation.Both) + ") and WindowSetID = " + filter.ExistingWSID;
                }
                else if (filter.Side == MullingSides.Upper)
                {
                    // Find all window sets that are included by the lower window set (filter.ExistingWSID)
                    if (filter.UseStandardInclusionsTable)
                        subQuery = "select WindowSetID as WSID from Inclusions where WindowSetIncluded = " + filter.ExistingWSID;
                    else
                        subQuery = "select WindowSetID as WSID from CustomInclusions where (location = " + Convert.ToInt32(CustomLocation.Top) + " or location = " + Convert.ToInt32(CustomLocation.Both) + ") and WindowSetIncluded = " + filter.ExistingWSID;
                }
                else
                {
                    // This is a custom addition
                    subQuery = "select WindowSetIncluded as WSID from CustomInclusions where (location = " + Convert.ToInt32(CustomLocation.Side) + " or location = " + Convert.ToInt32(CustomLocation.Both) + ") and WindowSetID = " + filter.ExistingWSID;
                }

                // Every filter adds exactly one subquery, so the list keeps the same order as the
                // filters and subQueries[0] comes from the first filter.
                subQueries.Add(subQuery);
            }

            if (subQueries.Count == 0)
                return null;

            // Make sure the resultant set has all of the subqueries
            if (subQueries.Count == 1)
                return subQueries[0];

            // There were multiple filters/subqueries. We must use INNER JOIN.
            string sFirstInnerJoin = "t0";
            // The first subquery becomes alias t0, and every later join compares against t0.WSID
            // rather than the previous alias.
            StringBuilder oJoins = new StringBuilder("(" + subQueries[0] + ") AS " + sFirstInnerJoin);
            for (int i = 1; i < subQueries.Count; ++i)
            {
                // One opening parenthesis is put at the front for each join and closed at its end,
                // so joins nest left to right. For three subqueries the text is "(((q0) AS t0
                // INNER JOIN (q1) AS inc1 ON t0.WSID = inc1.WSID) INNER JOIN (q2) AS inc2 ON
                // t0.WSID = inc2.WSID)".
                oJoins.Insert(0, "(");
                string sNextInnerJoin = "inc" + i.ToString();
                oJoins.Append(" INNER JOIN (");
                oJoins.Append(subQueries[i]);
                oJoins.Append(") AS ");
                oJoins.Append(sNextInnerJoin);
                oJoins.Append(" ON ");
                oJoins.Append(sFirstInnerJoin);
                oJoins.Append(".WSID = ");
                oJoins.Append(sNextInnerJoin);
                oJoins.Append(".WSID)");
            }

            // Only t0.WSID is selected; because the joins are inner, an ID survives only if every
            // subquery returned it, and repeated rows collapse once RunInclusionsQuery puts them
            // into a HashSet.
            return "SELECT " + sFirstInnerJoin + ".WSID FROM " + oJoins.ToString();
        }

        #endregion

        #region public Object GetWindowSetClass(int WSID, string monikeranddll)

        /// <summary>
        /// Delegates to DataAccessStatic with this instance as the data access, so the static code
        /// can call back into this class; no lock is taken here.
        /// </summary>
        public Object GetWindowSetClass(int WSID, string monikeranddll)
        {
            return DataAccessStatic.GetWindowSetClass(WSID, monikeranddll, this);
        }
        #endregion

        #region public Object GetWindowClass(int WID, string monikeranddll)

        /// <summary>
        /// Window counterpart of GetWindowSetClass, delegating in the same way.
        /// </summary>
        public Object GetWindowClass(int WID, string monikeranddll)
        {
            return DataAccessStatic.GetWindowClass(WID, monikeranddll, this);
        }
        #endregion        
       
        #region public Object GetParametric(string Class)

        /// <summary>
        /// Returns a parametric object for Class: a clone from the PK data cache when possible,
        /// else a clone from oParametricCache, else a new object built from the moniker stored in
        /// the database; null when no moniker is found.
        /// </summary>
        public Object GetParametric(string Class)
        {
            lock (m_sLocker)
            {
                AParametric oRet = null;
                // The PK cache is consulted only when it exists and is not currently being built
                // (CreatingPKCache), so lookups made while it is being filled go through the
                // database path.
                PKCachedData oCache = GetPKDataCache();
                
                if (!CreatingPKCache && oCache != null && Class != null && oCache.ParametricCacheClass.ContainsKey(Class))
                {
                    // Cached entries are templates: a clone is made against the current library
                    // and its properties are filled for this instance, so callers never get the
                    // cached object itself; the hit is logged.
                    oRet = (AParametric)oCache.ParametricCacheClass[Class].Clone(DataAccessStatic.GetLibrary(this));
                    DataAccessStatic.FillParametricProperties(oRet, this);
                    DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Parametric, Class, true, oRet, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                }
                else
                {
                    // The local cache is keyed by Class.GetHashCode() rather than the string
                    // itself.
                    oRet = (AParametric)oParametricCache.GetData(Class.GetHashCode());
                    if (oRet == null)
                    {
                        // Schemas from Initial onward resolve the moniker through a
                        // stored procedure. Older schemas read the parametrics table directly.
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.Initial)
                        {
                            // Stays empty if the procedure returns no row, and then nothing is
                            // created or cached and oRet stays null.
                            string sMonikerAndDLL = "";

                            string query = "dbo.GetMonikerForParametric";
                            using (SqlConnection oConn = GetSQLConnection())
                            {
                                using (SqlCommand oCmd = new SqlCommand(query, oConn))
                                {
                                    oCmd.CommandType = System.Data.CommandType.StoredProcedure;
                                    oCmd.Parameters.AddWithValue("@Class", Class);

                                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                                    {
                                        if (oReader.Read())
                                        {
                                            sMonikerAndDLL = Convert.ToString(oReader["Moniker"]);
                                        }
                                    }
                                }

                                // A null or empty moniker is treated as not found.
                                if (!string.IsNullOrEmpty(sMonikerAndDLL))
                                {
                                    oRet = (AParametric)GetParametricClass(Class, sMonikerAndDLL);
                                    // A clone, not oRet, goes into oParametricCache, so later
                                    // changes made to the returned object by the caller do not
                                    // reach the cached copy.
                                    oParametricCache.AddData(oRet.Clone(), Class.GetHashCode());

                                    if (!CreatingPKCache && oCache != null)
                                    {
                                        //Log on demand cache information
                                        if (!CreatingPKCache)
                                            DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Parametric, Class, false, oRet, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                                        //Add new ondemand to cache
                                        if (!oCache.ParametricCacheClass.ContainsKey(Class))
                                        {
                                            // The ContainsKey check avoids adding a class that is
                                            // already in the PK cache; a separate clone is stored
                                            // there, so the PK cache, the local cache and the
                                            // caller each hold their own object, and the add is
                                            // logged.
                                            oCache.ParametricCacheClass.Add(Class, (AParametric)oRet.Clone());
                                            DataAccessStatic.LogPKCacheClassAdd(PKDLLTypes.Parametric, Class, oRet, m_oAppConfig, m_iCurrentBrandID, -1);
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Older-schema path: reads the moniker straight from the parametrics
                            // table with Class passed as a parameter; this branch adds the result
                            // to the PK cache but not to oParametricCache.
                            string query = "select Moniker from parametrics where class = @Class";

                            using (SqlConnection oConn = GetSQLConnection())
                            {
                                using (SqlCommand oCmd = new SqlCommand(query, oConn))
                                {
                                    oCmd.Parameters.AddWithValue("@Class", Class);

                                    using (SqlDataAdapter oAd = new SqlDataAdapter(oCmd))
                                    {
                                        DataSet oDs = new DataSet();

                                        // Only the first row is used; when the table has no rows
                                        // oRet stays null.
                                        oAd.Fill(oDs, "Window");

                                        if (oDs.Tables[0].Rows.Count > 0)
                                        {
                                            // The Moniker column is cast directly to string,
                                            // unlike the Convert.ToString used in the
                                            // stored-procedure branch.
                                            oRet = (AParametric)GetParametricClass(Class, (string)oDs.Tables[0].Rows[0]["Moniker"]);
                                            if (!CreatingPKCache && oCache != null)
                                            {
                                                //Log on demand cache information
                                                DataAccessStatic.LogPKCacheHitOrMiss(PKDLLTypes.Parametric, Class, false, oRet, m_oAppConfig, CreatingPKCache, m_iCurrentBrandID, m_oPKDataCache.PKCacheUsedExclusions);
                                                //Add new ondemand to cache
                                                oCache.ParametricCacheClass.Add(Class, (AParametric)oRet.Clone());
                                                DataAccessStatic.LogPKCacheClassAdd(PKDLLTypes.Parametric, Class, oRet, m_oAppConfig, m_iCurrentBrandID, -1);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    else
                    {
                        // Same clone-and-fill step as the PK cache hit, so objects from either
                        // cache are rebound to the current library before being returned.
                        oRet = (AParametric)oRet.Clone(DataAccessStatic.GetLibrary(this));

                        DataAccessStatic.FillParametricProperties(oRet, this);
                    }
                }
                return oRet;    
            
            }
        }
        #endregion

        #region public Object GetParametricClass(string Class, string monikeranddll)

        /// <summary>
        /// Creates a parametric from an already known moniker by delegating to DataAccessStatic
        /// with this instance; GetParametric uses it after looking the moniker up.
        /// </summary>
        public Object GetParametricClass(string Class, string monikeranddll)
        {
            return DataAccessStatic.GetParametricClass(Class, monikeranddll, this);
        }

        #endregion
        
        #region public void FillWindowTemplateCombo(WindowTemplateCombo wtc)
        
        /// <summary>
        /// Loads the combo's data once: a combo already marked Loaded returns before taking the
        /// lock or opening a connection.
        /// </summary>
        public void FillWindowTemplateCombo(WindowTemplateCombo wtc)
        {
            if (wtc.Loaded)
                return;

            lock(m_sLocker)
            {
                // The connection is opened per call and disposed when the fill returns, while
                // m_sLocker is still held.
                using (SqlConnection oConn = GetSQLConnection())
                {
                    DataAccessStatic.FillWindowTemplateCombo(wtc, oConn, this);
                }

            }
        }

        #endregion
                
        #endregion



    }
}
