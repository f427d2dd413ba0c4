using System;
using System.Collections.Generic;
using System.Linq;
using System.Collections;
using System.Data;
using System.Reflection;
using System.Security.Principal;
using System.Transactions;
using System.Net.Mail;
using FENMERO.ParadigmSqlRetry;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ProductGroups;
using System.Runtime.Caching;
using WeltaRia;
using WeltaRia.BillOfMaterials;
using WeltaRia.Data;
#if PHC
using WeltaRia.Data.Interface.AppDataAccess;
#endif

namespace WeltaRia.Data
{
    /// <summary>
    /// This is the data access layer for Paradigm Plus.
    /// A data access layer is supposed to contain all methods & logic related to data access.
    /// It  should not contain code to handle anything else.
    /// 
    /// Anything that has a return type of a collection type (IList, IEnumerable, Array, List etc) or if it
    /// is a List<>, option exposed as IList<>. It enables flexibility.
    /// Using an array as a return type does not enable us other flexible options. Remember,
    /// The access land is supposed to work with many different types of clients (our windows app, asp.net app,
    /// Webservices etc, and in the future other apps.
    /// </summary>
    public partial class LocalDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
    {
        #region Public Methods - AttributeControlled

        /// <summary>
        /// Determines if a brand has a bridge mapping to any schema within a nomenclature version.
        /// </summary>
        /// <param name="nomenclatureVersion">The nomenclature version to check against.</param>
        public bool BrandContainsMappingToNomenclatureVersion(NomenclatureVersion nomenclatureVersion)
        {
            return DataAccessStatic.BrandContainsMappingToNomenclatureVersion(nomenclatureVersion, pplusConn, m_eCurrentSchemaVersion, false);
        }

        /// <summary>
        /// Returns the list of bridge mappings that correspond to the nomenclature version.
        /// </summary>
        /// <param name="nomenclatureVersion">The nomenclature version to filter the list on.</param>
        public List<GpsWindowSetMapping> GetGuidedProductSelectionMappingsForVersion(NomenclatureVersion nomenclatureVersion)
        {
            if (this.m_oGpsBackendNameToMappingCache == null)
            {
                this.m_oGpsBackendNameToMappingCache = new Dictionary<string, List<GpsWindowSetMapping>>();
            }

            List<GpsWindowSetMapping> p_oResults;
            // Try to fetch the data from the cache dictionary first.
            if (!this.m_oGpsBackendNameToMappingCache.TryGetValue(nomenclatureVersion.VersionBackendName, out p_oResults))
            {
                p_oResults = DataAccessStatic.GetGuidedProductSelectionMappingsForVersion(nomenclatureVersion, this.pplusConn, this.m_ProviderType, this.m_eCurrentSchemaVersion);
                // If we actually got any results, we should make sure to remove filtered windowsets.
                if (p_oResults.Count > 0)
                {
                    HashSet<int> p_oFilteredWindowsets = this.GetFilteredWindowSetIDs();
                    if (p_oFilteredWindowsets.Count > 0)
                    {
                        p_oResults.RemoveAll(x => p_oFilteredWindowsets.Contains(x.WindowSetID));
                    }
                }
                
                this.m_oGpsBackendNameToMappingCache.Add(nomenclatureVersion.VersionBackendName, p_oResults);
            }
            
            return p_oResults;
        }

        /// <summary>
        /// Returns the list of bill of material templates.
        /// </summary>
        public IReadOnlyList<BomTemplate> GetBomTemplates()
        {
            return DataAccessStatic.GetBomTemplates(this, new OnDemandConnection(this.pplusConn));
        }

        /// <summary>
        /// Returns the list of bill of material units of measure.
        /// </summary>
        public IReadOnlyList<UnitOfMeasureDefinition> GetBomUnitsOfMeasure()
        {
            return DataAccessStatic.GetBomUnitsOfMeasure(this, new OnDemandConnection(this.pplusConn));
        }

        /// <summary>
        /// Returns map of bill of material unit of measure ID to instruction unit of measures.
        /// </summary>
        public IReadOnlyDictionary<int, IReadOnlyList<InstructionUnitOfMeasure>> GetBomInstructionUnitsOfMeasure()
        {
            return DataAccessStatic.GetBomInstructionUnitsOfMeasure(this, new OnDemandConnection(this.pplusConn));
        }

        /// <summary>
        /// Returns the assembly definitions, keyed by assembly ID.
        /// </summary>
        public IReadOnlyDictionary<int, AssemblyDefinition> GetBomAssemblyDefinitions()
        {
            return DataAccessStatic.GetBomAssemblyDefinitions(this, new OnDemandConnection(this.pplusConn));
        }

        /// <summary>
        /// Returns the instruction definitions, keyed by instruction ID.
        /// </summary>
        public IReadOnlyDictionary<int, InstructionDefinition> GetBomInstructionDefinitions()
        {
            return DataAccessStatic.GetBomInstructionDefinitions(this, new OnDemandConnection(this.pplusConn));
        }

        /// <summary>
        /// Returns the part definitions, keyed by part ID.
        /// </summary>
        public IReadOnlyDictionary<int, PartDefinition> GetBomPartDefinitions()
        {
            return DataAccessStatic.GetBomPartDefinitions(this, new OnDemandConnection(this.pplusConn));
        }

