/*
 * Loads client-specific data for a configurator from the database and from rule XML files on disk,
 * and caches results under the shared m_oLockObject. Product filter rule sets are read per brand
 * at a chosen version and cached unfiltered. They are then narrowed to one client by grouping,
 * client id and today's date, and the per-client result is also cached unless a rule version was
 * given. GetClientInformationPassedToConfigurator assembles client info, shipping info, discounts,
 * promotions and warranties from per-client and per-shipping-address cache entries, and reloads
 * only the pieces that are null or whose discount effective date has changed. The remaining
 * methods read shipping address and contact rows, either on a connection they open and close
 * themselves or on one the caller passes in.
 */
using System;
using System.Linq;
using System.IO;
using System.Xml;
using System.Text;
using System.Data;
using System.Data.Common;
using System.Windows.Forms;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.StockUnitDataAccess;
using System.Data.SqlServerCe;
using System.Net.Mail;
using ZALDETIA.IDataAccess;
using System.IO.Compression;

namespace ZALDETIA.LocalDataAccess
{
	/// <summary>
	/// Summary description for clsDataAccess.
	/// </summary>
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
	{
        /// <summary>
        /// Unfiltered list of centralized product filtering rules aren't going to change between logins (unless rules are changed
        /// so we can cache this list and only call unfiltered load once
        /// </summary>
        /// <param name="clientID">client id used to filter list</param>
        /// <param name="clientGroupings">list of groups client is in</param>
        /// <param name="RuleVersion">Rule ver used for ClientGroupingAssignmentRules</param>
        /// <returns>filtered list of centralized product filtering ruled</returns>
        public CentralizedProductFilterRuleSets LoadCentralizedProductFilterSets(Guid? clientID, ClientGroupingList clientGroupings, int? RuleVersion)
        {
            // The lock guards both filter caches. The private unfiltered loader takes no lock of
            // its own and is only called from inside this lock.
            lock (m_oLockObject)
            {
                // With no client there is no client, group or date filtering. When RuleVersion is
                // also null, the returned object is the shared cached unfiltered instance, so
                // callers must not modify it.
                if (!clientID.HasValue)
                {
                    //Old code is not filtering up (be sure to check for filtering down in webconfigurator
                    return (LoadCentralizedProductFilterSetsUnfiltered(RuleVersion));
                }

                // first check if we stored filtered CentralizedProductFilter list for this client
                CentralizedProductFilterRuleSets TempFilteredCPF = new CentralizedProductFilterRuleSets();
                // A cache hit needs both an entry for this client and no RuleVersion, so a
                // rule-versioned call always rebuilds. Entries are keyed by client id only, so a
                // different clientGroupings for the same client returns the result built from the
                // groupings of the first call.
                if (m_dictCachedClientCentralizedProductFilterSets != null &&
                    m_dictCachedClientCentralizedProductFilterSets.ContainsKey(clientID.Value) && !RuleVersion.HasValue)
                {
                    //client list already filtered by client (we do this on every login so we don't have to do increased
                    // processing during rule run
                    TempFilteredCPF = m_dictCachedClientCentralizedProductFilterSets[clientID.Value];

                }
                else
                {
                    // get a list of all unfiltered items that we can apply to this client
                    TempFilteredCPF = LoadCentralizedProductFilterSetsUnfiltered(RuleVersion);



                    // clone a whole new list that we will only add assigned rules
                    CentralizedProductFilterRuleSets oClientFilteredProductFilterSets = new CentralizedProductFilterRuleSets();


                    //loop through all rule sets and get all rules for the client - cloneing list keeps us from
                    // permanently altering the unfiltered list
                    foreach (CentralizedProductFilterRuleSet item in TempFilteredCPF.Values)
                    {
                        // Each brand gets a new, empty set, so adding rules below never alters the
                        // unfiltered set, which may be the cached instance. Only BrandId and
                        // VersionNumber are copied across.
                        CentralizedProductFilterRuleSet oClientFilteredProductFilterSet = new CentralizedProductFilterRuleSet();
                        oClientFilteredProductFilterSet.BrandId = item.BrandId;
                        oClientFilteredProductFilterSet.VersionNumber = item.VersionNumber;

                        //loop through each rule
                        foreach (CentralizedProductFilterRule rule in item)
                        {
                            // A rule is kept only when both flags end up true: the client matches
                            // through AllClients, a grouping or its own id, and today falls inside
                            // the rule's date window.
                            bool bClientRuleValidity = false;
                            bool bDateValidity = false;

                            // see if rule applies to all client
                            if (rule.AllClients)
                            {
                                // AllClients short-circuits both the grouping and the client id
                                // checks.
                                bClientRuleValidity = true;
                            }
                            else
                            {
                                // check if rule applies to a groups that client is in
                                if (clientGroupings != null && clientGroupings.Count > 0 && clientGroupings.HashedIDList != null && clientGroupings.HashedIDList.Count > 0)
                                {
                                    // Any one of the rule's grouping ids found in the client's
                                    // HashedIDList is enough. The guard above skips this loop when
                                    // the client has no groupings or an empty hashed list, so such
                                    // clients can match only through AllClients or a direct client
                                    // id.
                                    foreach (Guid grpID in rule.ClientGroupingIds)
                                    {
                                        if (clientGroupings.HashedIDList.Contains(grpID))
                                        {
                                            bClientRuleValidity = true;
                                            break;
                                        }
                                    }
                                }

                                // check if rule applies to client if not validate for client groups
                                if (!bClientRuleValidity && clientID.HasValue)
                                {
                                    // The direct client id check runs only when no grouping
                                    // matched. clientID always has a value here, because the null
                                    // case returned earlier.
                                    foreach (Guid cID in rule.ClientIds)
                                    {
                                        if (cID == clientID)
                                        {
                                            bClientRuleValidity = true;
                                            break;
                                        }
                                    }
                                }

                            }

                            // make sure dates are valid
                            bDateValidity = rule.EffectiveDate <= DateTime.Today && DateTime.Today <= rule.EndDate;

                            // if date is right and client is part of this rule then it's valid add to filtered list
                            if (bClientRuleValidity && bDateValidity)
                            {

                                // The date window is inclusive and compared against
                                // DateTime.Today, which is midnight. For example, an EndDate of
                                // today at 15:00 still keeps the rule today, but an EffectiveDate
                                // of today at 09:00 excludes it until tomorrow. Because the result
                                // is cached per client, the day tested is the day the entry was
                                // built.
                                oClientFilteredProductFilterSet.Add(rule);


                            }


                        }

                        // A brand set is added even when none of its rules survived, so every
                        // brand from the unfiltered set is present, possibly with an empty set. If
                        // a BrandId repeats, the first set is kept.
                        if (!oClientFilteredProductFilterSets.ContainsKey(oClientFilteredProductFilterSet.BrandId))
                        {
                            oClientFilteredProductFilterSets.Add(oClientFilteredProductFilterSet.BrandId, oClientFilteredProductFilterSet);
                        }

                    }
                    // The filtered collection replaces the unfiltered reference, so the object
                    // cached and returned is the per-client copy and not the shared unfiltered
                    // one.
                    TempFilteredCPF = oClientFilteredProductFilterSets;
                    // The hash table is built once, after every brand set has been added, so it
                    // reflects the finished collection.
                    TempFilteredCPF.BuildFilterRulesHashTable();

                    // if we used rule version then DO NOT cache this client
                    if (!RuleVersion.HasValue)
                    {
                        // cache this client
                        if (m_dictCachedClientCentralizedProductFilterSets == null)
                        {
                            // The per-client cache is created on first use.
                            m_dictCachedClientCentralizedProductFilterSets = new Dictionary<Guid, CentralizedProductFilterRuleSets>();
                        }

                        // Assignment through the indexer replaces any existing entry instead of
                        // throwing on a duplicate key.
                        m_dictCachedClientCentralizedProductFilterSets[clientID.Value] = TempFilteredCPF;
                    }

                }

                // When the result came from the cache, or was just stored in it, the same instance
                // is handed to later callers for this client.
                return TempFilteredCPF;
            }
        }


        /// <summary>
        /// Gets a dictionary Brand ID to version ID if the BrandVersionFilteringRule is per brand
        /// </summary>
        /// <returns>Dictionary object of versions</returns>
        public Dictionary<Int32, Int32> LoadCentralizedProductFilterVersion()
        {
            // Today's date is passed through GetDateSyntax for both bounds, so a row counts when
            // StartDate <= today <= EndDate, inclusive. Only RuleType 1 rows are considered. For
            // example, brand 7 with active versions 2 and 5 yields the entry 7 -> 5. Unlike the
            // other public methods here, this one takes no lock.
            string dateString = DateTime.Today.ToString("yyyy-MM-dd");
            Dictionary<Int32, Int32> retFilterDict = new Dictionary<int, int>();
            string sqlStmt = " SELECT BV.BrandID, MAX(BV.BrandVersion) AS MaxVersion" +
                                  " FROM BrandVersionFilteringRules BV" +
                                  " WHERE BV.RuleType = 1 " +
                                  " AND BV.StartDate <= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, dateString) +
                                  " AND BV.EndDate >= " + DBFactory.GetDateSyntax(m_eCenterpointDBType, dateString) +
                                  " GROUP BY BV.BrandID" +
                                "  ORDER BY BV.BrandID ";
            // The connection, command and reader are all disposed by the using blocks, even when
            // parsing throws.
            using (DbConnection Conn = GetDBConnection())
            {
                using (DbCommand Com = DBFactory.GetCommand(m_eCenterpointDBType, sqlStmt, Conn))
                {
                    using (DbDataReader Reader = Com.ExecuteReader())
                    {
                        while (Reader.Read())
                        {
                            // A NULL column becomes -1. Values are parsed from their text form, so
                            // the provider type of the column does not matter as long as it prints
                            // as a plain integer.
                            Int32 brandID = Reader["BrandID"] != DBNull.Value ? Int32.Parse(Reader["BrandID"].ToString()) : -1;
                            Int32 versionID = Reader["MaxVersion"] != DBNull.Value ? Int32.Parse(Reader["MaxVersion"].ToString()) : -1;

                            // GROUP BY already makes brands unique. The guard only protects
                            // against a repeated key, such as two rows that both map to -1, and
                            // the first one wins.
                            if (!retFilterDict.ContainsKey(brandID))
                            {
                                retFilterDict.Add(brandID, versionID);
                            }
                        }
                    }
                }
            }

            return retFilterDict;
        }

        /// <summary>
        /// Load CentralizedProductFilter list without filtering for Clients
        /// put it in a separate sub to that we can cache this unfiltered list since it's not expected to change
        /// </summary>
        /// <param name="RuleVersion"> If we pass in the rule version then we are doing processing and don't want filtered list</param>
        /// <returns>unfiltered list of centralized product filtering rules</returns>
        private CentralizedProductFilterRuleSets LoadCentralizedProductFilterSetsUnfiltered(int? RuleVersion)
        {
            // The cache is used, and later written, only when no RuleVersion is given. A
            // rule-versioned call neither reads nor replaces the cached set.
            if (m_oUnfilteredCentralizedProductFilterSets != null && !RuleVersion.HasValue)
            {
                return m_oUnfilteredCentralizedProductFilterSets;
            }

            // this list has combination brand ID + version & max version
            Dictionary<int, int> dictRuleTokens = new Dictionary<int, int>();

            // The brand-to-version map comes from one of three sources. It uses the active
            // version-filtering rules when they are enabled and no RuleVersion is given, the exact
            // RuleVersion when it is positive, and the latest version per brand otherwise.
            if (!RuleVersion.HasValue && m_oAppConfig != null && m_oAppConfig.EnableProductFilterVersionFilteringRules)
            {
                dictRuleTokens = LoadCentralizedProductFilterVersion();
            }
            else
            {
                // we are using the profitability processing rule ver since we will be running this query
                // in a different DB on co-manufacturer and can't guarentee thta tokens will be correct.

                // we are neded to first see what the latest versions for rules are
                // find latest rule version based on pub or rule version filtering
                string sSQL = string.Empty;
                // With RuleVersion 3, every brand that has a version 3 row maps to 3, and brands
                // without one are absent and get no rules at all. A RuleVersion of 0 or below
                // falls through to the latest-version query, but its result is still not cached
                // because RuleVersion has a value.
                if (RuleVersion.HasValue && RuleVersion.Value > 0)
                {
                    sSQL = "SELECT DISTINCT CPFRV.brandid, CPFRV.VersionNumber AS maxversion " +
                           " FROM CentralizedProductFilterRuleVersions CPFRV" +
                           " WHERE CPFRV.VersionNumber= " + RuleVersion.Value.ToString() +
                           " ORDER BY CPFRV.brandid ";
                }
                else
                {
                    // The latest version per brand is used when no specific version is requested
                    // and version filtering is disabled or unconfigured.
                    sSQL = "SELECT DISTINCT CPFRV.brandid, MAX(CPFRV.VersionNumber) AS maxversion " +
                                        " FROM CentralizedProductFilterRuleVersions CPFRV" +
                                        " GROUP BY CPFRV.brandid ORDER BY CPFRV.brandid ";

                }



                // create combination of brandID & Max versions
                using (DbConnection Conn = GetDBConnection())
                {


                    using (DbCommand Com = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Conn))
                    {
                        using (DbDataReader Reader = Com.ExecuteReader())
                        {
                            while (Reader.Read())
                            {
                                // NULL columns become -1, as in the version-filtering query.
                                Int32 brandID = Reader["brandid"] != DBNull.Value ? Int32.Parse(Reader["brandid"].ToString()) : -1;
                                Int32 max = Reader["maxversion"] != DBNull.Value ? Int32.Parse(Reader["maxversion"].ToString()) : -1;

                                // If a brandid repeats, the first version read is kept.
                                if (!dictRuleTokens.ContainsKey(brandID))
                                {
                                    dictRuleTokens.Add(brandID, max);
                                }
                            }
                        }
                    }

                }
            }

            //Build string to get rule list for each brand at it's max version
            CentralizedProductFilterRuleSets TempCPFSets = new CentralizedProductFilterRuleSets();
            foreach (KeyValuePair<int, int> pair in dictRuleTokens)
            {
                // For brand 12 at version 4, the path is the root directory followed by
                // \CentralizedProductFilterRuleVersions\12\4\RulesPublish.xml. A missing file is
                // skipped silently, and that brand then has no rules.
                string sRuleXMLFile = m_sRootDirectory + "\\CentralizedProductFilterRuleVersions\\" + pair.Key.ToString() + "\\" + pair.Value.ToString() + "\\RulesPublish.xml";
                if (File.Exists(sRuleXMLFile))
                {
                    XmlDocument oXMLDoc = new XmlDocument();
                    oXMLDoc.Load(sRuleXMLFile);

                    CentralizedProductFilterRuleSet rules = new CentralizedProductFilterRuleSet();
                    // The brand id used as the key is taken from the deserialized file, not from
                    // the folder name the file was found in.
                    rules.LoadSerialization(oXMLDoc.DocumentElement);


                    // Rule sets with a negative BrandId are dropped. If two files yield the same
                    // BrandId, the first one loaded is kept.
                    if (rules.BrandId >= 0 && !TempCPFSets.Keys.Contains(rules.BrandId))
                    {
                        TempCPFSets.Add(rules.BrandId, rules);
                    }
                }
            }

            //only store if we didn't use RuleVer, in that case it's a one time deal
            if (!RuleVersion.HasValue)
            {
                //cache unfiltered
                m_oUnfilteredCentralizedProductFilterSets = TempCPFSets;
            }
            // When RuleVersion is null, this is the same instance that was just stored in the
            // cache.
            return TempCPFSets;  //return cached unfilterd list

        }

