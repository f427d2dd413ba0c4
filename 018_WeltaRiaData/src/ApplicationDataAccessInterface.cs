using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.Data.Cache;
using System;
using System.Collections;
using System.Collections.Generic;

namespace WeltaRia.Data
{
    /// <summary>
    /// Stored as a byte, so any value added here must stay within 0 to 255. None must remain zero
    /// because it is also the default value of the enum.
    /// </summary>
    public enum ProductListTileMergeMethods : byte
    {
        None = 0x00,
        BackendName = 0x01,
    }

    /// <summary>
    /// Unspecified comes first so that it is the default value of the enum.
    /// </summary>
    public enum QAPairQuestionLevel
    {
        /// <summary>
        /// Question level is not explicitly specified.
        /// </summary>
        Unspecified,
        /// <summary>
        /// The question is a window question.
        /// </summary>
        Window,
        /// <summary>
        /// The question is a wrapping question.
        /// </summary>
        Wrapping,
        /// <summary>
        /// The question is a window set question.
        /// </summary>
        Layout,
        /// <summary>
        /// The question is a grille pattern question.
        /// </summary>
        GrillePattern,
        /// <summary>
        /// The question is a grille app question.
        /// </summary>
        GrilleApp,
        None = Unspecified,
        NotSet = Unspecified
    }

    /// <summary>
    /// Interface for all data access operations performed against the application
    /// dbo schema.  Note that when a request is for something like 'WindowGroup'    
    /// the assumption is that it is simply referencing the application
    /// dbo and NOT the FENMEROSchema.  This is by design so that we can maintain
    /// a clear distinction between the application data and the catalog data.
    /// </summary>
    public interface IAppDataAccess : WeltaRia.Data.IDataAccess, System.ICloneable, System.IDisposable
    {
        /// <summary>
        /// Gets the user security XML.
        /// </summary>
        /// <value>The user security XML.</value>
        string UserSecurityXML { get; }

        /// <summary>
        /// Gets the config name values.
        /// </summary>
        /// <value>The config name values.</value>
        WeltaRia.ConfigNameValue ConfigNameValues { get; }
				
        /// <summary>
        /// Gets the Paradigm+ application configuration.
        /// </summary>
        /// <value>The Paradigm+ application configuration.</value>
        WeltaRia.ParadigmPlusAppConfig ParadigmPlusAppConfig { get; }

        /// <summary>
        /// Gets the Paradigm+ performance data.
        /// </summary>
        /// <value>The Paradigm+ performance data.</value>
        ZALDETIA.CommonLibrary.ParadigmPerformanceList ParadigmPerformanceList { get; }

        /// <summary>
        /// Gets the All WindowSets in the tree and subtract the windows that have been attached to the WindowSet
        /// </summary>
        ZALDETIA.CommonLibrary.NameValue.NameIDList GetAllWindowsetsInTree();

        /// <summary>
        /// Gets all of the Attributes that need ot be setup for PK Testing.
        /// </summary>
        ZALDETIA.CommonLibrary.PreferenceGroup GetAttributesForPKTesting();

        /// <summary>
        /// Method return the brand IDs of all brands of which it is a child
        /// </summary>
        System.Collections.Generic.List<int> GetReferencedBrandIDs();

        /// <summary>
        /// Loads the branding configuration file.
        /// </summary>
        void LoadBrandConfigurationFile();

        /// <summary>
        /// Make a copy of this data access instance using the provided application configuration.
        /// </summary>
        /// <param name="appConfig">The application configuration.</param>
        IAppDataAccess Clone(ParadigmPlusAppConfig appConfig);

        /// <summary>
        /// Populates the supplied cache instance in place rather than returning a new one. The
        /// alreadyCached list lets a caller pass IDs that were cached by an earlier run so they can
        /// be skipped, and exclusions names PK DLL types that should be left out of this run.
        /// </summary>
        void GeneratePKCache(PKDataCache cache, List<PKDLLTypes> exclusions, PKDLLInfoByVersionList dllList, List<int> alreadyCached);

