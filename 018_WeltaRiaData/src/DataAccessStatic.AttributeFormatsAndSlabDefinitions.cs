using System;
using FENMERO.ParadigmSqlRetry;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.LocalDataAccess;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using WeltaRia.Data.Cache;
using System.Runtime.Caching;
using System.Text;
using WeltaRia;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Returns the ID, filter direction and filter level of each product filter that applies to the client, user and context
        /// </summary>
        /// <param name="client"></param>
        /// <param name="user"></param>
        /// <param name="currentContext"></param>
        /// <param name="connection"></param>
        /// <param name="schemaVersion"></param>
        /// <param name="providerType"></param>
        /// <param name="cache"></param>
        /// <param name="cacheSettings"></param>
        /// <returns></returns>
        private static List<Tuple<int, bool, byte>> GetMatchingProductFiltersImplementation(
            ClientInfo client,
            User.clsUser user,
            WebConfiguratorContext currentContext,
            OnDemandConnection connection,
            DBSchemaVersions schemaVersion,
            DataProviderType? providerType,
            FENMEROObjectCache cache,
            DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            var productFilters = new List<Tuple<int, int?, string, WebConfiguratorContext?, bool, byte>>();
            using (var cmd = connection.Connection.CreateCommand())
            {
                var sb = new System.Text.StringBuilder("select ID, PKClientGroupingID");
                // Older schemas lack these columns, so NULLs are selected in their place. The
                // reader below then treats them as "no security setting, any context,
                // FilterDirection false".
                if (schemaVersion < DBSchemaVersions.ProductListFilters)
                {
                    sb.Append(", NULL as SecuritySettingName, NULL as ConfiguratorContext, NULL as FilterDirection");
                }
                else
                {
                    sb.Append(", SecuritySettingName, ConfiguratorContext, FilterDirection");
                }

                if (schemaVersion < DBSchemaVersions.ProductFilterLevel)
                {
                    // Before FilterLevel was a tinyint it is synthesized as 0. SQL Server Compact
                    // needs CByte rather than CAST, and GetValue(5) must yield a value that
                    // converts to a byte.
                    string colValue = providerType == DataProviderType.SQLCE ? "CByte(0)" : "CAST(0 AS tinyint)";
                    sb.Append(", " + colValue + " as FilterLevel");
                }
                else
                {
                    sb.Append(", FilterLevel");
                }
                sb.Append(" from ProductFilters");
                cmd.CommandText = sb.ToString();

                using (var reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        var id = reader.GetInt32(0);
                        int? groupingId = reader.IsDBNull(1) ? (int?)null : reader.GetInt32(1);
                        // An empty setting name is treated like NULL, so it never triggers a
                        // security check.
                        var secSettingName = (reader.IsDBNull(2) || string.IsNullOrEmpty(reader.GetString(2))) ? null : reader.GetString(2);
                        WebConfiguratorContext? configContext = reader.IsDBNull(3) ? (WebConfiguratorContext?)null : (WebConfiguratorContext)Convert.ToInt32(reader[3]);
                        bool filterDir = !reader.IsDBNull(4) && Convert.ToBoolean(reader[4]);
                        byte filterLevel = Convert.ToByte(reader.GetValue(5));
                        productFilters.Add(new Tuple<int, int?, string, WebConfiguratorContext?, bool, byte>(id, groupingId, secSettingName, configContext, filterDir, filterLevel));
                    }
                }
            }

            // This stays null until a filter with a grouping ID is seen. DoesProductFilterMatch
            // only dereferences it when the filter has a grouping ID, so filters without one never
            // need the lookup.
            HashSet<int> matchingClientGroupIDs = null;
            var result = new List<Tuple<int, bool, byte>>();
            foreach (var productFilter in productFilters)
            {
                // If there is a grouping id in the filter, we have to do this lookup to determine
                // whether we are still filtering this group. This lookup will retrieve all client
                // grouping IDs, but will only do the lookup once per call to GetMatchingProductFiltersImplementation.
                if (productFilter.Item2 != null && matchingClientGroupIDs == null)
                {
                    matchingClientGroupIDs = GetClientGroupingIds(connection.Connection, providerType, client, schemaVersion, cache, cacheSettings);
                }

                // A filter applies only when every condition it sets is met; a filter with none of
                // them set matches everyone.
                if (DoesProductFilterMatch(client, user, currentContext, productFilter.Item2, productFilter.Item3, productFilter.Item4, matchingClientGroupIDs))
                {
                    result.Add(new Tuple<int, bool, byte>(productFilter.Item1, productFilter.Item5, productFilter.Item6));
                }
            }

            return result;
        }

        private static bool DoesProductFilterMatch(
            ClientInfo client,
            User.clsUser user,
            WebConfiguratorContext currentContext,
            int? clientGroupingID,
            string securitySettingName,
            WebConfiguratorContext? filterContext,
            HashSet<int> matchingClientGroupingIds)
        {
            // If the configurator context is set on the filter, we only care about this filter if
            // it matches the current configurator context.
            if (filterContext.HasValue && filterContext != currentContext) return false;

            // Determine whether the client grouping ID matches the found grouping (if it was found).
            if (clientGroupingID != null && !matchingClientGroupingIds.Contains(clientGroupingID.Value)) return false;

            // If the security setting exists, make sure the user meets this requirement
            if (securitySettingName != null &&
                (user == null || !user.ValidateSecurity(securitySettingName))) return false;

            return true;
        }

        internal static Dictionary<int, AttributesTableFormat> GetAttributeTableFormats(
            IDbConnection connection,
            AttributesTableType attributesTableType,
            DBSchemaVersions schemaVersion,
            FENMEROObjectCache cache,
            DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            // The cache key is only the table type, so all group formats for that type are cached
            // together. The schema version and connection are not part of the key.
            return RunCachedLookup(
                cache,
                cacheSettings,
                DataAccessCacheTimeToLiveSettings.CacheTypes.AttributeTableFormat,
                attributesTableType.ToString(),
                () => GetAttributeTableFormatsImplementation(connection, attributesTableType, schemaVersion)
            );
        }

        internal static Dictionary<int, AttributesTableFormat> GetAttributeTableFormatsImplementation(
            IDbConnection connection,
            AttributesTableType attributesTableType,
            DBSchemaVersions schemaVersion)
        {
            var attrFormats = new Dictionary<int, AttributesTableFormat>();
            // Before schema 103 there is no format column and the dictionary stays empty. Callers
            // then fall back to Original for every group.
            if (schemaVersion >= DBSchemaVersions.AttributeTableInternationalized)
            {
                string sql = string.Empty;
                // Any other table type leaves sql empty and returns an empty dictionary.
                if (attributesTableType == AttributesTableType.ATTR_TABLE_TYPE_ATTRIBUTES)
                {
                    sql = "SELECT GroupID, AttributesFormat FROM AttributesGroup";
                }
                else if (attributesTableType == AttributesTableType.ATTR_TABLE_TYPE_PRICING_ATTRIBUTES)
                {
                    sql = "SELECT GroupID, AttributesFormat FROM AttrPricingGroup";
                }
                if (!string.IsNullOrWhiteSpace(sql))
                {
                    using (IDbCommand cmd = connection.CreateCommand())
                    {
                        cmd.CommandText = sql;
                        using (var reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                var groupId = Convert.ToInt32(reader["GroupID"]);
                                AttributesTableFormat atf = AttributesTableFormat.Original; // Default to pivot format for backwards compatibility
                                if (reader["AttributesFormat"] != DBNull.Value)
                                {
                                    atf = (AttributesTableFormat)Convert.ToInt32(reader["AttributesFormat"]);
                                }
                                // Add throws on a duplicate GroupID, so GroupID is assumed unique
                                // in the group table.
                                attrFormats.Add(groupId, atf);
                            }
                        }
                    }
                }
            }
            return attrFormats;
        }

        /// <summary>
        /// This method determines the data format of the attributes/attr_pricing tables.
        /// </summary>
        /// <param name="connection">Open connection to the database.</param>
        /// <param name="attributesTableType">Attributes or attr_pricing table.</param>
        /// <param name="groupId">GroupId to determine the format of.</param>
        /// <param name="schemaVersion">Version number of the DB schema, this method uses the current version -
        /// tied to the DBSchemaVersions enum.</param>
        /// <param name="cache">Cache object which holds cached values.</param>
        /// <param name="cacheSettings">Cache settings.</param>
        /// <returns></returns>
        internal static AttributesTableFormat GetAttributeTableFormat(IDbConnection connection,
            AttributesTableType attributesTableType, int groupId, DBSchemaVersions schemaVersion, FENMEROObjectCache cache,
            DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            AttributesTableFormat atf;
            // An unknown group, an older schema or an unsupported table type all resolve to Original.
            if (!GetAttributeTableFormats(connection, attributesTableType, schemaVersion, cache, cacheSettings).TryGetValue(groupId, out atf))
            {
                atf = AttributesTableFormat.Original;
            }
            return atf;
        }

        /// <summary>
        /// This method wraps the existing ADO.NET factory method but looks up the table format
        /// before executing the query. The table formats enumeration (introduced in schema version 103)
        /// reduces a 3 column primary key/unique index (AttrX, GroupID) to a simple 2 column unique
        /// index combination for storing the attributes in a single column instead of triple-pivoted M:M tables.
        /// The intended use of this method is to look up attribute values without needing to know which
        /// type of table exists on the backend. Continue utilizing the GetAttributeTableFormats method
        /// to retrieve the enumeration without actually performing the attribute lookup.
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="localDataProviderType"></param>
        /// <param name="schemaVersion"></param>
        /// <param name="attr1"></param>
        /// <param name="attr2"></param>
        /// <param name="attr3"></param>
        /// <param name="groupId"></param>
        /// <param name="effectiveDate"></param>
        /// <param name="cache"></param>
        /// <param name="cacheSettings"></param>
        /// <returns></returns>
        internal static string LookupAttributesImplementation(
            IDbConnection connection,
            DataProviderType? localDataProviderType,
            DBSchemaVersions schemaVersion,
            // Null/empty Attr1 is still an error, but Attr2 and Attr3 may be loose with their wildcard/null/empty values
            string attr1, string attr2, string attr3, int groupId, DateTime effectiveDate,
            FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            // A provider type means the call comes from local data access; the network side passes
            // null. Only local calls widen a blank attr2/attr3 to also match a single space: SQL
            // Server ignores trailing spaces when it compares, a local database file may not.
            bool callingFromLocalDataAccess = localDataProviderType != null;
            string attriValue = string.Empty;
            using (IDbCommand cmd = connection.CreateCommand())
            {
                var atf = GetAttributeTableFormat(connection, AttributesTableType.ATTR_TABLE_TYPE_ATTRIBUTES, groupId, schemaVersion, cache, cacheSettings);

                // Select the required columns; note that we *must* use a name of AttrValue for the first column selected
                // because the local data access attribute resource files assume that the attribute lookup will
                // contain this result alias. In the event that the set of attribute columns is changed, we should change
                // the attrlookup files as well.
                string sql = "SELECT attrvalue FROM {0} WHERE groupId = @groupId AND attr1 = @attr1 ";
                if (callingFromLocalDataAccess && string.IsNullOrEmpty(attr2))
                {
                    // An empty attr2 is bound as an empty string, so rows that store a single
                    // space for "no value" are matched too.
                    sql += "AND (attr2 = @attr2 OR attr2 = ' ') ";
                }
                else
                {
                    sql += "AND attr2 = @attr2 ";
                }
                if (callingFromLocalDataAccess && string.IsNullOrEmpty(attr3))
                {
                    // Same widening for attr3: an empty or null value also matches rows that hold
                    // a single space.
                    sql += "AND (attr3 = @attr3 OR attr3 = ' ') ";
                }
                else
                {
                    sql += "AND attr3 = @attr3 ";
                }

                // Only pivot tables carry EffectiveDate. Newest-first ordering plus ExecuteScalar
                // means the most recent row dated on or before effectiveDate wins, and undated
                // rows count as always in effect.
                if (schemaVersion >= DBSchemaVersions.AttributeEffectiveDates &&
                    atf == AttributesTableFormat.Original)
                {
                    sql += " AND (EffectiveDate <= @effectiveDate or EffectiveDate is null) ";
                    sql += " ORDER BY EffectiveDate DESC";
                }

                string tableName;
                if (atf == AttributesTableFormat.Internationalized)
                    tableName = "AttributesN";
                else
                    tableName = "Attributes";

                // The {0} placeholder is filled only after all clauses are appended, so the table
                // name depends only on the looked-up format.
                sql = string.Format(sql, tableName);

                cmd.CommandText = sql;
                cmd.CommandType = CommandType.Text;

                DBFactory.AddParameterInt32(cmd, "@groupId", groupId);

                if (atf == AttributesTableFormat.Internationalized)
                {
                    // Hard-code the typecast so the calling layer does not have to know whether AttributesN is using VarChar or NVarChar
                    DBFactory.AddParameterUnicodeString(cmd, "@attr1", attr1 ?? string.Empty, 254, false);
                    DBFactory.AddParameterUnicodeString(cmd, "@attr2", attr2 ?? string.Empty, 254, false);
                    DBFactory.AddParameterUnicodeString(cmd, "@attr3", attr3 ?? string.Empty, 254, false);
                }
                else
                {
                    DBFactory.AddParameterAnsiString(cmd, "@attr1", attr1 ?? string.Empty, 254, false);
                    DBFactory.AddParameterAnsiString(cmd, "@attr2", attr2 ?? string.Empty, 254, false);
                    DBFactory.AddParameterAnsiString(cmd, "@attr3", attr3 ?? string.Empty, 254, false);

                    // The date parameter is bound only when the pivot table's SQL references it;
                    // normalized SQL never adds the EffectiveDate clause.
                    if (schemaVersion >= DBSchemaVersions.AttributeEffectiveDates)
                    {
                        DBFactory.AddParameterDate(cmd, "@effectiveDate", effectiveDate);
                    }
                }

                // ExecuteScalar reads only the first column of the first row. With no match or a
                // NULL value, the method returns an empty string, never null.
                var lookup = cmd.ExecuteScalar();
                if (lookup != null && lookup != DBNull.Value)
                {
                    attriValue = lookup.ToString();
                }
            }
            return attriValue;
        }


        /// <summary>
        /// Gets the set of hidden window set IDs
        /// </summary>
        /// <param name="connection"></param>
        /// <param name="localDataProviderType"></param>
        /// <param name="client"></param>
        /// <param name="user"></param>
        /// <param name="currentContext"></param>
        /// <param name="schemaVersion"></param>
        /// <param name="cache"></param>
        /// <param name="cacheSettings"></param>
        /// <param name="cpfRuleSet"></param>
        /// <returns></returns>
        internal static HashSet<int> GetFilteredWindowsets(
            OnDemandConnection connection,
            DataProviderType? localDataProviderType,
            ClientInfo client,
            User.clsUser user,
            WebConfiguratorContext currentContext,
            DBSchemaVersions schemaVersion,
            FENMEROObjectCache cache,
            DataAccessCacheTimeToLiveSettings cacheSettings,
            CentralizedProductFilterRuleSet cpfRuleSet)
        {
            var filterWindowSets = new HashSet<int>();

            // Before schema 68 nothing is hidden, and the centralized rule set is not consulted at
            // all.
            if (schemaVersion >= DBSchemaVersions.ProductFilters)
            {
                filterWindowSets = GetRecordsHiddenByProductFilters(
                    client,
                    user,
                    currentContext,
                    connection,
                    schemaVersion,
                    localDataProviderType,
                    cache,
                    cacheSettings,
                    "ProductFiltersToWindowSets",
                    "WindowSetID");

                // Centralized rules are applied after the product filters and override them: ShowedByCentralizedProductRules
                // removes a hidden ID and RemovedByCentralizedProductRules adds one. Any other filtering type leaves the set
                // unchanged.
                foreach (var record in FilterOutSeriesWindowSeriesByCPFR(connection, localDataProviderType, cpfRuleSet))
                {
                    if (filterWindowSets.Contains(record.Key) && record.Value == FilteringTypes.ShowedByCentralizedProductRules)
                    {
                        filterWindowSets.Remove(record.Key);
                    }
                    else if (!filterWindowSets.Contains(record.Key) && record.Value == FilteringTypes.RemovedByCentralizedProductRules)
                    {
                        filterWindowSets.Add(record.Key);
                    }
                }
            }
            return filterWindowSets;
        }


        internal static EntryDoorSlabDefinition GetEntryDoorSlabDefinition(OnDemandConnection connection, DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion, AWindow unit, EntryDoorSlabDefinitionLookupParameters parameters, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            if (unit == null)
            {
                return null;
            }

            if (schemaVersion < DBSchemaVersions.EntryDoorTemplates)
            {
                return null;
            }

            // Caller-supplied parameters must describe the same group as the unit, because the
            // cache keys below are built from the parameters alone.
            if (parameters != null && parameters.GroupId != unit.EntryDoorGroupID)
            {
                throw new ArgumentException("The EntryDoorSlabDefinitionLookupParameters.GroupId property must match the AWindow.EntryDoorGroupID property.");
            }

            if (parameters == null)
            {
                parameters = new EntryDoorSlabDefinitionLookupParameters
                {
                    GroupId = unit.EntryDoorGroupID,
                    GroupSizeType = GetEntryDoorGroupSizeType(connection, localDataProviderType, schemaVersion, unit.EntryDoorGroupID, cache, cacheSettings)
                };

                // For call-size groups, the call width and height come from the unit's visible
                // dimensions. A hidden or unanswered dimension means no slab can be chosen.
                if (parameters.GroupSizeType == EntryDoorGroupSizeType.CallSize)
                {
                    var widthDimension = unit.Dimensions.FindByType(MeasurementTypes.CalloutWidth);
                    var heightDimension = unit.Dimensions.FindByType(MeasurementTypes.CalloutHeight);

                    if (widthDimension == null || !widthDimension.Visible || widthDimension.CurrentAnswer == null ||
                        heightDimension == null || !heightDimension.Visible || heightDimension.CurrentAnswer == null)
                    {
                        return null;
                    }

                    parameters.CallWidth = unit.GetCallSizeAnswer(MeasurementTypes.CalloutWidth, widthDimension.CurrentAnswerBackendName);
                    parameters.CallHeight = unit.GetCallSizeAnswer(MeasurementTypes.CalloutHeight, heightDimension.CurrentAnswerBackendName);
                }
            }

            // Supplied parameters are checked again here, since a caller may pass a call-size
            // group without sizes.
            if (parameters.GroupSizeType == EntryDoorGroupSizeType.CallSize)
            {
                if (parameters.CallWidth == null || parameters.CallHeight == null)
                {
                    return null;
                }
            }

            var slabQuestions = GetEntryDoorQuestions(connection, localDataProviderType, schemaVersion, unit, EntryDoorQuestionCategories.Slab, cache, cacheSettings);
            // Get all the questions that apply to the unit
            var slabQA = slabQuestions.Cast<Question>().Where(q => q.Visible).Select(q => new GenericQuestionToAnswer(q.QuestionID, ((q.CurrentAnswer != null) ? q.CurrentAnswer.ID : Guid.Empty))).ToList();
            // Make sure all "slab" category questions have answers. If slabs are configured using Entry Door questions,
            // this will help prevent a misconfigured slab from being matched because a question may have been missing.
            if (slabQuestions.Count != slabQA.Count)
            {
                return null;
            }

            // The key uses each pair's hash code, so pairs that are equal but hash differently
            // would miss the cache. The order of the questions also changes the key.
            string cacheKey = string.Join(KeySeparator, new[] { "GetEntryDoorSlabDefinition", parameters.GetKey(), string.Join(KeySeparator, slabQA.Select(qa => qa.GetHashCode().ToString())) });

            var foundSlabDefinition = RunCachedLookup(
                cache,
                cacheSettings,
                DataAccessCacheTimeToLiveSettings.CacheTypes.EntryDoorTemplate,
                cacheKey,
                () =>
                {
                    EntryDoorSlabDefinition result = null;

                    // Subset by group id and call size (if applicable)
                    var availableSlabDefinitions = GetEntryDoorSlabDefinitions(connection, localDataProviderType, schemaVersion, parameters, cache, cacheSettings);
                    if (availableSlabDefinitions != null)
                    {
                        // A match needs exactly the same number of pairs, with every definition
                        // pair present in the unit's answers. This amounts to set equality when
                        // neither side has duplicates, and the first such definition wins.
                        result = availableSlabDefinitions.Where(sd => sd.QuestionsAnswers.Count == slabQA.Count && sd.QuestionsAnswers.All(qa => slabQA.Contains(qa))).FirstOrDefault();
                    }

                    // An empty definition is cached in place of null so a miss is remembered too.
                    // Its ID is not above zero, which the check below turns back into null.
                    return result ?? new EntryDoorSlabDefinition();
                }
            );
            // Entry door isn't configured properly or there was a DAO method error, return null
            if (foundSlabDefinition.ID <= 0)
            {
                return null;
            }

            return foundSlabDefinition;
        }

        internal static EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions(OnDemandConnection connection, DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion, EntryDoorSlabDefinitionLookupParameters parameters, FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            if (parameters == null)
            {
                return null;
            }

            if (schemaVersion < DBSchemaVersions.EntryDoorTemplates)
            {
                return null;
            }

            if (parameters.GroupSizeType == EntryDoorGroupSizeType.CallSize &&
                (parameters.CallWidth == null || parameters.CallHeight == null))
            {
                return null;
            }

            return RunCachedLookup(cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.EntryDoorTemplate, string.Join(KeySeparator, new string[] { "GetEntryDoorSlabDefinitions", parameters.GetKey() }),
                () => GetEntryDoorSlabDefinitions(connection, localDataProviderType, schemaVersion, parameters)
            );
        }

        private static EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions(OnDemandConnection connection, DataProviderType? localDataProviderType, DBSchemaVersions schemaVersion, EntryDoorSlabDefinitionLookupParameters parameters)
        {
            var results = new EntryDoorSlabDefinitionList();

            var entryDoorSlabDefinitionsSql = new StringBuilder();
            entryDoorSlabDefinitionsSql.Append("SELECT ID, Name, ImageFileName FROM EntryDoorSlabDefinitions SD");
            entryDoorSlabDefinitionsSql.AppendLine();
            var whereClause = new StringBuilder("WHERE ");
            // Before schema 67 slabs are keyed only by call size, not by group; those schemas
            // assume CallWidth and CallHeight are set.
            if (schemaVersion < DBSchemaVersions.WindowsetCallSizes)
            {
                whereClause.AppendLine("SD.CallWidth = @CallWidthId AND SD.CallHeight = @CallHeightId");
            }
            else
            {
                whereClause.Append("SD.GroupID = @GroupID");
                if (parameters.GroupSizeType == EntryDoorGroupSizeType.CallSize)
                {
                    whereClause.Append(" AND SD.CallWidth = @CallWidthId AND SD.CallHeight = @CallHeightId");
                }
            }
            // The same WHERE clause and parameters are reused by the two join queries, so all
            // three result sets cover the same slab definitions.
            entryDoorSlabDefinitionsSql.AppendLine(whereClause.ToString());

            var entryDoorSlabDefinitionToGlassSql = new StringBuilder("SELECT STG.SlabDefinitionID, STG.GlassQuestionID, STG.GlassAnswerID FROM EntryDoorSlabDefinitionToGlass STG");
            var entryDoorSlabDefinitionToAnswerSql = new StringBuilder("SELECT STA.SlabDefinitionID, STA.QuestionID, STA.AnswerID FROM EntryDoorSlabDefinitionToAnswer STA");

            entryDoorSlabDefinitionToGlassSql.AppendLine();
            entryDoorSlabDefinitionToGlassSql.Append("INNER JOIN EntryDoorSlabDefinitions SD").AppendLine(" ON SD.ID = STG.SlabDefinitionID");
            entryDoorSlabDefinitionToGlassSql.AppendLine(whereClause.ToString());

            entryDoorSlabDefinitionToAnswerSql.AppendLine();
            entryDoorSlabDefinitionToAnswerSql.Append("INNER JOIN EntryDoorSlabDefinitions SD").AppendLine(" ON SD.ID = STA.SlabDefinitionID");
            entryDoorSlabDefinitionToAnswerSql.AppendLine(whereClause.ToString());

            using (var cmd = connection.Connection.CreateCommand())
            {
                if (schemaVersion < DBSchemaVersions.WindowsetCallSizes)
                {
                    DBFactory.AddParameterGuid(cmd, "@CallWidthId", parameters.CallWidth.ID, localDataProviderType);
                    DBFactory.AddParameterGuid(cmd, "@CallHeightId", parameters.CallHeight.ID, localDataProviderType);
                }
                else
                {
                    DBFactory.AddParameterInt32(cmd, "@GroupID", parameters.GroupId);
                    if (parameters.GroupSizeType == EntryDoorGroupSizeType.CallSize)
                    {
                        DBFactory.AddParameterGuid(cmd, "@CallWidthId", parameters.CallWidth.ID, localDataProviderType);
                        DBFactory.AddParameterGuid(cmd, "@CallHeightId", parameters.CallHeight.ID, localDataProviderType);
                    }
                }

                // SQL Server Compact cannot run batched statements, so the three queries run one
                // at a time on the same command and its parameters. Other providers read them as
                // one batch with NextResult.
                if (localDataProviderType != null && localDataProviderType.Value == DataProviderType.SQLCE)
                {
                    // The order matters: the definitions must be loaded before the glass and
                    // answer rows, which are attached by looking up a definition's ID.
                    for (int i = 0; i < 3; i++)
                    {
                        switch (i)
                        {
                            case 0:
                                cmd.CommandText = entryDoorSlabDefinitionsSql.ToString();
                                using (var reader = cmd.ExecuteReader())
                                {
                                    EntryDoorSlabDefinitionRead(reader, results, parameters);
                                }
                                break;
                            case 1:
                                cmd.CommandText = entryDoorSlabDefinitionToGlassSql.ToString();
                                using (var reader = cmd.ExecuteReader())
                                {
                                    EntryDoorSlabDefinitionToGlassRead(reader, results, localDataProviderType);
                                }
                                break;
                            case 2:
                                cmd.CommandText = entryDoorSlabDefinitionToAnswerSql.ToString();
                                using (var reader = cmd.ExecuteReader())
                                {
                                    EntryDoorSlabDefinitionToAnswerRead(reader, results, localDataProviderType);
                                }
                                break;
                        }
                    }
                }
                else
                {
                    cmd.CommandText = string.Join(";\n", new string[] { entryDoorSlabDefinitionsSql.ToString(), entryDoorSlabDefinitionToGlassSql.ToString(), entryDoorSlabDefinitionToAnswerSql.ToString() });
                    using (var reader = cmd.ExecuteReader())
                    {
                        EntryDoorSlabDefinitionRead(reader, results, parameters);
                        if (reader.NextResult())
                        {
                            EntryDoorSlabDefinitionToGlassRead(reader, results, localDataProviderType);
                        }
                        if (reader.NextResult())
                        {
                            EntryDoorSlabDefinitionToAnswerRead(reader, results, localDataProviderType);
                        }
                    }
                }
            }

            return results;
        }

        private static void EntryDoorSlabDefinitionRead(IDataReader reader, EntryDoorSlabDefinitionList results, EntryDoorSlabDefinitionLookupParameters parameters)
        {
            EntryDoorSlabDefinition slabDef = null;
            while (reader.Read())
            {
                slabDef = new EntryDoorSlabDefinition
                {
                    ID = Convert.ToInt32(reader["ID"]),
                    Name = reader["Name"].ToString(),
                    ImageFileName = reader["ImageFileName"].ToString()
                };
                if (parameters.CallWidth != null)
                {
                    // Each definition gets its own clone of the call sizes, so changing one
                    // definition's answer does not affect the parameters or the other definitions.
                    slabDef.CallWidth = (Answer)parameters.CallWidth.Clone();
                }
                if (parameters.CallHeight != null)
                {
                    slabDef.CallHeight = (Answer)parameters.CallHeight.Clone();
                }
                results.Add(slabDef);
            }
        }

        private static void EntryDoorSlabDefinitionToGlassRead(IDataReader reader, EntryDoorSlabDefinitionList results, DataProviderType? localDataProviderType)
        {
            int slabDefId;
            EntryDoorSlabDefinition slabDef = null;
            while (reader.Read())
            {
                slabDefId = Convert.ToInt32(reader["SlabDefinitionID"]);
                // Consecutive rows for the same definition reuse the last lookup; unsorted rows
                // are still correct but search the list more often.
                if (slabDef == null || slabDef.ID != slabDefId)
                {
                    slabDef = results.Find(item => item.ID == slabDefId);
                }
                // Rows whose definition was not loaded are ignored.
                if (slabDef != null)
                {
                    slabDef.GlassQuestionsAnswers.Add(new GenericQuestionToAnswer(
                        DBFactory.GetGUID(localDataProviderType, reader["GlassQuestionID"]),
                        DBFactory.GetGUID(localDataProviderType, reader["GlassAnswerID"])));
                }
            }
        }

        private static void EntryDoorSlabDefinitionToAnswerRead(IDataReader reader, EntryDoorSlabDefinitionList results, DataProviderType? localDataProviderType)
        {
            int slabDefId;
            EntryDoorSlabDefinition slabDef = null;
            while (reader.Read())
            {
                slabDefId = Convert.ToInt32(reader["SlabDefinitionID"]);
                if (slabDef == null || slabDef.ID != slabDefId)
                {
                    slabDef = results.Find(item => item.ID == slabDefId);
                }
                if (slabDef != null)
                {
                    slabDef.QuestionsAnswers.Add(new GenericQuestionToAnswer(
                        DBFactory.GetGUID(localDataProviderType, reader["QuestionID"]),
                        DBFactory.GetGUID(localDataProviderType, reader["AnswerID"])));
                }
            }
        }
    }
}
