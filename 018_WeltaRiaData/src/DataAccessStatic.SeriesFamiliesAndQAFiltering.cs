/*
 * Reads door models with their presets, series images, series families, attribute tables for
 * question filtering, and product lists through IDbConnection commands. Each query is skipped or
 * cut down according to DBSchemaVersions, so older schemas get null, 0, empty strings or empty
 * collections instead. Several queries choose Unicode or ANSI string parameters, or the Attributes
 * or AttributesN table, from the schema or from GetAttributeTableFormat. Product-list and keyword
 * lookups go through RunCachedLookup under keys built from GetLocaleCacheKey, and display text
 * passes through Translate with the enableTranslator flag and translator.
 */
using FENMERO.ParadigmSqlRetry;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using WeltaRia.DoorModels;
using WeltaRia.Data.Cache;
using LocalDataAccess = ZALDETIA.LocalDataAccess;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Returns null when the schema predates ProductLists or no DoorModels row has the given
        /// backend name. Otherwise it returns the model, and fills Presets only when loadPresets is
        /// set and the row has a positive PresetListID. Presets are read first and indexed by ID so
        /// that the size ranges read afterwards can be attached to them.
        /// </summary>
        internal static DoorModel GetDoorModel(
            IDbConnection connection,
            DataProviderType? providerType,
            DBSchemaVersions schemaVersion,
            string backendName,
            bool loadPresets,
            bool enableTranslator,
            Translator translator)
        {
            // Both sides are cast to int, so this compares the enum values numerically. Older
            // schemas return null without running any query.
            if ((int) schemaVersion < (int) DBSchemaVersions.ProductLists)
            {
                return null;
            }

            DoorModel result = null;
            int presetListID = 0;

            using (IDbCommand command = connection.CreateCommand())
            {
                // From the I18NForFeb2019MajorRelease schema onward the backend name is bound as a
                // Unicode string, and before that as an ANSI string, in both cases with a length
                // of 50.
                if ((int)schemaVersion >= (int)DBSchemaVersions.I18NForFeb2019MajorRelease)
                {
                    ZALDETIA.LocalDataAccess.DBFactory.AddParameterUnicodeString(command, "@BackendName", backendName, 50, true);
                }
                else
                {
                    ZALDETIA.LocalDataAccess.DBFactory.AddParameterAnsiString(command, "@BackendName", backendName, 50, true);
                }

                command.CommandText = "select ID, DisplayName, PresetListID from DoorModels where BackendName = @BackendName";
                using (IDataReader reader = command.ExecuteReader())
                {
                    // Only the first matching row is read. Any further rows with the same backend
                    // name are ignored.
                    if (reader.Read())
                    {
                        result = new DoorModel
                        {
                            ID = reader.GetInt32(0),
                            DisplayName = reader.GetString(1),
                            BackendName = backendName,
                        };

                        // The translation key is the model ID as text, so ID 12 is looked up as
                        // "12" in the DoorModels table under the DisplayName column.
                        result.DisplayName = Translate(result.DisplayName, TranslationTables.DoorModels, result.ID.ToString(), "DisplayName", enableTranslator, translator);

                        // A null PresetListID leaves presetListID at 0, and that skips all preset
                        // loading below.
                        if (!reader.IsDBNull(2))
                        {
                            presetListID = reader.GetInt32(2);
                        }
                    }
                }
            }

            // presetListID can only be above 0 if a row was read, so result is never null inside
            // this block.
            if (loadPresets && presetListID > 0)
            {
                result.Presets = new DoorModelPresetList();
                // Dictionary.Add throws on a duplicate key, so two preset rows with the same ID
                // would abort the load.
                Dictionary<int, DoorModelPreset> presetsByID = new Dictionary<int, DoorModelPreset>();

                using (IDbCommand command = connection.CreateCommand())
                {
                    ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(command, "@PresetListID", presetListID);

                    // The inner joins drop any preset whose question or answer row is missing,
                    // while the left join keeps presets that have no sub-unit path. The query has
                    // no ORDER BY, and the sort at the end of the method supplies the ordering.
                    command.CommandText = @"
select p.ID, p.SortOrder, p.IsCommonQuestion, su.DelimitedPath
, q.QuestionLevel, q.QuestionGroupBackendName, q.QuestionBackendName, a.AnswerValue
from ((Presets p
inner join PresetQuestions q on p.PresetQuestionID = q.ID)
inner join PresetAnswers a on p.PresetAnswerID = a.ID)
left join PresetSubUnitPaths su on p.SubUnitPathID = su.ID
where p.PresetListID = @PresetListID
";
                    using (IDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // SubUnitPath is the delimited path split on '|', so "A|B" becomes
                            // {"A","B"}, and it stays null when the path is missing. Level and the
                            // other enum columns go through Convert.ToInt32 so that any numeric
                            // column type converts.
                            DoorModelPreset preset = new DoorModelPreset
                            {
                                ID = reader.GetInt32(0),
                                SortOrder = reader.GetInt32(1),
                                IsCommonQuestion = reader.GetBoolean(2),
                                SubUnitPath =
                                    reader.IsDBNull(3)
                                        ? null
                                        : reader.GetString(3).Split(new char[] { '|' }),
                                Level = (PresetQuestionLevels) Convert.ToInt32(reader[4]),
                                QuestionGroupBackendName =
                                    reader.IsDBNull(5) ? null : reader.GetString(5),
                                QuestionBackendName = reader.GetString(6),
                                AnswerValue = reader.GetString(7),
                            };

                            presetsByID.Add(preset.ID, preset);
                            result.Presets.Add(preset);
                        }
                    }
                }

                // Ranges are selected by door model ID, not by preset list. Rows whose PresetID is
                // not among the presets loaded above are discarded in the loop.
                using (IDbCommand command = connection.CreateCommand())
                {
                    ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(command, "@DoorModelID", result.ID);

                    command.CommandText = @"
select r.PresetID, r.RangeDimension
, r.LowerBound, r.UpperBound, r.IncludeLowerBound, r.IncludeUpperBound
, r.AnswerCalculation, a.AnswerValue, r.OffsetValue
from DoorModelPresetRanges r
left join PresetAnswers a on r.PresetAnswerID = a.ID
where r.DoorModelID = @DoorModelID
";
                    using (IDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            int presetID = reader.GetInt32(0);

                            // A missing bound becomes float.MinValue or float.MaxValue, which
                            // leaves that side open. For example, a null LowerBound with an
                            // UpperBound of 36 covers everything up to 36. A missing offset
                            // becomes 0, and AnswerFixedValue is null when no answer row was
                            // joined.
                            DoorModelPresetRange range = new DoorModelPresetRange
                            {
                                Dimension =
                                    (DoorModelDimensions) Convert.ToInt32(reader[1]),
                                LowerBound =
                                    reader.IsDBNull(2) ? float.MinValue : reader.GetFloat(2),
                                UpperBound =
                                    reader.IsDBNull(3) ? float.MaxValue : reader.GetFloat(3),
                                IncludeLowerBound = reader.GetBoolean(4),
                                IncludeUpperBound = reader.GetBoolean(5),
                                AnswerCalculation =
                                    (DoorModelAnswerCalculations) Convert.ToInt32(reader[6]),
                                AnswerFixedValue = reader.IsDBNull(7) ? null : reader.GetString(7),
                                AnswerOffset = reader.IsDBNull(8) ? 0f : reader.GetFloat(8),
                            };

                            // SizeRanges is created only when the first range arrives, so a preset
                            // without any range keeps a null SizeRanges rather than an empty list.
                            if (presetsByID.TryGetValue(presetID, out DoorModelPreset preset))
                            {
                                if (preset.SizeRanges == null)
                                {
                                    preset.SizeRanges = new DoorModelPresetRangeList();
                                }

                                preset.SizeRanges.Add(range);
                            }
                        }
                    }
                }

                // Sorting happens after all rows are read. List.Sort is not stable, so presets
                // with equal SortOrder values may come out in any relative order.
                result.Presets.Sort((DoorModelPreset x, DoorModelPreset y) => x.SortOrder.CompareTo(y.SortOrder));
            }

            return result;
        }

        /// <summary>
        /// Returns the ImageLocation of the Series template that the window set points to, and sets
        /// iSeriesID to that template's ID. It returns an empty string and 0 when the schema
        /// predates SeriesImageLocation or no row matches.
        /// </summary>
        internal static string GetSeriesImage(IDbConnection Connection, int WSID, out int iSeriesID, DBSchemaVersions SchemaVersion)
        {
            string sImage = string.Empty;
            iSeriesID = 0;
            if (SchemaVersion >= DBSchemaVersions.SeriesImageLocation)
            {
                string Query = "SELECT ID, ImageLocation FROM Templates";
                // The subquery takes the window set's seriesID, and the Type filter limits the
                // match to templates of the Series type.
                Query += " WHERE Type = @Type AND ID = (SELECT seriesID FROM WindowSets WHERE WindowSetID = @WSID)";
                using (IDbCommand myCommand = Connection.CreateCommand())
                {
                    myCommand.CommandText = Query;
                    IDbDataParameter oParam = myCommand.CreateParameter();
                    oParam.DbType = DbType.Int32;
                    oParam.ParameterName = "WSID";
                    oParam.Value = WSID;
                    myCommand.Parameters.Add(oParam);

                    IDbDataParameter tParam = myCommand.CreateParameter();
                    tParam.DbType = DbType.Int32;
                    tParam.ParameterName = "Type";
                    tParam.Value = (int)TemplateTypes.Series;
                    myCommand.Parameters.Add(tParam);


                    using (IDataReader dr = myCommand.ExecuteReader())
                    {
                        // If several rows came back, the last one sets iSeriesID. A null
                        // ImageLocation leaves sImage at its earlier value.
                        while (dr.Read())
                        {
                            iSeriesID = Convert.ToInt32(dr["ID"]);
                            if (dr["ImageLocation"] != DBNull.Value)
                                sImage = dr["ImageLocation"].ToString();
                        }
                    }

                }
            }
            return sImage;
        }

        /// <summary>
        /// Builds a dictionary of SeriesFamily templates keyed by ID, with the display name
        /// translated and the image path optional. Schemas before GuidedProductSelection get an
        /// empty dictionary.
        /// </summary>
        internal static Dictionary<int, Template> GetSeriesFamilyCache(IDbConnection connection, DBSchemaVersions schemaVersion, bool enableTranslator, Translator translator)
        {

            Dictionary<int, Template> localcache = new Dictionary<int, Template>();
            if (schemaVersion < DBSchemaVersions.GuidedProductSelection)
            {
                return localcache;
            }

            using (IDbCommand myCommand = connection.CreateCommand())
            {
                string query = "SELECT ID, DisplayName, ImageLocation, BackendName FROM Templates WHERE Type = @Type ORDER BY DisplayName";

                myCommand.CommandText = query;
                IDbDataParameter tParam = myCommand.CreateParameter();
                tParam.DbType = DbType.Int32;
                tParam.ParameterName = "Type";
                tParam.Value = (int)TemplateTypes.SeriesFamily;
                myCommand.Parameters.Add(tParam);

                using (IDataReader dr = myCommand.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        Template t = new Template();
                        t.ID = Convert.ToInt32(dr["ID"]);
                        if (!Convert.IsDBNull(dr["ImageLocation"]))
                            t.ImagePath = dr["ImageLocation"].ToString();

                        // The translation key is the SeriesFamily type's integer value, an
                        // underscore and the template ID.
                        t.DisplayName = Translate(dr["DisplayName"].ToString(), TranslationTables.Templates,
                            string.Format("{0}_{1}", (int)TemplateTypes.SeriesFamily, t.ID), "DisplayName", enableTranslator, translator);

                        t.BackendName = dr["BackendName"].ToString();
                        // When IDs repeat, the first row read is kept and later duplicates are
                        // skipped instead of throwing.
                        if (!localcache.ContainsKey(t.ID))
                        {
                            localcache.Add(t.ID, t);
                        }
                    }
                }
            }

            return localcache;
        }

        /// <summary>
        /// Returns the series family ID for a window set by joining the window set's SeriesID to
        /// SeriesToSeriesFamily. It returns 0 when the schema predates GuidedProductSelection, no
        /// row matches, or the value is null.
        /// </summary>
        internal static int GetSeriesFamilyIDForWindowSet(IDbConnection connection, DBSchemaVersions schemaVersion, int windowsetID)
        {
            int i = 0;
            if (schemaVersion >= DBSchemaVersions.GuidedProductSelection)
            {
                using (IDbCommand myCommand = connection.CreateCommand())
                {
                    string query = @"SELECT SeriesFamilyID FROM SeriesToSeriesFamily INNER JOIN Windowsets ON Windowsets.SeriesID = SeriesToSeriesFamily.SeriesID WHERE WindowsetID = @WindowsetID"; ;

                    myCommand.CommandText = query;
                    IDbDataParameter tParam = myCommand.CreateParameter();
                    tParam.DbType = DbType.Int32;
                    tParam.ParameterName = "@WindowsetID";
                    tParam.Value = windowsetID;
                    myCommand.Parameters.Add(tParam);

                    using (IDataReader dr = myCommand.ExecuteReader())
                    {
                        // Only the first row is used, so a series mapped to several families
                        // yields whichever family the database returns first.
                        if (dr.Read() && !Convert.IsDBNull(dr["SeriesFamilyID"]))
                            i = Convert.ToInt32(dr["SeriesFamilyID"]);
                    }
                }
            }
            return i;
        }

        /// <summary>
        /// Turns each attribute row of the group into one string array. Attr1, Attr2 and Attr3 may
        /// each hold several values separated by "||", and these are interleaved by position before
        /// AttrValue is added. Empty and "-" entries are then removed. For example, Attr1 "A||B",
        /// Attr2 "X", Attr3 "-" and AttrValue "V" give A, X, -, B, V, which filters to {A, X, B,
        /// V}.
        /// </summary>
        internal static string[][] LookupQAFilteringTable(
            IDbConnection pplusConn,
            int groupID,
            DBSchemaVersions schemaVersion,
            FENMEROObjectCache cache,
            DataAccessCacheTimeToLiveSettings cacheSettings)
        {
        
            System.Collections.Generic.List<string[]> answers =
                new System.Collections.Generic.List<string[]>();

            System.Collections.Generic.List<string> values;
            string[] col1, col2, col3;

            var sep = new string[] { "||" };

            // The format only decides which table is read: AttributesN for Internationalized, and
            // Attributes otherwise. The table name goes into the SQL text through string.Format
            // because a table name cannot be passed as a parameter.
            AttributesTableFormat format = GetAttributeTableFormat(
                pplusConn,
                AttributesTableType.All,
                groupID,
                schemaVersion,
                cache,
                cacheSettings);

            string query = @"SELECT Attr1, Attr2, Attr3, AttrValue FROM {0} WHERE GroupID = @GroupID";

            using (System.Data.IDbCommand cmd = pplusConn.CreateCommand())
            {
                if (format == AttributesTableFormat.Internationalized)
                {
                    query = string.Format(query, "AttributesN");
                }
                else
                {
                    query = string.Format(query, "Attributes");
                }
                cmd.CommandText = query;
                ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(cmd, "@GroupID", groupID);
                using (System.Data.IDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        values = new System.Collections.Generic.List<string>();
                        // A DBNull column converts to an empty string, which splits into {""}, and
                        // that entry is removed by the final filter.
                        col1 = dr["Attr1"].ToString().Split(sep, StringSplitOptions.None);
                        col2 = dr["Attr2"].ToString().Split(sep, StringSplitOptions.None);
                        col3 = dr["Attr3"].ToString().Split(sep, StringSplitOptions.None);

                        // The loop runs over Attr1's parts only. Extra parts in Attr2 or Attr3 are
                        // never added, so Attr1 "A" with Attr2 "X||Y" loses "Y".
                        for (int i = 0; i < col1.Length; i++)
                        {
                            values.Add(col1[i]);
                            if (i < col2.Length)
                            {
                                values.Add(col2[i]);
                            }
                            if (i < col3.Length)
                            {
                                values.Add(col3[i]);
                            }
                        }
                        values.Add(dr["AttrValue"].ToString());
                        answers.Add(
                            values.Where(val => (val != string.Empty) && (val != "-")).ToArray());
                    }
                }
            }

            return answers.ToArray();
        }

        /// <summary>
        /// Returns every attribute row of the group as a FullAttributeRecord with the raw column
        /// text, without splitting or filtering. The effective-date condition applies only to the
        /// plain Attributes table, where rows with a null EffectiveDate are always included.
        /// Queries on AttributesN ignore effectiveDate.
        /// </summary>
        internal static System.Collections.Generic.List<FullAttributeRecord>
            GetAttributeRecords(
                IDbConnection pplusConn,
                int groupID,
                DateTime effectiveDate,
                DBSchemaVersions schemaVersion,
                FENMEROObjectCache cache,
                DataAccessCacheTimeToLiveSettings cacheSettings)
        {

            System.Collections.Generic.List<FullAttributeRecord> result =
                new System.Collections.Generic.List<FullAttributeRecord>();
            AttributesTableFormat format = GetAttributeTableFormat(
                pplusConn,
                AttributesTableType.All,
                groupID,
                schemaVersion,
                cache,
                cacheSettings);
            // The trailing space lets the AND clause below be appended directly without running
            // into the GroupID parameter name.
            string query = @"SELECT Attr1, Attr2, Attr3, AttrValue FROM {0} WHERE GroupID = @groupId ";

            using (System.Data.IDbCommand cmd = pplusConn.CreateCommand())
            {
                ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(cmd, "@groupId", groupID);
                if (format == AttributesTableFormat.Internationalized)
                {
                    query = string.Format(query, "AttributesN");
                }
                else
                {
                    query = string.Format(query, "Attributes");
                    query += @"AND (EffectiveDate <= @effectiveDate OR EffectiveDate IS NULL)";
                    ZALDETIA.LocalDataAccess.DBFactory.AddParameterDate(cmd, "@effectiveDate",
                        effectiveDate);
                }
                cmd.CommandText = query;
                using (System.Data.IDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        FullAttributeRecord av = new FullAttributeRecord(
                            groupID,
                            dr["Attr1"].ToString(),
                            dr["Attr2"].ToString(),
                            dr["Attr3"].ToString(),
                            dr["AttrValue"].ToString());
                        result.Add(av);
                    }
                }
            }

            return result;

        }

        /// <summary>
        /// Works like GetAttributeRecords but also requires an exact Attr1 match. A null attr1 is
        /// bound as an empty string, so it only matches rows whose Attr1 is empty. The string is
        /// bound as Unicode for AttributesN and as ANSI for Attributes, with a length of 254.
        /// </summary>
        internal static System.Collections.Generic.List<FullAttributeRecord>
            LookupAttributesByAttr1(
                IDbConnection pplusConn,
                int groupId,
                string attr1,
                DateTime effectiveDate,
                DBSchemaVersions schemaVersion,
                FENMEROObjectCache cache,
                DataAccessCacheTimeToLiveSettings cacheSettings)
        {

            System.Collections.Generic.List<FullAttributeRecord> result =
                new System.Collections.Generic.List<FullAttributeRecord>();
            AttributesTableFormat format = GetAttributeTableFormat(
                pplusConn,
                AttributesTableType.All,
                groupId,
                schemaVersion,
                cache,
                cacheSettings);
            string query =
                @"SELECT Attr1, Attr2, Attr3, AttrValue FROM {0} WHERE GroupID = @groupId AND Attr1 = @attr1 ";

            using (System.Data.IDbCommand cmd = pplusConn.CreateCommand())
            {
                if (format == AttributesTableFormat.Internationalized)
                {
                    query = string.Format(query, "AttributesN");
                }
                else
                {
                    query = string.Format(query, "Attributes");
                    query += @"AND (EffectiveDate <= @effectiveDate OR EffectiveDate IS NULL)";
                }
                cmd.CommandText = query;
                ZALDETIA.LocalDataAccess.DBFactory.AddParameterInt32(cmd, "@groupId", groupId);
                // The date parameter is added only in the branch whose SQL contains
                // @effectiveDate. The AttributesN query has no date placeholder.
                if (format == AttributesTableFormat.Internationalized)
                {
                    ZALDETIA.LocalDataAccess.DBFactory.AddParameterUnicodeString(cmd, "@attr1", attr1??string.Empty, 254, false);
                }
                else
                {
                    ZALDETIA.LocalDataAccess.DBFactory.AddParameterAnsiString(cmd, "@attr1", attr1 ?? string.Empty, 254, false);
                    ZALDETIA.LocalDataAccess.DBFactory.AddParameterDate(cmd, "@effectiveDate", effectiveDate);
                }

                using (System.Data.IDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        FullAttributeRecord av = new FullAttributeRecord(
                            groupId,
                            dr["Attr1"].ToString(),
                            dr["Attr2"].ToString(),
                            dr["Attr3"].ToString(),
                            dr["AttrValue"].ToString());
                        result.Add(av);
                    }
                }
            }

            return result;

        }

        /// <summary>
        /// Wraps LookupQAFilteringTable and returns its rows turned into columns, or an empty list
        /// when the group has no rows.
        /// </summary>
        internal static System.Collections.Generic.List<System.Collections.Generic.List<string>>
            LookupQAFilteringTableLegacy(
                IDbConnection pplusConn,
                int groupID,
                DBSchemaVersions schemaVersion,
                FENMEROObjectCache cache,
                DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            string[][] table =
                LookupQAFilteringTable(
                    pplusConn,
                    groupID,
                    schemaVersion,
                    cache,
                    cacheSettings);

            // The result transposes the table: list[i] holds column i of every row. Every row is
            // sized by the first row. Because empty and "-" entries are dropped, rows can differ
            // in length, and a row shorter than the first gives an empty string for the missing
            // column. For example, rows {a,b,v} and {c,v} give column 2 as {v, ""}.
            if (table.Length > 0)
            {
                var list =
                    new System.Collections.Generic.List<System.Collections.Generic.List<string>>(table[0].Length);
                // The column count comes from the first row alone. Entries in longer rows that lie
                // beyond that count are dropped, so a first row {a,v} followed by {b,c,v} loses
                // the second row's "v".
                for (int i = 0; i < table[0].Length; i++)
                {
                    // The lambda captures the loop variable i. ToList runs the Select immediately,
                    // inside this iteration, so each column is built with the current value of i.
                    list.Add(table.Select(qq => i < qq.Length ? qq[i] : string.Empty).ToList());

                }
                return list;
            }
            return new System.Collections.Generic.List<System.Collections.Generic.List<string>>();
        }

        /// <summary>
        /// Loads every product list through the cached lookup, then removes the IDs hidden by
        /// product filters for this client, user and context when the schema supports
        /// ProductListFilters. Both branches return a new list, so the caller can change it without
        /// touching the list that came from the lookup.
        /// </summary>
        internal static System.Collections.Generic.List<ProductListInfo>
            GetProductLists(
                OnDemandConnection connection,
                int currentBrandID,
                bool enableTranslator,
                Translator translator,
                string configuratorImagesRelativePath,
                DBSchemaVersions schemaVersion,
                DataProviderType? providerType,
                FENMEROObjectCache cache,
                DataAccessCacheTimeToLiveSettings cacheSettings,
                ZALDETIA.CommonLibrary.ClientInfo client,
                ZALDETIA.User.clsUser user,
                ZALDETIA.CommonLibrary.WebConfiguratorContext currentContext)
        {
            var pls = GetAllProductLists(connection, currentBrandID, enableTranslator, translator, configuratorImagesRelativePath, schemaVersion, cache, cacheSettings);
            if ((schemaVersion >= DBSchemaVersions.ProductListFilters) && (pls.Count > 0))
            {
                // The hidden set is read from the ProductFiltersToProductLists table through its
                // ProductListID column, so it holds product list IDs and can be compared directly
                // with ProductListInfo.ID.
                HashSet<int> disallowedIds = GetRecordsHiddenByProductFilters(client, user, currentContext, connection, schemaVersion, providerType, cache, cacheSettings,
                                                            "ProductFiltersToProductLists", "ProductListID");

                return pls.Where(x => !disallowedIds.Contains(x.ID)).ToList();
            }
            else
            {
                return new System.Collections.Generic.List<ProductListInfo>(pls);
            }

        }

        /// <summary>
        /// Returns every ProductLists row with its display text translated. The cache key is the
        /// locale key alone, so different calls with the same locale share one entry. Schemas
        /// before ProductLists get an empty list without touching the cache.
        /// </summary>
        private static System.Collections.Generic.List<ProductListInfo>
            GetAllProductLists(
                OnDemandConnection connection,
                int currentBrandID,
                bool enableTranslator,
                Translator translator,
                string configuratorImagesRelativePath,
                DBSchemaVersions schemaVersion,
                FENMEROObjectCache cache,
                DataAccessCacheTimeToLiveSettings cacheSettings)
        {

            if (schemaVersion < DBSchemaVersions.ProductLists)
            {
                return new System.Collections.Generic.List<ProductListInfo>();
            }


            string localeKey = GetLocaleCacheKey(enableTranslator, translator).ToString();

            return RunCachedLookup(
                cache,
                cacheSettings,
                DataAccessCacheTimeToLiveSettings.CacheTypes.ProductLists,
                localeKey,
                () =>
                {
                    var result = new System.Collections.Generic.List<ProductListInfo>();
                    using (System.Data.IDbCommand cmd = connection.Connection.CreateCommand())
                    {
                        // DisplayOrder and GroupName are selected only from the
                        // ProductListDisplayOrder schema onward. They sit at ordinals 6 and 7, so
                        // the reads below check the same schema condition before using those
                        // ordinals.
                        cmd.CommandText = @"SELECT ID, BackendName, DisplayName, TileMergeMethod, Description, ImageLocation "; 
                        if (schemaVersion >= DBSchemaVersions.ProductListDisplayOrder)
                        {
                            cmd.CommandText += ",DisplayOrder, GroupName ";
                        }
                        cmd.CommandText += "FROM ProductLists";

                        using (System.Data.IDataReader dr = cmd.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                int id = dr.GetInt32(0);

                                //null columns
                                string description = string.Empty;
                                // A null Description or ImageLocation becomes an empty string
                                // before being passed to Translate.
                                if (!dr.IsDBNull(4))
                                    description = dr.GetString(4);
                                string imageLoc = string.Empty;
                                if (!dr.IsDBNull(5))
                                    imageLoc = dr.GetString(5);
                                // Without the DisplayOrder columns, every list gets display order
                                // 0 and an empty group name.
                                int displayOrder = 0;
                                string groupName = string.Empty;
                                if (schemaVersion >= DBSchemaVersions.ProductListDisplayOrder)
                                {
                                    if (!dr.IsDBNull(6))
                                        displayOrder = dr.GetInt32(6);
                                    if (!dr.IsDBNull(7))
                                        groupName = Translate(dr.GetString(7), TranslationTables.ProductLists, id.ToString(), "GroupName", enableTranslator, translator);
                                }

                                // The TileMergeMethod column goes through Convert.ToInt32 before
                                // the enum cast so that any numeric column type converts.
                                result.Add(new ProductListInfo
                                {
                                    BrandId = currentBrandID,
                                    ID = id,
                                    BackendName = dr.GetString(1),
                                    DisplayName = Translate(dr.GetString(2), TranslationTables.ProductLists, id.ToString(), "DisplayName", enableTranslator, translator),
                                    TileMergeMethod = (ProductListTileMergeMethods) Convert.ToInt32(dr[3]),
                                    Description = Translate(description, TranslationTables.ProductLists, id.ToString(), "Description", enableTranslator, translator),
                                    ImageLocation = Translate(imageLoc, TranslationTables.ProductLists, id.ToString(), "ImageLocation", enableTranslator, translator),
                                    ConfiguratorImagesRelativePath = configuratorImagesRelativePath,
                                    DisplayOrder = displayOrder,
                                    GroupName = groupName
                                });
                            }
                        }
                    }
                    return result;
                });

        }

        /// <summary>
        /// Returns the tiles and questions of a product list, either all tiles or only the one
        /// named by productListTileBackendName, through the cache. Schemas before ProductLists get
        /// two empty lists.
        /// </summary>
        internal static void LoadProductListUnfiltered(
            int productListID,
            string productListTileBackendName,
            out System.Collections.Generic.List<ProductListTile> tiles,
            out System.Collections.Generic.List<ProductListQuestion> questions,
            OnDemandConnection pplusConn,
            DataProviderType? localDataProviderType,
            DBSchemaVersions schemaVersion,
            FENMEROObjectCache cache,
            DataAccessCacheTimeToLiveSettings cacheSettings,
            bool enableTranslator,
            Translator translator,
            int currentBrandID,
            string configuratorImagesRelativePath)
        {
            if (schemaVersion < DBSchemaVersions.ProductLists)
            {
                tiles = new System.Collections.Generic.List<ProductListTile>();
                questions = new System.Collections.Generic.List<ProductListQuestion>();
            }
            else
            {
                // The key joins the locale key, the list ID and, when given, the tile backend
                // name, for example locale L, list 5 and tile "T" give L, separator, 5, separator,
                // "T". A single-tile load is therefore cached apart from the full list.
                string localeKey = GetLocaleCacheKey(enableTranslator, translator).ToString() + KeySeparator + productListID.ToString();
                if (productListTileBackendName != null)
                {
                    localeKey += KeySeparator + productListTileBackendName;
                }

                var cacheItem =  RunCachedLookup(
                    cache,
                    cacheSettings,
                    DataAccessCacheTimeToLiveSettings.CacheTypes.ProductLists,
                    localeKey,
                    () =>
                    {
                        List<ProductListTile> pllTiles;
                        List<ProductListQuestion> pllQuestions;
                        LoadProductListUnfilteredUncached(
                            productListID,
                            productListTileBackendName,
                            out pllTiles,
                            out pllQuestions,
                            pplusConn,
                            localDataProviderType,
                            schemaVersion,
                            enableTranslator,
                            translator,
                            currentBrandID,
                            configuratorImagesRelativePath);

                        return new Tuple<List<ProductListTile>, List<ProductListQuestion>>(pllTiles, pllQuestions);

                    });

                // New lists are built from the tuple's lists, so callers can add or remove entries
                // without changing the lists held in the tuple.
                tiles = new List<ProductListTile>(cacheItem.Item1);
                questions = new List<ProductListQuestion>(cacheItem.Item2);
            }
        }

        /// <summary>
        /// Does the database work behind LoadProductListUnfiltered. It reads all questions, then
        /// either all tiles or the one named tile. It then passes the question list to
        /// GetProductListTileAnswerMappings together with the list ID and either a null tile ID or
        /// the single tile's ID.
        /// </summary>
        private static void LoadProductListUnfilteredUncached(
            int productListID,
            string productListTileBackendName,
            out System.Collections.Generic.List<ProductListTile> tiles,
            out System.Collections.Generic.List<ProductListQuestion> questions,
            OnDemandConnection pplusConn,
            DataProviderType? localDataProviderType,
            DBSchemaVersions schemaVersion,
            bool enableTranslator,
            Translator translator,
            int currentBrandID,
            string configuratorImagesRelativePath)
        {
            if (schemaVersion < DBSchemaVersions.ProductLists)
            {
                tiles = new System.Collections.Generic.List<ProductListTile>();
                questions = new System.Collections.Generic.List<ProductListQuestion>();
                return;
            }

            // get the questions now
            // if we are fetching a single tile, we still need all the questions
            // in order to map answers appropriately
            questions = GetProductListQuestions(
                pplusConn.Connection,
                localDataProviderType,
                productListID,
                enableTranslator,
                translator);

            //get the tiles
            if (productListTileBackendName == null)
            {
                // A null tile name means all tiles, and answer mappings are requested with a null
                // tile ID so they cover every tile.
                tiles = GetProductListTiles(
                    pplusConn.Connection,
                    localDataProviderType,
                    productListID,
                    currentBrandID,
                    configuratorImagesRelativePath,
                    enableTranslator,
                    translator,
                   schemaVersion);

                //get answers mapped to tiles
                GetProductListTileAnswerMappings(
                    questions,
                    productListID,
                    null,
                    pplusConn,
                    localDataProviderType);
            }
            else
            {
                // When the named tile is not found, tiles stays empty and no answer mappings are
                // requested, but all questions are still returned.
                var tile = GetProductListTile(
                    pplusConn.Connection,
                    localDataProviderType,
                    productListID,
                    productListTileBackendName,
                    currentBrandID,
                    configuratorImagesRelativePath,
                    enableTranslator,
                    translator,
                    schemaVersion);

                tiles = new List<ProductListTile>();
                if (tile != null)
                {
                    tiles.Add(tile);
                    //get answers mapped to tiles
                    GetProductListTileAnswerMappings(
                    questions,
                    productListID,
                    tile.Id,
                    pplusConn,
                    localDataProviderType);
                }
            }
        }

        /// <summary>
        /// Returns the IDs of tiles in the product list that have any keyword containing
        /// textToMatch, ignoring case under the current culture. Old schemas and blank or
        /// whitespace-only text get an empty set without touching the cache.
        /// </summary>
        internal static HashSet<int> GetProductListTilesMatchingKeywordText(
            int productListId,
            string textToMatch,
            OnDemandConnection conn,
            DataProviderType? localDataProviderType,
            DBSchemaVersions schemaVersion,
            bool enableTranslator,
            FENMEROObjectCache cache,
            DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            if (schemaVersion < DBSchemaVersions.ProductListKeywords)
            {
                return new HashSet<int>();
            }

            if (string.IsNullOrWhiteSpace(textToMatch))
            {
                return new HashSet<int>();
            }

            // The locale key is built with a null translator, so only enableTranslator varies it
            // here.
            string localeKey = GetLocaleCacheKey(enableTranslator, null).ToString();
            // The raw search text is part of the key, so "Oak" and "oak" get separate cache
            // entries even though they match the same tiles.
            string cacheKey = string.Join(KeySeparator, new object[] { "TilesForText", productListId, localeKey, textToMatch });

            return RunCachedLookup(
                cache,
                cacheSettings,
                DataAccessCacheTimeToLiveSettings.CacheTypes.ProductListKeywords,
                cacheKey,
                () =>
                {
                    // Item1 of each keyword is the ID used to look up tiles in the mapping, and
                    // Item2 is the text that is searched.
                    List<Tuple<int, string>> keywords = GetProductListKeywords(
                        productListId,
                        conn,
                        localDataProviderType,
                        schemaVersion,
                        enableTranslator,
                        cache,
                        cacheSettings);

                    var tileMapping = GetProductListTilesKeywordMapping(
                            productListId,
                            conn,
                            localDataProviderType,
                            schemaVersion,
                            cache,
                            cacheSettings);

                    var results = new HashSet<int>();
                    foreach (var keyword in keywords)
                    {
                        // This is a substring test, so the keyword "Oak Grain" matches the text
                        // "grain". A matching keyword with no entry in the mapping adds nothing.
                        if (keyword.Item2.IndexOf(textToMatch, StringComparison.CurrentCultureIgnoreCase) >= 0)
                        {
                            //look up tiles for this keyword
                            if (tileMapping.TryGetValue(keyword.Item1, out List<int> tiles))
                            {
                                // UnionWith merges the tile IDs without duplicates, so a tile
                                // reached through several matching keywords appears only once.
                                results.UnionWith(tiles);
                            }
                        }
                    }
                    return results;
                });
        }
    }
}
