// The members of RemoteDataAccess that its interfaces name and no piece held, built from LocalDataAccess's versions
// over a server connection (DataAccessStatic with RemoteMode true).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using FENMERO.ParadigmSqlRetry;
using WeltaRia.BillOfMaterials;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRia.Data
{
    public partial class RemoteDataAccess
    {
        /// <summary>
        /// Holds every configurator setting, keyed by setting key. It stays null until the first
        /// LoadConfiguratorSettingsValue call fills it, and after that it is kept for the life of
        /// this instance with no refresh.
        /// </summary>
        private Dictionary<string, string> m_oRemoteConfiguratorSettingsCache;

        /// <summary>
        /// Runs a call on a new server connection that is closed afterwards.
        /// </summary>
        private T RunOnConnection<T>(Func<SqlConnection, T> call)
        {
            // The using block disposes the connection even when call throws. The result is
            // returned before disposal, so call must hand back something already materialised, not
            // a reader that still needs the open connection.
            using (SqlConnection c = GetSQLConnection())
            {
                return call(c);
            }
        }

        public bool BrandContainsMappingToNomenclatureVersion(NomenclatureVersion nomenclatureVersion)
        {
            // Nothing is cached, so every call opens a connection and makes its own round trip to
            // the server.
            return RunOnConnection(c => DataAccessStatic.BrandContainsMappingToNomenclatureVersion(nomenclatureVersion, c, m_eCurrentSchemaVersion, true));
        }

        public List<GpsWindowSetMapping> GetGuidedProductSelectionMappingsForVersion(NomenclatureVersion nomenclatureVersion)
        {
            // The cache is created on first use and keyed by VersionBackendName. Two
            // NomenclatureVersion objects with the same backend name therefore share one entry.
            if (m_oGpsBackendNameToMappingCache == null)
            {
                m_oGpsBackendNameToMappingCache = new Dictionary<string, List<GpsWindowSetMapping>>();
            }
            List<GpsWindowSetMapping> results;
            if (!m_oGpsBackendNameToMappingCache.TryGetValue(nomenclatureVersion.VersionBackendName, out results))
            {
                // Only a backend name that is not yet cached reaches the server. When the result
                // is empty, GetFilteredWindowSetIDs is never called.
                results = RunOnConnection(c => DataAccessStatic.GetGuidedProductSelectionMappingsForVersion(nomenclatureVersion, c, null, m_eCurrentSchemaVersion));
                // Filtered window sets are left out.
                if (results.Count > 0)
                {
                    HashSet<int> filteredWindowsets = GetFilteredWindowSetIDs();
                    // RemoveAll changes the list in place. This same list instance is cached and
                    // returned to every caller, so the stored mappings already exclude filtered
                    // window sets, and a caller that edits the list also changes the cache.
                    results.RemoveAll(x => filteredWindowsets.Contains(x.WindowSetID));
                }
                m_oGpsBackendNameToMappingCache.Add(nomenclatureVersion.VersionBackendName, results);
            }
            return results;
        }

        public void ClearPropertyBag()
        {
            // Empties the current property bag in place rather than replacing it, so anything
            // holding a reference to this bag sees it empty.
            m_ahPropertyBag.Clear();
        }

        public object Clone()
        {
            // Passing null makes the clone fall back to this instance's m_oAppConfig, through the
            // ?? in the Initialize call below.
            return Clone(null);
        }

        /// <summary>
        /// A copy on the same settings: a shallow copy of the values, the product groups, translator and filter rules copied.
        /// </summary>
        public IAppDataAccess Clone(ParadigmPlusAppConfig appConfig)
        {
            RemoteDataAccess newDataAccess = new RemoteDataAccess();
            newDataAccess.WorkingPath = WorkingPath;
            // The clone is marked before Initialize runs, so Initialize and anything it calls can
            // already see IsClone as true.
            newDataAccess.IsClone = true;
            newDataAccess.m_sBizSegmentCode = m_sBizSegmentCode;
            // New Hashtable and Dictionary containers are built with the same entries. Adding or
            // removing groups on the clone leaves this instance's maps alone, but the
            // clsProductGroup objects inside are the same objects.
            if (ProductGroups != null)
                newDataAccess.m_ProductGroups = new Hashtable(ProductGroups);
            if (ProductGroupsByName != null)
                newDataAccess.m_ProductGroupsByName = new Dictionary<string, clsProductGroup>(ProductGroupsByName);
            // The filter-type and date values are assigned directly, so both instances refer to
            // the same values.
            newDataAccess.m_UsedProductGroupObjectFilterTypes = UsedProductGroupObjectFilterTypes;
            newDataAccess.m_UsedProductGroupDatesForProductGroupLoading = m_UsedProductGroupDatesForProductGroupLoading;
            newDataAccess.m_bNewDimPricingTable = m_bNewDimPricingTable;
            newDataAccess.m_bEnableTranslator = m_bEnableTranslator;
            if (m_oTranslator != null)
                newDataAccess.m_oTranslator = m_oTranslator.CreateCloneWithoutConnections();
            newDataAccess.m_bIsNomenclatureBrand = m_bIsNomenclatureBrand;

            // Three cases: null source rules leave cloneRules null; an empty rule set gives a new
            // empty set with no serialization; otherwise the rules are copied by a
            // serialize/deserialize round trip. BuildFilterRulesHashTable must follow
            // LoadSerialization so the copied rules get their lookup table. Example: a source with
            // Count 0 yields an empty, unbuilt set.
            CentralizedProductFilterRuleSet cloneRules = null;
            if (CentralizedProductFilterRules != null)
            {
                cloneRules = new CentralizedProductFilterRuleSet();
                if (CentralizedProductFilterRules.Count > 0)
                {
                    cloneRules.LoadSerialization(CentralizedProductFilterRules.GetSerialization());
                    cloneRules.BuildFilterRulesHashTable();
                }
            }

            // Some arguments are copied first: the class factory is cloned through ICloneable, the
            // stock unit data access through Clone(null), and the property bag through
            // GetPropertyBagForClone. Casting a factory that does not implement ICloneable throws
            // InvalidCastException. Every other argument is passed as this instance holds it.
            newDataAccess.Initialize(DatabasePath, preferences, m_sCenterPointDB, sSecurityXML,
                moClassFactory == null ? null : (IASIClassFactory)((ICloneable)moClassFactory).Clone(), oUser, oClientInfo, ppl, ePKDataMethod,
                appConfig ?? m_oAppConfig, m_iPKVersion, DataAccessStatic.GetPropertyBagForClone(m_ahPropertyBag), dtEffectiveDate, m_dtMarkupDate,
                m_bEnableTranslator, m_oQuote, m_lBrands, m_iCurrentBrandID, m_eUserType, m_eBackendType, m_sPKCustomSetupChargeName,
                StockUnitDataAccess == null ? null : StockUnitDataAccess.Clone(null), m_eCurrentSchemaVersion, m_oAvailableDiscounts, m_oAvailablePromotions,
                m_oAppliedPromotions, m_oWarrantiesAvailable, m_oProductGroupHelper.CompareDate, m_oBrandInitList, cloneRules, m_eWebContext);

            // These paths and flags are assigned after Initialize, so any value Initialize gives
            // them is overwritten with this instance's values.
            newDataAccess.DLLList = DLLList;
            newDataAccess.DebugMode = DebugMode;
            newDataAccess.OperatingPath = OperatingPath;
            newDataAccess.AppDomainPrivatePath = AppDomainPrivatePath;
            newDataAccess.PricingVersion = PricingVersion;
            newDataAccess.AppPath = AppPath;
            newDataAccess.AppMDBPath = AppMDBPath;
            newDataAccess.AppImagesPath = AppImagesPath;
            newDataAccess.ConfiguratorPath = ConfiguratorPath;
            newDataAccess.ConfiguratorImagesPath = ConfiguratorImagesPath;
            newDataAccess.PKPath = PKPath;
            newDataAccess.PKMDBPath = PKMDBPath;
            newDataAccess.ConfiguratorImagesRelativePath = ConfiguratorImagesRelativePath;
            newDataAccess.InSunRoomConfigurator = InSunRoomConfigurator;
            newDataAccess.UseRaptorDB = UseRaptorDB;
            newDataAccess.m_iWSID = m_iWSID;
            return newDataAccess;
        }

        public bool DoesNomenclatureVersionsToWindowSetsContainWSID(int versionID, int wsid)
        {
            // Uncached; each check is a separate query on its own connection.
            return RunOnConnection(c => DataAccessStatic.DoesNomenclatureVersionsToWindowSetsContainWSID(c, true, versionID, wsid));
        }

        public void GetAllGrilleAppAndGrillePatternQuestionDisplayNames(List<string> AllGrilleAppQuestions, List<string> AllGrillePatternQuestions)
        {
            // The lambda returns a throwaway true only to fit RunOnConnection's Func shape. The
            // display names are written into the two lists the caller passes in.
            RunOnConnection(c =>
            {
                DataAccessStatic.GetAllGrilleAppAndGrillePatternQuestionDisplayNames(AllGrilleAppQuestions, AllGrillePatternQuestions, c, m_bEnableTranslator, m_oTranslator, true, ePKDataMethod);
                return true;
            });
        }

        /// <summary>
        /// The mapping rules of a version grouped by their nomenclature answer, in load order; built once per version.
        /// </summary>
        public Dictionary<QAPair, NomenclatureMappingRuleList> GetAllNomenclatureMappingRulesPerNomenclatureAnswer(int versionID)
        {
            lock (m_sLocker)
            {
                // The cache holds one version at a time. Example: asking for version 5 builds the
                // grouping, asking for 5 again reuses it, and asking for 7 rebuilds and drops 5,
                // so switching between two versions rebuilds on every switch.
                if (versionID != m_iCachedMappingRuleVersionID || m_oCachedMappingRulesPerAnswer == null)
                {
                    var dic = new Dictionary<QAPair, NomenclatureMappingRuleList>();
                    foreach (var rule in GetAllNomenclatureMappingRules(versionID))
                    {
                        NomenclatureMappingRuleList ruleList;
                        // Grouping depends on QAPair's equality and hash code. Rules with equal
                        // answers land in one list in the order GetAllNomenclatureMappingRules
                        // yields them.
                        if (!dic.TryGetValue(rule.NomenclatureAnswer, out ruleList))
                        {
                            dic.Add(rule.NomenclatureAnswer, ruleList = new NomenclatureMappingRuleList());
                        }
                        ruleList.Add(rule);
                    }
                    // The cached dictionary itself is returned, so changes a caller makes to it or
                    // its lists show up on later calls.
                    m_oCachedMappingRulesPerAnswer = dic;
                }
                return m_oCachedMappingRulesPerAnswer;
            }
        }

        public NomenclatureVersionList GetEffectiveNomenclatureVersions()
        {
            lock (m_sLocker)
            {
                if (m_oEffectiveNomenclatureVersions == null)
                {
                    // Loaded once under the lock using the value EffectiveOrCurrentDate has at the
                    // first call. Later calls return the same list even if that date changes.
                    m_oEffectiveNomenclatureVersions = RunOnConnection(c => DataAccessStatic.GetEffectiveNomenclatureVersions(c, true, m_eCurrentSchemaVersion, EffectiveOrCurrentDate, false));
                }
                return m_oEffectiveNomenclatureVersions;
            }
        }

        public NomenclatureVersion GetEffectiveNomenclatureVersion(int nomenclatureWSID)
        {
            // Loads the shared list if needed, then lets Find search it by WindowSetID for the
            // requested window set.
            return GetEffectiveNomenclatureVersions().Find(oItem => oItem.WindowSetID == nomenclatureWSID);
        }

        public List<string> GetNomenclatureBackendNamesForWindowSet(int wsid)
        {
            lock (m_sLocker)
            {
                // Per-window-set cache. The lookup and the server fetch both happen under
                // m_sLocker, so concurrent callers fetch a given wsid only once.
                if (m_oWindowSetToNomenclatures == null)
                {
                    m_oWindowSetToNomenclatures = new Dictionary<int, List<string>>();
                }
                List<string> bns;
                if (!m_oWindowSetToNomenclatures.TryGetValue(wsid, out bns))
                {
                    bns = RunOnConnection(c => DataAccessStatic.GetNomenclatureBackendNamesForWindowSet(c, true, wsid));
                    m_oWindowSetToNomenclatures.Add(wsid, bns);
                }
                return bns;
            }
        }

        public int GetNomenclatureVersionID(NomenclatureVersion nomenclatureVersion)
        {
            // A null version short-circuits to 0 without touching the lock or the cache.
            if (nomenclatureVersion == null)
            {
                return 0;
            }
            lock (m_sLocker)
            {
                // Single-entry cache keyed by NomenclatureBackendName. Example: asking for A and
                // then A again queries once, while A, B, A queries three times because B replaces
                // A.
                if (m_oCachedNomenclatureVersionID == null || m_oCachedNomenclatureVersionID.Name != nomenclatureVersion.NomenclatureBackendName)
                {
                    m_oCachedNomenclatureVersionID = new NameID { Name = nomenclatureVersion.NomenclatureBackendName };
                    m_oCachedNomenclatureVersionID.ID = RunOnConnection(c => DataAccessStatic.GetNomenclatureVersionID(c, true, m_eCurrentSchemaVersion, nomenclatureVersion));
                }
                return m_oCachedNomenclatureVersionID.ID;
            }
        }

        public Dictionary<int, NomenclatureTreeNodeAnswerGroups> GetTreeNodesToAnswerIDsForVersion(string backendName)
        {
            // Uncached; null is passed as the third argument on each call.
            return RunOnConnection(c => DataAccessStatic.GetTreeNodesToAnswerIDsForVersion(backendName, c, null));
        }

        public NomenclatureSearchResultList RunNomenclatureSearch(int versionID, QAPairList questionCriteria)
        {
            int count;
            // Runs the full search with countOnly false and ignores the count. Each result is then
            // stamped with CurrentBrandID before the list is returned.
            var lst = RunNomenclatureSearch(versionID, questionCriteria, false, out count);
            foreach (var item in lst)
            {
                item.BrandID = CurrentBrandID;
            }
            return lst;
        }

        public int RunNomenclatureSearchCount(int versionID, QAPairList questionCriteria)
        {
            int count;
            // Runs the search with countOnly true and keeps only the count, discarding the
            // returned list.
            RunNomenclatureSearch(versionID, questionCriteria, true, out count);
            return count;
        }

        private NomenclatureSearchResultList RunNomenclatureSearch(int versionID, QAPairList questionCriteria, bool countOnly, out int count)
        {
            // The whole search runs under m_sLocker while holding its connection, so searches on
            // one instance run one at a time. m_FilteredWindowSetsCache is passed by ref, so any
            // replacement the static method assigns persists on this instance.
            lock (m_sLocker)
            {
                using (SqlConnection c = GetSQLConnection())
                {
                    return DataAccessStatic.RunNomenclatureSearch(c, true, null, versionID, questionCriteria, countOnly, out count, oClientInfo, oUser, m_eWebContext,
                        CurrentSchemaVersion, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, m_bEnableTranslator, m_oTranslator, m_oCache, m_oCacheSettings);
                }
            }
        }

        public TransformationPKInfoList GetTransformationPKInfo()
        {
            // Uses the Centerpoint connection type rather than the default connection, together
            // with this instance's app config.
            return GetTransformationPKInfo(GetSQLConnection(SQLConnectionTypes.Centerpoint), m_oAppConfig);
        }

        /// <summary>
        /// The configurator settings value for the key, all settings read on first use; a missing key gives null.
        /// </summary>
        public string LoadConfiguratorSettingsValue(string Key)
        {
            lock (m_sLocker)
            {
                // All settings arrive in one query on the first call, and later keys are served
                // from the dictionary. TryGetValue leaves value null for a missing key, which is
                // what the method returns.
                if (m_oRemoteConfiguratorSettingsCache == null)
                {
                    m_oRemoteConfiguratorSettingsCache = RunOnConnection(c => DataAccessStatic.LoadAllConfiguratorSettingsValues(c, m_eCurrentSchemaVersion, true, m_bEnableTranslator, m_oTranslator));
                }
                string value;
                m_oRemoteConfiguratorSettingsCache.TryGetValue(Key, out value);
                return value;
            }
        }

        public bool GetMeasurementType(out ManufacturerMeasurementTypes ReturnMeasurementType)
        {
            // Imperial is set first, so when the setting cannot be read the caller gets Imperial
            // along with a false result.
            ReturnMeasurementType = ManufacturerMeasurementTypes.Imperial;
            return LoadMeasurementType(ref ReturnMeasurementType);
        }

        public bool LoadMeasurementType(ref ManufacturerMeasurementTypes TargetMeasurementType)
        {
            using (SqlConnection c = GetSQLConnection())
            {
                return LoadMeasurementType(ref TargetMeasurementType, c);
            }
        }

        /// <summary>
        /// Loads the measurement type from the configurator settings, leaving the target as it is when the setting is
        /// missing or not a number.
        /// </summary>
        private bool LoadMeasurementType(ref ManufacturerMeasurementTypes TargetMeasurementType, SqlConnection connection)
        {
            int value;
            // Reads the setting straight from the server on every call and bypasses
            // m_oRemoteConfiguratorSettingsCache. Example: "2" is cast to the enum's value 2
            // whether or not that value is a named member, while "abc" or a missing setting fails
            // TryParse and returns false.
            if (int.TryParse(DataAccessStatic.LoadConfiguratorSettingsValue("MeasurementType", connection, m_eCurrentSchemaVersion, true, m_bEnableTranslator, m_oTranslator), out value))
            {
                TargetMeasurementType = (ManufacturerMeasurementTypes)value;
                return true;
            }
            return false;
        }

        public bool IsClientInPKClientGrouping(int groupID)
        {
            // Without client info the answer is false, and nothing is cached.
            if (oClientInfo == null)
                return false;
            lock (m_sLocker)
            {
                if (m_oPKClientGroupingCache == null)
                {
                    m_oPKClientGroupingCache = new Dictionary<int, bool>();
                }
                bool isInGroup;
                // Answers are cached per group ID, false ones included. The key does not include
                // the client, so each answer reflects oClientInfo as it was when first queried.
                if (!m_oPKClientGroupingCache.TryGetValue(groupID, out isInGroup))
                {
                    isInGroup = RunOnConnection(c => DataAccessStatic.IsClientInPKClientGrouping(c, null, groupID, oClientInfo, m_eCurrentSchemaVersion, m_oCache, m_oCacheSettings));
                    m_oPKClientGroupingCache.Add(groupID, isInGroup);
                }
                return isInGroup;
            }
        }

        public string GetPKVendorBackendName(int brandID)
        {
            // Looks the brand up in the in-memory brand list by ID, with no server call. An
            // unknown ID returns null.
            Brand brand = m_lBrands.Find(brandID);
            return brand == null ? null : brand.PKVendorBackendName;
        }

        public List<TransformationMapping> GetTransformationMappings(List<int> SourceWSIDs)
        {
            return RunOnConnection(c => DataAccessStatic.GetTransformationMappings(SourceWSIDs, c));
        }

        public List<int> GetWindowSetIDsForPKAttributeRecords(HashSet<WBCProductTypeToPKAttributeRecord> pkAttributes)
        {
            return RunOnConnection(c => DataAccessStatic.GetWindowSetIDsForPKAttributeRecords(c, true, m_eCurrentSchemaVersion, pkAttributes));
        }

        public List<int> GetWindowSetIDsForTemplateInfo(List<ProductTypes> ProductTypes, List<WindowTypes> Shapes, List<ProductConfigurations> ProductConfigurations, List<ProductTypes> BaseProductTypes, List<int> Series)
        {
            return RunOnConnection(c => DataAccessStatic.GetWindowSetIDsForTemplateInfo(c, true, m_eCurrentSchemaVersion, ProductTypes, Shapes, ProductConfigurations, BaseProductTypes, Series));
        }

        public SQLConnectionType DataAccessSQLConnectionType
        {
            // A fixed value, so this class always reports the SQL Server connection type.
            get { return SQLConnectionType.SQLServer; }
        }

        public DataAccessModes DataAccessMode
        {
            // Likewise fixed, identifying this data access as the remote mode.
            get { return DataAccessModes.Remote; }
        }

        public IDbConnection CreateConnectionObject()
        {
            // Returns a new, unopened connection with no connection string set; the caller must
            // configure and open it.
            return new SqlConnection();
        }

        public IDbDataAdapter CreateDataAdapterObject()
        {
            return new SqlDataAdapter();
        }

        public IReadOnlyList<BomTemplate> GetBomTemplates()
        {
            // Each BOM getter opens its own connection, wraps it in an OnDemandConnection, and
            // passes this instance along. Nothing is cached between calls.
            return RunOnConnection(c => DataAccessStatic.GetBomTemplates(this, new OnDemandConnection(c)));
        }

        public IReadOnlyList<UnitOfMeasureDefinition> GetBomUnitsOfMeasure()
        {
            return RunOnConnection(c => DataAccessStatic.GetBomUnitsOfMeasure(this, new OnDemandConnection(c)));
        }

        public IReadOnlyDictionary<int, IReadOnlyList<InstructionUnitOfMeasure>> GetBomInstructionUnitsOfMeasure()
        {
            return RunOnConnection(c => DataAccessStatic.GetBomInstructionUnitsOfMeasure(this, new OnDemandConnection(c)));
        }

        public IReadOnlyDictionary<int, AssemblyDefinition> GetBomAssemblyDefinitions()
        {
            return RunOnConnection(c => DataAccessStatic.GetBomAssemblyDefinitions(this, new OnDemandConnection(c)));
        }

        public IReadOnlyDictionary<int, InstructionDefinition> GetBomInstructionDefinitions()
        {
            return RunOnConnection(c => DataAccessStatic.GetBomInstructionDefinitions(this, new OnDemandConnection(c)));
        }

        public IReadOnlyDictionary<int, PartDefinition> GetBomPartDefinitions()
        {
            return RunOnConnection(c => DataAccessStatic.GetBomPartDefinitions(this, new OnDemandConnection(c)));
        }

        public IReadOnlyDictionary<int, RoutingCodeDefinition> GetBomRoutingCodeDefinitions()
        {
            return RunOnConnection(c => DataAccessStatic.GetBomRoutingCodeDefinitions(this, new OnDemandConnection(c)));
        }

        public BomTemplateAssignments GetBomTemplateAssignments(List<int> bomTemplateIDs)
        {
            // Works the same way as the other BOM getters, limited to the template IDs the caller
            // supplies.
            return RunOnConnection(c => DataAccessStatic.GetBomTemplateAssignments(this, new OnDemandConnection(c), bomTemplateIDs));
        }

        /// <summary>
        /// All GetMachine overloads are obsolete and always throw.
        /// </summary>
        [Obsolete]
        public object GetMachine(string MachineName)
        {
            throw new NotImplementedException();
        }

        [Obsolete]
        public object GetMachine(string WorkstationName, string MachineName)
        {
            throw new NotImplementedException();
        }

        [Obsolete]
        public object GetMachine(string DeptName, string WorkstationName, string MachineName)
        {
            throw new NotImplementedException();
        }

        [Obsolete]
        public object GetMachine(string BranchName, string DeptName, string WorkstationName, string MachineName)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// This stub makes no server call and always returns Guid.Empty.
        /// </summary>
        [Obsolete]
        public Guid AddGroup(Guid GroupID, string Name)
        {
            return Guid.Empty;
        }

        /// <summary>
        /// An empty body, so deleting a group has no effect.
        /// </summary>
        [Obsolete]
        public void DeleteGroup(Guid GroupID)
        {
        }

        /// <summary>
        /// An empty body, so deleting a standard has no effect.
        /// </summary>
        [Obsolete]
        public void DeleteStandard(Guid StandardID)
        {
        }

        /// <summary>
        /// Ignores every argument and always returns Guid.Empty.
        /// </summary>
        [Obsolete]
        public Guid AddStandard(Guid StandardID, string Name, float Height, float Width, string StandardSerialization, Guid GroupID)
        {
            return Guid.Empty;
        }
    }
}
