/*
 * Builds the grille app list and the grille pattern list for one window. Rows come from the
 * window's link table in the database, and objects are reused from a per-brand cache when one
 * exists. Each method works in two phases. While the data reader is open, it creates or clones the
 * object for each row, works out its filter type (product-group rules first, then central rules),
 * and sorts it into a cached or a new list. After the reader closes, and only when the cache path
 * is enabled, it loads questions and question product groups, may add new objects to the cache,
 * and then evicts least recently used entries.
 */
using System;
using System.Data;
using System.Windows;
using System.Collections.Generic;
using System.IO;
using System.Drawing.Text;
using System.Reflection;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ModuleSchema = WeltaRia.DBSchemaVersions;
namespace WeltaRia.Data
{
    internal partial class DataAccessStatic
    {
        /// <summary>
        /// Gets the grille app list for a given window.
        /// </summary>
        /// <param name="WID">The WID.</param>
        /// <param name="WSID">The WSID.</param>
        /// <param name="bUseProductGroups">if set to true [b use product groups].</param>
        /// <param name="Connection">The connection.</param>
        internal static GrilleAppList GetWindowGrilleApps(int WID, int WSID, bool bUseProductGroups, ProductGroupKey oProductGroupKey, IInternalDataAccess DataAccess, IDbConnection Connection)
        {
            PKDataCache oPKDataCache = DataAccess.PKDataCacheTyped;

            GrilleAppList grilleAppList = new GrilleAppList();

            // && binds tighter than ||, so this reads as NoPkDLLs OR (an app config exists AND it
            // says window grille apps and patterns contain generic objects). When true,
            // oPKCachedData stays null and every row is built from the reader. Neither the
            // question-loading loops nor the cache add run for this window.
            bool bNoPkDLLsFound = DataAccess.NoPkDLLs || !(DataAccess.ParadigmPlusAppConfig == null) && DataAccess.ParadigmPlusAppConfig.WindowGrilleAppsAndGrillePatternsContainGenericObjects;

            // The column list grows with the schema version. The reader row passed to
            // CreateGrilleAppFromDataReader only has the help and hover columns on databases new
            // enough to hold them.
            string sSQL = "SELECT GA.GAI,GA.DisplayName,GA.BarThickness,GA.ExteriorOffset,GA.InteriorOffset,GA.InternalOffset,GA.LightSpeedOffsetHead,GA.LightSpeedOffsetSide,GA.MinDistance,GA.TDL,GA.Moniker,GA.GrilleAppOrder";

            if (DataAccess.CurrentSchemaVersion >= ModuleSchema.HelpImages)
            {
                sSQL += ",GA.helpimage,GA.HelpDescription";
            }

            // The hover column and the join that supplies its alias are gated by the same version
            // test. The two blocks must stay in step, or the SELECT would name GAAH without the
            // FROM clause defining it.
            if (DataAccess.CurrentSchemaVersion >= ModuleSchema.GrilleAppTypeAndGrillePatternAnswerHover)
            {
                sSQL += ",GAAH.Text AS HoverText ";
            }

            // The parentheses group GrilleApp with its window link table before the optional left
            // join is appended. The result has the form ( A INNER JOIN B ON ... ) LEFT JOIN C ON
            // ....
            sSQL += " FROM ( GrilleApp GA ";

            sSQL += "INNER JOIN GrilleAppToWindow ";
            sSQL += "ON GA.GAI = GrilleAppToWindow.GAI)";

            if (DataAccess.CurrentSchemaVersion >= ModuleSchema.GrilleAppTypeAndGrillePatternAnswerHover)
            {
                // A left join keeps grille apps that have no hover row; for them HoverText comes
                // back as DBNull.
                sSQL += " LEFT JOIN GrilleAppTypeAnswerHoverData GAAH";
                sSQL += " ON GA.GAI=GAAH.AnswerID ";
            }

            // Rows are ordered by GrilleAppOrder and added to grilleAppList in reader order, so
            // the returned list follows the stored order. WID is bound below as the @WindowID
            // parameter.
            sSQL += " WHERE GrilleAppToWindow.WindowID = @WindowID ORDER BY grilleapporder";

            // Figure out if we need to call the product group filtering routine.  We need to call it if we're on the product group page or if we're
            // creating a filtered dictionary.
            bool bLinkedObjectGrilleAppFilterUsed = (bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleApp, DataAccess.UsedProductGroupObjectFilterTypes));
            // The product-group flags are false whenever bUseProductGroups is false, whatever
            // filter types are in use.
            bool bLinkedObjectGrilleAppWindowFilterUsed = (bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGA, DataAccess.UsedProductGroupObjectFilterTypes));
            // This window-level central-rule flag tests the GrilleApp filter type in
            // CPFRs.UsedFilterTypes, and the per-app flag on the next line tests GrilleAppAnswer.
            // Both are false when CPFRs is null or empty.
            bool bLinkedObjectGrilleAppWindowFilterUsedFromCPFRs = DataAccess.CPFRs != null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleApp, DataAccess.CPFRs.UsedFilterTypes);
            bool bLinkedObjectGrilleAppFilterUsedFromCPFRs = DataAccess.CPFRs != null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrilleAppAnswer, DataAccess.CPFRs.UsedFilterTypes);

            // The single | evaluates two plain locals, so it gives the same result as ||. The
            // rules hash is built once, before the row loop. Because oProductGroupKey is passed by
            // ref, any replacement affects only this method's variable, and all SetData calls
            // below write to that variable.
            if (bLinkedObjectGrilleAppWindowFilterUsedFromCPFRs | bLinkedObjectGrilleAppFilterUsedFromCPFRs)
            {
                BuildProductFilterRulesHash(DataAccess.CPFRs, ref oProductGroupKey);
            }

            PKCachedData oPKCachedData = null;
            // If PKcache is enabled, make sure the hashtables for this workspaceID have been created
            if (bNoPkDLLsFound == false)
            {
                // Gets the cached data for the current brand. It stays null when the cache path is
                // disabled, and each later cache step checks it for null.
                oPKCachedData = GetPKDataCache(oPKDataCache, DataAccess.CurrentBrandID);
            }
            // Rows are split so the two kinds can be finished differently once the reader is
            // closed. Cached clones get no fresh question load. New objects get their questions
            // loaded and may be added to the cache.
            List<AGrilleApp> lstCachedGrilleApps = new List<AGrilleApp>();
            List<AGrilleApp> lstNewGrilleApps = new List<AGrilleApp>();
            using (IDbCommand Command = Connection.CreateCommand())
            {
                Command.CommandText = sSQL;
                Command.CommandType = CommandType.Text;
                IDbDataParameter wIDParam = Command.CreateParameter();
                wIDParam.ParameterName = "@WindowID";
                wIDParam.DbType = DbType.Int32;
                wIDParam.Value = WID;
                Command.Parameters.Add(wIDParam);
                using (var withBlock = Command.ExecuteReader())
                {
                    while (withBlock.Read())
                    {
                        int nGAI = Convert.ToInt32(withBlock["GAI"]);
                        // A row is a hit only when the cache is not being built, cached data
                        // exists and it holds a class for this GAI. While CreatingPKCache is set,
                        // every row takes the miss path and is built from the reader.
                        bool bCachedGrilleApp = !DataAccess.CreatingPKCache && oPKCachedData != null && oPKCachedData.GrilleAppCacheClass.ContainsClass(nGAI);

                        // Enumerate through grille apps and create new grille app objects
                        AGrilleApp tempGrilleApp;
                        if (bCachedGrilleApp)
                        {
                            // The list receives the result of Clone(DataAccess), not the cached
                            // object itself. Stamping the entry with the current MRU number marks
                            // it as recently used for the eviction at the end of the call.
                            tempGrilleApp = oPKCachedData.GrilleAppCacheClass[nGAI].GrilleApp.Clone(DataAccess);
                            // Cache hit.  Record a hit and update the MRU.
                            oPKDataCache.GrilleAppHits += 1;
                            ((CachedObjectMRU)oPKCachedData.GrilleAppCacheClass[nGAI]).MRUNumber = oPKDataCache.CurrentGrilleAppMRUNumber;
                            LogPKCacheHitOrMiss(PKDLLTypes.GrilleApp, nGAI.ToString(), true, tempGrilleApp, DataAccess.ParadigmPlusAppConfig, DataAccess.CreatingPKCache, DataAccess.CurrentBrandID, oPKDataCache.PKCacheUsedExclusions, ((CachedObjectMRU)oPKCachedData.GrilleAppCacheClass[nGAI]).MRUNumber);
                        }
                        else
                        {
                            // A miss is logged only when cached data exists, so nothing is logged
                            // when the cache path is disabled.
                            tempGrilleApp = CreateGrilleAppFromDataReader(nGAI, withBlock, bNoPkDLLsFound, DataAccess, true);
                            if (oPKCachedData != null)
                            {
                                LogPKCacheHitOrMiss(PKDLLTypes.GrilleApp, Convert.ToString(nGAI), false, tempGrilleApp, DataAccess.ParadigmPlusAppConfig, DataAccess.CreatingPKCache, DataAccess.CurrentBrandID, oPKDataCache.PKCacheUsedExclusions);
                            }
                        }
                        // Runs for hits and misses alike, before any filter type is worked out for
                        // the row.
                        FillGrilleAppProperties(tempGrilleApp, DataAccess);

                        // Now, get the filtering data for this guy ...
                        FilteringTypes oFilteringType = FilteringTypes.NotFiltered;

                        // Make sure to nullify this in case the last filtering call set it to something weird!
                        tempGrilleApp.ActiveProductGroup = null;

                        // Product-group precedence: the window-specific key (WSID, WID, GAI) is
                        // tried first, and the app-wide key only if that left the app NotFiltered.
                        // Example: if the window key yields any other value, the app-wide lookup
                        // is skipped and that value stands until the central rules run.
                        if (bLinkedObjectGrilleAppWindowFilterUsed)
                        {
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoGA, WSID, WID, nGAI);
                            oFilteringType = GetObjectFilterType(DataAccess, oProductGroupKey, tempGrilleApp);
                        }

                        if (bLinkedObjectGrilleAppFilterUsed && oFilteringType == FilteringTypes.NotFiltered)
                        {
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrilleApp, nGAI);
                            oFilteringType = GetObjectFilterType(DataAccess, oProductGroupKey, tempGrilleApp);
                        }

                        // The same key object is reused for every lookup. SetData is called before
                        // each check so the key carries the object type and id for that lookup.
                        if (bLinkedObjectGrilleAppWindowFilterUsedFromCPFRs)
                        {
                            // Central rules run after the product-group checks and overwrite their
                            // result. A product-group result, filtered or not, can therefore
                            // be replaced here.
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrilleApp, null, null, null, nGAI);

                            oFilteringType = DataAccess.CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                        }

                        // The per-app central rule is consulted only while nothing stronger than
                        // ShowedByCentralizedProductRules has been decided. A hard filter from the window-level rule
                        // is kept.
                        if ((oFilteringType == FilteringTypes.NotFiltered || oFilteringType == FilteringTypes.ShowedByCentralizedProductRules) && bLinkedObjectGrilleAppFilterUsedFromCPFRs)
                        {
                            // Worked chain: suppose the product groups give a filtered result and
                            // the window-level central rule then returns
                            // ShowedByCentralizedProductRules. This per-app rule is consulted and
                            // its answer becomes final. If the window-level rule returns any value
                            // other than NotFiltered or ShowedByCentralizedProductRules, this
                            // lookup is skipped and that value is kept.
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrilleAppAnswer, null, null, null, tempGrilleApp.GAI);

                            oFilteringType = DataAccess.CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                        }

                        // Stores the final result of the chain. The cached-app loop below passes
                        // this value on to the question product-group loader, and the new-app loop
                        // passes it to both question loaders.
                        tempGrilleApp.FilterType = oFilteringType;

                        // All products are visible in this list as far as I know.
                        tempGrilleApp.Visible = true;

                        // The hit flag computed at the start of the row routes the object to one
                        // of the two lists. Both kinds also go into the returned list.
                        if (bCachedGrilleApp)
                        {
                            lstCachedGrilleApps.Add(tempGrilleApp);
                        }
                        else
                        {
                            lstNewGrilleApps.Add(tempGrilleApp);
                        }

                        // Populate the colleciton and add to the object
                        grilleAppList.Add(tempGrilleApp);
                    }
                }
            }
            // Both post-reader phases run only when the cache path is enabled. They run after the
            // reader's using block has disposed it, so the question loaders that receive
            // Connection do not share it with an open reader.
            if (bNoPkDLLsFound == false)
            {
                foreach (AGrilleApp oGrilleApp in lstCachedGrilleApps)
                {
                    // Passes true for the app case along with the app's own filter type, and
                    // reloads product groups for the questions the clone already holds.
                    LoadGrilleQuestionProductGroups(oGrilleApp.Questions, WID, WSID, oGrilleApp.GAI, true, bUseProductGroups, oProductGroupKey, DataAccess, oGrilleApp.FilterType);
                }
            }

            if (bNoPkDLLsFound == false)
            {
                // Now, go through the list of grille apps which were missing the cache:
                foreach (AGrilleApp tempGrilleApp in lstNewGrilleApps)
                {
                    // Questions for new apps come from one of two sources chosen by PKDataMethod.
                    // Any other value throws once the row loop has finished, so no list is
                    // returned and no eviction runs for that call.
                    if (DataAccess.PKDataMethod == PKDataMethods.DBDriven)
                    {
                        // In DBDriven mode, the product-group flags and key go straight into
                        // GetGrilleAppQuestions, and no LoadGrilleQuestionProductGroups call
                        // follows in this branch.
                        tempGrilleApp.Questions = GetGrilleAppQuestions(tempGrilleApp.GAI, WID, WSID, bUseProductGroups, oProductGroupKey, Connection, DataAccess, tempGrilleApp.FilterType);
                        SetDefaultAnswer(tempGrilleApp.Questions, tempGrilleApp.ParadigmPlusAppConfigTyped);
                    }
                    else if (DataAccess.PKDataMethod == PKDataMethods.FromPK)
                    {
                        // In FromPK mode the questions come from an embedded resource in the
                        // assembly that defines the app's type. If that resource is absent, the
                        // object initialises itself from the window instead.
                        Stream oResourceStream = ExtractResource("Injected.bin", Assembly.GetAssembly(tempGrilleApp.GetType()));
                        if (oResourceStream != null)
                        {
                            GrilleAppDataWrapper oDataWrapper = new GrilleAppDataWrapper();
                            oDataWrapper.LoadBinarySerialization(oResourceStream, null);
                            tempGrilleApp.Questions = oDataWrapper.Questions;
                            SetDefaultAnswer(tempGrilleApp.Questions, tempGrilleApp.ParadigmPlusAppConfigTyped);
                        }
                        else
                        {
                            // On this path SetDefaultAnswer is not called;
                            // InitDatabaseObjects(WID) is left to supply the questions.
                            tempGrilleApp.InitDatabaseObjects(WID);
                        }
                        // Runs for both FromPK outcomes, with or without the resource.
                        LoadGrilleQuestionProductGroups(tempGrilleApp.Questions, WID, WSID, tempGrilleApp.GAI, true, bUseProductGroups, oProductGroupKey, DataAccess, tempGrilleApp.FilterType);
                    }
                    else
                    {
                        throw new Exception("ERROR - no DB method? " + DataAccess.PKDataMethod.ToString());
                    }

                    // Cache miss.  Add the grille app to the cache and record a miss.
                    if (!DataAccess.CreatingPKCache && oPKCachedData != null && DataAccess.ParadigmPlusAppConfig != null && !oPKDataCache.PKCacheUsedExclusions.Contains(PKDLLTypes.GrilleApp) && !oPKCachedData.GrilleAppCacheClass.ContainsKey(tempGrilleApp.GAI))
                    {
                        // Reached only when the cache is not being built, cached data and an app
                        // config exist, grille apps are not excluded, and this GAI is not stored
                        // yet. The app is stored only when GrilleAppLimit is positive, but the
                        // miss counter below rises either way. Example: with a limit of 0, nothing
                        // is cached, yet GrilleAppMisses still grows by one.
                        if (oPKDataCache.GrilleAppLimit > 0)
                        {
                            int nMRUNumber = oPKDataCache.CurrentGrilleAppMRUNumber;
                            // The cache stores a separate Clone() of the app together with its
                            // defining assembly, the current MRU number, the GAI and the brand,
                            // keyed by GAI.
                            oPKCachedData.GrilleAppCacheClass.Add(tempGrilleApp.GAI, new GrilleAppCacheInfo((AGrilleApp)tempGrilleApp.Clone(), Assembly.GetAssembly(tempGrilleApp.GetType()), nMRUNumber, tempGrilleApp.GAI, DataAccess.CurrentBrandID));
                            LogPKCacheClassAdd(PKDLLTypes.GrilleApp, tempGrilleApp.GAI.ToString(), tempGrilleApp, DataAccess.ParadigmPlusAppConfig, DataAccess.CurrentBrandID, nMRUNumber);
                            // The entry is read back from GrilleAppCacheClass by GAI and also
                            // registered in AllCachedGrilleApps.
                            oPKDataCache.AllCachedGrilleApps.Add(oPKCachedData.GrilleAppCacheClass[tempGrilleApp.GAI]);
                        }
                        oPKDataCache.GrilleAppMisses += 1;
                    }
                }
            }

            // Runs once per call, after all adds. It is skipped while the cache is being built and
            // whenever cached data is null, which includes the disabled cache path.
            if (!DataAccess.CreatingPKCache && oPKCachedData != null)
            {
                // Evict least recently used grilleapps after the workspace is loaded (rest of workspace will have been cached)
                oPKDataCache.EvictLeastRecentlyUsedGrilleApps();
            }
            // The list holds one object per reader row in query order. Each has Visible set to
            // true and its FilterType set. Filtered objects are kept; nothing is removed here.
            return grilleAppList;
        }

        /// <summary>
        /// Gets the grille pattern list for a given window
        /// </summary>
        /// <param name="WID">The WID.</param>
        /// <param name="WSID">The WSID.</param>
        /// <param name="bUseProductGroups">if set to true [b use product groups].</param>
        /// <param name="Connection">The connection.</param>
        internal static GrillePatternList GetWindowGrillePatterns(int WID, int WSID, bool bUseProductGroups, ProductGroupKey oProductGroupKey, IInternalDataAccess DataAccess, IDbConnection Connection)
        {
            PKDataCache oPKDataCache = DataAccess.PKDataCacheTyped;

            GrillePatternList grillePatternList = new GrillePatternList();

            // This is the same cache-path switch as in GetWindowGrilleApps, built from the same
            // DataAccess state. Apps and patterns read with that state either both use the cache
            // path or both skip it.
            bool bNoPkDLLsFound = DataAccess.NoPkDLLs || !(DataAccess.ParadigmPlusAppConfig == null) && DataAccess.ParadigmPlusAppConfig.WindowGrilleAppsAndGrillePatternsContainGenericObjects;

            // Unlike the app query, this one has no hover join. The standardization columns are
            // added only from the GrilleStandardization schema version on.
            string sSQL = "SELECT GP.GPI,GP.DisplayName,GP.Moniker,GP.GrillePatternOrder";
            if (DataAccess.CurrentSchemaVersion >= ModuleSchema.HelpImages)
            {
                sSQL += ",GP.HelpImage,GP.HelpDescription";
            }
            if (DataAccess.CurrentSchemaVersion >= ModuleSchema.GrilleStandardization)
            {
                sSQL += ",GP.IsStandardPattern,GP.ParentGrillePatternID,GP.BackendName";
            }
            sSQL += " FROM GrillePattern GP ";

            sSQL += "INNER JOIN GrillePatternToWindow ";
            // Rows are ordered by GrillePatternOrder and added to grillePatternList in reader
            // order.
            sSQL += "ON GP.GPI = GrillePatternToWindow.GPI WHERE GrillePatternToWindow.WindowID = @WindowID ORDER BY grillepatternorder";

            // Figure out if we need to call the product group filtering routine.  We need to call it if we're on the product group page or if we're
            // creating a filtered dictionary.
            bool bLinkedObjectGrillePatternFilterUsed = (bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrillePattern, DataAccess.UsedProductGroupObjectFilterTypes));
            // The window-level product-group flag uses the WSIDtoWIDtoGP filter type. Both
            // product-group flags are false when bUseProductGroups is false.
            bool bLinkedObjectGrillePatternWindowFilterUsed = (bUseProductGroups && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.WSIDtoWIDtoGP, DataAccess.UsedProductGroupObjectFilterTypes));
            // The window-level central flag tests GrillePattern and the per-pattern flag tests
            // GrillePatternAnswer in CPFRs.UsedFilterTypes. Both are false when CPFRs is null or
            // empty.
            bool bLinkedObjectGrillePatternWindowFilterUsedFromCPFRs = DataAccess.CPFRs != null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrillePattern, DataAccess.CPFRs.UsedFilterTypes);
            bool bLinkedObjectGrillePatternFilterUsedFromCPFRs = DataAccess.CPFRs != null && DataAccess.CPFRs.Count > 0 && LinkedObjectsForProductGroupStatic.LinkedObjectFilterTypeIsUsed(LinkedObjectsForProductGroupsFlags.GrillePatternAnswer, DataAccess.CPFRs.UsedFilterTypes);

            // As for apps, the rules hash is built once before the rows. Any ref replacement of
            // the key stays within this method.
            if (bLinkedObjectGrillePatternWindowFilterUsedFromCPFRs | bLinkedObjectGrillePatternFilterUsedFromCPFRs)
            {
                BuildProductFilterRulesHash(DataAccess.CPFRs, ref oProductGroupKey);
            }
            PKCachedData oPKCachedData = null;
            // If PKcache is enabled, make sure the hashtables for this workspaceID have been created
            if (bNoPkDLLsFound == false)
            {
                oPKCachedData = GetPKDataCache(oPKDataCache, DataAccess.CurrentBrandID);
            }

            List<AGrillePattern> lstCachedGrillePatterns = new List<AGrillePattern>();
            List<AGrillePattern> lstNewGrillePatterns = new List<AGrillePattern>();
            using (IDbCommand Command = Connection.CreateCommand())
            {
                Command.CommandText = sSQL;
                Command.CommandType = CommandType.Text;
                IDbDataParameter wIDParam = Command.CreateParameter();
                wIDParam.ParameterName = "@WindowID";
                wIDParam.DbType = DbType.Int32;
                wIDParam.Value = WID;
                Command.Parameters.Add(wIDParam);
                using (var withBlock = Command.ExecuteReader())
                {
                    while (withBlock.Read())
                    {
                        int nGPI = Convert.ToInt32(withBlock["GPI"]);
                        // Same hit rule as for apps: there are no hits while the cache is being
                        // built, and a hit needs a cached class for this GPI.
                        bool bCachedGrillePattern = !DataAccess.CreatingPKCache && oPKCachedData != null && oPKCachedData.GrillePatternCacheClass.ContainsClass(nGPI);
                        AGrillePattern tempGrillePattern;
                        if (bCachedGrillePattern)
                        {
                            // The list receives a clone made with DataAccess, and the cache
                            // entry's MRU number is refreshed for the eviction at the end.
                            tempGrillePattern = oPKCachedData.GrillePatternCacheClass[nGPI].GrillePattern.Clone(DataAccess);
                            // Cache hit.  Record a hit and update the MRU.
                            oPKDataCache.GrillePatternHits += 1;
                            ((CachedObjectMRU)oPKCachedData.GrillePatternCacheClass[nGPI]).MRUNumber = oPKDataCache.CurrentGrillePatternMRUNumber;
                            LogPKCacheHitOrMiss(PKDLLTypes.GrillePattern, nGPI.ToString(), true, tempGrillePattern, DataAccess.ParadigmPlusAppConfig, DataAccess.CreatingPKCache, DataAccess.CurrentBrandID, oPKDataCache.PKCacheUsedExclusions, ((CachedObjectMRU)oPKCachedData.GrillePatternCacheClass[nGPI]).MRUNumber);
                        }
                        else
                        {
                            // The pattern is built from the current reader row; the miss is logged
                            // only when cached data exists.
                            tempGrillePattern = CreateGrillePatternFromDataReader(nGPI, withBlock, bNoPkDLLsFound, DataAccess);
                            if (oPKCachedData != null)
                            {
                                LogPKCacheHitOrMiss(PKDLLTypes.GrillePattern, nGPI.ToString(), false, tempGrillePattern, DataAccess.ParadigmPlusAppConfig, DataAccess.CreatingPKCache, DataAccess.CurrentBrandID, oPKDataCache.PKCacheUsedExclusions);
                            }
                        }
                        FillGrillePatternProperties(tempGrillePattern, DataAccess);
                        // Now, get the filtering data for this guy ...
                        FilteringTypes oFilteringType = FilteringTypes.NotFiltered;

                        // Make sure to nullify this in case the last filtering call set it to something weird!
                        tempGrillePattern.ActiveProductGroup = null;

                        // The window-specific key (WSID, WID, GPI) is tried first. The
                        // pattern-wide key is tried only while the result is still NotFiltered.
                        if (bLinkedObjectGrillePatternWindowFilterUsed)
                        {
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.WSIDtoWIDtoGP, WSID, WID, nGPI);
                            oFilteringType = GetObjectFilterType(DataAccess, oProductGroupKey, tempGrillePattern);
                        }

                        if (bLinkedObjectGrillePatternFilterUsed && oFilteringType == FilteringTypes.NotFiltered)
                        {
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrillePattern, nGPI);
                            oFilteringType = GetObjectFilterType(DataAccess, oProductGroupKey, tempGrillePattern);
                        }

                        // This window-level central rule overwrites whatever the product-group
                        // checks produced, as in the app method.
                        if (bLinkedObjectGrillePatternWindowFilterUsedFromCPFRs)
                        {
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrillePattern, null, null, null, nGPI);

                            oFilteringType = DataAccess.CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                        }

                        // The per-pattern central rule may only upgrade NotFiltered or
                        // ShowedByCentralizedProductRules. A Filtered result from the window rule stands.
                        if ((oFilteringType == FilteringTypes.NotFiltered || oFilteringType == FilteringTypes.ShowedByCentralizedProductRules) && bLinkedObjectGrillePatternFilterUsedFromCPFRs)
                        {
                            oProductGroupKey.SetData(LinkedObjectsForProductGroups.GrillePatternAnswer, null, null, null, tempGrillePattern.GPI);

                            oFilteringType = DataAccess.CPFRs.DetermineObjectRuleFilterType(oProductGroupKey);
                        }

                        // Stores the final result of the chain on the pattern. The question
                        // loaders below do not receive it.
                        tempGrillePattern.FilterType = oFilteringType;

                        // All products are visible in this list as far as I know.
                        tempGrillePattern.Visible = true;

                        if (bCachedGrillePattern)
                        {
                            lstCachedGrillePatterns.Add(tempGrillePattern);
                        }
                        else
                        {
                            lstNewGrillePatterns.Add(tempGrillePattern);
                        }

                        // Populate the colleciton and add to the object
                        grillePatternList.Add(tempGrillePattern);
                    }
                }
            }

            // Runs only when the cache path is enabled, after the reader has been disposed.
            if (bNoPkDLLsFound == false)
            {
                foreach (AGrillePattern oGrillePattern in lstCachedGrillePatterns)
                {
                    // Unlike apps, patterns always pass FilteringTypes.NotFiltered to the question
                    // loader, with false marking the pattern case.
                    LoadGrilleQuestionProductGroups(oGrillePattern.Questions, WID, WSID, oGrillePattern.GPI, false, bUseProductGroups, oProductGroupKey, DataAccess, FilteringTypes.NotFiltered);
                }
            }

            if (bNoPkDLLsFound == false)
            {
                // Now, go through the list of grille patterns which were missing the cache:
                foreach (AGrillePattern tempGrillePattern in lstNewGrillePatterns)
                {
                    if (DataAccess.PKDataMethod == PKDataMethods.DBDriven)
                    {
                        // Unlike the FromPK branch, no SetDefaultAnswer call follows here for
                        // patterns. Any default answers must come from GetGrillePatternQuestions
                        // itself.
                        tempGrillePattern.Questions = GetGrillePatternQuestions(tempGrillePattern.GPI, WID, WSID, bUseProductGroups, oProductGroupKey, Connection, DataAccess);
                    }
                    else if (DataAccess.PKDataMethod == PKDataMethods.FromPK)
                    {
                        // The FromPK source works as for apps: the Injected.bin resource from the
                        // assembly that defines the pattern's type, or else
                        // InitDatabaseObjects(WID).
                        Stream oResourceStream = ExtractResource("Injected.bin", Assembly.GetAssembly(tempGrillePattern.GetType()));
                        if (oResourceStream != null)
                        {
                            GrillePatternDataWrapper oDataWrapper = new GrillePatternDataWrapper();
                            oDataWrapper.LoadBinarySerialization(oResourceStream, null);
                            tempGrillePattern.Questions = oDataWrapper.Questions;
                            SetDefaultAnswer(tempGrillePattern.Questions, tempGrillePattern.ParadigmPlusAppConfigTyped);
                        }
                        else
                        {
                            tempGrillePattern.InitDatabaseObjects(WID);
                        }
                        // Runs for both FromPK outcomes, again with NotFiltered rather than the
                        // pattern's FilterType.
                        LoadGrilleQuestionProductGroups(tempGrillePattern.Questions, WID, WSID, tempGrillePattern.GPI, false, bUseProductGroups, oProductGroupKey, DataAccess, FilteringTypes.NotFiltered);
                    }
                    else
                    {
                        // An unknown PKDataMethod aborts the call after the row loop, so no list
                        // is returned and no eviction runs.
                        throw new Exception("ERROR - no DB method? " + DataAccess.PKDataMethod.ToString());
                    }

                    // Cache miss.  Add the grille pattern to the cache and record a miss.
                    if (!DataAccess.CreatingPKCache && oPKCachedData != null && DataAccess.ParadigmPlusAppConfig != null && !oPKDataCache.PKCacheUsedExclusions.Contains(PKDLLTypes.GrillePattern) && !oPKCachedData.GrillePatternCacheClass.ContainsClass(tempGrillePattern.GPI))
                    {
                        // The guard above checks ContainsClass for this GPI. The pattern is stored
                        // only when GrillePatternLimit is positive, while GrillePatternMisses
                        // rises by one either way.
                        if (oPKDataCache.GrillePatternLimit > 0)
                        {
                            int nMRUNumber = oPKDataCache.CurrentGrillePatternMRUNumber;
                            // Stores a separate Clone() with its assembly, the current MRU number,
                            // the GPI and the brand, keyed by GPI, then registers the stored entry
                            // in AllCachedGrillePatterns.
                            oPKCachedData.GrillePatternCacheClass.Add(tempGrillePattern.GPI, new GrillePatternCacheInfo((AGrillePattern)tempGrillePattern.Clone(), Assembly.GetAssembly(tempGrillePattern.GetType()), nMRUNumber, tempGrillePattern.GPI, DataAccess.CurrentBrandID));
                            LogPKCacheClassAdd(PKDLLTypes.GrillePattern, tempGrillePattern.GPI.ToString(), tempGrillePattern, DataAccess.ParadigmPlusAppConfig, DataAccess.CurrentBrandID, nMRUNumber);
                            oPKDataCache.AllCachedGrillePatterns.Add(oPKCachedData.GrillePatternCacheClass[tempGrillePattern.GPI]);
                        }
                        oPKDataCache.GrillePatternMisses += 1;
                    }
                }
            }

            // Eviction runs once per call after any adds. It is skipped while building the cache
            // or when no cached data was fetched.
            if (!DataAccess.CreatingPKCache && oPKCachedData != null)
            {
                // Evict least recently used grille patterns after the workspace is loaded (rest of workspace will have been cached)
                oPKDataCache.EvictLeastRecentlyUsedGrillePatterns();
            }
            // One pattern per reader row, in query order, each Visible with its FilterType set;
            // filtered patterns stay in the list.
            return grillePatternList;
        }
    }
}