        /// <summary>
        /// Returns the client info, combined discounts, promotions and warranties for a client and
        /// an optional shipping address. Results are served from cache entries keyed by client id
        /// and by shipping id, and any missing parts are fetched on one connection. Discount,
        /// promotion and shipping-address discount data are tied to an effective date. When
        /// discount effective dates are not in use, the stored date is DateTime.MinValue.
        /// </summary>
        public ClientInformationPassedToConfigurator GetClientInformationPassedToConfigurator(Guid ClientID, Guid ClientShippingID, bool GetClientShippingInfo,
		    DateTime EffectiveDate, bool LoadWarranties, List<Int32> forcedPromotions)
        {
            ClientInformationPassedToConfigurator tempClientInfo = new ClientInformationPassedToConfigurator();
            lock (m_oLockObject)
            {
                DataCachedByClient oDataCachedByClient;
                // A first-time client gets an empty entry. Its null fields mark what has to be
                // loaded below.
                if (!m_oDataAccessCache.ClientCache.TryGetValue(ClientID, out oDataCachedByClient))
                {
                    oDataCachedByClient = new DataCachedByClient();
                    m_oDataAccessCache.ClientCache[ClientID] = oDataCachedByClient;
                }

                DataCachedByClientShippingAddress oDataCachedByClientShippingAddress = null;
                // Guid.Empty means no shipping address. The shipping entry then stays null and
                // every shipping step below is skipped.
                if ((ClientShippingID != Guid.Empty) && !m_oDataAccessCache.ClientShippingAddressCache.TryGetValue(ClientShippingID, out oDataCachedByClientShippingAddress))
                {
                    oDataCachedByClientShippingAddress = new DataCachedByClientShippingAddress();
                    m_oDataAccessCache.ClientShippingAddressCache[ClientShippingID] = oDataCachedByClientShippingAddress;
                }

                // A reload is needed when any core piece is missing. This includes the cache-wide
                // DiscountEffectiveDatesUsed flag and the stored effective dates, because the date
                // comparison below cannot be made without them.
                bool CachedClientInfoNeedsUpdated =
                 ((oDataCachedByClient.ClientInfo == null)
                    || (m_oDataAccessCache.DiscountEffectiveDatesUsed == null)
                    || (oDataCachedByClient.DiscountEffectiveDate == null)
                    || ((oDataCachedByClientShippingAddress != null)
                        && (oDataCachedByClientShippingAddress.DiscountEffectiveDate == null)
                        )
                    || (GetClientShippingInfo && (oDataCachedByClientShippingAddress != null) && (oDataCachedByClientShippingAddress.ClientShippingInfo == null))
                    );

                #region CachedClientInfoNeedsUpdated check

                if (!CachedClientInfoNeedsUpdated)
                {
                    // When dates are in use, an entry cached for one effective date and requested
                    // for another is cleared and reloaded. When dates are not in use, both sides
                    // are MinValue, so any EffectiveDate matches the cached one.
                    DateTime newEffectiveDate = m_oDataAccessCache.DiscountEffectiveDatesUsed.Value ? EffectiveDate : DateTime.MinValue;
                    if (newEffectiveDate != oDataCachedByClient.DiscountEffectiveDate.Value)
                    {
                        oDataCachedByClient.ClearEffectiveDateRelatedData();
                        CachedClientInfoNeedsUpdated = true;
                    }

                    if (oDataCachedByClientShippingAddress != null)
                    {
                        if (newEffectiveDate != oDataCachedByClientShippingAddress.DiscountEffectiveDate.Value)
                        {
                            oDataCachedByClientShippingAddress.ClearEffectiveDateRelatedData();
                            CachedClientInfoNeedsUpdated = true;
                        }
                    }
                }

                // Promotions depend on the forced promotion ids, so they are dropped when the set
                // changes. The comparison ignores order, so [3,1] matches [1,3], but duplicates
                // count, so [1,1,3] does not match [1,3]. Null and an empty list also count as
                // different.
                if ((oDataCachedByClient.ForcedPromotionIDs == null && forcedPromotions != null) ||
                  (forcedPromotions == null && oDataCachedByClient.ForcedPromotionIDs != null) ||
                  (forcedPromotions != null && oDataCachedByClient.ForcedPromotionIDs != null && !oDataCachedByClient.ForcedPromotionIDs.OrderBy(i => i).SequenceEqual(forcedPromotions.OrderBy(i => i))
                   ))
                {
                    // Clearing Promotions here makes the second check below require a reload.
                    oDataCachedByClient.Promotions = null;
                    oDataCachedByClient.PromotionDiscounts = null;
                }

                // This second check catches pieces cleared above by ClearEffectiveDateRelatedData
                // or by the promotion check. It also catches warranties that are requested for the
                // first time.
                if (!CachedClientInfoNeedsUpdated)
                {
                    CachedClientInfoNeedsUpdated =
                        ((oDataCachedByClient.Discounts == null)
                            || (oDataCachedByClient.Promotions == null)
                            || (LoadWarranties && (oDataCachedByClient.Warranties == null))
                            || ((oDataCachedByClientShippingAddress != null) && (oDataCachedByClientShippingAddress.Discounts == null))
                        );
                }

                #endregion

                // client info
                ClientInfo oClientInfo;

                // Warehouse shipping
                ClientShippingInfo WarehouseShippingInfo = null;

                //initialize results to be returned
                DiscountInfoList oDiscounts, oClientShippingAddressDiscounts = null, oPromotionDiscounts;
                PromotionList oPromotions;
                WarrantyList oWarranties;

                // On the cached path, no database connection is opened.
                if (!CachedClientInfoNeedsUpdated)
                {
                    #region Get Configurator Client info cached on server
                    oClientInfo = oDataCachedByClient.ClientInfo;
                    oDiscounts = oDataCachedByClient.Discounts;
                    oPromotions = oDataCachedByClient.Promotions;
                    oPromotionDiscounts = oDataCachedByClient.PromotionDiscounts;
                    // Warranties are returned only when requested, even when they are cached.
                    oWarranties = null;
                    if (LoadWarranties)
                    {
                        oWarranties = oDataCachedByClient.Warranties;
                    }
                    // On this path, shipping info is taken from the cache whether or not
                    // GetClientShippingInfo was set.
                    oClientShippingAddressDiscounts = null;
                    if (oDataCachedByClientShippingAddress != null)
                    {
                        WarehouseShippingInfo = oDataCachedByClientShippingAddress.ClientShippingInfo;
                        oClientShippingAddressDiscounts = oDataCachedByClientShippingAddress.Discounts;
                    }
                    #endregion
                }
                else
                {
                    // The forced ids are stored before loading, so the next call compares against
                    // the list used for this load.
                    oDataCachedByClient.ForcedPromotionIDs = forcedPromotions;
                    using (DbConnection pplusConn = GetDBConnection())
                    {

                        #region Load Configurator client information into local services

                        //configurator client info
                        oClientInfo = oDataCachedByClient.ClientInfo;
                        // Each piece is fetched only when it is null. A reload triggered only by
                        // promotions therefore does not query the client info, discounts or
                        // warranties again.
                        if (oClientInfo == null)
                        {
                            oClientInfo = GetConfiguratorClientInfoFromDatabase(ClientID, pplusConn);
                            oDataCachedByClient.ClientInfo = oClientInfo;
                        }

                        // On the reload path, shipping info is filled only when
                        // GetClientShippingInfo is true. Otherwise WarehouseShippingInfo stays
                        // null, even if a cached value exists.
                        if (GetClientShippingInfo)
                        {
                            if (oDataCachedByClientShippingAddress != null)
                            {
                                WarehouseShippingInfo = oDataCachedByClientShippingAddress.ClientShippingInfo;
                                if (WarehouseShippingInfo == null)
                                {
                                    WarehouseShippingInfo = GetConfiguratorClientShippingInfoFromDatabase(ClientShippingID, pplusConn);
                                    oDataCachedByClientShippingAddress.ClientShippingInfo = WarehouseShippingInfo;
                                }
                            }
                        }

                        // The date flag is read fresh through DiscountEffectiveDatesAreUsed on the
                        // open connection. It is not taken from the cached
                        // DiscountEffectiveDatesUsed value. Date-dependent data that was cached
                        // for another date is cleared so it is loaded again below.
                        DateTime newEffectiveDate = DiscountEffectiveDatesAreUsed(pplusConn) ? EffectiveDate : DateTime.MinValue;
                        if (oDataCachedByClient.DiscountEffectiveDate.HasValue)
                        {
                            if (oDataCachedByClient.DiscountEffectiveDate.Value != newEffectiveDate)
                            {
                                oDataCachedByClient.ClearEffectiveDateRelatedData();
                            }
                        }

                        if (oDataCachedByClientShippingAddress != null)
                        {
                            if (oDataCachedByClientShippingAddress.DiscountEffectiveDate.HasValue)
                            {
                                if (oDataCachedByClientShippingAddress.DiscountEffectiveDate.Value != newEffectiveDate)
                                {
                                    oDataCachedByClientShippingAddress.ClearEffectiveDateRelatedData();
                                }
                            }
                        }



                        oDiscounts = oDataCachedByClient.Discounts;
                        if (oDiscounts == null)
                        {
                            // The loader receives the raw EffectiveDate, but the stored date is
                            // newEffectiveDate, which is MinValue when dates are not in use. That
                            // stored value is what later calls compare against.
                            oDiscounts = GetDiscountsForClientFromDatabase(ClientID, EffectiveDate, pplusConn);
                            oDataCachedByClient.DiscountEffectiveDate = newEffectiveDate;
                            oDataCachedByClient.Discounts = oDiscounts;
                        }

                        if (oDataCachedByClientShippingAddress != null)
                        {
                            oClientShippingAddressDiscounts = oDataCachedByClientShippingAddress.Discounts;
                            if (oClientShippingAddressDiscounts == null)
                            {
                                // Shipping-address discounts are cached on the shipping entry with
                                // their own effective date, so they are checked separately from
                                // the client's discounts.
                                oClientShippingAddressDiscounts = GetDiscountsForClientShipAddrFromDatabase(ClientShippingID, EffectiveDate, pplusConn);
                                oDataCachedByClientShippingAddress.DiscountEffectiveDate = newEffectiveDate;
                                oDataCachedByClientShippingAddress.Discounts = oClientShippingAddressDiscounts;
                            }
                        }

                        oPromotions = oDataCachedByClient.Promotions;
                        oPromotionDiscounts = oDataCachedByClient.PromotionDiscounts;
                        if (oPromotions == null)
                        {
                            // Promotions and their discounts are loaded together through out
                            // parameters, with the forced promotion ids applied.
                            GetActivePromotionsFromDatabase(ClientID, EffectiveDate, out oPromotions, out oPromotionDiscounts, forcedPromotions, pplusConn);
                            oDataCachedByClient.DiscountEffectiveDate = newEffectiveDate;
                            oDataCachedByClient.Promotions = oPromotions;
                            oDataCachedByClient.PromotionDiscounts = oPromotionDiscounts;
                        }

                        oWarranties = null;
                        if (LoadWarranties)
                        {
                            oWarranties = oDataCachedByClient.Warranties;
                            if (oWarranties == null)
                            {
                                // Warranties are fetched only when LoadWarranties is set. A later
                                // call with LoadWarranties triggers the fetch if they were never
                                // loaded.
                                oWarranties = GetWarrantiesAvailable(ClientID, pplusConn);
                                oDataCachedByClient.Warranties = oWarranties;
                            }
                        }

                        #endregion

                    } //DbConnection is automatically released to the super pool here.
                }

                // This is set on every call, so a call without shipping info leaves
                // DatabaseShippingInfo null on the cached ClientInfo.
                oClientInfo.DatabaseShippingInfo = WarehouseShippingInfo;

                // A new list is built on each call, so the cached discount lists are never
                // appended to. The order is client discounts, then shipping-address discounts,
                // then promotion discounts.
                DiscountInfoList oResultDiscounts = new DiscountInfoList();
                oResultDiscounts.AddRange(oDiscounts);
                if (oClientShippingAddressDiscounts != null)
                {
                    oResultDiscounts.AddRange(oClientShippingAddressDiscounts);
                }
                oResultDiscounts.AddRange(oPromotionDiscounts);

                // An empty list is returned instead of null when warranties were not requested.
                if (oWarranties == null)
                {
                    oWarranties = new WarrantyList();
                }
                tempClientInfo.ClientInfo = oClientInfo;
                tempClientInfo.Discounts = oResultDiscounts;
                tempClientInfo.Promotions = oPromotions;
                tempClientInfo.Warranties = oWarranties;
            }
            // The lock is released before returning. The contained lists and info objects may
            // still be the cached ones.
            return tempClientInfo;
        }