        /// <summary>
        /// Fills the two caller-supplied lists instead of returning new ones. The caller therefore
        /// owns the lists, and can decide whether to clear them before the call.
        /// </summary>
        void GetAllGrilleAppAndGrillePatternQuestionDisplayNames(System.Collections.Generic.List<string> AllGrilleAppQuestions, System.Collections.Generic.List<string> AllGrillePatternQuestions);

        string LoadConfiguratorSettingsValue(string Key);

        /// <summary>
        /// Both dictionaries are out parameters, so the implementation must assign each one before
        /// returning, even when it finds no preferences. The split is by whether a preference
        /// concerns dimensions, and both are keyed by a string.
        /// </summary>
        void GetPreferenceLookupDictionary(out System.Collections.Generic.IDictionary<string, clsPreferences> DimensionPreferences, out System.Collections.Generic.IDictionary<string, clsPreferences> NonDimensionPreferences);

        /// <summary>
        /// Saves the specified preferences
        /// </summary>
        /// <param name="NewPreferences">List of clsPreference</param>
        void SetPreferences(clsPreferencesList NewPreferences);

        /// <summary>
        /// Returns the thumbnail for the given window set
        /// </summary>
        /// <param name="WSID">Windowset ID</param>
        /// <returns>
        /// </returns>
        byte[] GetWindowSetImage(int WSID);

        /// <summary>
        /// A check to see if the windowsets are direct under the root node of the tree
        /// </summary>
        /// <returns></returns>
        bool IsWindowSetsQuickcodesAtRoot();

        void ClearPropertyBag();

        /// <summary>
        /// Works on the tree passed in and returns a bool about the result rather than a new tree,
        /// so callers that still need the unpruned tree must pass a copy. IDs in skipIDs are to be
        /// passed over by the pruning.
        /// </summary>
        bool PruneNomenclatureProductSearchTree(TreeNodeList tree, System.Collections.Generic.HashSet<int> skipIDs);

        System.Collections.Generic.List<AssessmentTQProduct> GetAssessmentNomenclatureProducts();
        AssessmentTQProduct GetAssessmentNomenclatureInfo(int NomenclatureID);
        AssessmentTQProduct GetTouchQuoteInfo(int productId);

        NomenclatureMappingRuleList GetAllNomenclatureMappingRules(int versionID);
        /// <summary>
        /// Groups the mapping rules by the question and answer pair they belong to. The QAPair type
        /// must therefore give stable equality and hash codes, or lookups in this dictionary will
        /// miss.
        /// </summary>
        Dictionary<QAPair, NomenclatureMappingRuleList> GetAllNomenclatureMappingRulesPerNomenclatureAnswer(int versionID);
        /// <summary>
        /// Takes the same version and criteria as RunNomenclatureSearchCount, so the count returned
        /// there should describe the results returned here.
        /// </summary>
        NomenclatureSearchResultList RunNomenclatureSearch(int versionID, QAPairList questionCriteria);
        int RunNomenclatureSearchCount(int versionID, QAPairList questionCriteria);

        /// <summary>
        /// Converts a version object into the integer ID expected by the search and mapping rule
        /// methods above.
        /// </summary>
        int GetNomenclatureVersionID(NomenclatureVersion nomenclatureVersion);

        System.Collections.Generic.List<string> GetNomenclatureBackendNamesForWindowSet(int wsid);
        bool DoesNomenclatureVersionsToWindowSetsContainWSID(int versionID, int wsid);

        NomenclatureVersionList GetEffectiveNomenclatureVersions();
        NameIDList GetStepSetNames();
        NomenclatureVersion GetEffectiveNomenclatureVersion(int nomenclatureWSID);

        /// <summary>
        /// Looks the version up by backend name instead of by ID, and keys the answer groups by
        /// integer tree node ID.
        /// </summary>
        Dictionary<int, NomenclatureTreeNodeAnswerGroups> GetTreeNodesToAnswerIDsForVersion(string backendName);

        bool BrandContainsMappingToNomenclatureVersion(NomenclatureVersion nomenclatureVersion);

        List<GpsWindowSetMapping> GetGuidedProductSelectionMappingsForVersion(NomenclatureVersion nomenclatureVersion);
        TransformationPKInfoList GetTransformationPKInfo();