        /// <summary>
        /// Returns the routing code definitions, keyed by routing code ID.
        /// </summary>
        public IReadOnlyDictionary<int, RoutingCodeDefinition> GetBomRoutingCodeDefinitions()
        {
            return DataAccessStatic.GetBomRoutingCodeDefinitions(this, new OnDemandConnection(this.pplusConn));
        }

        /// <summary>
        /// Returns the bill of material template assignments, given a list of template IDs.
        /// </summary>
        /// <param name="bomTemplateIDs"> List of template IDs to get assignments for. </param>
        public BomTemplateAssignments GetBomTemplateAssignments(List<int> bomTemplateIDs)
        {
            return DataAccessStatic.GetBomTemplateAssignments(this, new OnDemandConnection(this.pplusConn), bomTemplateIDs);
        }
        #endregion
        #region Public Methods - AppDataAccess

        /// <summary>
        /// Gets the manufacturer's measurement type from the configurator settings.
        /// </summary>
        /// <param name="ReturnMeasurementType">The loaded measurement type</param>
        /// <returns>true if the measurement type was found in the settings</returns>
        public bool GetMeasurementType(out ManufacturerMeasurementTypes ReturnMeasurementType)
        {
            ReturnMeasurementType = ManufacturerMeasurementTypes.Imperial;
            return LoadMeasurementType(ref ReturnMeasurementType);
        }

        /// <summary>
        /// Loads the measurement type from the configurator settings into the target,
        /// leaving the target untouched when the setting is missing or not a number.
        /// </summary>
        public bool LoadMeasurementType(ref ManufacturerMeasurementTypes TargetMeasurementType)
        {
            bool p_bLoaded = false;
            string p_sValue = this.LoadConfiguratorSettingsValue("MeasurementType");
            int p_iValue = -1;
            if (int.TryParse(p_sValue, out p_iValue))
            {
                TargetMeasurementType = (ManufacturerMeasurementTypes)p_iValue;
                p_bLoaded = true;
            }
            return p_bLoaded;
        }

        /// <summary>
        /// Determines if the current client belongs to the given PK client grouping.
        /// </summary>
        /// <param name="groupID">The client grouping ID</param>
        public bool IsClientInPKClientGrouping(int groupID)
        {
            if (this.oClientInfo == null)
                return false;

            lock (this.m_oLocker)
            {
                if (this.m_oPKClientGroupingCache == null)
                {
                    this.m_oPKClientGroupingCache = new Dictionary<int, bool>();
                }

                bool p_bIsInGroup;
                if (!this.m_oPKClientGroupingCache.TryGetValue(groupID, out p_bIsInGroup))
                {
                    p_bIsInGroup = DataAccessStatic.IsClientInPKClientGrouping(this.pplusConn, this.m_ProviderType, groupID, this.oClientInfo,
                        this.m_eCurrentSchemaVersion, this.m_oCache, this.m_oCacheSettings);
                    this.m_oPKClientGroupingCache.Add(groupID, p_bIsInGroup);
                }
                return p_bIsInGroup;
            }
        }

        /// <summary>
        /// Returns the configurator settings value for the key, loading all settings on first use.
        /// Missing keys are cached with a null value.
        /// </summary>
        /// <param name="Key">The settings name</param>
        public string LoadConfiguratorSettingsValue(string Key)
        {
            lock (this.m_oLocker)
            {
                if (this.m_oConfiguratorSettingsCache == null)
                {
                    this.m_oConfiguratorSettingsCache = DataAccessStatic.LoadAllConfiguratorSettingsValues(this.pplusConn, this.m_eCurrentSchemaVersion,
                        true, this.m_bEnableTranslator, this.m_oTranslator);
                }

                string p_sValue = null;
                if (!this.m_oConfiguratorSettingsCache.TryGetValue(Key, out p_sValue))
                {
                    this.m_oConfiguratorSettingsCache.Add(Key, p_sValue);
                }
                return p_sValue;
            }
        }

        /// <summary>
        /// Returns the window set IDs that match the given template information.
        /// </summary>
        public List<int> GetWindowSetIDsForTemplateInfo(List<ProductTypes> ProductTypes, List<WindowTypes> Shapes,
            List<ProductConfigurations> ProductConfigurations, List<ProductTypes> BaseProductTypes, List<int> Series)
        {
            return DataAccessStatic.GetWindowSetIDsForTemplateInfo(this.pplusConn, false, this.m_eCurrentSchemaVersion,
                ProductTypes, Shapes, ProductConfigurations, BaseProductTypes, Series);
        }

        /// <summary>
        /// Returns the window set IDs that match the given PK attribute records.
        /// </summary>
        public List<int> GetWindowSetIDsForPKAttributeRecords(HashSet<WBCProductTypeToPKAttributeRecord> pkAttributes)
        {
            return DataAccessStatic.GetWindowSetIDsForPKAttributeRecords(this.pplusConn, false, this.m_eCurrentSchemaVersion, pkAttributes);
        }

        /// <summary>
        /// Returns the PK vendor backend name of the brand, or null if the brand is not found.
        /// </summary>
        /// <param name="brandID">The brand ID</param>
        public string GetPKVendorBackendName(int brandID)
        {
            string p_sBackendName = null;
            Brand p_oBrand = this.m_lBrands.Find(brandID);
            if (p_oBrand != null)
            {
                p_sBackendName = p_oBrand.PKVendorBackendName;
            }
            return p_sBackendName;
        }
        #endregion