        /// <summary>
        /// Returns an array of extra fields (that are not null) or an empty array
        /// </summary>
        /// <returns></returns>
        public List<string> GetClientShippingExtraFields(Guid shippingID)
        {
            // Returns the non-null values of ExtraField1 to ExtraField5 for one shipping address,
            // read from the first row only. No matching row gives an empty list.
            lock (m_oLockObject)
            {

                StringBuilder strBldr = new StringBuilder();

                DbDataReader reader;
                List<string> retList = new List<string>();
                DbConnection DBConnAsInsNum = GetDBConnection();

                strBldr.Append("select ");
                // Builds the column list "extrafield1, extrafield2, ... extrafield5", with a comma
                // before every column except the first.
                for (int i = 1; i <= 5; i++)
                {
                    if (i > 1)
                        strBldr.Append(",");

                    strBldr.Append(" extrafield" + i.ToString());
                }
                strBldr.Append(" FROM ClientsShipAddresses WHERE ID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, shippingID));
                DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType, strBldr.ToString(), DBConnAsInsNum);
                command.CommandType = System.Data.CommandType.Text;
                reader = command.ExecuteReader();

                if (reader.Read())
                {
                    // Only non-null values are appended, in field order, so a list position does
                    // not identify the field. For example, if only fields 2 and 4 are set, the
                    // list has two items, at positions 0 and 1.
                    for (int i = 1; i <= 5; i++)
                    {
                        string fieldName = "ExtraField" + i.ToString();
                        if (reader[fieldName] != DBNull.Value)
                        {
                            // The cast to string requires these columns to hold string values.
                            retList.Add((string)reader[fieldName]);
                        }
                    }
                }
                // The reader is closed before the connection is handed to CloseDBConnection.
                reader.Close();
                //close connection, etc (dispose called within the close method)

                CloseDBConnection(DBConnAsInsNum);

                return retList;

            }     
        }

