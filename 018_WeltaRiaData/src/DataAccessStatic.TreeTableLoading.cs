/*
 * Builds the product tree and related lookups from the database. LoadTreeTable reads Tree rows
 * once per locale into a cached list. FilterTreeRecords drops rows hidden by security XML, token
 * or product-group-date rules. ConvertTreeNodes turns the remaining rows into TreeNodeWithParent
 * entries keyed by tree ID. BuildHierarchy links those entries to their parents, and
 * ApplyProductFilters trims the result to tree IDs derived from a windowset set. The other members
 * return alternate client descriptions, token node IDs and names, marketing text,
 * centralized-product-filter decisions per window set, window set icons and retail category nodes,
 * mostly through RunCachedLookup under the ProductTree cache type.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Caching;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.LocalDataAccess;
using WeltaRia.Data;
using WeltaRia.Data.Cache;
using ZALDETIA.User;
using FENMERO.ParadigmSqlRetry;

namespace WeltaRia.Data
{
	internal partial class DataAccessStatic
	{
		#region Cache Key Concat Static

		/// <summary>
		/// load ProductTree into memory
		/// </summary>
		private static List<CachedTreeNode> LoadTreeTable(
			DBSchemaVersions schemaVersion,
			DataProviderType? providerType,
			OnDemandConnection connection,
			FENMEROObjectCache cache,
			DataAccessCacheTimeToLiveSettings cacheSettings,
			bool enableTranslator,
			Translator translator)
		{
			// The key carries the locale, so each language gets its own cached list of translated
			// names, while all callers in the same locale share one list.
			string key = string.Join(KeySeparator, "Tree", GetLocaleCacheKey(enableTranslator, translator));
			return RunCachedLookup(cache, cacheSettings,
				DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree,
				key,
				() =>
				{
					// Each flag both adds a column to the select and guards the read of that
					// column below. A column read without being selected would fail on the reader,
					// so the select and the read must change together.
					bool useTags = HasTreeTagColumn(connection, schemaVersion, providerType);
					bool useTokenIDs = schemaVersion >= DBSchemaVersions.TreeTokens;
					bool includeImageLocation = schemaVersion >= DBSchemaVersions.QuickCodeAddEditStoredProcedure;
					bool includeQuestionName = schemaVersion >= DBSchemaVersions.MullHelpImages;
					// ShortInfo and LongInfo are selected only on SQL Server, and only when the
					// schema is at Boneyard or later.
					bool supportA30Info = DataAccessExtensions.IsSqlServer(providerType) && schemaVersion >= DBSchemaVersions.Boneyard;
					bool includeInfoLinks = schemaVersion >= DBSchemaVersions.WindowsetCallSizes;
					var sql = new StringBuilder();
					sql.Append("select ID, Parent, Name, TreeOrder, Icon");

					if (useTags)
						sql.Append(", Tag");

					if (useTokenIDs)
						sql.Append(", TokenNodeID");

					if (supportA30Info)
						sql.Append(", ShortInfo, LongInfo");

					if (includeImageLocation)
						sql.Append(", ImageLocation");

					if (includeQuestionName)
						sql.Append(", QuestionName");

					if (includeInfoLinks)
					{
						// The second call uses the "_Child" suffix. Those columns are read back
						// into AnswerInfoLink, and the unsuffixed ones go into QuestionInfoLink.
						sql.Append(AddInfoLinksSelect("tree"));
						sql.Append(AddInfoLinksSelect("tree", "_Child"));
					}
					sql.Append(" from Tree");
					var records = new List<CachedTreeNode>();
					using (IDbCommand cmd = connection.Connection.CreateCommand())
					{
						cmd.CommandText = sql.ToString();
						using (IDataReader reader = cmd.ExecuteReader())
						{
							while (reader.Read())
							{
								object value;
								var record = new CachedTreeNode();
								record.TreeID = Convert.ToInt32(reader["ID"]);
								record.ParentID = Convert.ToInt32(reader["Parent"]);
								// A row whose ID equals its Parent is dropped entirely. It never
								// reaches the cache, so BuildHierarchy can never make a node its
								// own parent.
								if (record.TreeID != record.ParentID)
								{
									if (useTags)
									{
										value = reader["Tag"];
										if (value != DBNull.Value)
										{
											record.Tag = value.ToString();
										}
									}
									if (useTokenIDs)
									{
										value = reader["TokenNodeID"];
										if (value != DBNull.Value)
										{
											record.TokenNodeID = Convert.ToInt32(value);
										}
									}
									string nodeID = record.TreeID.ToString();
									record.RawName = reader["Name"].ToString();
									// RawName keeps the untranslated text because
									// FilterTreeRecords compares hidden names against it. The node
									// ID is the translation key, with "Name" as the column.
									record.TranslatedName = Translate(record.RawName, TranslationTables.Tree, nodeID, "Name", enableTranslator, translator);
									value = reader["Icon"];
									if (value != DBNull.Value)
									{
										// The icon stays as raw bytes in the cache.
										// ConvertTreeNodes makes a new Bitmap from these bytes on
										// each conversion.
										record.Icon = (byte[])value;
									}
									// A null TreeOrder leaves the record's default order in place.
									value = reader["TreeOrder"];
									if (value != DBNull.Value)
									{
										record.TreeOrder = Convert.ToInt32(value);
									}
									if (supportA30Info)
									{
										value = reader["ShortInfo"];
										if (value != DBNull.Value)
										{
											record.ShortInfo = value.ToString();
										}
										value = reader["LongInfo"];
										if (value != DBNull.Value)
										{
											record.LongInfo = value.ToString();
										}
									}
									if (includeImageLocation)
									{
										value = reader["ImageLocation"];
										if (value != DBNull.Value)
										{
											record.ImageLocation = value.ToString();
										}
									}
									if (includeQuestionName)
									{
										value = reader["QuestionName"];
										if (value != DBNull.Value)
										{
											record.QuestionName = value.ToString();
											// QuestionName is translated only from
											// ProductSelectionSectionTranslations onward. On older
											// schemas the stored text is used as it is.
											if (schemaVersion >= DBSchemaVersions.ProductSelectionSectionTranslations)
												record.QuestionName = Translate(record.QuestionName, TranslationTables.Tree, nodeID, "QuestionName", enableTranslator, translator);
										}

										// This block is nested in the QuestionName branch, so info
										// links are filled only when includeQuestionName also
										// holds.
										if (includeInfoLinks)
										{
											AddInfoLinks("Tree", record.QuestionInfoLink, reader, TranslationTables.Tree, nodeID, enableTranslator, translator);
											AddInfoLinks("Tree", record.AnswerInfoLink, reader, "_Child", TranslationTables.Tree, nodeID, enableTranslator, translator);
										}
									}
									records.Add(record);
								}
							}
						}
					}
					// This list becomes the cached value for the key. Later calls in the same
					// locale get it back without running the query.
					return records;
				});
		}

		/// <summary>
		/// Returns a new list and leaves the input untouched. A node is skipped at the first rule
		/// that hides it: tag, tree ID, raw name, token, then product-group dates.
		/// </summary>
		private static List<CachedTreeNode> FilterTreeRecords(List<CachedTreeNode> unfiltered,
			string securityXML, ParadigmPlusAppConfig appConfig, int tokenID, LinkedObjectsForProductGroupsFlags usedProductGroupObjectFilterTypes,
			clsProductGroupsHelper productGroupHelper, Hashtable productGroups, ClientInfo client, string businessSegmentCode)
		{
			TreeTagList hiddenTags;
			HashSet<int> hiddenTreeNodes;
			HashSet<string> hiddenNames;
			// The security XML is parsed once into three sets, hidden tags, tree IDs and names,
			// which are then checked for every node.
			GetHiddenTreeInformation(securityXML, out hiddenTags, out hiddenTreeNodes, out hiddenNames);
			
			// Date checks run only when the config enables them and tree-node filter types are in
			// use. Otherwise productGroupKey stays null and is never touched.
			bool checkProductGroupDates = appConfig != null && appConfig.UseProductGroupDates 
				&& LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(
					LinkedObjectsForProductGroupsFlags.TreeNode, usedProductGroupObjectFilterTypes);
			ProductGroupKey productGroupKey = checkProductGroupDates ? new ProductGroupKey() : null;
			var filtered = new List<CachedTreeNode>();
			foreach (var node in unfiltered)
			{
				// Nodes with no tag skip the tag check, so they are never hidden by tag.
				if ((!string.IsNullOrEmpty(node.Tag)) &&
					(HideThisTagNode(hiddenTags, node.Tag)))
					continue;
				if ((hiddenTreeNodes.Count > 0) &&
					(hiddenTreeNodes.Contains(node.TreeID)))
					continue;
				if ((hiddenNames.Count > 0) &&
					(hiddenNames.Contains(node.RawName)))
					continue;
				// A node is kept when no token is given, when token filtering is off, when the
				// node has no token, or when the tokens match. Example: with tokenID 5, nodes with
				// token 0 or 5 stay and a node with token 7 is skipped.
				if ((tokenID > 0) &&
					(appConfig != null) &&
					(appConfig.UseTokenFiltering) &&
					(node.TokenNodeID > 0) &&
					(tokenID != node.TokenNodeID))
					continue;
				if (checkProductGroupDates)
				{
					// One key object is reused; SetData overwrites it for each node before the
					// lookup.
					productGroupKey.SetData(LinkedObjectsForProductGroups.TreeNode, node.TreeID);
					// Anything other than NotFiltered hides the node, including inactive-until-date
					// results.
					if (productGroupHelper.GetObjectFilterType(productGroups, productGroupKey, 
						client.ClientID, businessSegmentCode, null) != FilteringTypes.NotFiltered)
					continue;
				}
				filtered.Add(node);
			}
			return filtered;
		}

		/// <summary>
		/// Returns a dictionary keyed by TreeID. Dictionary.Add throws ArgumentException if two
		/// records share a TreeID.
		/// </summary>
		private static Dictionary<int, TreeNodeWithParent> ConvertTreeNodes(
				List<CachedTreeNode> records,
				int brandID)
		{
			var nodeToParentID = new Dictionary<int, TreeNodeWithParent>();
			foreach (var record in records)
			{
				var node = new TreeNodeWithParent(record.TreeID, record.ParentID);
				node.TreeNode.BrandID = brandID;
				node.TreeNode.DisplayName = record.TranslatedName;
				if (record.Icon != null)
				{
					// The MemoryStream is not disposed here, because a GDI+ Bitmap needs its
					// source stream for as long as the bitmap lives.
					node.TreeNode.TreeIcon = new Bitmap(new MemoryStream(record.Icon));
				}
				node.TreeNode.Order = record.TreeOrder;
				node.TreeNode.ShortInfo = record.ShortInfo;
				node.TreeNode.LongInfo = record.LongInfo;
				node.TreeNode.ImageRelativePath = record.ImageLocation;
				node.TreeNode.QuestionName = record.QuestionName;

				// Info link values are copied field by field into the node's own link objects, so
				// the node does not hold the cached record's link instances.
				node.TreeNode.QuestionInfoLink.InfoLinkURL = record.QuestionInfoLink.InfoLinkURL;
				node.TreeNode.QuestionInfoLink.InfoLinkToolTipMessage = record.QuestionInfoLink.InfoLinkToolTipMessage;
				node.TreeNode.QuestionInfoLink.InfoLinkIconURL = record.QuestionInfoLink.InfoLinkIconURL;
				node.TreeNode.AnswerInfoLink.InfoLinkURL = record.AnswerInfoLink.InfoLinkURL;
				node.TreeNode.AnswerInfoLink.InfoLinkToolTipMessage = record.AnswerInfoLink.InfoLinkToolTipMessage;
				node.TreeNode.AnswerInfoLink.InfoLinkIconURL = record.AnswerInfoLink.InfoLinkIconURL;

				nodeToParentID.Add(record.TreeID, node);
			}

			return nodeToParentID;
		}

		private static void BuildHierarchy(Dictionary<int, TreeNodeWithParent> treeIdToNode, TreeNodeList tree)
		{
			// The loop walks a snapshot of the values, so it can continue even if
			// RemoveTreeNodeAndChildren alters treeIdToNode. Enumerating the live Values while the
			// dictionary changes would throw.
			foreach (var item in new List<TreeNodeWithParent>(treeIdToNode.Values))
			{
				var node = item.TreeNode;

				var parentNodeID = item.ParentID;
				// A ParentID of 0 marks a root. Roots are added to tree in dictionary enumeration
				// order, not by Order.
				if (parentNodeID != 0)
				{
					TreeNodeWithParent parentItem;
					if (treeIdToNode.TryGetValue(parentNodeID, out parentItem))
					{
						var parentNode = parentItem.TreeNode;
						node.Parent = parentNode;
						if (parentNode.Children == null)
						{
							parentNode.Children = new ArrayList();
						}
						parentNode.Children.Add(node);
					}
					else
					{
						// The parent is not in the dictionary, for example because
						// FilterTreeRecords hid it. Example: node 12 under hidden node 7 is handed
						// to removal instead of being attached.
						RemoveTreeNodeAndChildren(node, treeIdToNode);
					}
				}
				else
				{
					tree.Add(node);
				}
			}

		}

		private static void ApplyProductFilters(
			TreeNodeList treeHierarchy,
            ref HashSet<int> filteredWindowsetsCache,
			OnDemandConnection connection,
			DataProviderType? localDataProviderType,
			ClientInfo client,
			clsUser user,
			WebConfiguratorContext currentContext, 
			DBSchemaVersions schemaVersion,
			FENMEROObjectCache cache, 
			DataAccessCacheTimeToLiveSettings cacheSettings,
			CentralizedProductFilterRuleSet cpfRuleSets)
		{
            // The ref parameter works as a memo for the caller. The windowset set is fetched only
            // while the caller's variable is null, and the result is written back, so repeated
            // calls skip GetFilteredWindowsets.
            if (filteredWindowsetsCache == null)
				filteredWindowsetsCache = GetFilteredWindowsets(connection, localDataProviderType, client, user, currentContext, schemaVersion, cache, cacheSettings,cpfRuleSets);

            // An empty windowset set leaves the hierarchy untrimmed.
            if (filteredWindowsetsCache.Count > 0)
            {
                HashSet<int> includedTreeIDs = GetIncludedTreeIDs(filteredWindowsetsCache, false, localDataProviderType,
					connection, true, cache, cacheSettings);

				// Quick-code tree IDs are added to the included set before trimming, so those
				// nodes survive TrimTree.
				GetQuickCodeTreeNodes(connection, localDataProviderType, schemaVersion, includedTreeIDs, cache, cacheSettings);
				TrimTree(treeHierarchy, includedTreeIDs);
			}
		}
		#endregion

		#region TreeToClient
		internal static IReadOnlyList<AlternateDescriptions> GetAltDescriptions(Guid clientID, OnDemandConnection connection, DBSchemaVersions schemaVersion, DataProviderType? providerType, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings) 
		{
			// Old schemas and an empty client ID return a fresh empty list without touching the
			// cache or the database.
			if (schemaVersion < DBSchemaVersions.EntryDoorTemplates || clientID == Guid.Empty)
				return new List<AlternateDescriptions>();

			// The key depends only on the client, not on the locale, because these names are
			// returned untranslated.
			string key = string.Join(KeySeparator, "TreeToClient", clientID);
			return RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree, key, () =>
			{
				var records = new List<AlternateDescriptions>();
				using (IDbCommand cmd = connection.Connection.CreateCommand())
				{
					var sql = new StringBuilder();
					sql.Append("Select WindowSetID, AlternateWSName, TreeID, AlternateNodeName from TreeToClient");
					sql.Append(" where ClientID = @ClientID");

					cmd.CommandText = sql.ToString();
					DBFactory.AddParameterGuid(cmd, "@ClientID", clientID, providerType);
					using (IDataReader reader = cmd.ExecuteReader())
					{
						while (reader.Read())
						{
							var record = new AlternateDescriptions();
							// The window set pair and the tree node pair are filled independently.
							// A row can carry either one or both, and unfilled fields keep their
							// defaults.
							if (!reader.IsDBNull(0))
							{
								record.WindowSetID = Convert.ToInt32(reader[0]);
								record.AlternateWSName = reader[1].ToString();
							}
							if (!reader.IsDBNull(2))
							{
								record.TreeID = Convert.ToInt32(reader[2]);
								record.AlternateNodeName = reader[3].ToString();
							}
							records.Add(record);
						}
					}
				}
				return records;
			});
		}
		internal static string GetWindowSetAltDescription(Guid clientID, int wsid, OnDemandConnection connection, DBSchemaVersions schemaVersion, DataProviderType? providerType, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings) 
		{
			var descriptions = GetAltDescriptions(clientID, connection, schemaVersion, providerType, cache, cacheSettings);
			// Takes the first description whose WindowSetID matches and returns null when none
			// does.
			var match = descriptions.FirstOrDefault(x => x.WindowSetID == wsid);
			return match?.AlternateWSName;
		}
		#endregion

		#region TokenNodes
		internal static int GetTokenNodeID(string tokenNodeName, OnDemandConnection connection, DBSchemaVersions schemaVersion, DataProviderType? providerType, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			// An empty name or an old schema gives 0 with no query.
			if (string.IsNullOrEmpty(tokenNodeName) || schemaVersion < DBSchemaVersions.TreeTokens)
				return 0;

			// A missing name is cached as 0 too, so repeated misses do not query again until the
			// entry expires.
			string key = string.Join(KeySeparator, "TokenNodeID", tokenNodeName);
			return RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree, key, () =>
			{
				var sql = new StringBuilder();
				sql.Append("select ID from TokenNodes");
				sql.Append(" WHERE Name = @Name");

				using (IDbCommand cmd = connection.Connection.CreateCommand())
				{
					cmd.CommandText = sql.ToString();
					// The name is passed as a Unicode string parameter of length 50.
					DBFactory.AddParameterUnicodeString(cmd, "@Name", tokenNodeName, 50, false);
					var value = cmd.ExecuteScalar();
					return (value == null || value == DBNull.Value) ? 0 : Convert.ToInt32(value);
				}
			});
		}

		internal static string GetTokenNodeName(int tokenNodeID, OnDemandConnection connection, DBSchemaVersions schemaVersion, DataProviderType? providerType, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			// Non-positive IDs or an old schema give an empty string with no query. A missing row
			// is also cached as an empty string.
			if (tokenNodeID <= 0 || schemaVersion < DBSchemaVersions.TreeTokens)
				return string.Empty;

			string key = string.Join(KeySeparator, "TokenNodeName", tokenNodeID);
			return RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree, key, () =>
			{
				var sql = new StringBuilder();
				sql.Append("select Name from TokenNodes");
				sql.Append(" WHERE ID = @ID");

				using (IDbCommand cmd = connection.Connection.CreateCommand())
				{
					cmd.CommandText = sql.ToString();
					DBFactory.AddParameterInt32(cmd, "@ID", tokenNodeID);
					var value = cmd.ExecuteScalar();
					return (value == null || value == DBNull.Value) ? string.Empty : value.ToString();
				}
			});
		}
		#endregion 

		#region Marketing Text
		public static List<string> LoadMarketingTextForTreeNode(int nodeID, InTreeTypes nodeType, OnDemandConnection connection, DBSchemaVersions schemaVersion, bool enableMarketingText, bool enableTranslator, Translator translator, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			if (schemaVersion >= DBSchemaVersions.MarketingText && enableMarketingText)
			{
				// The key combines node ID, node type and locale, because each text is translated.
				string key = string.Join(KeySeparator, "ProductTreeMarketingText", nodeID, (int)nodeType, GetLocaleCacheKey(enableTranslator, translator));
				var alist = RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree, key, () =>
				{
					var results = new List<string>();
					// Texts come back in DisplayOrder. Each one is translated with its own row ID
					// as the key.
					string sql = "SELECT ID, Text FROM ProductTreeMarketingText WHERE TreeNodeID = @TreeNodeID AND TreeNodeType = @TreeNodeType ORDER BY DisplayOrder";
					using (IDbCommand cmd = connection.Connection.CreateCommand())
					{
						cmd.CommandText = sql;
						DBFactory.AddParameterInt32(cmd, "@TreeNodeID", nodeID);
						DBFactory.AddParameterInt32(cmd, "@TreeNodeType", (int)nodeType);

						using (IDataReader dataReader = cmd.ExecuteReader())
						{
							while (dataReader.Read())
							{
								results.Add(Translate(dataReader["Text"].ToString(), TranslationTables.ProductTreeMarketingText, dataReader["ID"].ToString(), "Text", enableTranslator, translator));
							}

						}
					}
					// An array is cached, and each call wraps it in a new List, so a caller
					// editing the returned list does not change the cached copy.
					return results.ToArray();
				});
				return new List<string>(alist);
			}
			else
				return new List<string>();
		}

		#endregion


		/// <summary>
		/// Adds to the caller's set rather than returning one. HashSet.Add ignores IDs that are
		/// already present.
		/// </summary>
		internal static void GetQuickCodeTreeNodes(OnDemandConnection connection, DataProviderType? localDataProviderType,
			DBSchemaVersions schemaVersion, HashSet<int> includedTreeIDs, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
		{
			if (schemaVersion < DBSchemaVersions.QuickCodeAddEditStoredProcedure)
				return;

			// The fixed key is shared by every caller, so the ID list is read once per cache
			// lifetime, whatever the locale or client.
			var quickCodeTreeNodeIDs = RunCachedLookup(cache, cacheSettings,
				DataAccessCacheTimeToLiveSettings.CacheTypes.ProductTree,
				"QuickCodeTreeIDs",
				() =>
				{
					var sql = "SELECT DISTINCT N.ID FROM Tree AS N INNER JOIN QuickCodeTreeNodes AS Q ON  N.ID = Q.TreeNodeID";
					var results = new List<int>();
					using (IDbCommand cmd = connection.Connection.CreateCommand())
					{						
						cmd.CommandText = sql;
						using (IDataReader dataReader = cmd.ExecuteReader())
						{
							while (dataReader.Read())
							{
								results.Add(Convert.ToInt32(dataReader[0]));
							}
						}
					}
					return results;
				});

			foreach (var oneID in quickCodeTreeNodeIDs)
			{
				includedTreeIDs.Add(oneID);
			}
        }

        /// <summary>
        /// Iterates through the WindowSetSeries table, and returns a dictionary of windowset values marked for 
        /// filtration by the Centralized Product Filtering.
        /// </summary>
        internal static Dictionary<int, FilteringTypes> FilterOutSeriesWindowSeriesByCPFR(
            OnDemandConnection connection,
            DataProviderType? localDataProviderType,
            CentralizedProductFilterRuleSet cpfRuleSets)
        {
            List<WindowSetSeries> allSeriesWindowSets = new List<WindowSetSeries>();
            Dictionary<int, FilteringTypes> decisions = new Dictionary<int, FilteringTypes>();

            ProductGroupKey dataLine = new ProductGroupKey();
            FilteringTypes result = FilteringTypes.NotFiltered;
            // Both flags are false when the rule set is null or empty. In that case no query runs
            // and an empty dictionary is returned.
            bool checkDefaultProductFilters = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Series, cpfRuleSets.UsedFilterTypes);
            bool checkWindowSetSeriesFilters = cpfRuleSets != null && cpfRuleSets.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowSet, cpfRuleSets.UsedFilterTypes);


            if (checkDefaultProductFilters || checkWindowSetSeriesFilters)
            {
                // The rule hash table is built on first use and stored on the shared rule set, so
                // later calls reuse it.
                if (cpfRuleSets.FilterRulesHash.Count == 0)
                    cpfRuleSets.BuildFilterRulesHashTable();

                using (IDbCommand cmd = connection.Connection.CreateCommand())
                {
                    // Every window set is read with its series. Both levels below work from this
                    // one list.
                    cmd.CommandText = "Select WS.WindowSetID, WS.SeriesID FROM WindowSets WS ";

                    using (IDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            allSeriesWindowSets.Add(new WindowSetSeries()
                            {
                                SeriesID = int.Parse(reader["SeriesID"].ToString()),
                                WindowSetID = int.Parse(reader["WindowSetID"].ToString()),
                            });
                        }
                    }
                }


                #region Filter at the series level
                if (checkDefaultProductFilters)
                {
					// Each entry left by Distinct is evaluated once. The Where below then collects
					// every window set with that series ID.
					var uniqueSeries = allSeriesWindowSets.Distinct(new WindowSetSeriesComparer());
					var seriesIDs = uniqueSeries.Select(windowSetSeries => new { seriesID = windowSetSeries.SeriesID });
                    foreach (var oSeriesNode in seriesIDs)
                    {
                        dataLine.SetData(LinkedObjectsForProductGroups.Series, null, null, oSeriesNode.seriesID, null);
                        result = cpfRuleSets.DetermineObjectRuleFilterType(dataLine);
                        // Only Removed and InactiveUntilDate are recorded. Example: if series 3 is
                        // removed and holds window sets 10 and 11, both map to
                        // RemovedByCentralizedProductRules.
                        if (result == FilteringTypes.RemovedByCentralizedProductRules || result == FilteringTypes.InactiveUntilDate)
                        {
                            foreach (int windowSetID in allSeriesWindowSets.Where(oItem => oItem.SeriesID == oSeriesNode.seriesID)
                                                            .Select(oItem => oItem.WindowSetID))
                            {
                                decisions.Add(windowSetID, result);
                            }
                        }
                    }
                }
                #endregion

                #region Filter at the windowset level
                if (checkWindowSetSeriesFilters)
                {
                    foreach (WindowSetSeries windowSetItem in allSeriesWindowSets)
                    {
                        // The window-set-level key carries both the series and the window set ID,
                        // so rules can match on either.
                        dataLine.SetData(LinkedObjectsForProductGroups.WindowSet, null, null, windowSetItem.SeriesID, windowSetItem.WindowSetID);
                        result = cpfRuleSets.DetermineObjectRuleFilterType(dataLine);
                        if (result == FilteringTypes.RemovedByCentralizedProductRules || result == FilteringTypes.InactiveUntilDate)
                        {
                            // Any decision already made for this window set at series level is
                            // kept. A window set-level RemovedByCentralizedProductRules cannot overwrite an
                            // InactiveUntilDate that came from its series, or the reverse.
                            if (!decisions.ContainsKey(windowSetItem.WindowSetID))
                                decisions.Add(windowSetItem.WindowSetID, result);
                        }


                    }
                }
                #endregion
            }
            // Only filtered window sets appear in the result. A missing ID means these rules did
            // not filter it.
            return decisions;
        }

		internal static byte[] GetWindowSetImage(IDbConnection Connection, int WSID, bool RemoteMode)
		{
			using (IDbCommand cmd = Connection.CreateCommand())
			{
				// The icon is looked up by window set ID through a generic parameter, so the query
				// works on any IDbConnection.
				string sql = "SELECT Icon FROM WindowSets ";
				sql += "WHERE WindowSetID = @WindowSetID";
				cmd.CommandText = sql;
				IDbDataParameter p = cmd.CreateParameter();
				p.ParameterName = "@WindowSetID";
				p.Value = WSID;
				cmd.Parameters.Add(p);
				// The as cast returns null when there is no row or the Icon is DBNull.
				return cmd.ExecuteScalar() as byte[];
			}
		}

		internal static TreeNodeList GetProductCategoryNodes(
			IDbConnection connection,
			bool remoteMode,
			DBSchemaVersions schemaVersion,
			bool enableTranslator,
			Translator translator,
			string configuratorImagesPath,
			int currentBrandID)
		{
			// Older schemas return this empty list without querying.
			TreeNodeList allNodes = new TreeNodeList();
			// Load Product Category TreeNodes
			if (schemaVersion >= DBSchemaVersions.GrilleQuestionStopTypes)
			{
				string sql = "SELECT CategoryID, DisplayName, ImageLocation FROM RetailProductCategories ";
				sql += "order by ";
				if (schemaVersion >= DBSchemaVersions.ProductNodeReOrder)
				{
					// Negating DisplayOrder and sorting descending orders it ascending, with NULLs
					// last on databases that sort NULL as lowest. Example: 1, 2, NULL become -1,
					// -2, NULL, and sort as 1, 2, NULL.
					sql += " -DisplayOrder DESC,";
				}
				// Sorted by the Display Name.
				sql += " DisplayName ASC";
				using (IDbCommand cmd = connection.CreateCommand())
				{
					cmd.CommandText = sql;
					cmd.CommandType = CommandType.Text;
					using (IDataReader dr = cmd.ExecuteReader())
					{
						object value;

						while (dr.Read())
						{
							NormalTreeNode node = new NormalTreeNode();
							node.ID = Convert.ToInt32(dr["CategoryID"]);
							value = dr["DisplayName"];
							if (value != DBNull.Value)
							{
								node.DisplayName = Translate(dr["DisplayName"].ToString(), TranslationTables.RetailProductCategories, node.ID.ToString(), "DisplayName", enableTranslator, translator);
							}
							value = dr["ImageLocation"];
							if (value != DBNull.Value)
							{
								node.ImageRelativePath = Translate(dr["ImageLocation"].ToString(), TranslationTables.RetailProductCategories, node.ID.ToString(), "ImageLocation", enableTranslator, translator);
								// The translated image path is kept only if the file exists under
								// configuratorImagesPath. Otherwise the stored untranslated path
								// is used.
								if (!System.IO.File.Exists(Path.Combine(configuratorImagesPath, node.ImageRelativePath)))
								{
									node.ImageRelativePath = value.ToString();
								}
							}

							// Every category node gets the ProductCategory type and the current
							// brand.
							node.NodeType = TreeNodeType.ProductCategory;
							node.BrandID = currentBrandID;

							allNodes.Add(node);
						}
					}
				}
			}
			return allNodes;
		}
	}
}
