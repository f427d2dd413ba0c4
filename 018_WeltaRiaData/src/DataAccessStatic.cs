/*
 * Static helpers for the data-access layer. They decide how product-key data is reached, read a
 * global numeric setting and question extra fields through ADO.NET commands, and wrap lookups in
 * an object cache with sliding expiration. They also open RaptorDB attribute stores and assign
 * filter states to a windowset's dimensions, layout questions and their answers. Extra-field reads
 * go through RunCachedLookup, which either runs the query directly or caches its result. Product
 * filtering reuses one ProductGroupKey, rewritten with SetData before each lookup, and a parent's
 * FilterType must be set before its answers are evaluated.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ProductGroups;
using WeltaRia;
using WeltaRia.Data;
using WeltaRia.Data.Cache;
using RaptorDB;
using FENMERO.ParadigmSqlRetry;


namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Separator made of a null character, two pipe characters and another null character.
        /// </summary>
        internal const string KeySeparator = "\0||\0";

        /// <summary>
        /// Returns FromPK when a file named Inject.dat sits directly in basePath, and DBDriven
        /// otherwise. The file name is appended with its own backslash separator.
        /// </summary>
        internal static PKDataMethods DeterminePKVersionAccess(string basePath)
        {
            if (System.IO.File.Exists(basePath + "\\Inject.dat"))
                return PKDataMethods.FromPK;
            return PKDataMethods.DBDriven;
        }

        /// <summary>
        /// Verify if the brand specified has the capability of defining nomenclature.
        /// </summary>
        internal static bool IsNomenclatureBrand(ParadigmPlusAppConfig appConfig, int brandID)
        {
            // A missing configuration or brand list gives false instead of throwing.
            if (appConfig == null || appConfig.Brands == null)
                return false;
            // An unknown brand ID leaves brand null, which also gives false.
            Brand brand = appConfig.Brands.Find(brandID);
            return (brand != null && brand.DefinesNomenclature);
        }

        /// <summary>
        /// Works out how the centralized product filter rules treat a windowset within a series, or
        /// a series on its own. When both IDs are given, only the windowset check runs. When only a
        /// windowset ID is given, neither check runs and the result is NotFiltered. Example:
        /// iWindowSet=5, iSeriesID=2 and a rule set using the WindowSet filter type builds a
        /// WindowSet key holding series 2 and windowset 5.
        /// </summary>
        internal static FilteringTypes DetermineCPRFForWindowsetOrSeries(int? iWindowSet, int? iSeriesID, CentralizedProductFilterRuleSet cpfRuleSets)
        {
            // At most one of these two flags becomes true, because the series check sits in the
            // else branch.
            bool checkForWindowset = false;
            bool checkForSeries = false;
            if (iWindowSet.HasValue && iSeriesID.HasValue)
                checkForWindowset =
                        cpfRuleSets != null && cpfRuleSets.Count > 0 &&
                        LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowSet
                                                                                                    , cpfRuleSets.UsedFilterTypes);
            else
                if (iSeriesID.HasValue)
                    checkForSeries =
                        cpfRuleSets != null && cpfRuleSets.Count > 0 &&
                        LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Series
                                                                                                    , cpfRuleSets.UsedFilterTypes);

            // Returns NotFiltered when the rule set is null, is empty, or does not use the relevant filter
            // type; no hash is built in that case.
            if (checkForWindowset || checkForSeries)
            {
                // The key is filled with the windowset or series identity before the rules hash is
                // built from it.
                ProductGroupKey hashKey = new ProductGroupKey();
                if (checkForWindowset)
                {
                    hashKey.SetData(LinkedObjectsForProductGroups.WindowSet
                                    , null
                                    , null
                                    , iSeriesID.Value
                                    , iWindowSet.Value);
                }
                else
                {
                    hashKey.SetData(LinkedObjectsForProductGroups.Series
                                    , null
                                    , null
                                    , iSeriesID.Value
                                    , null);
                }

                // The rules hash is built before DetermineObjectRuleFilterType reads the key. The
                // key goes by ref, so this call may change or replace it.
                BuildProductFilterRulesHash(cpfRuleSets, ref hashKey);
                return cpfRuleSets.DetermineObjectRuleFilterType(hashKey);
            }
            else
            {
                return FilteringTypes.NotFiltered;
            }
        }

        /// <summary>
        /// Returns the first matching row's sysvalue, converted through double and narrowed to
        /// float, or 0 when no row has that name. The connection must already be open for
        /// ExecuteReader to run.
        /// </summary>
        internal static float GetGlobalSystemSetting(string Name, IDbConnection connection)
        {
            float sysValue = 0;
            using (IDbCommand command = connection.CreateCommand())
            {
                command.CommandText = "select sysvalue from globalSystemSettings where Name = @Name" ;
                command.CommandType = CommandType.Text;
                // The name is bound as a parameter rather than concatenated into the SQL text.
                AddAndReturnParameter(command, "@Name" ,Name, System.Data.DbType.String);
                using (IDataReader reader = command.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        sysValue = (float)Convert.ToDouble(reader[0]);
                    }
                    return sysValue;
                }
            }

        }

        /// <summary>
        /// Null in gives null out. Otherwise each pair becomes a Tuple, in the dictionary's
        /// enumeration order.
        /// </summary>
        internal static Tuple<K, V>[] DictionaryToArray<K, V>(IDictionary<K, V> dict)
        {
            if (dict == null)
            {
                return null;
            }

            return dict.Select(pair => new Tuple<K, V>(pair.Key, pair.Value)).ToArray();
        }
        /// <summary>
        /// Inverse of DictionaryToArray, with null in giving null out. The array length is used as
        /// the initial capacity. Dictionary.Add throws on a duplicate Item1 and on a null key, so
        /// such arrays do not round-trip.
        /// </summary>
        internal static IDictionary<K, V> ArrayToDictionary<K, V>(Tuple<K, V>[] arr)
        {
            if (arr == null)
            {
                return null;
            }

            var dict = new Dictionary<K, V>(arr.Length);

            foreach (var item in arr)
            {
                dict.Add(item.Item1, item.Item2);
            }

            return dict;
        }

        /// <summary>
        /// Helper method for getting extra field data from PPData for a quote object.
        /// </summary>
        public static KeyValuePair<string, string>[] GetExtraFields(IInternalDataAccess dataAccess,
                                                                            OnDemandConnection pplusConn,
                                                                            Guid id,
                                                                            QuestionExtraFieldType fieldType)
        {
            // Reads the shared cached list without cloning. Only key/value pairs are returned, so
            // the cached QuestionExtraField objects are not handed out. Null means extra fields
            // are unavailable; an empty array means none matched.
            var extraFields = GetExtraFieldsWithoutClone(dataAccess, pplusConn);

            if (extraFields == null)
            {
                return null;
            }

            // Matches on the Guid QuestionID and the field type together.
            return extraFields.Where(f => f.QuestionID == id && f.QuestionExtraFieldType == fieldType).Select(f => f.ToKvP()).ToArray();
        }

        /// <summary>
        /// Helper method for getting extra field data from PPData for a quote object.
        /// </summary>
        public static KeyValuePair<string, string>[] GetExtraFields(IInternalDataAccess dataAccess,
                                                                            OnDemandConnection pplusConn,
                                                                            int id,
                                                                            QuestionExtraFieldType fieldType)
        {
            // Same as the Guid overload, except that it matches on the integer QuestionIntID.
            var extraFields = GetExtraFieldsWithoutClone(dataAccess, pplusConn);

            if (extraFields == null)
            {
                return null;
            }

            // Rows whose QuestionIntID and type both match are converted to pairs. Rows with
            // another type are skipped even when the ID matches.
            return extraFields.Where(f => f.QuestionIntID == id && f.QuestionExtraFieldType == fieldType).Select(f => f.ToKvP()).ToArray();
        }

        /// <summary>
        /// Helper method for getting extra field data from PPData for a quote object.
        /// </summary>
        internal static List<QuestionExtraField> GetExtraFields(IInternalDataAccess dataAccess,
                                                                            OnDemandConnection pplusConn)
        {
            // Every item is cloned, so callers can change the returned list and its items without
            // touching the cached instances.
            var extraFields = GetExtraFieldsWithoutClone(dataAccess, pplusConn);

            if (extraFields == null)
            {
                return null;
            }

            // Cloning costs one new object per row on every call, unlike the pair-returning
            // overloads.
            return extraFields.Select(f => f.Clone()).ToList();
        }

        /// <summary>
        /// Internal method for getting extra field data from PPData for a quote object, not actually returning clones of the data.
        /// </summary>
        private static List<QuestionExtraField> GetExtraFieldsWithoutClone(IInternalDataAccess dataAccess,
                                                                            OnDemandConnection pplusConn)
        {
            // Schema versions below 92 get null. Callers pass that null through, so null means
            // unsupported rather than empty.
            if ((int)dataAccess.CurrentSchemaVersion < 92)
            {
                return null;
            }

            // The whole table is loaded and cached under the fixed key QuestionExtraFields.
            // Filtering by question happens in memory on each call. With caching off or no cache
            // present, the full query runs on every call.
            return DataAccessStatic.RunCachedLookup(dataAccess.Cache, dataAccess.CacheSettings, DataAccessCacheTimeToLiveSettings.CacheTypes.QuestionExtraFields, "QuestionExtraFields",
                () =>
                {
                    List<QuestionExtraField> fields = new List<QuestionExtraField>();

                    using (IDbCommand cmd = pplusConn.Connection.CreateCommand())
                    {
                        // There is no WHERE clause, so every extra value row is read.
                        cmd.CommandText = "SELECT FieldName, Value, QuestionID, QuestionIntID, QuestionType FROM QuestionExtraValues";

                        using (var rdr = cmd.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                string fieldName = rdr.GetString(0);
                                // Value is the only column checked for NULL. The other columns are
                                // read with typed getters that expect non-null values of those
                                // types.
                                string fieldValue = rdr.IsDBNull(1) ? null : rdr.GetString(1);
                                Guid questionId = rdr.GetGuid(2);
                                // Column 4 is read before column 3. Only the ordinal-to-field
                                // mapping matters, so the order of reads has no effect.
                                QuestionExtraFieldType questionType = (QuestionExtraFieldType)rdr.GetInt32(4);
                                int questionIntId = rdr.GetInt32(3);
                                // The constructor takes the Guid ID, the integer ID, the type, the
                                // field name and the value, in that order.
                                fields.Add(new QuestionExtraField(questionId, questionIntId, questionType, fieldName, fieldValue));
                            }
                        }
                    }
                    return fields;
                });
        }

        /// <summary>
        /// Determines the cache key for the translator: 0 when translation is disabled, otherwise the translator's LCID or, without a translator, the current culture's LCID
        /// </summary>
        public static int GetLocaleCacheKey(bool enableTranslator, Translator translator)
        {
            // With translation disabled, every caller shares key 0, whatever the translator or
            // culture.
            if (!enableTranslator)
            {
                return 0;
            }

            if (translator == null)
            {
                // Without a translator, the key depends on the calling thread's culture, so two
                // threads with different cultures get different keys.
                return System.Threading.Thread.CurrentThread.CurrentCulture.LCID;
            }
            else
            {
                return translator.LCID;
            }
        }

        /// <summary>
        /// Single-type overload. It passes null transforms, so the value is cached exactly as
        /// acquireData returns it.
        /// </summary>
        internal static V RunCachedLookup<V>(FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings settings,
                                                                DataAccessCacheTimeToLiveSettings.CacheTypes cacheType, string key, Func<V> acquireData)
        {
            return DataAccessStatic.RunCachedLookup<V, V>(cache, settings, cacheType, key, acquireData, null, null);
        }

        /// <summary>
        /// Returns acquireData's result, going through the cache only when a cache exists and the
        /// settings enable this cache type. The cache type's name and the caller's key are passed
        /// to the cache as two separate key parts. Entries use sliding expiration, so an entry
        /// lapses only after TimeToLive(cacheType) passes without a read.
        /// </summary>
        internal static V RunCachedLookup<V, T>(FENMEROObjectCache cache, DataAccessCacheTimeToLiveSettings settings,
                                                                DataAccessCacheTimeToLiveSettings.CacheTypes cacheType, string key, Func<V> acquireData,
                                                                Func<V, T> transformBeforeCache, Func<T, V> transformAfterCache)
        {
            // Base Returns
            if (cache == null || !settings.Enabled(cacheType))
            {
                // With no cache or a disabled type, every call runs acquireData and no transform
                // is applied.
                return acquireData();
            }

            // Setup the cache:
            string stableCacheKey = cacheType.ToString();
            // Passed straight to the cache's Get as its lazy flag.
            bool useLazy = false;
            // Handed over as a factory. Each invocation builds a new policy whose sliding window
            // comes from the settings for this cache type.
            Func<System.Runtime.Caching.CacheItemPolicy> makePolicy = () => new System.Runtime.Caching.CacheItemPolicy()
            {
                SlidingExpiration = settings.TimeToLive(cacheType)
            };

            // Both transforms are needed for the transformed path. If only one is supplied, it is
            // ignored and V is cached directly.
            if (transformAfterCache == null || transformBeforeCache == null)
            {
                return cache.Get<V>(stableCacheKey, key,
                                        makePolicy, useLazy, acquireData).Value;
            }

            // If we are using the transformation functions
            Func<T> acquireDataWithTransform = () => transformBeforeCache(acquireData());

            // The cache holds the transformed T form, keyed the same way as the untransformed
            // path.
            T getData = cache.Get<T>(stableCacheKey, key, makePolicy, useLazy, acquireDataWithTransform).Value;

            // The after-cache transform runs on every call, including the first, so each caller
            // gets a V freshly rebuilt from the cached T.
            return transformAfterCache(getData);
        }

        /// <summary>
        /// Helper method for intializing the RaptorDB information.
        /// </summary>
        internal static void InitRaptorDB(bool twoAttrKey, Object locker, bool useRaptorDB, int pkVersion, PKDLLInfoByVersionList pkDLLList,
                                                    int currentBrandID, BrandList brands, String configuratorPath, ref RaptorDBAttributeSchemaVersion raptorAttributeSchemaVersion,
                                                    ref bool lookedUpRaptorTwoKeyDBInfo, ref ARaptorDBString attributeTableTwoAttrKey,
                                                    ref bool lookedUpRaptorThreeKeyDBInfo, ref ARaptorDBString attributeTableThreeAttrKey)
        {
            // The caller's lock makes the check of the looked-up flags and their setting a single
            // step, so concurrent callers initialize each key variant only once.
            lock (locker)
            {
                // Runs only when RaptorDB is enabled and the requested variant (two-attribute or
                // three-attribute key) has not yet been looked up.
                if (useRaptorDB
                    && ((twoAttrKey && !lookedUpRaptorTwoKeyDBInfo) || (!twoAttrKey && !lookedUpRaptorThreeKeyDBInfo)))
                {
                    PKDLLInfoByVersion raptorDBInfo = null;
                    // A negative pkVersion means builder mode. The DLL list is not searched, and
                    // the path is built from pkVersion itself.
                    bool builderMode = pkVersion < 0;
                    if (!builderMode)
                    {
                        // Finds the AttributeDB entry for the current brand. If there is none and
                        // builder mode is off, nothing is opened.
                        raptorDBInfo = pkDLLList.Find(oDLLInfo =>
                                    oDLLInfo.BrandID == currentBrandID &&
                                    oDLLInfo.PKDLLType == PKDLLTypes.AttributeDB);
                    }
                    // The looked-up flag is set before the path checks. A missing DLL entry or
                    // directory is therefore not retried on later calls, and the store reference
                    // stays as it was.
                    if (twoAttrKey)
                    {
                        lookedUpRaptorTwoKeyDBInfo = true;
                    }
                    else
                    {
                        lookedUpRaptorThreeKeyDBInfo = true;
                    }
                    if (raptorDBInfo != null || builderMode)
                    {
                        // The directory depends on the key variant, the PK version and the brand's
                        // backend folder; see MakeRaptorDBDirPath.
                        var raptordbpath = MakeRaptorDBDirPath(twoAttrKey, raptorDBInfo, pkVersion, currentBrandID, brands, configuratorPath);
                        // The two-attribute store lives in AttributeDB12 and the three-attribute
                        // store in AttributeDB.
                        var atttributedbpath = raptordbpath + (twoAttrKey ? "\\AttributeDB12" : "\\AttributeDB");
                        // Only the directory is checked before the store is constructed. When it
                        // is absent, the ref table and schema version are left unchanged.
                        if (System.IO.Directory.Exists(raptordbpath))
                        {
                            if (twoAttrKey)
                            {
                                attributeTableTwoAttrKey = new RaptorDBString32(atttributedbpath, false, true);

                                // Both variants write the same raptorAttributeSchemaVersion, so it
                                // holds the version of whichever store was opened last.
                                raptorAttributeSchemaVersion = RaptorDataAccessStatic.GetSchemaVersion(attributeTableTwoAttrKey);
                            }
                            else
                            {
                                attributeTableThreeAttrKey = new RaptorDBString32(atttributedbpath, false, true);
                                raptorAttributeSchemaVersion = RaptorDataAccessStatic.GetSchemaVersion(attributeTableThreeAttrKey);
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds the attribute directory. Example: configuratorPath C:\Cfg, a PKDLLInfo with
        /// DLLPKVersion 7, brand 3 with backend B and a two-attribute key give
        /// C:\Cfg\PK7\B\Attributes12. Builder mode with pkVersion -1, brand 0 and a three-attribute
        /// key gives C:\Cfg\PK-1\Attributes.
        /// </summary>
        private static string MakeRaptorDBDirPath(bool twoAttrKey, PKDLLInfoByVersion raptorDBInfo, int pkVersion, int currentBrandID,
                                                                    BrandList brands, string configuratorPath)
        {
            // The brand is looked up even for brand 0, whose backend name is then discarded.
            string strBackendName = brands.Find(currentBrandID).BackendName;
            // Brand 0 has no backend subfolder in the path. Any other brand adds a backslash and
            // its backend name.
            if (currentBrandID != 0)
                strBackendName = "\\" + strBackendName;
            else
                strBackendName = String.Empty;

            return configuratorPath +
                            "\\PK" + ((pkVersion < 0) ? pkVersion.ToString() : raptorDBInfo.DLLPKVersion.ToString()) + strBackendName +
                            ((twoAttrKey) ? "\\Attributes12" : "\\Attributes");
        }

        /// <summary>
        /// Creates, fills and attaches a parameter in one call. The parameter is returned so
        /// callers can read it back, for example after execution.
        /// </summary>
        internal static IDbDataParameter AddAndReturnParameter(IDbCommand command, string Name, object Value, System.Data.DbType type)
        {
            IDbDataParameter param = command.CreateParameter();
            param.ParameterName = Name;
            param.DbType = type;
            param.Value = Value;

            command.Parameters.Add(param);

            return param;
        }

        /// <summary>
        /// Sets FilterType and clears ActiveProductGroup on the windowset, its dimensions and their
        /// answers, and its layout questions and their answers. For each object, the
        /// windowset-scoped product group is tried first, then the general group as a fallback.
        /// When one is in use, a centralized windowset rule then overrides the result. All lookups
        /// reuse one hashKey, rewritten with SetData before each call.
        /// </summary>
        internal static void LoadWindowSetProductGroups(AWindowset oWindowSet
                                                        , bool bUseProductGroups
                                                        , LinkedObjectsForProductGroupsFlags UsedProductGroupObjectFilterTypes
                                                        , clsProductGroupsHelper ProductGroupHelper
                                                        , Hashtable ProductGroups
                                                        , Guid ClientID
                                                        , string BizSegmentCode
                                                        , CentralizedProductFilterRuleSet cpfRuleSets)
        {
            int iWindowSet = oWindowSet.WSID;
            // The key exists only when product groups are on. The later centralized-rule steps
            // also write to this same key.
            ProductGroupKey hashKey = (bUseProductGroups ? new ProductGroupKey() : null);

            FilteringTypes filterType;

            // The windowset's own filter comes only from its product group, never from centralized
            // rules.
            if (bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowSet, UsedProductGroupObjectFilterTypes))
            {
                hashKey.SetData(LinkedObjectsForProductGroups.WindowSet, iWindowSet);
                filterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, hashKey, ClientID, BizSegmentCode, /* parent */ oWindowSet);
            }
            else
            {
                // With no windowset product group in play, a previously set active group is
                // cleared.
                oWindowSet.ActiveProductGroup = null;
                filterType = FilteringTypes.NotFiltered;
            }
            oWindowSet.FilterType = filterType;

            // Each usage flag is computed once here rather than for every object in the loops.
            bool dimensionWindowsetProductGroupsUsed = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoDim, UsedProductGroupObjectFilterTypes);
            bool dimensionProductGroupsUsed = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Dimension, UsedProductGroupObjectFilterTypes);
            bool answerWindowsetProductGroupsUsed = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoDimtoDimAns, UsedProductGroupObjectFilterTypes);
            bool answerProductGroupsUsed = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Answer, UsedProductGroupObjectFilterTypes);
            bool questionWindowsetProductGroupsUsed = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoLayoutQ, UsedProductGroupObjectFilterTypes);
            bool questionProductGroupsUsed = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Question, UsedProductGroupObjectFilterTypes);
            bool answerQuestionWindowsetProductGroupsUsed = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoLayoutQtoLayoutA, UsedProductGroupObjectFilterTypes);
            // Uses the same Answer filter flag as answerProductGroupsUsed.
            bool answerQuestionProductGroupsUsed = bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.Answer, UsedProductGroupObjectFilterTypes);


            // These centralized-rule flags depend only on the rule set, not on bUseProductGroups.
            bool specificWindowsetDimUsed = (cpfRuleSets != null) && (cpfRuleSets.Count > 0) &&
                                             LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowsetDimension, cpfRuleSets.UsedFilterTypes);
            bool specificWindowsetDimAnsUsed = (cpfRuleSets != null) && (cpfRuleSets.Count > 0) &&
                                             LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowsetDimensionAnswer, cpfRuleSets.UsedFilterTypes);
            bool specificWindowsetQstnUsed = (cpfRuleSets != null) && (cpfRuleSets.Count > 0) &&
                                             LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowsetQuestion, cpfRuleSets.UsedFilterTypes);
            bool specificWindowsetQstnAnsUsed = (cpfRuleSets != null) && (cpfRuleSets.Count > 0) &&
                                             LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WindowsetQuestionToAnswer, cpfRuleSets.UsedFilterTypes);

            if (specificWindowsetDimUsed || specificWindowsetDimAnsUsed ||
                specificWindowsetQstnUsed || specificWindowsetQstnAnsUsed)
            {
                // The rules hash is built once, and only when some windowset-specific centralized
                // rule is in use.
                BuildProductFilterRulesHash(cpfRuleSets, ref hashKey);
            }

            // Each dimension and each answer starts at NotFiltered with no active product group. This way a
            // value from an earlier pass or an earlier item never carries over.
            foreach (Dimension dim in oWindowSet.Dimensions)
            {
                filterType = FilteringTypes.NotFiltered;
                dim.ActiveProductGroup = null;
                if (dimensionWindowsetProductGroupsUsed)
                {
                    hashKey.SetData(LinkedObjectsForProductGroups.WSIDtoDim, iWindowSet, dim.DimensionID);
                    // The windowset-scoped group for this dimension is checked first.
                    filterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, hashKey, ClientID, BizSegmentCode, /* parent */ dim);
                }
                // The general dimension group is a fallback. It is consulted only when the
                // windowset-scoped lookup is off or returned NotFiltered.
                if (dimensionProductGroupsUsed && filterType == FilteringTypes.NotFiltered)
                {
                    hashKey.SetData(LinkedObjectsForProductGroups.Dimension, dim.DimensionID);
                    filterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, hashKey, ClientID, BizSegmentCode, /* parent */ dim);
                }
                // When a windowset-specific dimension rule is in use, its result replaces any
                // product-group result for the dimension, including a filtered one.
                if (specificWindowsetDimUsed)
                {
                    hashKey.SetData(LinkedObjectsForProductGroups.WindowsetDimension, dim.DimensionID, null, null, null);
                    filterType = cpfRuleSets.DetermineObjectRuleFilterType(hashKey);
                }
                // Set before the answer loop because each answer's centralized check reads this
                // value.
                dim.FilterType = filterType;


                foreach (Answer ans in dim.Answers)
                {
                    // Each answer restarts from NotFiltered, independent of the dimension's
                    // result.
                    filterType = FilteringTypes.NotFiltered;
                    ans.ActiveProductGroup = null;
                    if (answerWindowsetProductGroupsUsed)
                    {
                        hashKey.SetData(LinkedObjectsForProductGroups.WSIDtoDimtoDimAns, iWindowSet, dim.DimensionID, ans.ID);
                        filterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, hashKey, ClientID, BizSegmentCode, /* parent */ ans);
                    }
                    // The general answer group is consulted only when the windowset-scoped answer
                    // lookup is off or gave NotFiltered.
                    if (answerProductGroupsUsed && filterType == FilteringTypes.NotFiltered)
                    {
                        hashKey.SetData(LinkedObjectsForProductGroups.Answer, ans.ID);
                        filterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, hashKey, ClientID, BizSegmentCode, /* parent */ ans);
                    }
                    // The answer-level windowset rule is consulted only while the parent dimension
                    // is NotFiltered or ShowedByCentralizedProductRules. For any other dimension result, the answer keeps its
                    // product-group result. This reads dim.FilterType, so the assignment above the
                    // answer loop must stay before this loop.
                    if ((dim.FilterType == FilteringTypes.NotFiltered || dim.FilterType == FilteringTypes.ShowedByCentralizedProductRules) && specificWindowsetDimAnsUsed)
                    {
                        hashKey.SetData(LinkedObjectsForProductGroups.WindowsetDimensionAnswer, dim.DimensionID, ans.ID, null, null);
                        // Overrides the answer's product-group result, including a filtered one.
                        filterType = cpfRuleSets.DetermineObjectRuleFilterType(hashKey);
                    }

                    ans.FilterType = filterType;


                }
            }

            // Layout questions follow the same order as dimensions: the windowset-scoped group,
            // then the general group as a fallback, then the centralized override.
            foreach (Question question in oWindowSet.LayoutQuestions)
            {
                // Resetting here keeps a previous question's result from leaking into this one.
                filterType = FilteringTypes.NotFiltered;
                question.ActiveProductGroup = null;

                if (questionWindowsetProductGroupsUsed)
                {
                    hashKey.SetData(LinkedObjectsForProductGroups.WSIDtoLayoutQ, iWindowSet, question.QuestionID);
                    filterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, hashKey, ClientID, BizSegmentCode, /* parent */ question);
                }
                // The general question group is the fallback when the windowset-scoped question
                // lookup is off or gave NotFiltered.
                if (questionProductGroupsUsed && filterType == FilteringTypes.NotFiltered)
                {
                    hashKey.SetData(LinkedObjectsForProductGroups.Question, question.QuestionID);
                    filterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, hashKey, ClientID, BizSegmentCode, /* parent */ question);
                }
                // When a windowset question rule is in use, it replaces any product-group result
                // for the question.
                if (specificWindowsetQstnUsed)
                {
                    hashKey.SetData(LinkedObjectsForProductGroups.WindowsetQuestion, question.QuestionID, null, null, null);
                    filterType = cpfRuleSets.DetermineObjectRuleFilterType(hashKey);
                }
                // Assigned before the answers because their centralized check reads it.
                question.FilterType = filterType;

                foreach (Answer ans in question.Answers)
                {
                    filterType = FilteringTypes.NotFiltered;
                    ans.ActiveProductGroup = null;

                    // Question answers use the windowset, question and answer key; the general
                    // fallback below uses the answer ID alone.
                    if (answerQuestionWindowsetProductGroupsUsed)
                    {
                        hashKey.SetData(LinkedObjectsForProductGroups.WSIDtoLayoutQtoLayoutA, iWindowSet, question.QuestionID, ans.ID);
                        filterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, hashKey, ClientID, BizSegmentCode, /* parent */ ans);
                    }
                    // Example: a windowset-scoped lookup returning a filtered type skips this
                    // general answer lookup, and that filtered type stands unless the centralized
                    // rule below replaces it.
                    if (answerQuestionProductGroupsUsed && filterType == FilteringTypes.NotFiltered)
                    {
                        hashKey.SetData(LinkedObjectsForProductGroups.Answer, ans.ID);
                        filterType = ProductGroupHelper.GetObjectFilterType(ProductGroups, hashKey, ClientID, BizSegmentCode, /* parent */ ans);
                    }
                    // The question answer only gets its windowset-specific rule when the parent
                    // question is NotFiltered or ShowedByCentralizedProductRules. This depends on question.FilterType having been
                    // assigned before the answers are walked.
                    if ((question.FilterType == FilteringTypes.NotFiltered || question.FilterType == FilteringTypes.ShowedByCentralizedProductRules) && specificWindowsetQstnAnsUsed)
                    {
                        hashKey.SetData(LinkedObjectsForProductGroups.WindowsetQuestionToAnswer, question.QuestionID, ans.ID, null, null);
                        filterType = cpfRuleSets.DetermineObjectRuleFilterType(hashKey);
                    }
                    // The last applicable step's result wins.
                    ans.FilterType = filterType;
                }
            }
        }
    }
}