        /// <summary>
        /// Reads one shipping address row on the caller's connection and leaves that connection
        /// open. NULL columns leave the property at its default, and no matching row yields a
        /// default ClientShippingInfo, which callers still cache.
        /// </summary>
        private ClientShippingInfo GetConfiguratorClientShippingInfoFromDatabase(System.Guid ShippingID, DbConnection pplusConn)
        {
            string sqlStmt = "";
            ClientShippingInfo ClientShippingInfo = new ClientShippingInfo();

            #region Get client's default shipping info if requested (used in ClientsShipAddresses)
            //-Get client's default shipping info if requested (used in ClientsShipAddresses)
            sqlStmt = "SELECT * FROM ClientsShipAddresses WHERE ID= " +
                ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, ShippingID);

            DbCommand command = DBFactory.GetCommand(this.m_eCenterpointDBType,
                sqlStmt, pplusConn);
            command.CommandType = System.Data.CommandType.Text;
            using (DbDataReader reader = command.ExecuteReader())
            {
                if (reader.Read())
                {
                    if (reader["Name"] != DBNull.Value)
                    {
                        ClientShippingInfo.Name = (string)reader["Name"];
                    }
                    if (reader["Country"] != DBNull.Value)
                    {
                        ClientShippingInfo.Country = (string)reader["Country"];
                    }
                    if (reader["State"] != DBNull.Value)
                    {
                        ClientShippingInfo.State = (string)reader["State"];
                    }
                    if (reader["Zip"] != DBNull.Value)
                    {
                        ClientShippingInfo.Zip = (string)reader["Zip"];
                    }
                    if (reader["Tax1"] != DBNull.Value)
                    {
                        ClientShippingInfo.Tax1 = Convert.ToDouble(reader["Tax1"]);
                    }
                    if (reader["Tax2"] != DBNull.Value)
                    {
                        ClientShippingInfo.Tax2 = Convert.ToDouble(reader["Tax2"]);
                    }
                    if (reader["TaxID"] != DBNull.Value)
                    {
                        ClientShippingInfo.TaxID = Convert.ToString(reader["TaxID"]);
                    }
                    if (reader["ExtraField1"] != DBNull.Value)
                    {
                        ClientShippingInfo.ExtraField1 = (string)reader["ExtraField1"];
                    }
                    if (reader["ExtraField2"] != DBNull.Value)
                    {
                        ClientShippingInfo.ExtraField2 = (string)reader["ExtraField2"];
                    }
                    if (reader["ExtraField3"] != DBNull.Value)
                    {
                        ClientShippingInfo.ExtraField3 = (string)reader["ExtraField3"];
                    }
                    if (reader["ExtraField4"] != DBNull.Value)
                    {
                        ClientShippingInfo.ExtraField4 = (string)reader["ExtraField4"];
                    }
                    if (reader["ExtraField5"] != DBNull.Value)
                    {
                        ClientShippingInfo.ExtraField5 = (string)reader["ExtraField5"];
                    }
                    if (reader["ShippingBranchID"] != DBNull.Value)
                    {
                        // The branch name is resolved through a further lookup while this reader
                        // is still open.
                        ClientShippingInfo.ShippingBranchName = GetShippingBranchName((System.Guid)reader["ShippingBranchID"]);
                    }
                }
            }//reader is closed here
            #endregion