        public SQLConnectionType DataAccessSQLConnectionType
        {
            get
            {
                switch (this.m_ProviderType)
                {
                    case DataProviderType.OleDb:
                        return SQLConnectionType.OleDb;
                    case DataProviderType.SQLite:
                        return SQLConnectionType.SQLLite;
                    default:
                        throw new NotImplementedException("Invalid connection type " + this.m_ProviderType.ToString() + ".");
                }
            }
        }
        public virtual DataAccessModes DataAccessMode => DataAccessModes.Local;

        public IDbConnection CreateConnectionObject()
        {
            IDbConnection objConnection = null;
            switch (this.m_ProviderType)
            {
                case DataProviderType.OleDb:
                    objConnection = new System.Data.OleDb.OleDbConnection();
                    break;
                case DataProviderType.SQLite:
                    objConnection = new System.Data.SQLite.SQLiteConnection();
                    ((System.Data.SQLite.SQLiteConnection)objConnection).ParseViaFramework = true;
                    break;
                default:
                    throw new Exception("Invalid connection type");
            }
            return objConnection;
        }

        public IDbDataAdapter CreateDataAdapterObject()
        {
            IDbDataAdapter objDataAdapter = null;
            switch (this.m_ProviderType)
            {
                case DataProviderType.OleDb:
                    objDataAdapter = new System.Data.OleDb.OleDbDataAdapter();
                    break;
                case DataProviderType.SQLite:
                    objDataAdapter = new System.Data.SQLite.SQLiteDataAdapter();
                    break;
                default:
                    throw new Exception("Invalid connection type");
            }
            return objDataAdapter;
        }
        #region Public Methods

        /// <summary>
        /// Create a Cloned DataAccessObject.  It is a shallow copy
        /// of all the values, and a deep copy of the PKData
        /// </summary>
        /// <returns>An IDataAccess Object.</returns>
        public object Clone()
        {
            return this.Clone(null);
        }

