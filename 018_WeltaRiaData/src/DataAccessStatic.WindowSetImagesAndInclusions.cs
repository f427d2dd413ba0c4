/*
 * Reads window sets, their images and names, inclusions and quick codes from the product tree
 * tables with SQL built on the caller's connection, and turns them into lists and tree nodes for
 * one client and user. Where a result is shared, the raw rows are kept through RunCachedLookup
 * under a key made of the method name and, where names are translated, the locale. The per-call
 * filters run afterwards on every call: restriction sets, window sets hidden by the security XML,
 * the filtered window set IDs, product group filter types and client alternate names.
 * AddWindowSets walks a tree recursively and calls GetWindowSetImages for each node, and the
 * filtered window set IDs travel by ref so they are fetched once and reused for the whole walk.
 * The schema version decides which tables and columns the queries may touch.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ProductGroups;
using WeltaRia.Data;
using WeltaRia.Data.Cache;
using ZALDETIA.User;
using FENMERO.ParadigmSqlRetry;
using DbType = ZALDETIA.CommonLibrary.DataProviderType;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Maps each retail product category ID to the window sets linked to it, read from the join
        /// of WindowSets and WindowSetsToRetailProductCategories. The connection is used as given,
        /// without the caching that other lookups here use.
        /// </summary>
        internal static Dictionary<int, List<RetailProductCategoryMapping>> GetRetailProductCategoryMappings(
            System.Data.IDbConnection connection, bool remoteMode, DBSchemaVersions schemaVersion)
        {
            var dictionary = new Dictionary<int, List<RetailProductCategoryMapping>>(); 
            // Schemas older than ShortSideAndRadiusDimensionFiltering get an empty dictionary
            // rather than null, so callers can look up categories without a null check; the link
            // table is only queried on newer schemas.
            if (schemaVersion < DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
            {
                return dictionary;
            }

            var sql = "SELECT WindowSets.TreeID, WindowSets.WindowSetID, WindowSetsToRetailProductCategories.CategoryID FROM WindowSets ";
            sql += "INNER JOIN WindowSetsToRetailProductCategories ";
            sql += "ON WindowSets.WindowSetID = WindowSetsToRetailProductCategories.WindowSetID ";

            using (var cmdCategories = connection.CreateCommand())
            {
                cmdCategories.CommandText = sql;
                cmdCategories.CommandType = CommandType.Text;
                using (var reader = cmdCategories.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var mapping = new RetailProductCategoryMapping();
                        mapping.TreeID = Convert.ToInt32(reader["TreeID"]);
                        mapping.WindowSetID = Convert.ToInt32(reader["WindowSetID"]);
                        mapping.CategoryID = Convert.ToInt32(reader["CategoryID"]);

                        // Each row is filed under its CategoryID through AddGroupedItem; for
                        // example rows (tree 1, set 4, category 9) and (tree 2, set 5, category 9)
                        // both go under key 9.
                        AddGroupedItem<int, RetailProductCategoryMapping>(dictionary, mapping.CategoryID, mapping);
                    }
                }
            }

            return dictionary;
        }

        /// <summary>
        /// Tells whether the root of the product tree (TreeID 0) holds anything: a window set that
        /// is not filtered out, a quick code, or a fully configured quick code.
        /// </summary>
        internal static bool IsWindowSetsQuickcodesAtRoot(IDbConnection Connection, bool RemoteMode, DBSchemaVersions dbSchema, 
            ClientInfo Client, ZALDETIA.User.clsUser user, WebConfiguratorContext currentContext, ref HashSet<int> lFilteredWindowsCache, 
            CentralizedProductFilterRuleSet cpfrSet, DbType? ProviderType, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            // A missing client is replaced by a default ClientInfo so GetFilteredWindowsets always
            // receives one.
            if (Client == null)
            {
                Client = new ClientInfo();
            }
            // The filtered IDs are fetched only when the caller has none yet; because the set is
            // passed by ref, the caller keeps it for later calls. The connection is wrapped in an
            // OnDemandConnection for that lookup.
            if (lFilteredWindowsCache == null)
            {
                lFilteredWindowsCache = new HashSet<int>(GetFilteredWindowsets(
                    new OnDemandConnection(Connection, false), ProviderType, Client, user, currentContext, dbSchema, cache, cacheSettings, cpfrSet));
            }

            // Turns the set into a comma list for the SQL, e.g. {5, 7} becomes "5,7".
            var lFilteredWindows = string.Join(",", Array.ConvertAll(lFilteredWindowsCache.ToArray(), x => x.ToString()));
            using (var conComp = Connection.CreateCommand())
            {
                string sql = "SELECT COUNT(TreeID) AS TreeIDCount FROM WindowSets ";
                sql += "where TreeID = 0 ";
                // The exclusion is added only when the schema has product filters and the set is
                // not empty, since an empty list would produce "not in ()", which SQL does not
                // accept.
                if (dbSchema >= DBSchemaVersions.ProductFilters && lFilteredWindowsCache.Count > 0)
                {
                    sql = sql + " And WindowSetID not in (" + lFilteredWindows + ")";
                }
                sql += "UNION ALL ";
                sql += "SELECT COUNT(TreeID) FROM QuickCode ";
                sql += "where TreeID = 0 ";
                if (dbSchema >= DBSchemaVersions.ProductFilters && lFilteredWindowsCache.Count > 0)
                {
                    // QuickCode rows are excluded by the same window set list as the WindowSets
                    // count.
                    sql = sql + " And WindowSetID not in (" + lFilteredWindows + ")";
                }
                sql += "UNION ALL ";
                // Fully configured quick codes are counted with no filter clause.
                sql += "SELECT COUNT(TreeID) FROM FullyConfiguredQuickCodes ";
                sql += "where TreeID = 0";


                using (var cmd = Connection.CreateCommand())
                {
                    cmd.CommandText = sql;
                    cmd.CommandType = CommandType.Text;
                    using (var reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // In a UNION ALL the result columns take their names from the first
                            // SELECT, so all three count rows are read through the TreeIDCount
                            // alias. The loop returns at the first non-zero count, and false is
                            // reached only when all three are zero.
                            if (Convert.ToInt32(reader["TreeIDCount"]) > 0)
                                return true;
                        }
                    }
                }
            }
            return false;
        }

        //Retrieves the list of all window set images for the specified tree identifier. It also
        //Handles 2 important bits of security for the user. One is by providing a list of all window set IDs that
        //this instance of an application has access to. This list is static and static for the length of the
        //application instance. The second is to provide a list of window sets that are to be hidden from view.
        //This list is derived from user security groups by the web configurator and generated into a single application server
        //instance configuration setting. It can be instantaneous if needed.
        //The method also retrieves all alternate window set descriptions
        internal static WindowSetImagesList GetWindowSetImages(int treeID,
            HashSet<int> restrictToWindowSetIDs, bool loadIcon, string securityXML, DbType? localDataProviderType, OnDemandConnection connection, ParadigmPlusAppConfig appConfig,
            LinkedObjectsForProductGroupsFlags usedProductGroupObjectFilterTypes,
            clsProductGroupsHelper productGroupHelper,
            System.Collections.Hashtable productGroups,
            ClientInfo client,
            ZALDETIA.User.clsUser user,
            WebConfiguratorContext currentContext,
            string businessSegmentCode,
            int brandID,
            bool enableTranslator,
            Translator translator,
            DBSchemaVersions dbSchema, ref HashSet<int> filteredWindowsCache,
            CentralizedProductFilterRuleSet cpfrSet, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            var wiList = new WindowSetImagesList();

            // The cache key holds the tree, locale and whether icons are loaded, so rows with and
            // without icon bytes, or with names in different languages, are cached apart. User,
            // client and security inputs are not in the key, which is why all filtering below runs
            // on every call over the cached rows.
            string key = string.Join(KeySeparator, "GetWindowSetImages", treeID, GetLocaleCacheKey(enableTranslator, translator), loadIcon);
            var imagesUncached = RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree, key, () => 
                GetWindowSetImagesUncached(treeID, loadIcon, localDataProviderType, connection, enableTranslator, translator, dbSchema));
            // A tree with no window sets returns an empty list before the alternate names,
            // security XML and filtered IDs are looked up.
            if (imagesUncached.Length == 0)
            {
                return wiList;
            }

            // Alternate names are fetched before the null client is replaced below, so when no
            // client was passed this lookup gets Guid.Empty.
            var altDescList = GetAltDescriptions(client == null ? Guid.Empty : client.ClientID, connection, dbSchema, localDataProviderType, cache, cacheSettings);

            if (client == null)
            {
                client = new ClientInfo();
            }

            bool useProductGroupDates = false;
            // Product group checks run only when the app config turns product group dates on and
            // window sets are among the used product group filter types; otherwise no key is built
            // and no filter type is asked for.
            if ((appConfig != null && appConfig.UseProductGroupDates &&
                LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowSet, usedProductGroupObjectFilterTypes)))
            {
                useProductGroupDates = true;
            }
            // One key object is created lazily and overwritten with SetData for each window set,
            // instead of one per row.
            ProductGroupKey key2 = null;

            //Get the hidden windowsets so we can do the Hide check instead of the visibility check during cart load
            ArrayList hiddenWindowsets = new ArrayList();
            bool showAllWindowset = true;
            // With no security XML nothing is hidden and showAllWindowset stays true; with XML,
            // the hidden list is read but consulted only when ShowAllWindowset does not validate.
            if (!String.IsNullOrEmpty(securityXML))
            {
                hiddenWindowsets = GetHiddenWindowsets(securityXML);
                showAllWindowset = UserSecurityParser.ValidateSecurity(securityXML, "ShowAllWindowset");
            }


            // Filled at most once per caller through the ref parameter; AddWindowSets relies on
            // this so the set is not fetched again for every tree node.
            if (filteredWindowsCache == null)
            {
                filteredWindowsCache = GetFilteredWindowsets(connection, localDataProviderType, client, user, currentContext, dbSchema, cache, cacheSettings, cpfrSet);
            }

            // The checks run in order: restriction set, hidden list, filtered IDs, product group
            // filter type; a window set must pass all four to be added.
            foreach (var imageUncached in imagesUncached)
            {
                // A null restriction set means no restriction, while a non-null empty one drops
                // every window set.
                if (restrictToWindowSetIDs != null && !restrictToWindowSetIDs.Contains(imageUncached.WindowSetID))
                    continue;

                if (!showAllWindowset)
                {
                    // The hidden list holds strings, so the ID is compared as its decimal text.
                    if (HideThisNode(hiddenWindowsets, imageUncached.WindowSetID.ToString()) == true)
                        continue;
                }

                if (useProductGroupDates)
                {
                    if (key2 == null)
                    {
                        key2 = new ProductGroupKey();
                    }
                    key2.SetData(LinkedObjectsForProductGroups.WindowSet, imageUncached.WindowSetID);
                }

                if (filteredWindowsCache.Contains(imageUncached.WindowSetID))
                    continue;

                // Any filter type other than NotFiltered drops the window set from the result.
                // AddWindowSets later asks for the filter type again, but it only sees window sets
                // that already passed this check.
                if (useProductGroupDates && productGroupHelper.GetObjectFilterType(productGroups, key2, client.ClientID, businessSegmentCode, null) !=
                    FilteringTypes.NotFiltered)
                    continue;

                var image = new WindowSetImages();
                image.WindowSetID = imageUncached.WindowSetID;
                // The brand comes from the caller, not from the row, so the same cached rows can
                // serve any brand.
                image.BrandID = brandID;

                image.Order = imageUncached.Order;

                image.InfoLinkIconURL = imageUncached.InfoLinkIconURL;
                image.InfoLinkToolTipMessage = imageUncached.InfoLinkToolTipMessage;
                image.InfoLinkURL = imageUncached.InfoLinkURL;

                // Icon bytes exist only if the cache entry was built with loadIcon; each result
                // gets its own MemoryStream over those bytes, so stream positions are not shared
                // between results.
                if (loadIcon && imageUncached.ImageBytes != null)
                {
                    image.Image = new MemoryStream(imageUncached.ImageBytes);
                }

                // A client's alternate name for the window set, when one exists, takes the place
                // of the translated name from the cached row; only the first match is used.
                var altDesc = altDescList.FirstOrDefault(x => x.WindowSetID == image.WindowSetID);
                if (altDesc != null)
                {
                    image.Name = altDesc.AlternateWSName;
                }
                else
                {
                    image.Name = imageUncached.Name;
                }

                wiList.Add(image);
            }

            return wiList;
        }

        /// <summary>
        /// Reads the window sets of one tree, ordered by fldOrder, with translated names and, when
        /// asked, the icon bytes. It does no security or product filtering, so its result can be
        /// cached and shared by GetWindowSetImages.
        /// </summary>
        internal static CachedWindowSetImage[] GetWindowSetImagesUncached(int treeID, bool loadIcon, DbType? localDataProviderType, OnDemandConnection connection, 
            bool enableTranslator, WeltaRia.Translator translator, DBSchemaVersions dbSchema)
        {
            var list = new List<CachedWindowSetImage>();

            // Columns are appended only when needed: the icon when loadIcon is set, the info links
            // from ShortSideAndRadiusDimensionFiltering on. With loadIcon false on an older schema
            // and tree 3 the text is "select WindowSetID,DispName,fldOrder from WindowSets WHERE
            // TreeID = 3 ORDER BY fldOrder".
            StringBuilder sql = new StringBuilder("select WindowSetID,DispName,fldOrder");
            if (loadIcon)
            {
                sql.Append(",Icon");
            }

            if (dbSchema >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
            {
                sql.Append(AddInfoLinksSelect());
            }

            sql.Append(" from WindowSets ");
            sql.Append("WHERE TreeID = ").Append(treeID);
            sql.Append(" ORDER BY fldOrder");

            using (var cmd = connection.Connection.CreateCommand())
            {
                cmd.CommandText = sql.ToString();
                cmd.CommandType = CommandType.Text;
                using (IDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var img = new CachedWindowSetImage();
                        img.WindowSetID = Convert.ToInt32(reader["WindowSetID"]);

                        // Must match the select above: info link columns are read only on schemas
                        // where AddInfoLinksSelect added them.
                        if (dbSchema >= DBSchemaVersions.ShortSideAndRadiusDimensionFiltering)
                        {
                            AddInfoLinks(img, reader, TranslationTables.WindowSets,
                                img.WindowSetID.ToString(), enableTranslator, translator);
                        }

                        object value;

                        if (loadIcon)
                        {
                            value = reader["Icon"];
                            // A null icon leaves ImageBytes null, which GetWindowSetImages treats
                            // as no image.
                            if (value != DBNull.Value)
                            {
                                img.ImageBytes = (byte[])value;
                            }
                        }

                        value = reader["fldOrder"];
                        // A null fldOrder leaves Order at its default value.
                        if (value != DBNull.Value)
                        {
                            img.Order = Convert.ToInt32(value);
                        }

                        img.Name = reader["dispname"].ToString();
                        // The display name passes through Translate with the window set ID as the
                        // row key, so the cached name is already in the locale that is part of the
                        // cache key.
                        img.Name = Translate(img.Name, TranslationTables.WindowSets, img.WindowSetID.ToString(), "DispName",
                            enableTranslator, translator);
                        list.Add(img);                        
                    }
                }
            }
            
            return list.ToArray();
        }

        /// <summary>
        /// Returns true when any entry equals the name by ordinal string comparison; an empty list
        /// hides nothing, and "12" matches only that exact text, not " 12" or "012".
        /// </summary>
        internal static bool HideThisNode(System.Collections.ArrayList HiddenNodes, string NodeName)
        {
            foreach (string s in HiddenNodes)
            {
                if (s == NodeName)
                    return true;
            }
            return false;

        }

        /// <summary>
        /// Collects hidden window set IDs from the security XML: under the root's Configurators
        /// element it finds the first child whose first attribute, as read by GetAttrValue, is
        /// "ParadigmPlus", and returns the first attribute of each child of its Windowsets element.
        /// Malformed XML makes LoadXml throw.
        /// </summary>
        internal static System.Collections.ArrayList GetHiddenWindowsets(string SecurityXML)
        {
            System.Collections.ArrayList ReturnHiddenWindowsets = new System.Collections.ArrayList();
            System.Xml.XmlDocument xmlDoc = new System.Xml.XmlDocument();
            // Resolving external resources while loading the XML is turned off.
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(SecurityXML);
            System.Xml.XmlNode xNodeConfigurators = xmlDoc.DocumentElement.SelectSingleNode("Configurators");
            // Without a Configurators element the list comes back empty.
            if (xNodeConfigurators != null)
            {
                foreach (System.Xml.XmlNode xNodeConfigurator in xNodeConfigurators.ChildNodes)
                {
                    if (GetAttrValue(xNodeConfigurator, 0) == "ParadigmPlus")
                    {
                        System.Xml.XmlNode xNodeWindowSet = xNodeConfigurator.SelectSingleNode("Windowsets");

                        // Only the first ParadigmPlus configurator is read: when it has no
                        // Windowsets element the search stops with an empty list instead of going
                        // on to later configurators.
                        if (xNodeWindowSet == null)
                        {
                            break;
                        }

                        foreach (System.Xml.XmlNode xNodeWindowSetId1 in xNodeWindowSet.ChildNodes)
                        {
                            ReturnHiddenWindowsets.Add(GetAttrValue(xNodeWindowSetId1, 0));
                        }
                        break;
                    }
                }
            }
            return ReturnHiddenWindowsets;

        }

        /// <summary>
        /// Adds a WindowSetTreeNode under the parent for each window set of the parent's tree that
        /// GetWindowSetImages lets through, then repeats for every child of Normal node type, so
        /// whole subtrees are filled. Icons are not loaded for tree nodes.
        /// </summary>
        internal static void AddWindowSets(NormalTreeNode parent, 
            HashSet<int> restrictToWindowSetIDs, ParadigmPlusAppConfig appConfig, 
            LinkedObjectsForProductGroupsFlags usedProductGroupObjectFilterTypes, int BrandID, clsProductGroupsHelper productGroupHelper,
            System.Collections.Hashtable productGroups, ClientInfo client, ZALDETIA.User.clsUser user, WebConfiguratorContext currentContext, string businessSegmentCode, string securityXML, DbType? localDataProviderType, OnDemandConnection connection, bool enableTranslator, WeltaRia.Translator translator, DBSchemaVersions dbSchema, 
            ref HashSet<int> filteredWindowsCache, CentralizedProductFilterRuleSet cpfrSet , FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            if (client == null)
            {
                client = new ClientInfo();
            }
            WindowSetImagesList windowSetImages = GetWindowSetImages(parent.ID, restrictToWindowSetIDs, 
                false, securityXML, localDataProviderType, connection, appConfig, usedProductGroupObjectFilterTypes, productGroupHelper, productGroups,
                client, user, currentContext, businessSegmentCode, BrandID, enableTranslator, translator, dbSchema, ref filteredWindowsCache, cpfrSet, cache, cacheSettings);

            // New nodes are appended after any children the parent already has.
            if (parent.Children == null)
            {
                parent.Children = new ArrayList();
            }

            bool useProductGroupDates = false;
            if ((appConfig != null && appConfig.UseProductGroupDates &&
                LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowSet, usedProductGroupObjectFilterTypes)))
            {
                useProductGroupDates = true;
            }
            ProductGroupKey key = null;
            foreach (var windowSetImage in windowSetImages)
            {
                WindowSetTreeNode tree = new WindowSetTreeNode();
                tree.WindowSetID = windowSetImage.WindowSetID;
                tree.DisplayName = windowSetImage.Name;
                tree.ID = windowSetImage.WindowSetID;
                tree.BrandID = BrandID;
                FilteringTypes objFilter;
                if (useProductGroupDates)
                {
                    if (key == null)
                    {
                        key = new ProductGroupKey();
                    }
                    key.SetData(LinkedObjectsForProductGroups.WindowSet, windowSetImage.WindowSetID);
                    // The new node is handed to GetObjectFilterType together with the key.
                    objFilter = productGroupHelper.GetObjectFilterType(productGroups,
                                        key,
                                        client.ClientID, businessSegmentCode, tree);
                }
                else
                {
                    // Without product group dates no group is attached and every node is marked
                    // NotFiltered.
                    tree.ActiveProductGroup = null;
                    objFilter = FilteringTypes.NotFiltered;
                }
                tree.FilterType = objFilter;
                parent.Children.Add(tree);
            }

            // The loop covers all children, including the nodes just added, and recurses only into
            // those whose NodeType is Normal; the same filteredWindowsCache, filled at most once,
            // is passed down by ref.
            foreach (TreeNode node in parent.Children)
            {
                if (node.NodeType == TreeNodeType.Normal)
                    AddWindowSets((NormalTreeNode)node, restrictToWindowSetIDs, appConfig,
                        usedProductGroupObjectFilterTypes, BrandID, productGroupHelper, productGroups, client, user, currentContext, businessSegmentCode, securityXML, localDataProviderType, connection, enableTranslator, translator, dbSchema, ref filteredWindowsCache, cpfrSet, cache, cacheSettings);
            }
        }

        /// <summary>
        /// Returns the IDs of trees that contain the chosen window sets. The WindowSetID to TreeID
        /// pairs are read once and cached under a fixed key, and selection happens on each call.
        /// </summary>
        internal static HashSet<int> GetIncludedTreeIDs(HashSet<int> restrictToWindowSetIDs, bool allWindowSets, DbType? localDataProviderType,
            OnDemandConnection connection, bool excludeWindowSets, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            const string key = "IncludedTreeIDs";
            var windowSetIDsToTreeIDs = RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree, key, () =>
            {
                StringBuilder sql = new StringBuilder();
                sql.Append("select WindowSetID, TreeID from WindowSets");

                var results = new List<Tuple<int, int>>();

                using (var command = connection.Connection.CreateCommand())
                {
                    command.CommandText = sql.ToString();
                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            results.Add(new Tuple<int, int>(reader.GetInt32(0), reader.GetInt32(1)));
                        }
                    }
                }

                return results;
            });

            var treeIDs = new HashSet<int>();
            // When allWindowSets is set or the restriction set is null, every tree that has a
            // window set is returned.
            if (!allWindowSets && restrictToWindowSetIDs != null)
            {
                // With pairs (1, 10), (2, 10), (3, 20) and restriction {1}: excluding gives {10,
                // 20}, because window set 2 still keeps tree 10; including gives {10}. In exclude
                // mode a tree drops out only when all its window sets are in the restriction.
                if (excludeWindowSets)
                {
                    foreach (var item in windowSetIDsToTreeIDs)
                    {
                        if (!restrictToWindowSetIDs.Contains(item.Item1))
                        {
                            treeIDs.Add(item.Item2);
                        }
                    }
                }
                else
                {
                    foreach (var item in windowSetIDsToTreeIDs)
                    {
                        if (restrictToWindowSetIDs.Contains(item.Item1))
                        {
                            treeIDs.Add(item.Item2);
                        }
                    }
                }
            }
            else
            {
                foreach (var item in windowSetIDsToTreeIDs)
                {
                    treeIDs.Add(item.Item2);
                }
            }
            return treeIDs;
        }

        /// <summary>
        /// Runs a query whose first column holds window set IDs and returns them as a set, cached
        /// per query text. An empty or null query returns null, which differs from the empty set
        /// returned by a query with no rows.
        /// </summary>
        internal static HashSet<int> RunInclusionsQuery(string query, OnDemandConnection connection, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            if (string.IsNullOrEmpty(query))
            {
                return null;
            }

            string key = string.Join(KeySeparator, "IncludedWindowSetIDs", query);
            return RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree, key, () =>
            {
                var results = new HashSet<int>();
                using (var command = connection.Connection.CreateCommand())
                {
                    command.CommandText = query;
                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // Column 0 is read as a 32-bit integer; duplicate IDs collapse into
                            // one set entry.
                            results.Add(reader.GetInt32(0));
                        }
                    }
                }
                return results;
            });
        }

        //method for getting the list of all windowsets
        public static ArrayList GetAllWindowsets(IInternalDataAccess dataAccess,OnDemandConnection connection)
        {
            // The key includes the locale because names are translated inside the cached lookup.
            string key = string.Join(KeySeparator, "GetAllWindowsets", GetLocaleCacheKey(dataAccess.EnableTranslator, dataAccess.Translator));
            WindowSetInfo[] windowsetInfos = RunCachedLookup(dataAccess.Cache, dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree, key, 
                () =>
                {
                    StringBuilder sql = new StringBuilder();
                    // Rows are ordered by WindowSetID, so the returned list follows ID order.
                    sql.Append("select WindowSetID, Name, TreeID from WindowSets")
                    .Append(" order by WindowSetID");

                    var windowsets = new List<WindowSetInfo>();

                    using (var command = connection.Connection.CreateCommand())
                    {
                        command.CommandText = sql.ToString();
                        using (var reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                var info = new WindowSetInfo();

                                info.WindowSetID = reader.GetInt32(0);
                                info.WindowSetName = reader.GetString(1);
                                info.TreeID = reader.GetInt32(2);

                                info.WindowSetName = Translate(info.WindowSetName, TranslationTables.WindowSets,
                                    info.WindowSetID.ToString(), "Name", dataAccess.EnableTranslator, dataAccess.Translator);

                                windowsets.Add(info);
                            }
                        }
                    }

                    return windowsets.ToArray();
                });

            var list = new ArrayList();
            // Alternate names are fetched on each call for the client of dataAccess, outside the
            // cached lookup, so one cache entry serves every client.
            var altDescList = GetAltDescriptions(dataAccess.ClientID, connection, dataAccess.CurrentSchemaVersion, dataAccess.LocalDataProviderType, dataAccess.Cache, dataAccess.CacheSettings);

            //the alternate window set names are applied to each copy of the cached window set infos,
            //so that callers of this method get the same names as elsewhere.
            foreach (var windowSetInfo in windowsetInfos)
            {
                var newItem = windowSetInfo.Clone();

                // Only the first alternate name found for an ID is used.
                var altDesc = altDescList.FirstOrDefault(x => x.WindowSetID == newItem.WindowSetID);
                if (altDesc != null)
                {
                    newItem.WindowSetName = altDesc.AlternateWSName;
                }

                list.Add(newItem);
            }

            return list;
        }

        //Method to retreive all the Custom inclusion windowsets for a windowset and location.
        internal static System.Collections.ArrayList GetCustomInclusions(int windowSetID, CustomLocation location,
            IInternalDataAccess dataAccess, IDbConnection connection)
        {
            // Not cached: each call queries CustomInclusions directly on the given connection. The
            // result lists the included window sets, not the one asked about, and columns are read
            // by position, so the select order (ID, name, tree) must be kept.
            System.Collections.ArrayList customInclusions = new System.Collections.ArrayList();

            System.Text.StringBuilder sql = new System.Text.StringBuilder();

            sql.Append("select WindowSets.WindowSetID, WindowSets.Name, WindowSets.TreeID from WindowSets");

            sql.Append(" inner join CustomInclusions");

            // Rows stored under CustomLocation.Both match every location, in addition to rows for
            // the requested one.
            sql.Append(" on CustomInclusions.WindowSetIncluded = WindowSets.WindowSetID where CustomInclusions.WindowSetID = ").Append(windowSetID)
                .Append(" and (CustomInclusions.Location = ").Append(Convert.ToInt32(location)).Append(" or CustomInclusions.Location = ").Append(Convert.ToInt32(CustomLocation.Both)).Append(")");




            // Unlike GetAllWindowsets, no client alternate names are applied here; only the
            // translated Name is returned.
            using (var command = connection.CreateCommand())
            {
                command.CommandText = sql.ToString();
                command.CommandType = CommandType.Text;
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var info = new WindowSetInfo();
                        info.WindowSetID = reader.GetInt32(0);
                        info.TreeID = reader.GetInt32(2);
                        info.WindowSetName = Translate(reader.GetString(1), TranslationTables.WindowSets,
                            info.WindowSetID.ToString(), "Name", dataAccess.EnableTranslator, dataAccess.Translator);

                        customInclusions.Add(info);
                    }
                }
            }

            return customInclusions;
        }

        /// <summary>
        /// Lists the window sets that the Inclusions table marks as included for the given window
        /// set, with no location condition and no caching; rows are read by position as in
        /// GetCustomInclusions.
        /// </summary>
        internal static System.Collections.ArrayList GetAllowedWISDs(int windowSetID, IInternalDataAccess dataAccess, IDbConnection connection)
        {
            System.Collections.ArrayList AllowedWISDs = new System.Collections.ArrayList();

            System.Text.StringBuilder sql = new System.Text.StringBuilder();

            sql.Append("select WindowSets.WindowSetID, WindowSets.Name, WindowSets.TreeID from WindowSets");

            sql.Append(" inner join Inclusions");

            sql.Append(" on Inclusions.WindowSetIncluded = WindowSets.WindowSetID where Inclusions.WindowSetID = ").Append(windowSetID);




            using (var command = connection.CreateCommand())
            {
                command.CommandText = sql.ToString();
                command.CommandType = CommandType.Text;
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var info = new WindowSetInfo();
                        info.WindowSetID = reader.GetInt32(0);
                        info.TreeID = reader.GetInt32(2);
                        // Translated with the window set ID as row key, the same way as
                        // GetAllWindowsets, so the text matches apart from alternate names.
                        info.WindowSetName = Translate(reader.GetString(1), TranslationTables.WindowSets,
                            info.WindowSetID.ToString(), "Name", dataAccess.EnableTranslator, dataAccess.Translator);

                        AllowedWISDs.Add(info);
                    }
                }
            }

            return AllowedWISDs;
        }


        //retreive the complete list of all Prebuilt QuickCodes, leaving out every quickcode
        //whose windowset is filtered out.
        internal static QuickCodeList GetAllQuickCodes(IInternalDataAccess dataAccess, OnDemandConnection conn)
        {
            // The complete quick code list is cached under one fixed key; the filtered window set
            // check runs on every call, so one cache entry serves all users.
            var allQuickCodes = RunCachedLookup(dataAccess.Cache, dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree, "GetAllQuickCodes", 
            () => { return GetAllQuickCodesUncached(dataAccess, conn.Connection); });
           
            // Capacity is the full cached count; filtering can leave fewer entries.
            var list = new QuickCodeList(allQuickCodes.Count);
            foreach (QuickCode quickCode in allQuickCodes)
            {
                // GetFilteredWindowSetIDs is called once per quick code, and a quick code is
                // dropped when its WSID is in that set.
                if (dataAccess.GetFilteredWindowSetIDs().Contains(quickCode.WSID))
                {
                    continue;
                }

                // Each kept quick code is cloned so callers cannot change the cached objects.
                list.Add(quickCode.Clone());
            }
            return list;
        }

    }
}