        int GetCentralizedProductFilterRuleVersion();
        HashSet<int> GetFilteredWindowSetIDs();

        DiscountInfoList GetAvailableDiscounts();

        void LoadTranslationsData();

        /// <summary>
        /// This overload takes a Guid ID, while the next one takes an int ID. Both return name and
        /// value pairs for the field type asked for.
        /// </summary>
        KeyValuePair<string, string>[] GetExtraFields(Guid id, QuestionExtraFieldType fieldType);

        KeyValuePair<string, string>[] GetExtraFields(int id, QuestionExtraFieldType fieldType);

        List<string> GetExtraFieldValues(string fieldName);

        /// <summary>
        /// Gets the publish version for the currently connected database
        /// Uses the ParadigmPerformance table
        /// </summary>
        /// <returns>The revision</returns>
        int GetPublishVersion();

        List<string> LoadMarketingTextForNode(int nodeID, InTreeTypes nodeType);

        /// <summary>
        /// Get the Product categories for the given catalog level ID
        /// </summary>
        /// <param name="catalogLevelProductCategoryId">The catalog level ID</param>
        /// <returns></returns>
        InTreeList GetProductCategories(int catalogLevelProductCategoryId);

        /// <summary>
        /// Registers the callbacks used to decide whether A/B test codes and action codes are
        /// active. The evalutatorState object is handed back unchanged as the first argument of
        /// each handler, so one evaluator can serve several data access instances without capturing
        /// state itself.
        /// </summary>
        void SetABTestCodeEvaluator(object evalutatorState, IsTestCodeActiveHandler testCodeHandler, IsActionCodeActiveHandler actionCodeHandler);

        /// <summary>
        /// Returns the image reference as a string and reports the series found for the window set
        /// through iSeriesID, which is an out parameter and so must be set even when no series
        /// matches.
        /// </summary>
        string GetSeriesImage(int iWindowsetID, out int iSeriesID);

        /// <summary>
        /// Gets a series/family/product line setup named <paramref name="seriesFamilyID"/>.
        /// </summary>
        /// <param name="seriesFamilyID">The ID of the series/family/product line.</param>
        /// <returns>A <see cref="Template"/> if found; otherwise <c>null</c>.</returns>
        Template GetSeriesFamily(int seriesFamilyID);

        /// <summary>
        /// Gets information for all series/family/product lines.
        /// </summary>
        /// <returns>An enumerable collection of <see cref="Template"/> objects.</returns>
        IEnumerable<Template> GetAllSeriesFamilies();

        Dictionary<int, List<RetailProductCategoryMapping>> GetRetailProductCategoryMappings();

        
        /// <summary>
        /// Loads all the TQ rows
        /// </summary>
        /// <returns></returns>
        List<AssessmentTQProduct> GetTouchQuoteProducts();

        /// <summary>
        /// Gets a list of windowset IDs that should be filtered based off of the given touchquote product ID
        /// </summary>
        /// <param name="productID"></param>
        /// <returns></returns>
        HashSet<int> GetTouchQuoteProductWindowsetFiltering(int productID);

        /// <summary>
        /// Gets the associated TQ product ID from the windowset ID
        /// </summary>
        int? GetTouchQuoteProductIdFromWSID(int wsid);

        string GetImportMapping();
        List<ProductListInfo> GetProductLists();

        /// <summary>
        /// The tiles and questions come back through out parameters, so both must be assigned on
        /// every return path. productListTileBackendName narrows the load for the given product
        /// list.
        /// </summary>
        void LoadProductList(int productListID, string productListTileBackendName,
            out List<ProductListTile> tiles, out List<ProductListQuestion> questions);

        /// <summary>
        /// Gets the product list tiles that result in matches against a string.
        /// </summary>
        /// <param name="productListId"></param>
        /// <param name="textToMatch"></param>
        /// <returns>A collection of WindowSetIDs of matching tiles, or <c>null</c> if
        ///  the "ProductNameKeywordMatch" property isn't defined in the General section
        ///  of the App.Config for the provided product list ID.</returns>
        /// <remarks>
        /// If the "ProductNameKeywordMatch" property isn't defined in the General section
        /// of the App.Config for the provided product list ID, this returns <c>null</c>
        /// as an indication that tiles should be matched using default logic (use matching
        /// token sets instead of unknown property value).
        /// </remarks>
        HashSet<int> GetProductListTilesMatchingKeywordText(int productListId, string textToMatch);