        // win app doesn't seem to fully use IAppDataAccess
        public IAppDataAccess Clone(WeltaRia.ParadigmPlusAppConfig appConfig)
        {
            ZALDETIA.StockUnitDataAccess.IStockUnitDataAccess p_oStockUnitDataAccess = null;
            if (this.StockUnitDataAccess != null)
            {
                p_oStockUnitDataAccess = this.StockUnitDataAccess.Clone(null);
            }

            LocalDataAccess newDataAccess = this.ConstructDataAccess();

            newDataAccess.WorkingPath = this.WorkingPath;

            //To fix 11.0.0.1002
            newDataAccess.IsClone = true;
            newDataAccess.m_sBizSegmentCode = this.m_sBizSegmentCode; 

            if (this.ProductGroups != null)
                newDataAccess.m_ProductGroups = new Hashtable(ProductGroups);
            if (this.ProductGroupsByName != null)
                newDataAccess.m_ProductGroupsByName = new Dictionary<string, clsProductGroup>(this.ProductGroupsByName);
            newDataAccess.m_UsedProductGroupObjectFilterTypes = this.UsedProductGroupObjectFilterTypes;
            newDataAccess.m_UsedProductGroupDatesForProductGroupLoading = this.m_UsedProductGroupDatesForProductGroupLoading;
            newDataAccess.m_bNewDimPricingTable = this.m_bNewDimPricingTable;
            newDataAccess.m_bEnableTranslator = this.m_bEnableTranslator;
            if (this.m_oTranslator != null)
                newDataAccess.m_oTranslator = this.m_oTranslator.CreateCloneWithoutConnections();
            newDataAccess.m_bIsNomenclatureBrand = this.m_bIsNomenclatureBrand;

            CentralizedProductFilterRuleSet theCloneCPFRSet = null;
            if (this.CentralizedProductFilterRules != null)
            {
                theCloneCPFRSet = new CentralizedProductFilterRuleSet();
                if (this.CentralizedProductFilterRules.Count > 0)
                {
                    theCloneCPFRSet.LoadSerialization(this.CentralizedProductFilterRules.GetSerialization());
                    theCloneCPFRSet.BuildFilterRulesHashTable();
                }
            }

            newDataAccess.Initialize(this.DatabasePath, this.preferences, this.m_sCenterPointDB, this.sSecurityXML,
                (IASIClassFactory)((ICloneable)this.moClassFactory).Clone(), this.oUser,
                                this.oClientInfo, this.ppl, this.ePKDataMethod, appConfig ?? this.m_oAppConfig, this.m_iPKVersion, DataAccessStatic.GetPropertyBagForClone(m_ahPropertyBag),
                                                     this.dtEffectiveDate, this.m_dtMarkupDate, this.m_bEnableTranslator, this.m_oQuote, this.m_lBrands, this.m_iCurrentBrandID, this.m_eUserType,
                                                     this.BackendMeasurementType, this.m_sPKCustomSetupChargeName, p_oStockUnitDataAccess, this.m_eCurrentSchemaVersion,
                                                     this.m_oAvailableDiscounts, this.m_oAvailablePromotions, this.m_oAppliedPromotions, this.m_oWarrantiesAvailable,
                                                     this.m_oProductGroupHelper.CompareDate, this.m_oBrandInitList, this.m_sDBPassword, theCloneCPFRSet, this.m_eWebContext);

            #region copying some variables and properties that are not copied while calling the initialize method
            newDataAccess.DLLList = this.DLLList;
            newDataAccess.DebugMode = this.DebugMode;
            newDataAccess.OperatingPath = this.OperatingPath;
            newDataAccess.AppDomainPrivatePath = AppDomainPrivatePath;
            newDataAccess.PKDataCache = null;
            newDataAccess.PricingVersion = this.PricingVersion;
            newDataAccess.AppPath = this.AppPath;
            newDataAccess.AppMDBPath = this.AppMDBPath;
            newDataAccess.AppImagesPath = this.AppImagesPath;
            newDataAccess.ConfiguratorPath = this.ConfiguratorPath;
            newDataAccess.ConfiguratorImagesPath = this.ConfiguratorImagesPath;
            newDataAccess.PKPath = this.PKPath;
            newDataAccess.PKMDBPath = this.PKMDBPath;
            newDataAccess.ConfiguratorImagesRelativePath = this.ConfiguratorImagesRelativePath;
            newDataAccess.InSunRoomConfigurator = this.InSunRoomConfigurator;
            newDataAccess.UseRaptorDB = this.UseRaptorDB;
            newDataAccess.m_iWSID = this.m_iWSID;
            if (this._NFRCGroupCache != null)
            {
                newDataAccess._NFRCGroupCache =
                        new Dictionary<NFRCWindow, List<NFRCGroup2>>(this._NFRCGroupCache);
            }
            if (this._NFRCValueLookupCache != null)
            {
                newDataAccess._NFRCValueLookupCache =
                    new Dictionary<NFRCWindow, Dictionary<int, NFRCValue2>>(this._NFRCValueLookupCache);
            }
            if (this.NFRC_Cache != null)
            {
                newDataAccess.NFRC_Cache =
                    new ZALDETIACacheGeneric<NFRCQuestionSet, Tuple<NFRCCacheResults, List<NFRCAnswerValues>>>(this.NFRC_Cache);
            }
            // Clone the CallSize Cache
            if (this.m_CallSizeCache != null)
            {
                newDataAccess.m_CallSizeCache =
                    new ZALDETIACacheGeneric<string, CallWidthToCallHeightList>(this.m_CallSizeCache);
            }
            //Clone Extra Call Size Cache
            if (this.m_ExtraCallSizeCache != null)
            {
                newDataAccess.m_ExtraCallSizeCache = new ZALDETIACacheGeneric<string, DimensionAnswerTargetValueList>(m_ExtraCallSizeCache);
            }
            //Clone the filtered window sets cache
            if (this.m_FilteredWindowSetsCache != null)
            {
                newDataAccess.m_FilteredWindowSetsCache = new HashSet<int>(m_FilteredWindowSetsCache);
            }
            //Clone HMull cache
            if (this.m_HMullCache != null)
            {
                newDataAccess.m_HMullCache =
                    new ZALDETIACacheGeneric<int, Mull>(this.m_HMullCache);
            }
            //Clone VMull Cache
            if (this.m_VMullCache != null)
            {
                newDataAccess.m_VMullCache =
                    new ZALDETIACacheGeneric<int, Mull>(this.m_VMullCache);
            }
            newDataAccess.m_lDeferredConversionData = this.m_lDeferredConversionData;
            // Clone the Limit Values Cache
            if (this.m_LimValCache != null)
            {
                newDataAccess.m_LimValCache =
                    new ZALDETIACacheGeneric<string, LimitationValueList>(this.m_LimValCache);
            }
            //Clone the DotNet Settings Values
            if (this.m_oConfiguratorSettingsCache != null)
            {
                newDataAccess.m_oConfiguratorSettingsCache =
                    new Dictionary<string, string>(this.m_oConfiguratorSettingsCache);
            }
            //Clone the best fit dimenstion attribute cache
            if (this.m_oDimAttrBestFitCache != null)
            {
                newDataAccess.m_oDimAttrBestFitCache =
                    new Dictionary<string, string>(this.m_oDimAttrBestFitCache);
            }
            //Clone the single dimension attribute cache
            if (this.m_oDimAttrSingleCache != null)
            {
                newDataAccess.m_oDimAttrSingleCache =
                    new Dictionary<string, string>(this.m_oDimAttrSingleCache);
            }
            //Clone the dimension attribute ID cache
            if (this.m_oDimAttrSingleIDCache != null)
            {
                newDataAccess.m_oDimAttrSingleIDCache =
                    new Dictionary<string, Guid>(this.m_oDimAttrSingleIDCache);
            }
            // Clone the Offset offsets
            if (this.m_OffsetCache != null)
            {
                newDataAccess.m_OffsetCache =
                    new ZALDETIACacheGeneric<string, DrawingOffsetList>(this.m_OffsetCache);
            }
            //Clone the PKClientGrouping information
            if (this.m_oPKClientGroupingCache != null)
            {
                newDataAccess.m_oPKClientGroupingCache = new Dictionary<int, bool>(this.m_oPKClientGroupingCache);
            }
            
            if (this.m_oRetailProductCategoryCache != null)
            {
                newDataAccess.m_oRetailProductCategoryCache = new Dictionary<int, List<RetailProductCategoryMapping>>(this.m_oRetailProductCategoryCache);
            }
            // Clone the Templated Window Cache
            if (this.m_TemplatedWindowCache != null)
            {
                newDataAccess.m_TemplatedWindowCache = new ZALDETIACacheGeneric<string, AWindow>(this.m_TemplatedWindowCache);
            }
            //Clone the call size values for the windowset (because multiple series from the same window per bath)
            if (this.m_WindowsetCallSizeCache != null)
            {
                newDataAccess.m_WindowsetCallSizeCache =
                    new ZALDETIACacheGeneric<string, CallWidthToCallHeightList>(this.m_WindowsetCallSizeCache);
            }
            // Clone the QA information for the wrapping questions
            if (this.m_WrapQACache != null)
            {
                newDataAccess.m_WrapQACache = new ZALDETIACacheGeneric<int, QuestionGroupList>(this.m_WrapQACache);
            }
            //Clone the CacheObject//
            if (this.oCache != null)
            {
                newDataAccess.oCache =
                    new ZALDETIACache(this.oCache);
            }
            if (this.oParametricCache != null)
            {
                newDataAccess.oParametricCache =
                    new ZALDETIACache(this.oParametricCache);
            }
            if (this.m_WindowSetCache != null)
            {
                newDataAccess.m_WindowSetCache =
                    new ZALDETIACacheGeneric<int, AWindowset>(this.m_WindowSetCache);
            }
            // Clone the CachedWindowDimensionGroup
            newDataAccess.m_oCachedWindowDimensionGroup = m_oCachedWindowDimensionGroup;
            // Clone the CachedWrappingQAGroup
            newDataAccess.m_oCachedWrappingQAGroup = m_oCachedWrappingQAGroup;
            // Clone the CachedGrilleGroup
            newDataAccess.m_oCachedGrilleGroup = m_oCachedGrilleGroup;
            if (this.m_dicEntryDoorGlassDefinitions != null)
            {
                //Clone the Entry Door Definition
                newDataAccess.m_dicEntryDoorGlassDefinitions =
                    new Dictionary<string, EntryDoorGlassDefinition>(this.m_dicEntryDoorGlassDefinitions);
            }
            //Clone the Window Question Levels
            if (this.m_QuestionFilteringLookupTable != null)
            {
                newDataAccess.m_QuestionFilteringLookupTable =
                    new Dictionary<int, List<List<string>>>(this.m_QuestionFilteringLookupTable);
            }
            // Clone the QA mapping rules
            newDataAccess.m_iCachedMappingRuleVersionID = this.m_iCachedMappingRuleVersionID;
            newDataAccess.m_oCachedMappingRules = this.m_oCachedMappingRules;
            newDataAccess.m_oCachedMappingRulesPerAnswer = this.m_oCachedMappingRulesPerAnswer;
            // Clone the Nomenclature version info
            newDataAccess.m_oCachedNomenclatureVersionID = this.m_oCachedNomenclatureVersionID;
            newDataAccess.m_oEffectiveNomenclatureVersions = this.m_oEffectiveNomenclatureVersions;
            //Clone the SeriesFamilyCache
            if (this.m_oSeriesFamilyCache != null)
            {
                newDataAccess.m_oSeriesFamilyCache = this.m_oSeriesFamilyCache;
            }
            if (this.m_oCacheSettings != null)
            {
                newDataAccess.m_oCacheSettings = this.m_oCacheSettings.Clone(appConfig ?? this.m_oAppConfig);
            }
            if (this.m_oCache != null)
            {
                newDataAccess.m_oCache = this.m_oCache;
            }
            #endregion

            return newDataAccess;
        }