            return ClientShippingInfo;
        }

        /// <summary>
        /// Get the shipping address information from the database.
        /// </summary>
        /// <param name="ShippingID">ID for shipping address record within configurator</param>
        /// <returns>client shipping info</returns>
        public ClientShippingInfo GetConfiguratorClientShippingInfo(System.Guid ShippingID)
        {
            // Shares ClientShippingAddressCache with GetClientInformationPassedToConfigurator, so
            // shipping info loaded by either method is reused by the other. A connection is opened
            // only on a cache miss.
            lock (m_oLockObject)
            {
                DataCachedByClientShippingAddress oDataCachedByClientShippingAddress;
                if (!m_oDataAccessCache.ClientShippingAddressCache.TryGetValue(ShippingID, out oDataCachedByClientShippingAddress))
                {
                    oDataCachedByClientShippingAddress = new DataCachedByClientShippingAddress();
                    m_oDataAccessCache.ClientShippingAddressCache[ShippingID] = oDataCachedByClientShippingAddress;
                }

                ClientShippingInfo ClientShippingInfo = oDataCachedByClientShippingAddress.ClientShippingInfo;
                if (ClientShippingInfo == null)
                {
                    using (DbConnection pplusConn = GetDBConnection())
                    {
                        ClientShippingInfo = GetConfiguratorClientShippingInfoFromDatabase(ShippingID, pplusConn);
                    }
                    // The result is cached even when no row was found, so later calls return the
                    // same default object without querying again.
                    oDataCachedByClientShippingAddress.ClientShippingInfo = ClientShippingInfo;
                }
                return ClientShippingInfo;
            }
        }

        /// <summary>
        /// Load client information from information database into the properties collection. If database connection is not
		/// specified will open new one only for the time of the load.
		/// </summary>
		///<param name="oCD">Client (contact) information from the database</param>		
		/// <remarks>
		///	Assumes that database connection has already been opened
		/// </remarks>
        public void GetClientInfo(ref ClientsStruct oCD)
        {
            // Passing a null connection makes the overload open its own connection and close it
            // when done.
            GetClientInfo(ref oCD, null);
        }

        /// <summary>
        /// Load client information from information database into the properties collection based on integration id. If database connection is not
        /// specified will open new one only for the time of the load.
        /// </summary>
        ///<param name="oCD">Client (contact) information from the database</param>		
        /// <remarks>
        ///	Assumes that database connection has already been opened
        /// </remarks>
        public void GetClientInfoFromIntegrationID(ref ClientsStruct oCD, string IntegrationID, Guid oUserID, DbConnection Connection)
        {
            // Does the same work as GetClientInfo, but selects the contact by the IntegrationID
            // parameter instead of by oCD.ClientID.
            lock (m_oLockObject)
            {
                //oConn will either stay at null or a new connection will be created in this method.
                DbConnection oConn = null;
                // Only a connection that this method opened itself is closed in finally. A
                // connection supplied by the caller is left open.
                bool bTransientConnection = false;
                try
                {
                    if (Connection == null)
                    {
                        oConn = GetDBConnection();
                        bTransientConnection = true;
                    }
                    else
                    {
                        oConn = Connection;
                    }

                    string sSQL = "Select * from contacts where IntegrationID = @IntegrationID";
                    using (DbCommand oComm = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, oConn))
                    {
                        oComm.CommandType = System.Data.CommandType.Text;
                        // IntegrationID is bound as a parameter and is not concatenated into the
                        // SQL text.
                        oComm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@IntegrationID", IntegrationID));
                        using (DbDataReader Reader = oComm.ExecuteReader())
                        {
                            FillClientStructFromRow(Reader, ref oCD);
                        }
                    }

                    // ShippingToContact runs after the row has filled the struct, so it works on
                    // the loaded values.
                    oCD.ShippingToContact();

                    // Contact, discount code and pricing profile preferences are loaded only when
                    // the filled struct reports HavePreferences. All three use the same
                    // connection.
                    if (oCD.HavePreferences)
                    {
                        LoadContactPreferences(ref oCD, oConn);
                        LoadDiscountCodePreferences(ref oCD, oConn);
                        ZALDETIA.CommonLibrary.Preferences.PricingProfile prefProfile = this.GetContactProfilePreference(oCD.ClientID, oConn);
                        oCD.PricingProfile = prefProfile;
                    }

                    // ClientIDs is loaded whether or not preferences exist, keyed by the ClientID
                    // that was just read from the row.
                    oCD.ClientIDs = this.LoadContactClientIDs(oCD.ClientID, oConn);

                }
                finally
                {
                    // The connection is closed only if it is still open, and this also runs when a
                    // load step throws.
                    if (bTransientConnection && oConn != null && oConn.State == System.Data.ConnectionState.Open)
                    {
                        CloseDBConnection(oConn);
                    }
                }

            }
        }



        /// <summary>
		/// Load client information from information database into the properties collection. If database connection is not
		/// specified will open new one only for the time of the load.
		/// </summary>
		///<param name="oCD">Client (contact) information from the database</param>		
		/// <remarks>
		///	Assumes that database connection has already been opened
		/// </remarks>
        public void GetClientInfo(ref ClientsStruct oCD, DbConnection Connection)
        {
            // The lookup key is oCD.ClientID, so the caller must set it before calling. Because
            // oCD is passed by ref, the fills below are visible to the caller.
            lock (m_oLockObject)
            {
                //oConn will either stay at null or a new connection will be created in this method.
                DbConnection oConn = null;
                bool bTransientConnection = false;
                try
                {
                    if (Connection == null)
                    {
                        oConn = GetDBConnection();
                        // The flag records that this method owns the connection, so finally closes
                        // only connections opened here.
                        bTransientConnection = true;
                    }
                    else
                    {
                        oConn = Connection;
                    }

                    string sSQL = "Select * from contacts where ClientID = @ClientID";
                    using (DbCommand oComm = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, oConn))
                    {
                        oComm.CommandType = System.Data.CommandType.Text;
                        // ClientID is bound as a parameter. Its value is read from the incoming
                        // struct before FillClientStructFromRow overwrites the struct.
                        oComm.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", oCD.ClientID));
                        using (DbDataReader Reader = oComm.ExecuteReader())
                        {
                            FillClientStructFromRow(Reader, ref oCD);
                        }
                    }

                    oCD.ShippingToContact();

                    // Preferences and the pricing profile are loaded only when HavePreferences is
                    // set on the filled struct. All of them share the connection chosen above.
                    if (oCD.HavePreferences)
                    {
                        LoadContactPreferences(ref oCD, oConn);
                        LoadDiscountCodePreferences(ref oCD, oConn);
                        ZALDETIA.CommonLibrary.Preferences.PricingProfile prefProfile = this.GetContactProfilePreference(oCD.ClientID, oConn);
                        oCD.PricingProfile = prefProfile;
                    }

                    // ClientIDs is always loaded, after the optional preference steps.
                    oCD.ClientIDs = this.LoadContactClientIDs(oCD.ClientID, oConn);

                }
                finally
                {
                    // An open connection is closed here only when this method created it.
                    // Otherwise the caller's connection is left as it was.
                    if (bTransientConnection && oConn != null && oConn.State == System.Data.ConnectionState.Open)
                    {
                        CloseDBConnection(oConn);
                    }
                }

            }
        }
    }
}