        #region Window Question / Answers

        /// <summary>
        /// Obtains the the question group id for a window question.
        /// </summary>
        /// <param name="questionId">The window question to check.</param>
        /// <returns>The group id or null if no group was found.</returns>
        Guid? GetQuestionGroupForWindowQuestion(Guid questionId);

        /// <summary>
        /// Gets a list of window question groups.
        /// </summary>
        /// <returns>A list of NameGuidValue objects.</returns>
        NameGuidValueList GetWindowQuestionGroups();

        /// <summary>
        /// Gets a list of window questions.
        /// </summary>
        /// <param name="groupId">Id of the group to filter by. (Guid.Empty is acceptible.)</param>
        /// <returns>A list of NameGuidValue objects.</returns>
        NameGuidValueList GetWindowQuestions(Guid groupId);

        /// <summary>
        /// Gets a list of window answers for the given question id.
        /// </summary>
        /// <param name="questionId">The questionId to find the answers for.</param>
        /// <returns>A list of NameGuidValue objects.</returns>
        NameGuidValueList GetWindowAnswers(Guid questionId);

        #endregion

        SeriesWindowSetInfoList GetSeries();

        #region Wrapping Question / Answers

        NameGuidValueList GetWrappingQuestionGroups();

        NameGuidValueList GetWrappingQuestions(Guid groupId);

        NameGuidValueList GetWrappingAnswers(Guid wrappingQuestionId);

        Guid? GetQuestionGroupForWrappingQuestion(Guid questionId);

        #endregion

        #region WindowSet Question / Answers

        NameGuidValueList GetWindowsetQuestions();

        NameGuidValueList GetWindowsetAnswers(Guid questionId);

        #endregion

        #region Grille Question / Answers

        NameGuidValueList GetGrilleAppQuestions();

        /// <summary>
        /// Gets a list of grille app answers for the given question id.
        /// </summary>
        /// <param name="questionId">The questionId to find the answers for.</param>
        /// <returns>A list of NameGuidValue objects.</returns>
        NameGuidValueList GetGrilleAppAnswers(Guid questionId);

        #endregion

        #region Grille Pattern/ Grille Application

        NameIDList GetGrilleApps();

        NameIDList GetGrillePatterns();

        #endregion

        #region Mulls

        NameIDList GetMulls(int orientation);

        NameGuidValueList GetMullValues();

        NameIDList GetMullExtensibleQuestions();

        NameIDList GetMullExtensibleAnswers(int questionId);

        #endregion

        NameGuidValueList GetWindowDimensions();

        NameGuidValueList GetWindowDimensionAnswers(Guid windowDimensionId);

        NameGuidValueList GetWindowsetDimensions();

        NameGuidValueList GetWindowsetDimensionAnswers(Guid dimensionId);

        InTreeList GetProductTree();
    }

    /// <summary>
    /// Delegate definition for methods to callback into to determine if a specific test code is active for a given window.
    /// </summary>
    public delegate bool IsTestCodeActiveHandler(object evalutatorState, IProductDefinition windowset, IProductDefinition window, string testCode);

    /// <summary>
    /// Delegate definition for methods to callback into to determine if a specific action code is active for a given window.
    /// </summary>
    public delegate bool IsActionCodeActiveHandler(object evalutatorState, IProductDefinition windowset, IProductDefinition window, string actionCode);

    /// <summary>
    /// Specifies whether element lives within the dbo schema where the Paradigm+
    /// controls reside (this is also true of the 'ABTestControl') at this time or 
    /// whether the reference is to the 'FENMEROSchema' which is the container for all
    /// of the catalog level metadata as well as the PK inputs.
    /// </summary>
    internal enum SQLConnectionTypes
    {
        /// <summary>
        /// Selects which database connection a request goes to. Window groups and related
        /// application data use ParadigmPlus, not FENMEROSchema.
        /// </summary>
        ParadigmPlus,
        Centerpoint,
        FENMEROSchema,
        Scheduler,
        Inventory
    }