        protected virtual LocalDataAccess ConstructDataAccess()
        {
            return new LocalDataAccess();
        }
        #endregion

        #region Pub Methods
        public void GetAllGrilleAppAndGrillePatternQuestionDisplayNames(List<string> AllGrilleAppQuestions,
            List<string> AllGrillePatternQuestions)
        {
            DataAccessStatic.GetAllGrilleAppAndGrillePatternQuestionDisplayNames(AllGrilleAppQuestions, AllGrillePatternQuestions,
                this.pplusConn, m_bEnableTranslator, m_oTranslator, false, this.ePKDataMethod);
        }

        #region Public Methods

        /// <summary>
        /// This Method allows a client to get transformation mappings for a list of windowset ids.
        /// </summary>
        /// <param name="SourceWSIDs"></param>
        /// <returns>List of TransformationMapping entities</returns>
        public List<TransformationMapping> GetTransformationMappings(List<int> SourceWSIDs)
        {
            return DataAccessStatic.GetTransformationMappings(SourceWSIDs, this.pplusConn);
        }

        /// <summary>
        /// Use this method to remove all the property entries from the
        /// dictionary that has been used to store the property value.
        /// </summary>
        public void ClearPropertyBag()
        {
            m_ahPropertyBag.Clear();
        }

        /// <summary>
        /// This method would be used to read transformation pk information from Catalog.cdb
        /// Returns the list of transform patterns from the CenterPoint DB.
        /// </summary>
        /// <returns>TransformationPKInfoList</returns>
        public virtual TransformationPKInfoList GetTransformationPKInfo()
        {
            if (!this.HasLocalCenterPointDB())
                return new TransformationPKInfoList();
            else
                return CenterPointLocalDataAccess.GetTransformationPKInfoStatic(m_sCenterPointDB);
        }
        /// <summary>
        /// This method returns the available and active discounts for the current BrandID
        /// </summary>
        /// <returns>DiscountInfoList</returns>
        public DiscountInfoList GetAvailableDiscounts()
        {
            return this.m_oAvailableDiscounts;
        }

