/*
 * Loads configurator product-list data (tiles and their window sets, questions with answers,
 * keywords and tile-to-keyword links) and works out which record IDs product filters hide. Keyword
 * and filter lookups go through RunCachedLookup with keys built from the list ID, a locale key, or
 * the client, user and context, while the tile and question loaders query the connection directly.
 * Tile loading is split in three: BuildProductListTileCommand writes the SQL and parameters,
 * GetProductListTileFromReader turns one row into a ProductListTile, and the list or single-tile
 * method then attaches window-set IDs. GetProductListTileAnswerMappings expects questions whose
 * answers already hold empty MatchingTileIds lists, as GetProductListQuestions builds them, and
 * fills those lists. Older DBSchemaVersions get empty keyword results and a NULL list-specific
 * display order.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using WeltaRia.Data;
using WeltaRia.Data.Cache;
using ZALDETIA.User;
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using FENMERO.ParadigmSqlRetry;
using static ZALDETIA.CommonLibrary.SQLHelper;

namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {     
        #region Configurator Products (ProductList) Methods

        /// <summary>
        /// Returns links between the tiles of one product list and their keywords, loaded through
        /// RunCachedLookup under a key made of "TilesPerId" and the list ID, so two lists never
        /// share an entry.
        /// </summary>
        private static Dictionary<int, List<int>> GetProductListTilesKeywordMapping(int productListId,
                                                       OnDemandConnection conn,
                                                       DataProviderType? localDataProviderType,
                                                       DBSchemaVersions schemaVersion,
                                                       FENMEROObjectCache cache,
                                                       DataAccessCacheTimeToLiveSettings cacheSettings)
        {

            // Before ProductListKeywords the keyword tables are not queried, and an empty mapping is
            // returned without touching the cache.
            if (schemaVersion < DBSchemaVersions.ProductListKeywords)
            {
                return new Dictionary<int, List<int>>();
            }
            else
            {
                // The loader lambda captures conn, so the query runs on the caller's connection
                // whenever RunCachedLookup invokes it.
                return RunCachedLookup(
                    cache, cacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.ProductListKeywords, string.Join(KeySeparator, new object[] { "TilesPerId", productListId }), () =>
                    {
                        var result = new Dictionary<int, List<int>>();
                        using (var cmd = conn.Connection.CreateCommand())
                        {
                            // The list-ID parameter is bound before the SQL text is set; binding
                            // order does not depend on CommandText here.
                            DBFactory.AddParameterInt32(cmd, "@ProductListID", productListId);
                            var sb = new StringBuilder();
                            // Tile-to-keyword rows are joined to the tile-to-list table so that
                            // only tiles belonging to this list are returned.
                            sb.Append("select tk.ProductListTileID, tk.ProductListKeywordID from ProductListTilesToKeywords tk");
                            sb.Append(" inner join ProductListTileToProductList tl");
                            sb.Append(" on tl.ProductListTileID = tk.ProductListTileID");
                            sb.Append(" where tl.ProductListID = @ProductListID");

                            cmd.CommandText = sb.ToString();
                            using (IDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    // Column 0 is the tile ID, read into productId; column 1 is
                                    // the keyword ID.
                                    int productId = reader.GetInt32(0);
                                    int keywordId = reader.GetInt32(1);
                                    // The keyword ID is passed ahead of the tile ID, so the
                                    // dictionary is filled by keyword rather than by tile.
                                    AddGroupedItem(result, keywordId, productId);
                                }
                            }
                        }
                        return result;
                    });
            }
        }

        /// <summary>
        /// Returns (keyword ID, keyword text) pairs for every keyword linked to any tile of the
        /// list, through RunCachedLookup.
        /// </summary>
        private static List<Tuple<int, string>> GetProductListKeywords(int productListId,
                                                                OnDemandConnection conn,
                                                                DataProviderType? localDataProviderType,
                                                                DBSchemaVersions schemaVersion,
                                                                bool enableTranslator,
                                                                FENMEROObjectCache cache,
                                                                DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            if (schemaVersion < DBSchemaVersions.ProductListKeywords)
            {
                return new List<Tuple<int, string>>();
            }
            else
            {
  
                // The key includes GetLocaleCacheKey(enableTranslator, null), so translated and
                // untranslated results, and results for different locale keys, are stored under
                // separate entries.
                var key = string.Join(KeySeparator, "Keywords",  productListId, GetLocaleCacheKey(enableTranslator, null));

                // The uncached loader receives the same arguments, so the entry holds exactly what
                // GetProductListKeywordsUncached would return for this list and locale setting.
                return RunCachedLookup(
                    cache,
                    cacheSettings,
                    DataAccessCacheTimeToLiveSettings.CacheTypes.ProductListKeywords,
                    key,
                    () => GetProductListKeywordsUncached(
                        productListId,
                        conn,
                        localDataProviderType,
                        schemaVersion,
                        enableTranslator
                    ));
            }
        }


        /// <summary>
        /// Runs the keyword query directly; with enableTranslator it prefers the current culture's
        /// translation, then the parent culture's, then the untranslated keyword.
        /// </summary>
        private static List<Tuple<int, string>> GetProductListKeywordsUncached(int productListId,
                                                               OnDemandConnection conn,
                                                               DataProviderType? localDataProviderType,
                                                               DBSchemaVersions schemaVersion,
                                                               bool enableTranslator)
        {
            // The schema check is repeated here so that a direct call on an older schema still
            // gets an empty list instead of querying missing tables.
            if (schemaVersion < DBSchemaVersions.ProductListKeywords)
            {
                return new List<Tuple<int, string>>();
            }
            else
            {
                var result = new List<Tuple<int, string>>();
                using (var cmd = conn.Connection.CreateCommand())
                {
                    var sb = new StringBuilder();
                    sb.Append("select k.ID, k.Keyword");
                    // Without translation only two columns are selected; columns 2 and 3 exist
                    // only in this branch, and the read loop checks enableTranslator again before
                    // touching them.
                    if (enableTranslator)
                    {
                        //This method allows for translations without requiring a foreign key
                        //on the ProductListKeywords tables that mandates a peer, non-language-specific
                        //row.
                        sb.Append(", c2.Keyword, pc2.Keyword");
                        // Each translation subquery is limited to one LCID before the left join,
                        // so a keyword without a translation still yields one row with NULL in
                        // that column.
                        sb.Append(" from (( ProductListKeywords k");
                        sb.Append(" left join (select c1.ID, c1.Keyword from ProductListKeywordsTranslations c1")
                            .Append(" where c1.LCID = @LCID) c2 on c2.ID = k.ID )");
                        sb.Append(" left join (select pc1.ID, pc1.Keyword from ProductListKeywordsTranslations pc1")
                            .Append(" where pc1.LCID = @ParentLCID) pc2 on pc2.ID = k.ID )");
                        // The culture parameters are added in the same order they appear in the
                        // SQL text, ahead of @ProductListID, which is bound after the text is
                        // complete.
                        DBFactory.AddParameterInt32(cmd, "@LCID", CultureInfo.CurrentCulture.LCID);
                        // For example, with a current culture of fr-CA the first join looks for
                        // fr-CA rows and the second for rows of its parent culture fr.
                        DBFactory.AddParameterInt32(cmd, "@ParentLCID", CultureInfo.CurrentCulture.Parent.LCID);
                    }
                    else
                    {
                        sb.Append(" from ProductListKeywords k");
                    }
                    // The subquery restricts keywords to those linked to tiles of the list; a
                    // keyword linked to several tiles still appears once, since it is filtered
                    // with IN rather than joined.
                    sb.Append(" where k.ID in (select tk.ProductListKeywordID from ProductListTilesToKeywords tk")
                        .Append(" inner join ProductListTileToProductList tl")
                        .Append(" on tl.ProductListTileID = tk.ProductListTileID")
                        .Append(" where tl.ProductListID = @ProductListID)");

                    cmd.CommandText = sb.ToString();
                    DBFactory.AddParameterInt32(cmd, "@ProductListID", productListId);

                    using (IDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            int id = reader.GetInt32(0);
                            string keyword = reader.GetString(1);
                            if (enableTranslator){
                                // A translation that is NULL or empty is skipped, so an empty
                                // culture-specific row falls through to the parent translation and
                                // then to the base keyword.
                                if (!reader.IsDBNull(2) && !string.IsNullOrEmpty(reader.GetString(2)))
                                {
                                    keyword = reader.GetString(2);
                                }
                                else if (!reader.IsDBNull(3) && !string.IsNullOrEmpty(reader.GetString(3)))
                                {
                                    keyword = reader.GetString(3);
                                }
                            }
                            result.Add(new Tuple<int, string>(id, keyword));
                        }
                    }
                }
                return result;
            }
        }


        /// <summary>
        /// Marks which tiles each answer matches by adding tile IDs to the answer's
        /// MatchingTileIds; it mutates the passed questions and returns nothing.
        /// </summary>
        private static void GetProductListTileAnswerMappings(List<ProductListQuestion> questions,
                                                      int productListID,
                                                      int? productListTileID,
                                                      OnDemandConnection pplusConn,
                                                      DataProviderType? localDataProviderType)
        {
            // Two-level lookup from question ID to answer ID to answer object, so each mapping row
            // is matched without scanning the lists; a duplicate question or answer ID in the
            // input makes Dictionary.Add throw.
            var questionAnswers = new Dictionary<Guid, Dictionary<Guid, ProductListAnswer>>();
            foreach (var q in questions)
            {
                var d = new Dictionary<Guid, ProductListAnswer>();
                questionAnswers.Add(q.ID, d);
                foreach (var a in q.Answers)
                {
                    d.Add(a.ID, a);
                }
            }
            using (var command = pplusConn.Connection.CreateCommand())
            {
                command.CommandText = @"SELECT ta.ProductListTileID, ta.ProductListQuestionID, ta.ProductListAnswerID FROM ProductListTileToProductListAnswer ta ";
                // With no tile ID every tile of the list is mapped; with one, only rows for that
                // tile are read and productListID is not bound.
                if (!productListTileID.HasValue)
                {
                    command.CommandText += @"WHERE ta.ProductListTileID IN (SELECT tl.ProductListTileID FROM ProductListTileToProductList tl WHERE tl.ProductListID = @ProductListID)";
                    DBFactory.AddParameterInt32(command, "@ProductListID", productListID);
                }
                else
                {
                    command.CommandText += @"WHERE ta.ProductListTileID = @ProductListTileID";
                    DBFactory.AddParameterInt32(command, "@ProductListTileID", productListTileID.Value);
                }
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        int itemTileId = reader.GetInt32(0);
                        // The GUID columns are read by name and converted through
                        // DBFactory.GetGUID with the provider type, while the tile ID is read by
                        // ordinal.
                        Guid questionId = DBFactory.GetGUID(localDataProviderType, reader["ProductListQuestionID"]);
                        Guid answerId = DBFactory.GetGUID(localDataProviderType, reader["ProductListAnswerID"]);

                        Dictionary<Guid, ProductListAnswer> tempDictionary;
                        ProductListAnswer tempAnswer;
                        // Rows naming a question or answer that is not in the supplied questions
                        // are skipped silently.
                        if (questionAnswers.TryGetValue(questionId, out tempDictionary) && tempDictionary.TryGetValue(answerId, out tempAnswer))
                        {
                            // MatchingTileIds must already be a list here; GetProductListQuestions
                            // creates an empty one for each answer it builds.
                            tempAnswer.MatchingTileIds.Add(itemTileId);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Loads the questions of a product list with their answers using two queries on one
        /// command, translating display texts through Translate when enableTranslator is set.
        /// </summary>
        private static List<ProductListQuestion> GetProductListQuestions(IDbConnection pplusConn,
                                                                  DataProviderType? localDataProviderType,
                                                                  int productListID,
                                                                  bool enableTranslator,
                                                                  Translator translator)
        {
            var result = new List<ProductListQuestion>();
            using (var command = pplusConn.CreateCommand())
            {
                // This parameter is bound once and stays on the command, so the answer query
                // further down reuses it without rebinding.
                DBFactory.AddParameterInt32(command, "@ProductListID", productListID);
                command.CommandText = @"
                            select q.QuestionID, q.DisplayName, q.BackendName, q.QuestionOrder, q.InfoLinkURL, q.HelpText 
                            from ProductListToProductListQuestions lq
                            inner join ProductListQuestions q on lq.QuestionID = q.QuestionID
                            where lq.ProductListID = @ProductListID
                            order by q.QuestionOrder";
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // The GUID is converted first because it is also the record key passed to
                        // Translate for each translated column.
                        var id = DBFactory.GetGUID(localDataProviderType, reader[0]);
                        var q = new ProductListQuestion()
                        {
                            ID = id,
                            DisplayName = Translate(reader.GetString(1), TranslationTables.ProductListQuestions, id.ToString(), "DisplayName", enableTranslator, translator),
                            BackendName = reader.GetString(2),
                            DisplayOrder = reader.GetInt32(3)
                        };
                        // Optional columns that are NULL leave the property unset rather than
                        // translating an empty value.
                        if (!reader.IsDBNull(4))
                            q.InfoLinkURL = Translate(reader.GetString(4), TranslationTables.ProductListTiles, id.ToString(), "InfoLinkURL", enableTranslator, translator);
                        if (!reader.IsDBNull(5))
                            q.HelpText = Translate(reader.GetString(5), TranslationTables.ProductListQuestions, id.ToString(), "HelpText", enableTranslator, translator);
                        // An empty Answers list is created for each question so the second query
                        // can append to it; questions left empty are dropped at the end.
                        q.Answers = new List<ProductListAnswer>();
                        result.Add(q);
                    }
                }
                // Answers are ordered by AnswerOrder across the whole list, and each one is
                // appended to its question, so every question's answers end up in AnswerOrder too.
                command.CommandText = @"
                            select qa.QuestionID, a.AnswerID, a.DisplayName, a.BackendName, a.AnswerOrder, a.InfoLinkURL, a.HelpText, a.HelpImage
                            from ProductListQuestionsToAnswers qa
                            inner join ProductListAnswers a on a.AnswerID  = qa.AnswerID
                            where qa.ProductListID = @ProductListID
                            order by a.AnswerOrder
                            ";
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        // The question is found by a linear search of the list for each answer
                        // row; answer rows for questions not loaded by the first query are
                        // ignored.
                        var q = result.FirstOrDefault(x => x.ID == DBFactory.GetGUID(localDataProviderType, reader["QuestionID"]));
                        if (q != null)
                        {
                            var id = DBFactory.GetGUID(localDataProviderType, reader["AnswerID"]);
                            var a = new ProductListAnswer()
                            {
                                ID = id,
                                DisplayName = Translate(reader.GetString(2), TranslationTables.ProductListAnswers, id.ToString(), "DisplayName", enableTranslator, translator),
                                BackendName = reader.GetString(3),
                                DisplayOrder = reader.GetInt32(4)
                            };
                            if (!reader.IsDBNull(5))
                                a.InfoLinkURL = Translate(reader.GetString(5), TranslationTables.ProductListTiles, id.ToString(), "InfoLinkURL", enableTranslator, translator);
                            if (!reader.IsDBNull(6))
                                a.HelpText = Translate(reader.GetString(6), TranslationTables.ProductListAnswers, id.ToString(), "HelpText", enableTranslator, translator);
                            if (!reader.IsDBNull(7))
                                a.HelpImage = Translate(reader.GetString(7), TranslationTables.ProductListAnswers, id.ToString(), "HelpImage", enableTranslator, translator);
                            // MatchingTileIds starts empty and is filled later by
                            // GetProductListTileAnswerMappings.
                            a.MatchingTileIds = new List<int>();
                            q.Answers.Add(a);
                        }

                    }
                }
            }
            // Questions that received no answers are removed, so callers only see questions with
            // at least one answer.
            result.RemoveAll(q => q.Answers.Count == 0);
            return result;
        }


        /// <summary>
        /// Loads every tile of a product list, attaches the IDs of its window sets, and drops tiles
        /// that have none.
        /// </summary>
        private static List<ProductListTile> GetProductListTiles(IDbConnection pplusConn,
                                                          DataProviderType? localDataProviderType,
                                                          int productListID, int currentBrandID,
                                                          string configuratorImagesRelativePath,
                                                          bool enableTranslator,
                                                          Translator translator,
                                                          DBSchemaVersions schemaVersion)
        {
            var result = new List<ProductListTile>();
            // Tiles indexed by ID so window-set rows can be attached without scanning; a tile ID
            // returned twice would make Add throw.
            var tiles = new Dictionary<int, ProductListTile>();
            ProductListTile tile;
            using (var command = pplusConn.CreateCommand())
            {
                // No backend name is passed, so the command selects all tiles of the list and
                // binds only the list ID.
                BuildProductListTileCommand(command,
                                            localDataProviderType,
                                            schemaVersion,
                                            productListID,
                                            null);

                // The tile query has no ORDER BY, so the list order follows the database; the two
                // display-order fields are there for callers that need a defined order.
                using (var reader = command.ExecuteReader())
                {

                    while (reader.Read())
                    {
                        tile = GetProductListTileFromReader(reader,
                                                    currentBrandID, configuratorImagesRelativePath,
                                                    enableTranslator, translator);
                        result.Add(tile);
                        tiles.Add(tile.Id, tile);
                    }
                }
                // This query reuses the list-ID parameter still bound by
                // BuildProductListTileCommand; the inner join to WindowSets keeps only links whose
                // window set exists.
                command.CommandText = @"select tw.ProductListTileID, tw.WindowSetID from ProductListTilesToWindowSets tw inner join WindowSets w on tw.WindowSetID = w.WindowSetID where tw.ProductListTileID in (select tl.ProductListTileID from ProductListTileToProductList tl where tl.ProductListID = @ProductListID)";
                using (var reader = command.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        int windowsetId = reader.GetInt32(1);
                        // Window-set rows for tile IDs not loaded by the first query are skipped.
                        if (tiles.TryGetValue(reader.GetInt32(0), out tile))
                        {
                            if (tile.WindowSetIds == null)
                                tile.WindowSetIds = new List<int>();
                            tile.WindowSetIds.Add(windowsetId);
                        }
                    }
                }
            }
            // WindowSetIds stays null for a tile with no window-set row, so both null and empty
            // lists mean the tile is removed.
            result.RemoveAll(x => x.WindowSetIds == null || x.WindowSetIds.Count == 0);
            return result;
        }

        /// <summary>
        /// Loads the single tile with the given backend name in the given list, or returns null
        /// when none matches; only the first row is used if several match.
        /// </summary>
        private static ProductListTile GetProductListTile(IDbConnection pplusConn,
                                                          DataProviderType? localDataProviderType,
                                                          int productListID,
                                                          string productListTileBackendName,
                                                          int currentBrandID,
                                                          string configuratorImagesRelativePath,
                                                          bool enableTranslator,
                                                          Translator translator,
                                                          DBSchemaVersions schemaVersion)
        {
            ProductListTile productListTile = null;

            using (var command = pplusConn.CreateCommand())
            {
                BuildProductListTileCommand(command,
                                            localDataProviderType,
                                            schemaVersion,
                                            productListID,
                                            productListTileBackendName);
                using (var reader = command.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        productListTile = GetProductListTileFromReader(reader, 
                            currentBrandID, configuratorImagesRelativePath,
                            enableTranslator, translator);
                    }
                }
                if (productListTile != null)
                {
                    // Unlike the list query, this one filters by the tile's own ID, so the earlier
                    // parameters are cleared before binding @tileId.
                    command.CommandText = @"select tw.WindowSetID from ProductListTilesToWindowSets tw inner join WindowSets w on tw.WindowSetID = w.WindowSetID WHERE tw.ProductListTileID = @tileId";
                    command.Parameters.Clear();
                    DBFactory.AddParameterInt32(command, "@tileId", productListTile.Id);
                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            int windowsetId = reader.GetInt32(0);
                            if (productListTile.WindowSetIds == null)
                                productListTile.WindowSetIds = new List<int>();
                            productListTile.WindowSetIds.Add(windowsetId);
                        }
                    }
                    // A tile without window sets is still returned here, with an empty list rather
                    // than null, unlike GetProductListTiles which drops such tiles.
                    if (productListTile.WindowSetIds == null)
                        productListTile.WindowSetIds = new List<int>();
                }
            }
            return productListTile;
        }

        /// <summary>
        /// Fills a command with the tile query for one product list, optionally narrowed to one
        /// backend name; it clears existing parameters first, so a command can be rebuilt safely.
        /// </summary>
        private static void BuildProductListTileCommand(IDbCommand command,
                                                DataProviderType? localDataProviderType,
                                                DBSchemaVersions schemaVersion,
                                                int productListID,
                                                string productListTileBackendName)
        {
            // A null backend name means all tiles of the list; an empty string is still treated as
            // a filter value.
            bool filterByBackendName = productListTileBackendName != null;
            command.Parameters.Clear();
            DBFactory.AddParameterInt32(command, "@productListID", productListID);
            if (filterByBackendName)
            {
                // From I18NForFeb2019MajorRelease the backend name is sent as Unicode; earlier schemas get an ANSI
                // parameter, both limited to 50 characters.
                if (schemaVersion >= DBSchemaVersions.I18NForFeb2019MajorRelease)
                    DBFactory.AddParameterUnicodeString(command, "@productListTileBackendName",
                                                productListTileBackendName, 50, false);
                else
                    DBFactory.AddParameterAnsiString(command, "@productListTileBackendName",
                                                     productListTileBackendName, 50, false);
            }

            var sb = new StringBuilder();
            sb.Append("SELECT t.ID, t.BackendName, t.DisplayName, t.ImageLocation, t.Header, t.Description, t.InfoLinkURL, t.DisplayOrder as GeneralDisplayOrder");
            // Older schemas have no per-list display order, so NULL is selected under the same
            // alias and GetProductListTileFromReader can read the column by name in both cases.
            if (schemaVersion >= DBSchemaVersions.ProductListTileOrderPerList)
            {
                sb.Append(", tl.DisplayOrder as ListSpecificDisplayOrder");
            }
            else
            {
                sb.Append(", NULL as ListSpecificDisplayOrder");
            }
            sb.Append(" FROM ProductListTiles t");
            // The join keeps only tiles linked to the list, and gives access to the link table's
            // DisplayOrder used above.
            sb.Append(" INNER JOIN ProductListTileToProductList tl").Append(" ON tl.ProductListTileID = t.ID");
            sb.Append(" WHERE tl.ProductListID = @productListID");
            if (filterByBackendName)
                sb.Append(" AND t.BackendName = @productListTileBackendName");

            command.CommandText = sb.ToString();
            command.CommandType = CommandType.Text;

        }

        /// <summary>
        /// Builds a ProductListTile from the current row, reading columns by name as aliased in
        /// BuildProductListTileCommand.
        /// </summary>
        private static ProductListTile GetProductListTileFromReader(IDataReader reader,
                                                                     int currentBrandID,
                                                                     string configuratorImagesRelativePath,
                                                                     bool enableTranslator,
                                                                     Translator translator)
        {
            int id = Convert.ToInt32(reader["ID"]);
            var sid = id.ToString();
            // ToString on a DBNull value gives an empty string, so a NULL backend or display name
            // becomes "" rather than null.
            var backendName = reader["BackendName"].ToString();
            var displayName = Translate(reader["DisplayName"].ToString(), TranslationTables.ProductListTiles, sid, "DisplayName", enableTranslator, translator);
            string imageLocation = null;
            // Each optional text column stays null when the database value is NULL and is
            // otherwise passed through Translate with the tile ID as the record key.
            if (reader["ImageLocation"] != DBNull.Value)
                imageLocation = Translate(reader["ImageLocation"].ToString(), TranslationTables.ProductListTiles, sid, "ImageLocation", enableTranslator, translator);
            string header = null;
            if (reader["Header"] != DBNull.Value)
                header = Translate(reader["Header"].ToString(), TranslationTables.ProductListTiles, sid, "Header", enableTranslator, translator);
            string description = null;
            if (reader["Description"] != DBNull.Value)
                description = Translate(reader["Description"].ToString(), TranslationTables.ProductListTiles, sid, "Description", enableTranslator, translator);
            string infoLink = null;
            if (reader["InfoLinkURL"] != DBNull.Value)
                infoLink = Translate(reader["InfoLinkURL"].ToString(), TranslationTables.ProductListTiles, sid, "InfoLinkURL", enableTranslator, translator);
            // A missing display order becomes Int32.MaxValue, so when sorting in ascending order
            // such tiles land after every tile with a real order; on older schemas the
            // list-specific order is always this value.
            var generalDisplayOrder = Int32.MaxValue;
            if (reader["GeneralDisplayOrder"] != DBNull.Value)
                generalDisplayOrder = Convert.ToInt32(reader["GeneralDisplayOrder"]);
            var listSpecificDisplayOrder = Int32.MaxValue;
            if (reader["ListSpecificDisplayOrder"] != DBNull.Value)
                listSpecificDisplayOrder = Convert.ToInt32(reader["ListSpecificDisplayOrder"]);
            return new ProductListTile
            {
                BrandId = currentBrandID,
                Id = id,
                BackendName = backendName,
                DisplayName = displayName,
                ImageLocation = imageLocation,
                Header = header,
                Description = description,
                InfoLinkURL = infoLink,
                GeneralDisplayOrder = generalDisplayOrder,
                ListSpecificDisplayOrder = listSpecificDisplayOrder,
                ConfiguratorImagesRelativePath = configuratorImagesRelativePath,
            };
        }
        #endregion

        #region Product Filters

        /// <summary>
        /// Returns the record IDs from tableName that the matching product filters hide for this
        /// client, user and context, loaded through RunCachedLookup under a key from
        /// CreateProductFilteringCacheKey.
        /// </summary>
        private static HashSet<int> GetRecordsHiddenByProductFilters(ClientInfo client, clsUser user,
                                                                     WebConfiguratorContext currentContext,
                                                                     OnDemandConnection connection,
                                                                     DBSchemaVersions schemaVersion,
                                                                     DataProviderType? providerType,
                                                                     FENMEROObjectCache cache,
                                                                     DataAccessCacheTimeToLiveSettings cacheSettings,
                                                                     string tableName,
                                                                     string columnName)
        {
            // The looked-up set is copied into a new HashSet, so changes made by the caller do not
            // reach the set RunCachedLookup returned.
            var hiddenIds = new HashSet<int>(RunCachedLookup(
                 cache,
                 cacheSettings,
                 DataAccessCacheTimeToLiveSettings.CacheTypes.ProductFilters,
                 CreateProductFilteringCacheKey(tableName, client, user, currentContext),
                 () =>
                 {
                     // Each filter tuple holds the filter ID (Item1), whether it is a show filter
                     // (Item2, true) or a hide filter (false), and its importance (Item3).
                     var allMatchingFilters = GetMatchingProductFilters(client, user, currentContext,
                                                                        connection, schemaVersion, providerType, cache, cacheSettings);
                     // Show filters can only remove IDs from the hidden set, and that set starts
                     // empty, so with no filters or only show filters nothing is hidden and the
                     // query is skipped.
                     if (allMatchingFilters.Count == 0 || allMatchingFilters.All(x => x.Item2))
                     {
                         return new HashSet<int>();
                     }

                     // Record IDs grouped by importance, kept apart for show and hide filters.
                     var showFilters = new Dictionary<byte, HashSet<int>>();
                     var hideFilters = new Dictionary<byte, HashSet<int>>();

                     using (var command = connection.Connection.CreateCommand())
                     {
                         // The table and column names are put into the SQL text as given, and the
                         // filter IDs are bound through AddArrayParameters, which fills the
                         // {ProductFilterIDs} placeholder.
                         command.CommandText = "SELECT ProductFilterID, " + columnName + @" FROM " + tableName + ""
                                  + " WHERE ProductFilterID IN ({ProductFilterIDs}) ORDER BY ProductFilterID";
                         command.AddArrayParameters("ProductFilterIDs",
                            allMatchingFilters.OrderBy(f => f.Item3).Select(f => f.Item1));
                         using (var reader = command.ExecuteReader())
                         {
                             Tuple<int, bool, byte> currentFilter = null;
                             HashSet<int> mutableCollection = null;
                             while (reader.Read())
                             {
                                 int filterId = reader.GetInt32(0);
                                 int productId = reader.GetInt32(1);
                                 if (currentFilter == null || currentFilter.Item1 != filterId)
                                 {
                                     // Single throws if the ID appears in the matching filters
                                     // more than once or not at all.
                                     currentFilter = allMatchingFilters.Where(f => f.Item1 == filterId).Single();
                                     if (currentFilter.Item2)
                                     {
                                         // The set for this filter's importance is found or
                                         // created and kept in mutableCollection for the following
                                         // rows of the same filter, so filters of equal importance
                                         // and kind share one set.
                                         if (!showFilters.TryGetValue(currentFilter.Item3, out mutableCollection))
                                         {
                                             mutableCollection = new HashSet<int>();
                                             showFilters.Add(currentFilter.Item3, mutableCollection);
                                         }
                                     }
                                     else if (!hideFilters.TryGetValue(currentFilter.Item3, out mutableCollection))
                                     {
                                         mutableCollection = new HashSet<int>();
                                         hideFilters.Add(currentFilter.Item3, mutableCollection);
                                     }
                                 }
                                 mutableCollection.Add(productId);
                             }
                         }
                     }


                     var result = new HashSet<int>();
                     // Importances are applied in ascending order, so a filter of higher
                     // importance overrides lower ones. For example, hide {5,6,7} at 1, show {6}
                     // at 2 and hide {6,8} at 3 give {5,6,7}, then {5,7}, then {5,6,7,8}.
                     foreach (var importance in hideFilters.Keys.Union(showFilters.Keys).OrderBy(x => x))
                     {
                         HashSet<int> productIdsToHide;
                         if (!hideFilters.TryGetValue(importance, out productIdsToHide))
                         {
                             productIdsToHide = new HashSet<int>();
                         }

                         HashSet<int> productIdsToNotHide;
                         if (!showFilters.TryGetValue(importance, out productIdsToNotHide))
                         {
                             productIdsToNotHide = new HashSet<int>();
                         }

                         // Within one importance, hiding is applied before showing, so when the
                         // same ID is in both it ends up shown: hide {5} and show {5} at
                         // importance 1 give an empty set.
                         result.UnionWith(productIdsToHide);
                         result.ExceptWith(productIdsToNotHide);
                     }
                     return result;
                 }));
            return hiddenIds;
        }

        /// <summary>
        /// Builds the cache key from the table name, client ID, user ID and context, so each
        /// combination of them gets its own entry.
        /// </summary>
        private static string CreateProductFilteringCacheKey(string table,
            ClientInfo client,
            clsUser user,
            WebConfiguratorContext currentContext)
        {
            // A null client or user gives a null element, which string.Join writes as an empty
            // string; with client 12 and no user the key is the table name, "12", an empty part
            // and the context, each joined by KeySeparator.
            return string.Join(KeySeparator, table, client != null ? client.ClientID.ToString() : null,
                                    user != null ? user.UserID.ToString() : null, currentContext.ToString());
        }

        /// <summary>
        /// Returns the product filters that match the client, user and context as (filter ID, show
        /// flag, importance) tuples, loaded through RunCachedLookup under the "ProductFilters" key.
        /// </summary>
        internal static List<Tuple<int, bool, byte>> GetMatchingProductFilters(ClientInfo client, clsUser user,
                                                                       WebConfiguratorContext currentContext,
                                                                       OnDemandConnection connection,
                                                                       DBSchemaVersions schemaVersion,
                                                                       DataProviderType? providerType,
                                                                       FENMEROObjectCache cache,
                                                                       DataAccessCacheTimeToLiveSettings cacheSettings)
        {
            // The looked-up list is copied into a new List, so callers can change the returned
            // list without changing the one RunCachedLookup returned.
            var productFilters = new List<Tuple<int, bool, byte>>(
                                 RunCachedLookup(
                                 cache,
                                 cacheSettings,
                                 DataAccessCacheTimeToLiveSettings.CacheTypes.ProductFilters,
                                 CreateProductFilteringCacheKey("ProductFilters", client, user, currentContext),
                                 () => GetMatchingProductFiltersImplementation(client, user, currentContext,
                                                                          connection, schemaVersion, providerType,
                                                                            cache, cacheSettings)));
            return productFilters;
        }
        #endregion
    }
}