    /// <summary>
    /// Specifies the table from which NFRC Ratings data should be retrieved.
    /// </summary>
    internal enum NFRCRatingsTableTypes
    {
        /// <summary>
        /// Get NFRC ratings data from the table in use by the system.
        /// </summary>
        NFRCRatings,
        /// <summary>
        /// Get NFRC ratings data from the staging table.
        /// </summary>
        NFRCRatingsStaging,
        /// <summary>
        /// (NFRC ratings tables swap) Get NFRC ratings data from the release table;
        /// </summary>
        NFRCRatingsRelease,
    }

    /// <summary>
    /// Adds members that are only available inside this assembly, such as the caches, the quote and
    /// the property bag, on top of the public contract.
    /// </summary>
    internal interface IInternalDataAccess : IAppDataAccess
    {
        #region Public Interface for DataAccess

        /// <summary>
        /// Gets the quote.
        /// </summary>
        /// <value>The quote.</value>
        clsQuotation Quote { get; }

        /// <summary>
        /// Gets a dictionary for use or by different methods to store information
        /// </summary>
        /// <value></value>
        Hashtable PropertyBag { get; }

        /// <summary>
        /// Indicates whether or not the instance of <see cref="WeltaRia.Data.Remoting.RemoteDataAccess"/> is running in remote mode or not.
        /// </summary>
        /// <value><c>true</c> if in remote mode; otherwise, <c>false</c>.</value>
        bool RemoteMode { get; }

        bool NoPkDLLs { get; }

        DataProviderType? LocalDataProviderType { get; }

        bool EnableTranslator { get; }

        Translator Translator { get; }

        /// <summary>
        /// Gets the cache object for the <see cref="DataAccess"/> object.  Cache those things that can be cached to avoid additional accesses to the database.
        /// </summary>
        FENMEROObjectCache Cache { get; }

        /// <summary>
        /// Gets the cache settings.
        /// </summary>
        /// <value>The cache settings as an <see cref="DataAccessCacheTimeToLiveSettings"/> object.</value>
        DataAccessCacheTimeToLiveSettings CacheSettings { get; }
				
        /// <summary>
        /// Gets the client ID.
        /// </summary>
        /// <value>The client ID as a <see cref="Guid"/>.</value>
        Guid ClientID { get; }

        /// <summary>
        ///Returns the <see cref="PKDataMethods"/> used for this data access instance.
        /// </summary>
        /// <value>A <see cref="PKDataMethods"/> value.</value>
        PKDataMethods PKDataMethod { get; }
				
        string BusinessSegmentCode { get; }

        /// <summary>
        /// Gets the product group helper object.
        /// </summary>
        /// <value>The product group helper object.</value>
        clsProductGroupsHelper ProductGroupHelper { get; }

        /// <summary>
        /// Gets a list of product group filter types used by the product group helper.
        /// </summary>
        /// <value>A collection of <see cref="LinkedObjectsForProductGroupsFlags"/> values.</value>
        LinkedObjectsForProductGroupsFlags UsedProductGroupObjectFilterTypes { get; }

        CentralizedProductFilterRuleSet CPFRs { get; }

        /// <summary>
        /// Gets the typed PKData cache object.  If a PKData cache object is not available, this returns <c>null</c>.
        /// </summary>
        /// <value>The typed PKData cache object. <c>null</c> otherwise.</value>
        PKDataCache PKDataCacheTyped { get; }

        /// <summary>
        /// Gets the library object.
        /// </summary>
        /// <value>The library object.</value>
        MIREVELLibrary LibraryObject { get; set; }

        /// <summary>
        /// This property and GetAvailableDiscounts on the public interface both expose a
        /// DiscountInfoList of available discounts.
        /// </summary>
        DiscountInfoList AvailableDiscounts { get; }
        PromotionList AvailablePromotions { get; }

        WarrantyList WarrantiesAvailable { get; }

        DimensionList GetWindowGroupDimensions(int WGID);
        List<QuestionExtraField> GetExtraFields();

        #endregion
    }
}