        /// <summary>
        /// This method gets the product groups associated to a window set
        /// </summary>
        /// <param name="wsid">window set ID</param>
        /// <param name="treeids">associated tree IDs</param>
        /// <returns>list of product group names that are associated to the window set ID</returns>
        public List<string> GetAssociatedProductGroups(int wsid, int[] treeIDs)
        {
            return DataAccessStatic.GetAssociatedProductGroups(wsid, treeIDs, new OnDemandConnection(this.pplusConn), this.m_ProviderType);
        }

        /// <summary>
        /// This method loads translation data for pricemods.
        /// </summary>
        public void LoadTranslationsData()
        {
            DataAccessStatic.LoadPriceModsTranslations(this.pplusConn, false);
        }

        public bool DetermineCPRFForWindowsetOrSeries(int? iWindowSet, int? iSeriesID)
        {
            return DataAccessStatic.DetermineCPRFForWindowsetOrSeries(iWindowSet, iSeriesID,
                this.CentralizedProductFilterRules) == FilteringTypes.RemovedByCentralizedProductRules;
        }

        public int GetPublishVersion()
        {
            return DataAccessStatic.GetPublishVersion(this.m_eCurrentSchemaVersion, this.pplusConn);
        }

        public Dictionary<TipToTipTypes, string> GetCallSizeGridHeaders()
        {
            return DataAccessStatic.GetCallSizeGridHeaders(this.m_eCurrentSchemaVersion,
                this.pplusConn, m_bEnableTranslator, m_oTranslator);
        }

        public bool UsesCallSizeGridForWindow(string shortDescription)
        {
            return DataAccessStatic.UsesCallSizeGridForWindow(this.m_ProviderType, this.m_eCurrentSchemaVersion, this.pplusConn, shortDescription);
        }

        public bool UsesCallSizeGridForWindowset(string shortDescription)
        {
            return DataAccessStatic.UsesCallSizeGridForWindowset(this.m_ProviderType, this.m_eCurrentSchemaVersion, this.pplusConn, shortDescription);
        }

        public ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> LoadLook(Guid layoutAnswerID)
        {
            // changed to use new system of AppConfig to determine this, we don't need to do anything with the database
            if (m_eCurrentSchemaVersion < WeltaRia.DBSchemaVersions.Looks || this.m_oAppConfig.AllowLooks == false)
            {
                return null;
            }
            return WeltaRia.Data.DataAccessStatic.LoadLook(layoutAnswerID, this.pplusConn, DataAccessStatic.GetLibrary(this));
        }

        public List<IStandardSizeRecommendationAward> LoadAwards()
        {
            if (m_eCurrentSchemaVersion < WeltaRia.DBSchemaVersions.StandardSizeRecAwards || this.m_oAppConfig.AllowLooks == false)
            {
                return null;
            }
            return WeltaRia.Data.DataAccessStatic.LoadAwards(this.pplusConn, this.ConfiguratorImagesPath, this.m_bEnableTranslator, this.m_oTranslator);
        }

        /// <summary>
        /// Gets the effective manufacturer's default StepSetID
        /// </summary>
        /// <returns>StepSetID from brand-level database (not sequencing database)</returns>
        public int? GetDefaultStepSetID()
        {
            int? p_iDefaultStepSetID = null;
            // Only do a database lookup if this table was added in this schema version, if not return null.
            if (this.m_eCurrentSchemaVersion >= DBSchemaVersions.Version600)
            {
                p_iDefaultStepSetID = DataAccessStatic.GetDefaultStepSetID(this.pplusConn);
            }

            return p_iDefaultStepSetID;
        }

        /// <summary>
        /// Gets the names of the available step sets.
        /// </summary>
        /// <returns></returns>
        public NameIDList GetStepSetNames()
        {
            return DataAccessStatic.GetStepSetNames(this.pplusConn, this.m_eCurrentSchemaVersion);
        }

        /// <summary>
        /// Gets the available step set information for the given step set ID.
        /// </summary>
        /// <param name="stepSetID"></param>
        /// <returns></returns>
        public AvailableStepSetInformation GetStepSetInformation(int stepSetID)
        {
            AvailableStepSetInformation info = null;

            if (this.m_eCurrentSchemaVersion >= DBSchemaVersions.Version600)
            {
                info = DataAccessStatic.GetStepSetInformation(stepSetID, this.pplusConn,
                    this.CurrentBrandID,
                    this.m_bEnableTranslator, this.m_oTranslator);
            }

            return info;
        }

        /// <summary>
        /// Returns the product category list of names and IDs
        /// </summary>
        /// <convertedFrom>APPDataAccess.cls::GetProductCategories</convertedFrom>
        public InTreeList GetProductCategories(int catalogLevelProductCategoryID)
        {
            return DataAccessStatic.GetProductCategories(this.pplusConn, catalogLevelProductCategoryID, this);
        }

        /// <summary>
        /// Given an existing QuestionID, retrieves the GroupID the question belongs to
        /// </summary>
        /// <param name="questionId">The ID of the question to lookup its groupID</param>
        /// <returns>The groupID the given question belongs to</returns>
        public Guid? GetQuestionGroupForWindowQuestion(Guid questionId)
        {
            return DataAccessStatic.GetQuestionGroupForWindowQuestion(this.pplusConn, questionId, this);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all the Window Question groups
        /// </summary>
        /// <returns>NameGuidValueList containing the Group Display Names and IDs</returns>
        public NameGuidValueList GetWindowQuestionGroups()
        {
            return DataAccessStatic.GetWindowQuestionGroups(this.pplusConn, this);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all the window questions for a given GroupID
        /// </summary>
        /// <param name="groupId">The GroupID to get the ID and Full Display Names</param>
        /// <returns>NameGuidValueList containing the Group Display Names and IDs</returns>
        public NameGuidValueList GetWindowQuestions(Guid groupId)
        {
            return DataAccessStatic.GetWindowQuestions(this.pplusConn, groupId, this);
        }

        /// <summary>
        /// Returns the ID and Full Display Name of all the window answers for a given questionID
        /// </summary>
        /// <param name="questionId">The QuestionID to get the ID and Full Display Names</param>
        /// <returns>NameGuidValueList containing the Answer Display Names and IDs</returns>
        public NameGuidValueList GetWindowAnswers(Guid questionId)
        {
            return DataAccessStatic.GetWindowAnswers(this.pplusConn, questionId, this);
        }
        /// <summary>
        /// Returns a list with the Series or WindowSets IDs and their names
        /// </summary>
        /// <returns>SeriesWindowSetInfoList containing the Series or WindowSet Names and IDs</returns>
        public SeriesWindowSetInfoList GetSeries()
        {
            return DataAccessStatic.GetSeries(this.pplusConn);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all the Wrapping Question groups
        /// </summary>
        /// <returns>NameGuidValueList containing the Group Display Names and IDs</returns>
        public NameGuidValueList GetWrappingQuestionGroups()
        {
            return DataAccessStatic.GetWrappingQuestionGroups(this.pplusConn, this);
        }

        /// <summary>
        /// Returns the ID and Full Display Name of all the wrapping questions for a given GroupID
        /// </summary>
        /// <param name="groupId">The GroupID to get the ID and Full Display Names</param>
        /// <returns>NameGuidValueList containing the Group Display Names and IDs</returns>
        public NameGuidValueList GetWrappingQuestions(Guid groupId)
        {
            return DataAccessStatic.GetWrappingQuestions(this.pplusConn, groupId, this);
        }

        /// <summary>
        /// Returns the ID and Full Display Name of all the window answers for a given questionID
        /// </summary>
        /// <param name="wrappingQuestionId">The wrappingQuestionId to get the ID and Full Display Names</param>
        /// <returns>NameGuidValueList containing the Answer Display Names and IDs</returns>
        public NameGuidValueList GetWrappingAnswers(Guid wrappingQuestionId)
        {
            return DataAccessStatic.GetWrappingAnswers(this.pplusConn, wrappingQuestionId, this);
        }
        /// <summary>
        /// Given an existing QuestionID, retrieves the GroupID the question belongs to 
        /// </summary>
        /// <param name="questionId">The ID of the question to lookup its groupID</param>
        /// <returns>The groupID the given question belongs to</returns>
        public Guid? GetQuestionGroupForWrappingQuestion(Guid questionId)
        {
            return DataAccessStatic.GetQuestionGroupForWrappingQuestion(this.pplusConn, questionId, this);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all the window set questions
        /// </summary>
        /// <returns>NameGuidValueList containing Window set question Display Names and IDs</returns>
        public NameGuidValueList GetWindowsetQuestions()
        {
            return DataAccessStatic.GetWindowsetQuestions(this.pplusConn, this);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all the window set answers for a given questionID
        /// </summary>
        /// <param name="questionId">The QuestionID to get the ID and Full Display Names</param>
        /// <returns>NameGuidValueList containing Window Set Answer Display Names and IDs</returns>
        public NameGuidValueList GetWindowsetAnswers(Guid questionId)
        {
            return DataAccessStatic.GetWindowsetAnswers(this.pplusConn, questionId, this);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all the glazing and grille questions
        /// </summary>
        /// <returns>NameGuidValueList containing Glazing and Grille question Display Names and IDs</returns>
        public NameGuidValueList GetGrilleAppQuestions()
        {
            return DataAccessStatic.GetGrilleAppQuestions(this.pplusConn, (IInternalDataAccess)this);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all the glazing and grille answers for a given questionID
        /// </summary>
        /// <param name="questionId">The QuestionID to get the ID and Full Display Names</param>
        /// <returns>NameGuidValueList containing Glazing and Grille Answer Display Names and IDs</returns>
        public NameGuidValueList GetGrilleAppAnswers(Guid questionId)
        {
            return DataAccessStatic.GetGrilleAppAnswers(this.pplusConn, questionId, this);
        }
        /// <summary>
        /// Returns the Glazing/Grille Type IDs and Display Names
        /// </summary>
        /// <returns>NameIDList containing Glazing Style Type Display Names and IDs</returns>
        public NameIDList GetGrilleApps()
        {
            return DataAccessStatic.GetGrilleApps(this.pplusConn);
        }
        /// <summary>
        /// Returns the Grille Pattern IDs and Display Names
        /// </summary>
        /// <returns>NameIDList containing Grille Pattern Display Names and IDs</returns>
        public NameIDList GetGrillePatterns()
        {
            return DataAccessStatic.GetGrillePatterns(this.pplusConn);
        }
        /// <summary>
        /// Gets a list of Mulls
        /// </summary>
        /// <param name="orientation"> Orientation (parameter not used as it is the same query for the mulls based on orientation)</param>
        /// <returns>A list of mulls in a NameIDList format</returns>
        public NameIDList GetMulls(int orientation)
        {
            return DataAccessStatic.GetMulls(this.pplusConn, orientation);
        }

        /// <summary>
        /// Gets a list of Mull Values
        /// </summary>
        /// <returns>A NameGuidList of Mull Values</returns>
        public NameGuidValueList GetMullValues()
        {
            return DataAccessStatic.GetMullValues(this.pplusConn, this);
        }
        /// <summary>
        /// Get a list of mull extensible questions
        /// </summary>
        /// <returns>A list of mull extensible questions in a NameIDList format</returns>
        public NameIDList GetMullExtensibleQuestions()
        {
            return DataAccessStatic.GetMullExtensibleQuestions(this.pplusConn);
        }
        /// <summary>
        /// Gets the names and IDs of all the answers for a specific mull extensible question
        /// </summary>
        /// <param name="questionId">ID for the question</param>
        /// <returns>Returns all Mull extensible answers as a NameIDList</returns>
        public NameIDList GetMullExtensibleAnswers(int questionId)
        {
            return DataAccessStatic.GetMullExtensibleAnswers(this.pplusConn, questionId);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all the window dimensions
        /// </summary>
        /// <returns>NameGuidValueList with window dimension names and guid</returns>
        public NameGuidValueList GetWindowDimensions()
        {
            return DataAccessStatic.GetWindowDimensions(this.pplusConn, this);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all window dimension answers
        /// </summary>
        /// <param name="windowDimensionId">We will pull back all the answers that
        /// correspond to this window dimension</param>
        /// <returns>NameGuidValueList with window dimension answers names and guid
        /// that correspond to the given windowDimensionId</returns>
        public NameGuidValueList GetWindowDimensionAnswers(Guid windowDimensionId)
        {
            return DataAccessStatic.GetWindowDimensionAnswers(this.pplusConn, windowDimensionId, this);
        }

        /// <summary>
        /// Returns the ID and Full Display Name of all the Windowset dimensions
        /// </summary>
        /// <returns>NameGuidValueList with Windowset dimension names and guid</returns>
        public NameGuidValueList GetWindowsetDimensions()
        {
            return DataAccessStatic.GetWindowsetDimensions(this.pplusConn, this);
        }
        /// <summary>
        /// Returns the ID and Full Display Name of all Windowset dimension answers
        /// </summary>
        /// <param name="dimensionId">We will pull back all the answers that
        /// correspond to this Windowset dimension</param>
        /// <returns>NameGuidValueList with window dimension answers names and guid
        /// that correspond to the given dimensionId</returns>
        public NameGuidValueList GetWindowsetDimensionAnswers(Guid dimensionId)
        {
            return DataAccessStatic.GetWindowsetDimensionAnswers(this.pplusConn, dimensionId, this);
        }

        /// <summary>
        /// Gets the product tree
        /// </summary>
        /// <returns>a data set with the guids and names of the different product types</returns>
        public InTreeList GetProductTree()
        {
            return DataAccessStatic.GetProductTree(this.pplusConn);
        }
        
        /// <summary>
        /// Gets NFRC Ratings Values.
        /// </summary>
        /// <param name="dFields">Dictionary of Name Value Pairs</param>
        /// <param name="UFactor">Out Parameter to indicate the UFactor</param>
        /// <param name="CR">Out Parameter to indicate the CR</param>
        /// <param name="SHGC">Out Parameter to indicate the SHGC</param>
        /// <param name="VT">Out Parameter to indicate the VT</param>
        /// <param name="extraFields">Out Parameter to indicate the Extra Fields</param>
        /// <param name="CPD">Out Parameter to indicate the CPD</param>
        /// <returns></returns>
        public bool GetNFRCValues(Dictionary<NFRCFields, string> dFields, out float UFactor, out float CR,
            out float SHGC, out float VT, out string extraFields, out string CPD)
        {
            using (var connection = new OnDemandConnection(this.pplusConn))
            return DataAccessStatic.GetNFRCRatingsValuesUsingCacheFirstImplementation(connection, dFields, this.NFRC_Cache,
                        ref this.m_oNFRCRatingsDynamicTableColumnList, false, out UFactor, out CR, out SHGC, out VT, out extraFields, out CPD, m_iPKVersion);
        }

        #endregion

#endregion Public Methods
    }
}
