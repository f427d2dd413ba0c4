using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.IO;
using System.Globalization;
using System.Linq;
using ZALDETIA;
using WeltaRia;
using WeltaRia.BillOfMaterials;
using WeltaRia.DoorModels;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.User;

namespace WeltaRia.Data
{
    /// <summary>
    /// Implementations are both cloneable and disposable. Callers that create an instance own it
    /// and must dispose it. Clone returns object, so the result needs a cast back to IDataAccess.
    /// </summary>
    public interface IDataAccess : ICloneable, IDisposable
    {
        /// <summary>
        /// Client the data is loaded for. Read-only, so it cannot be switched on an existing
        /// instance.
        /// </summary>
        ClientInfo SourceClient { get; }

        /// <summary>
        /// Write-only. A cache built elsewhere is handed in, and it cannot be read back through
        /// this interface.
        /// </summary>
        Object PKDataCache { set; }

        /// <summary>
        /// Flag marking that a PK cache build is in progress. Callers set and clear it around that
        /// build.
        /// </summary>
        bool CreatingPKCache { get; set; }

    /// <summary>
    /// Read-only context for web configurator requests.
    /// </summary>
    WebConfiguratorContext WebContext { get; }

    /// <summary>
    /// Builds a tree for current WSID
    /// </summary>
    /// <returns>Tree view tree</returns>
    System.Collections.ArrayList BuildProductTree(int TokenID);

    /// <summary>
    /// Builds a tree starting at the requested WSID.  This function is used by 
    /// the SunRoom configurator to build a tree from a particular starting point.
    /// </summary>
    /// <param name="WSID">ID of window set to use as the tree top.</param>
    /// <returns>Tree view tree</returns>	
    System.Collections.ArrayList BuildProductTree(int WSID, int TokenID);

    /// <summary>
    /// Call to build a tree for the current windowSet, and specify
    /// whether to add the windowsets in the tree in as well.
    /// </summary>
    /// <param name="LoadWindowsetsIntoTree"></param>
    /// <returns></returns>
    System.Collections.ArrayList BuildProductTree(Boolean LoadWindowsetsIntoTree, int TokenID);

    /// <summary>
    /// Builds a tree starting at the requested WSID where you can specify whether to
    /// add the windowsets into the tree as well.  This function is used by 
    /// the SunRoom configurator to build a tree from a particular starting point.
    /// </summary>
    /// <param name="WSID">ID of window set to use as the tree top.
    /// <param name="LoadWindowsetsIntoTree">Whether to include the windowsets 
    /// in the tree or not.</param>
    /// </param> 
    /// <returns>Tree view tree</returns>	
    System.Collections.ArrayList BuildProductTree(int WSID, Boolean LoadWindowsetsIntoTree, int TokenID);

    /// <summary>
    /// Widest BuildProductTree overload. It adds the custom location and the Opp flag to the WSID
    /// and windowset options, and the narrower overloads cover subsets of these inputs.
    /// </summary>
    System.Collections.ArrayList 
        BuildProductTree(int WSID, Boolean LoadWindowsetsIntoTree, 
			             CustomLocation location, Boolean Opp, int TokenID);

    /// <summary>
    /// Given an initial set of criteria on series, product types, etc., returns a filtered list of windowset IDs
    /// (identifying groups of primative window families) that could be considered for the product tree based on those criteria.
    /// This function in essence simulates a 'partially completed' configuration, based on the
    /// categorization assigned to the three question template levels (along with shape and series assignments)
    /// that can be easily determined by a lookup into WBC_TEMPLATE_INFO.
    /// This overall list is equal to or a superset (that may sometimes return more results than intended due to
    /// other limitations not factored into these calculations)
    /// of the windowsets that the full
    /// tree builders in this package 'BuildProductTree' will return given those same parameters.  
    /// It is 'unfiltered' in the sense that there is no knowledge of actual
    /// attribute selections made by the user (these product specific limitations are loaded after the tree is
    /// generated and thus should not be considered here).
    /// </summary>
    /// <returns>A list of tree item IDs for windowsets that apply given the criteria used as 
    /// function inputs.</returns>
    List<int> GetWindowSetIDsForTemplateInfo(
            List<ProductTypes> ProductTypes, 
            List<WindowTypes> Shapes, 
            List<ProductConfigurations> ProductConfigurations,
            List<ProductTypes> BaseProductTypes, 
            List<int>  Series);

    /// <summary>
    /// Given an initial set of pk attribute criteria (from a Product Type tree attribute), returns a filtered list of windowset IDs
    /// (identifying groups of primative window families) that could be considered for the product tree based on those criteria.
    /// This overall list is equal to or a superset (that may sometimes return more results than intended due to
    /// other limitations not factored into these calculations)
    /// of the windowsets that the full
    /// tree builders in this package 'BuildProductTree' will return given those same parameters.
    /// </summary>
    /// <returns>A list of tree item IDs for windowsets that apply given the criteria used as
    /// function inputs.</returns>
    List<int> GetWindowSetIDsForPKAttributeRecords(HashSet<WBCProductTypeToPKAttributeRecord> pkAttributes);

        /// <summary> 
		/// Returns a Hashtable of <name==>clsProductGroup> (string==>ZALDETIA.CommonLibrary.ProductGroups.clsProductGroup)
		/// </summary>
		Hashtable	ProductGroups	{ get;  }

        
        /// <summary> 
		/// Returns a readonly Dictionary of <name==>clsProductGroup> (string==>ZALDETIA.CommonLibrary.ProductGroups.clsProductGroup)
		/// </summary>
		 IDictionary<string,clsProductGroup>	ProductGroupsByName	{ get;  }

        /// <summary>
        /// Returns the name of the specified brand name
        /// </summary>
        /// <remarks>This method is deprecated. Provide alternative documentation to avoid using display names in scripts since the 
        /// brand display name and ID can be different between environments. This method is still being used by some scripts
        /// to determine the brand's display name. Use the access methods found on <see cref="ZALDETIA.CommonLibrary.ParadigmPlusAppConfig"/> instead.</remarks>
        [Obsolete("Avoid using brand display names from PK scripts since the brand display name and ID values can differ between environments. If needed, access the brand's display name through the Brands property on the ParadigmPlusAppConfig object instead.")]
        string GetBrandDisplayName(int BrandID);

        /// <summary>
        /// Returns the brand identified by the branch ID
        /// </summary>
        /// <remarks>This method is deprecated. The intent was for scripts to determine which brand was selected in the configurator by performing a 
        /// lookup that would require the brand ID value. This prevented having to hard code a brandname to look up. However it is easy to use the brand
        /// name instead (usually passed in as a project variable). Alternative, you can use the functions found on <see cref="ZALDETIA.CommonLibrary.ParadigmPlusAppConfig"/> instead,
        /// which will initially look up the brand by name and then by that should be used in that web request from that point forward. </remarks>
        [Obsolete("Avoid using brand details from PK scripts, since the brand ID and other property values can differ between environments. If needed, access the brand's display name through the Brands property on the ParadigmPlusAppConfig object instead.")]
        Brand GetBrand(int BrandID);

        IStockUnitDataAccess StockUnitDataAccess { get; }

        /// <summary>
        /// restrictToWindowSetIDs limits the tree to the listed window sets.
        /// pruneTreeNodesWithoutWindowsets drops branches that end up with no window set under
        /// them.
        /// </summary>
        TreeNodeList BuildProductTreeList(Boolean loadWindowsetsIntoTree, int tokenID, bool pruneTreeNodesWithoutWindowsets, List<int> restrictToWindowSetIDs);
        /// <summary>
        /// Same as above, with no window set restriction.
        /// </summary>
        TreeNodeList BuildProductTreeList(Boolean loadWindowsetsIntoTree, int tokenID, bool pruneTreeNodesWithoutWindowsets);
        /// <summary>
        /// Shortest list form. Only the windowset-loading choice and the token are given.
        /// </summary>
        TreeNodeList BuildProductTreeList(Boolean loadWindowsetsIntoTree, int tokenID);

        /// <summary>
        /// Starts the list tree at the given window set instead of the current one.
        /// </summary>
        TreeNodeList BuildProductTreeList(int wsid, Boolean loadWindowsetsIntoTree, int tokenID);

        /// <summary>
        /// List counterpart of the BuildProductTree overload that takes a location and Opp.
        /// </summary>
        TreeNodeList BuildProductTreeList(int wsid,
                                            Boolean loadWindowsetsIntoTree,
                                            CustomLocation location, Boolean opp, int tokenID);

        /// <summary>
        /// Builds the tree through stacking inclusion filters instead of a starting WSID.
        /// </summary>
        TreeNodeList BuildProductTreeList(Boolean loadWindowsetsIntoTree, int tokenID, StackingInclusionFilterList filters);

        /// <summary>
        /// Same as the filter overload above, with control over pruning nodes that have no window
        /// sets.
        /// </summary>
        TreeNodeList BuildProductTreeList(Boolean loadWindowsetsIntoTree, int tokenID, StackingInclusionFilterList filters, bool pruneTreeNodesWithoutWindowsets);

        /// <summary>
        /// Maps a token ID to its node name. GetTokenNodeID is the reverse lookup by name.
        /// </summary>
        string GetTokenNodeName(int ID);

        int GetTokenNodeID(string Name);

        ZALDETIA.User.clsUser UserObject { get; } 

        /// <summary>
        /// Version number of the loaded PK data. Compare it with GetLatestPKVersionNumber to detect
        /// newer data.
        /// </summary>
        int PKVersion { get; }
        /// <summary>
        /// Effective date of the loaded data. EffectiveOrCurrentDate also exists for callers that
        /// need a date when none is set.
        /// </summary>
        DateTime EffectiveDate { get; }
        /// <summary>
        /// Date pricing is evaluated for. It is kept separate from EffectiveDate and MarkupDate, so
        /// each can differ.
        /// </summary>
        DateTime PricingDate { get; }
        /// <summary>
        /// Date markups are evaluated for.
        /// </summary>
        DateTime MarkupDate { get; }
        /// <summary>
        /// Returns the measurement type the user is set to display
        /// </summary>
        ManufacturerMeasurementTypes UserMeasurementType { get; }
        /// <summary>
        /// Returns the measurement type the system is using. This should be used if you want
        /// to load items in a specified measurement type instead of the user's display measurement type.
        /// </summary>
        ManufacturerMeasurementTypes BackendMeasurementType { get; }
        /// <summary>
        /// Settable. Callers switch it on while running inside the SunRoom configurator.
        /// </summary>
        Boolean InSunRoomConfigurator { get; set; }

        /// <summary>
        /// True when the database is a PK vendor database rather than a regular client one.
        /// </summary>
        bool IsPKVendorDatabase { get; }

        /// <summary>
        /// Read-only brand flag for nomenclature brands.
        /// </summary>
        bool IsNomenclatureBrand { get; }

        /// <summary>
        /// Returns a DataSet, so results can span several tables.
        /// </summary>
        DataSet GetAllNonConfiguredItems();

		/// <summary>
		/// Returns an untyped ArrayList. Callers cast each element.
		/// </summary>
		ArrayList GetWindowSets(int TreeID);
		/// <summary>
		/// Narrows the window set lookup for the tree node to one WSID.
		/// </summary>
		ArrayList GetWindowSets(int TreeID, int WSID);
		/// <summary>
		/// Image lists for the window sets under a tree node. The overloads below add a WSID, a
		/// custom location with Opp, or stacking filters.
		/// </summary>
		WindowSetImagesList	GetWindowSetImages(int TreeID);
		WindowSetImagesList	GetWindowSetImages(int TreeID, int WSID);
		WindowSetImagesList	GetWindowSetImages(int TreeID, int WSID, CustomLocation Location, bool Opp);
        /// <summary>
        /// Filtered form used with stacking inclusion filters.
        /// </summary>
        WindowSetImagesList GetWindowSetImages(int TreeID, StackingInclusionFilterList Filters);
        /// <summary>
        /// Window IDs allowed together with the given window.
        /// </summary>
        ArrayList GetAllowedWIDs(int WID);
        /// <summary>
        /// Marked obsolete with no replacement named.
        /// </summary>
        [Obsolete]
		ArrayList FindAllFavorite();
        /// <summary>
        /// Marked obsolete with no replacement named.
        /// </summary>
        [Obsolete]
		ArrayList LoadFavorite(int ID);

		/// <summary>
		/// Filesystem paths used by the data layer. All of them are settable, so the host assigns
		/// them before any path-dependent call.
		/// </summary>
		string WorkingPath { get;set;}
		string OperatingPath { get;set;}
		string AppPath { get;set;}
		string AppMDBPath { get;set;}
		string ConfiguratorPath { get;set;}
		string AppImagesPath { get;set;}
		string ConfiguratorImagesPath { get;set;}
        string PKPath { get; set; }
        string PKMDBPath { get; set; }
		/// <summary>
		/// Read-only. The connection target is fixed for the life of the instance.
		/// </summary>
		string ConnectionString { get; }
		/// <summary>
		/// Settable private path for the app domain.
		/// </summary>
		string AppDomainPrivatePath { get; set; }
        /// <summary>
        /// Read-only name used for the PK custom setup charge.
        /// </summary>
        string PKCustomSetupChargeName { get; }
		string ConfiguratorImagesRelativePath { get; set; }
		/// <summary>
		/// Loads a product class by ID. monikeranddll names the class and the assembly it comes
		/// from, and the result is an untyped object the caller casts.
		/// </summary>
		Object GetWindowClass(int WID, string monikeranddll);
		/// <summary>
		/// useBaseClass in the overload below picks the base class instead of the one monikeranddll
		/// names.
		/// </summary>
		Object GetGrillePatternClass(int GPI, string monikeranddll);
		Object GetGrillePatternClass(int GPI, string monikeranddll, bool useBaseClass);
		/// <summary>
		/// Grille application counterpart of GetGrillePatternClass, with the same useBaseClass
		/// option.
		/// </summary>
		Object GetGrilleAppClass(int GAI,string monikeranddll);
		Object GetGrilleAppClass(int GAI,string monikeranddll, bool useBaseClass);
		/// <summary>
		/// Window set counterpart of GetWindowClass.
		/// </summary>
		Object GetWindowSetClass(int WSID, string monikeranddll);
		/// <summary>
		/// Standard groups are keyed by Guid, unlike the int IDs used for windows and window sets.
		/// </summary>
		Object GetStandardGroup(System.Guid GroupID);
		Object GetWindowSetStandardGroup(System.Guid GroupID);
		/// <summary>
		/// Widths a window set can be built with, as an untyped list.
		/// </summary>
		ArrayList GetWindowSetNumberWide(int WindowSetID);
		String GetWindowSetName(int WindowSetID);


        /// <summary>
        /// Factory used to create product classes.
        /// </summary>
        IASIClassFactory ClassFactory { get; }

        /// <summary>
        /// Full name for the window set. GetWindowSetName gives the plain name.
        /// </summary>
        string GetWindowSetFullName(int WindowsetID);
        /// <summary>
        /// Returns the library as an untyped object.
        /// </summary>
        Object GetLibrary();
        /// <summary>
        /// All saved standard sizes for a window.
        /// </summary>
        ZALDETIAArrayList3 GetAllWindowStandards(int WID);
        /// <summary>
        /// Same as above, narrowed by series, product type, shape, base product type and
        /// configuration ID.
        /// </summary>
        ZALDETIAArrayList3 GetAllWindowStandards(int WID, int SeriesID, int ProductTypeID, int ShapeID, int BaseProductTypeID, int ProductConfigID);

        #region Not used by the configurator -- handled by the BE automatically or not relevant
        /// <summary>
        /// Add and Edit take the same arguments and both return the standard's Guid. HashValue is
        /// stored alongside the serialization.
        /// </summary>
        Guid AddWindowStandard(Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WID, int WSID, Guid GroupID);
        Guid EditWindowStandard(Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WID, int WSID, Guid GroupID);
        /// <summary>
        /// Returns the stored serialization string for the standard.
        /// </summary>
        string GetWindowStandard(Guid StandardID);
        /// <summary>
        /// Group the standard belongs to.
        /// </summary>
        Guid GetWindowStandardGroupID(Guid StandardID);
        void DeleteWindowStandard(Guid StandardID);
        void RenameWindowStandard(Guid StandardID, string Name);
        /// <summary>
        /// Window set the standard was saved under.
        /// </summary>
        int GetStandardWSID(Guid StandardID);


        /// <summary>
        /// Return a part (BE ITEM MASTER part) count indicating how many levels
        /// down a windowset has down a windowset has configuration validator and/or 
        /// other things that need to be reloaded from the server. This method is important
        /// because if a windowset is added as an include (to say a frame with or without clicking)
        /// you need to determine if that given windowset has configuration validator, urls, 
        /// backend items that need to be reloaded for the given items to be added to the right
        /// windows. 
        /// 
        /// THis function returns a count of the window set has any inclusions.  Based on the
        /// count you can decide if you want to call RefreshProductDefinitions
        /// </summary>
        /// <returns>Returns the count of how many levels down the initial window set has inclusions.</returns>
        int GetWindowSetInclusionCount(int WSID);

        /// <summary>
        /// Obsolete. GetWindowSetStandard2Class is the object-returning form.
        /// </summary>
        [Obsolete]
        string GetWindowSetStandard2(Guid StandardID);

        #endregion

		// new method specifically for standard windowsets
		Object GetWindowSetStandard2Class(Guid StandardID);
		/// <summary>
		/// Returns the standard rebuilt as an untyped object rather than a serialization string.
		/// </summary>
		Object GetWindowSetStandardClass(Guid StandardID);

		/// <summary>
		/// Guids of every standard saved for a window.
		/// </summary>
		ArrayList GetWindowStandardGUIDS(int WID);
		/// <summary>
		/// Full lists without filtering, returned untyped.
		/// </summary>
		ArrayList GetAllWindows();
		ArrayList GetAllWindowsets();
		/// <summary>
		/// Window set IDs allowed together with the given window set.
		/// </summary>
		ArrayList GetAllowedWISDs(int windowSetID);

        /// <summary>
        /// Maps window sets to retail product categories as tree nodes.
        /// </summary>
        TreeNodeList GetWindowSetsToRetailProductCategories(); 
        /// <summary>
        /// Category nodes only, without window set mapping.
        /// </summary>
        TreeNodeList GetProductCategoryNodes(); 

		/// <summary>
		/// Every quick code. GetQuickCode looks one up by its string value.
		/// </summary>
		ZALDETIA.CommonLibrary.ZALDETIAArrayList3 GetAllQuickCodes();
		/// <summary>
		/// XML form of a quick code. GetQuickCodeDrawing returns its drawing as a stream the caller
		/// disposes.
		/// </summary>
		string GetQuickCodeXML(QuickCode code);
        QuickCode GetQuickCode(string QuickCode);
        System.IO.Stream GetQuickCodeDrawing(QuickCode code);
        /// <summary>
        /// Factories for empty group and room objects, returned untyped.
        /// </summary>
        Object GetMullWindowGroupObject ();
		Object GetWindowGroup ();
		Object GetWindowGroupStandardObject();
		Object GetRoom();
		/// <summary>
		/// Window set standards for a WSID, excluding the groups listed in ExcludedGroups.
		/// </summary>
		ZALDETIA.CommonLibrary.ZALDETIAArrayList3 GetAllWindowSetStandards(int WSID, ZALDETIA.CommonLibrary.ZALDETIAArrayList ExcludedGroups);

		#region Not used by the configurator -- handled by the BE automatically or not relevant
		/// <summary>
		/// Variant 1 stores a serialization string. The Standard2 pair below stores a group Guid
		/// instead of a serialization.
		/// </summary>
		Guid AddWindowSetStandard(Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WSID, int NumberWide);
		Guid EditWindowSetStandard(Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WSID, int NumberWide);

		Guid AddWindowSetStandard2(Guid StandardID, string Name, float Height, float Width, int HashValue, int WSID, int NumberWide, Guid GroupID);
		Guid EditWindowSetStandard2(Guid StandardID, string Name, float Height, float Width, int HashValue, int WSID, int NumberWide, Guid GroupID);
		/// <summary>
		/// Serialization of a saved window set standard.
		/// </summary>
		string GetWindowSetStandard(Guid StandardID);
		void DeleteWindowSetStandard(Guid StandardID);
		void RenameWindowSetStandard(Guid StandardID, string Name);		
		/// <summary>
		/// Window set the standard belongs to.
		/// </summary>
		int GetWindowsetStandardWSID(Guid StandardID);
		/// <summary>
		/// Looked up by group Guid, not by standard Guid.
		/// </summary>
		string GetWindowsetStandardGroupName(Guid GroupID);
		/// <summary>
		/// Records an EDI window set. It carries an integration database connection string and the
		/// configurator version Guid it was built with.
		/// </summary>
		Guid AddEDIWindowset(Guid ID, string Desc, string Serialization, int WSID, string EDICode, string IntegrationDBConnectionString, string CustomerItemNumber, Guid ConfiguratorVersion);

		#endregion

		/// <summary>
		/// Mulled group class for a wrap ID.
		/// </summary>
		Object GetMullWindowGroupClass(int WrapID);

        /// <summary>
        /// Old group-based standards API. Every member up to GetWindowSetStandards is obsolete.
        /// </summary>
        [Obsolete]
		ArrayList GetAllGroups();
        [Obsolete]
        Guid AddGroup(Guid GroupID, string Name);
        [Obsolete]
        void DeleteGroup(Guid GroupID);
        [Obsolete]
		string GetStandardSerialization(Guid StandardID);
        [Obsolete]
        void DeleteStandard(Guid StandardID);
        [Obsolete]
		ZALDETIA.CommonLibrary.ZALDETIAArrayList3 GetAllStandards(Guid GroupID);
        [Obsolete]
		Guid AddStandard(Guid StandardID, string Name, float Height, float Width, string StandardSerialization, Guid GroupID);
        [Obsolete]
		System.Data.DataSet GetWindowSetStandards(int WindowSetID, int NumberWide);

		/// <summary>
		/// Applies wrap preferences. The ref overload below also reports how many preferences were
		/// used.
		/// </summary>
		void ApplyWrapPreferences(Object Wrap);

		/// <summary>
		/// Order of the grille question group.
		/// </summary>
		int GetGrilleQuestionGroupOrder();
		
		/// <summary>
		/// Applies window and grille preferences in one call. Both counters are passed by ref and
		/// updated, so callers see the counts afterwards. setPreferenceForStacking marks the
		/// stacking case.
		/// </summary>
		void ApplyWindowAndGrillePreference(object windowOrWindowGroup, ref int WindowPrefsUsed, ref int GrillePrefsUsed, bool setPreferenceForStacking = false);

        /// <summary>
        /// The overloads without ref counters skip reporting how many preferences were applied.
        /// </summary>
        void ApplyPreferences(object windowOrWindowGroup);
        void ApplyGrillePreferences(Object window);
        /// <summary>
        /// measurementType lets grille preferences apply in a unit other than the default.
        /// </summary>
        void ApplyGrillePreferences(Object window, int measurementType);
		void ApplyWrapPreferences(Object Wrap, ref int WrapPrefsUsed);
        void ApplyPreferences(Object window, ref int WindowPrefsUsed);
        void ApplyGrillePreferences(Object window, ref int GrillePrefsUsed);
        void ApplyGrillePreferences(Object window, int measurementType, ref int GrillePrefsUsed);
		/// <summary>
		/// Preferences for the listed brand IDs.
		/// </summary>
		clsPreferencesList	GetPreferences(List<int> Brands);
        /// <summary>
        /// Writes one preference answer. It is addressed by brand, group backend name, group,
        /// header, question and answer names.
        /// </summary>
        void UpdatePreference(int BrandID, string GroupBackendName, string GroupName,
                              string HeaderName, string QuestionName, string AnswerName,
                              string AnswerValue);

		/// <summary>
		/// Fills the passed combo in place.
		/// </summary>
		void FillWindowTemplateCombo(WindowTemplateCombo wtc);
        /// <summary>
        /// Loads a window set as an untyped object. checkProductFilters in the overload below
        /// controls whether product filters apply.
        /// </summary>
        Object GetWindowSet(int WSID);
        Object GetWindowSet(int WSID, bool checkProductFilters);
        /// <summary>
        /// Loads a window. The overloads can pass the owning window set and the template combo
        /// already loaded.
        /// </summary>
        Object GetWindow(int WID);
        Object GetWindow(int WID, Object windowSet);
		Object GetWindow(int WID, Object windowSet, WindowTemplateCombo templates);
		
		/// <summary>
		/// Parametric object by class name. GetParametricClass also names the assembly through
		/// monikeranddll.
		/// </summary>
		Object GetParametric(string Class);
		Object GetParametricClass(string Class, string monikeranddll);
		/// <summary>
		/// Grille engine, returned untyped.
		/// </summary>
		Object GetGrilleEngine();
		/// <summary>
		/// The overloads with WID and WSID load the pattern or app in the context of that window
		/// and window set.
		/// </summary>
		Object GetGrillePattern(int GPI);
		Object GetGrillePattern(int GPI, int WID, int WSID);
		Object GetGrilleApp(int GAI);
		Object GetGrilleApp(int GAI, int WID, int WSID);
		/// <summary>
		/// Vertical mulls for the window set at the given count wide and high. The two calls below
		/// return a single vertical or horizontal mull.
		/// </summary>
		Object GetWindowSetVMulls(int WSID,int NumberWide, int NumberHigh);
		Object GetWindowSetVMull(int WSID);
		Object GetWindowSetHMull(int WSID);

		/// <summary>
		/// Limitation values keyed by series, product type, shape, base product type and
		/// configuration.
		/// </summary>
		LimitationValueList GetLimitationValues(int SeriesID, ProductTypes PType, 
												WindowTypes Shape, ProductTypes BasePType, 
												ProductConfigurations PConf);
        /// <summary>
        /// InternalUser selects the limitation values for internal users.
        /// </summary>
        LimitationValueList GetLimitationValues(int SeriesID, ProductTypes PType,
                                        WindowTypes Shape, ProductTypes BasePType,
                                        ProductConfigurations PConf, Boolean InternalUser);
		/// <summary>
		/// Call-size answers for a window or window set, keyed by short description.
		/// </summary>
		CallWidthToCallHeightList GetWindowCallSizeAnswers(string ShortDescription);
		CallWidthToCallHeightList GetWindowsetCallSizeAnswers(string ShortDescription);

		/// <summary>
		/// Extra dimension answers for the given dimension kind. The Has method below checks for
		/// them first.
		/// </summary>
		DimensionAnswerTargetValueList GetWindowExtraDimensionCallSizeAnswers(string ShortDescription, MeasurementTypes TargetDimensionKind);
		bool HasWindowExtraDimensionCallSizeAnswers(string ShortDescription, MeasurementTypes TargetDimensionKind);

        /// <summary>
        /// Drawing offsets keyed the same way as GetLimitationValues.
        /// </summary>
        DrawingOffsetList GetDrawingOffsets(int SeriesID, ProductTypes PType,
            WindowTypes Shape, ProductTypes BasePType, ProductConfigurations PConf);

		/// <summary>
		/// Obsolete with no replacement named.
		/// </summary>
		[Obsolete]
        Object GetAllWorkStations(int type);
        /// <summary>
        /// Workstation by name.
        /// </summary>
        Object GetWorkstation(string name);
        /// <summary>
        /// The multi-level BOM overloads narrow the lookup by department and then by branch.
        /// </summary>
        Object GetWorkstationForMultiLevelBom(string WorkstationName);
        Object GetWorkstationForMultiLevelBom(string DeptName, string WorkstationName);
        Object GetWorkstationForMultiLevelBom(string BranchName, string DeptName, string WorkstationName);

        /// <summary>
        /// Every GetMachine overload is obsolete. GetMachineGroup and GetMachineAndGroup remain.
        /// </summary>
        [Obsolete]
        //for retail or no tooling
        Object GetMachine(string MachineName);
        [Obsolete]
        Object GetMachine(string WorkstationName, string MachineName);
        [Obsolete]
        Object GetMachine(string DeptName, string WorkstationName, string MachineName);
        [Obsolete]
        Object GetMachine(string BranchName, string DeptName, string WorkstationName, string MachineName);


        /// <summary>
        /// Machine group by name.
        /// </summary>
        Object GetMachineGroup(string GroupName);

        /// <summary>
        /// Machine looked up within its group.
        /// </summary>
        Object GetMachineAndGroup(string MachineName, string MachineGroupName);

        /// <summary>Determines whether a deferred conversion task that has been requested
        /// by a script has finished yet. To run a deferred conversion, you should have
        /// your script submit a task to the deferred conversion queue. Once the task has
        /// been put in the queue, this method can be used to determine when the task
        /// has finished and it is safe to continue operation of your script.</summary>
        /// <param name="deferredConversion">The deferred conversion object to check for completion status.</param>
        /// <returns>A boolean value indicating whether the task has been completed.</returns>
        /// <remarks>You should not expect to run a deferred conversion synchronously within
        /// your script and call this method from the same code block. Instead, have your
        /// script submit the task to the deferred conversion queue and immediately return
        /// by calling Redirect() with the PKEVENTS_THROW_DEFERRED_CONVERSION flag. Then
        /// this method should be called from an event called from the configurator. For
        /// instance, you could call a function that calls this method in order to determine
        /// whether the deferred conversion task has finished, and then if so then
        /// Redirect back to the parent window or product.
        /// <para/>
        /// To submit a task to the queue, see the constructors found on the
        /// <see cref="ZALDETIA.CommonLibrary.DeferredConversion"> class</see>. For instance, to
        /// submit a task for a given window use:
        /// <code>string filePath = "{paradigmapp}/Source/Template Scripts/Submenus/...";
        /// object[] callParameters = new object[1] { window };
        /// DeferredConversion deferredConversion =
        ///             new DeferredConversion(filePath, callParameters);</code>
        /// It is important that you pass the ParadigmApp value into the filePath variable.
        /// You can provide a fully qualified path to the script as shown in the above code
        /// or you can use relative paths like this:
        /// <code>filePath = "./Submenus/...";</code>
        /// However you decide to specify the path, it is best to do so relative to the
        /// code that will run this method and in the case shown above be on the same
        /// machine as the deferred conversion queue is processing on. This way your set up
        /// will fail quickly if there is a small difference in the machines used for
        /// processing web requests and those used for the deferred conversion queue.
        /// If you need to pass variables to a deferred conversion task, you can pass
        /// in a list of parameters to this task. As demonstrated, the object parameter
        /// array can be used. However it is important to remember that all these parameter
        /// objects will be serialized and deserialized. This operation will preserve values
        /// by refrerence. For instance, if two parameters passed into the above task
        /// call point to the same underlying window configuration object, they will both
        /// still reference the same object instance once run through the serialization
        /// process, and any changes made to one will be seen in the other.</remarks>
        bool HasDeferredConversionCompleted(DeferredConversion deferredConversion);

        /// <summary>
        /// Gets the branch GUID and name. Not dynamically defined, so will only return constant GUID and name.
        /// </summary>
        /// <param name="WorkStationID">Doesn't actually take in WorkStationID, but name needs to remain compatible with other functions
        /// that must use WorkStationID to reference this constant branch definition</param>
        [Obsolete("GetWorkStationBranch queries tables that existed in the original CalnoVio schema but no longer exist in the combined FENMERO schema. You should use GetWorkstationBranchV2.")]
        Guid GetWorkStationBranch(int WorkStationID);

        /// <summary>
        /// Gets the branch GUID and name. Not dynamically defined, so will only return constant GUID and name.
        /// </summary>
        /// <param name="WorkStationID">Doesn't actually take in WorkStationID</param>
        object GetWorkStationBranchV2(int WorkStationID);


        /// <summary>
        /// Standard groups for a window. The next call returns them for a window set.
        /// </summary>
        ArrayList GetStandardGroups(int WindowID);
        ArrayList GetWindowSetStandardGroups(int WindowsetID);
        /// <summary>
        /// Global system setting returned as a float.
        /// </summary>
        float GetGlobalSystemSetting(string Name);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingNonDim(string PriceCode, string PriceGroup);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook);

        /// <summary>
        /// PKLookup Non-Dim Pricing
        /// </summary>
        /// <param name="PriceCode">Parameter name used to find the price of this object</param>
        /// <param name="PriceGroup">Group of the parameter for looking up pricing</param>
        /// <param name="priceBook">Price book to use for the lookup, specify 0 to use the window's currently selected price book</param>
        /// <param name="bizSegment">Business segment to use for the lookup, configuration when the user configured the unit</param>
        /// <returns>Price of the given parameter setup in FENMERO</returns>
        /// <remarks>
        /// All overloads of this function handle both API and QA as data sources, based on clients configuration.<br/>
        /// </remarks>
        float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, int priceBook);

        /// <summary>
        /// PKLookup Dim Pricing
        /// </summary>
        /// <param name="PriceCode">Parameter name used to find the price of this object</param>
        /// <param name="PriceGroup">Group of the parameter for looking up pricing</param>
        /// <param name="Width">Lookup width of the object to find the price of</param>
        /// <param name="Height">Lookup height of the object to find the price of</param>
        /// <param name="ReturnCode">Parameter updated by the lookup to return any lookup code information that occurs within the lookup</param>
        /// <param name="priceBook">Price book to use for the lookup, specify 0 to use the window's currently selected price book</param>
        /// <param name="bizSegment">Business segment to use for the lookup, configuration when the user configured the unit</param>
        /// <returns>Price of the given parameter setup in FENMERO</returns>
        /// <remarks>
        /// All overloads of this function handle both API and QA as data sources, based on clients configuration.<br/>
        /// </remarks>
        float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);

        /// <summary>
        /// PKLookup Dim Pricing
        /// </summary>
        /// <param name="PriceCode">Parameter name used to find the price of this object</param>
        /// <param name="PriceGroup">Group of the parameter for looking up pricing</param>
        /// <param name="Width">Lookup width of the object to find the price of</param>
        /// <param name="Height">Lookup height of the object to find the price of</param>
        /// <param name="ReturnCode">Parameter updated by the lookup to return any lookup code information that occurs within the lookup</param>
        /// <param name="roundFirst">Flag on whether to round first before pricing lookup. Use Escutcheon</param>
        /// <param name="priceBook">Price book to use for the lookup, specify 0 to use the window's currently selected price book</param>
        /// <param name="bizSegment">Business segment to use for the lookup, configuration when the user configured the unit</param>
        /// <returns>Price of the given parameter setup in FENMERO</returns>
        /// <remarks>
        /// All overloads of this function handle both API and QA as data sources, based on clients configuration.<br/>
        /// </remarks>
        float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, int priceBook);

        /// <summary>
        /// PKLookup Dim Pricing
        /// </summary>
        /// <param name="PriceCode">Parameter name used to find the price of this object</param>
        /// <param name="PriceGroup">Group of the parameter for looking up pricing</param>
        /// <param name="Width">Lookup width of the object to find the price of</param>
        /// <param name="Height">Lookup height of the object to find the price of</param>
        /// <param name="ReturnCode">Parameter updated by the lookup to return any lookup code information that occurs within the lookup</param>
        /// <param name="priceBook">Price book to use for the lookup, specify 0 to use the window's currently selected price book</param>
        /// <param name="bizSegment">Business segment to use for the lookup, configuration when the user configured the unit</param>
        /// <returns>Price of the given parameter setup in FENMERO</returns>
        /// <remarks>
        /// All overloads of this function handle both API and QA as data sources, based on clients configuration.<br/>
        /// </remarks>
        float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);

        /// <summary>
        /// PKLookup Dim Pricing
        /// </summary>
        /// <param name="PriceCode">Parameter name used to find the price of this object</param>
        /// <param name="PriceGroup">Group of the parameter for looking up pricing</param>
        /// <param name="Width">Lookup width of the object to find the price of</param>
        /// <param name="Height">Lookup height of the object to find the price of</param>
        /// <param name="ReturnCode">Parameter updated by the lookup to return any lookup code information that occurs within the lookup</param>
        /// <param name="roundFirst">Flag on whether to round first before pricing lookup. Use Escutcheon</param>
        /// <param name="priceBook">Price book to use for the lookup, specify 0 to use the window's currently selected price book</param>
        /// <param name="bizSegment">Business segment to use for the lookup, configuration when the user configured the unit</param>
        /// <returns>Price of the given parameter setup in FENMERO</returns>
        /// <remarks>
        /// All overloads of this function handle both API and QA as data sources, based on clients configuration.<br/>
        /// </remarks>
        float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, [System.Runtime.InteropServices.Optional] ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttr(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttr(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttr(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttr(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment, bool IsMessageNeedToTranslate);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttr(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttr(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttr(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttr(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment, bool IsMessageNeedToTranslate);

        /// <summary>
        /// Unlike the LookupDimAttr overloads, ReturnCode is passed by value here. Callers cannot
        /// read a result code back through this argument unless PricingReturnCodes is a reference
        /// type.
        /// </summary>
        string LookupLimitationDimAttr(string TableName, string GroupID, float Width, float Height, PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Same as the overload above, with a flag for whether the returned message is translated.
        /// ReturnCode is again passed by value.
        /// </summary>
        string LookupLimitationDimAttr(string TableName, string GroupID, float Width, float Height, PricingReturnCodes ReturnCode, RoundFirst roundFirst, bool IsMessageNeedToTranslate);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook);

        /// <summary>
        /// PKLookup Dim Pricing
        /// </summary>
        /// <param name="PriceCode">Parameter name used to find the price of this object</param>
        /// <param name="PriceGroup">Group of the parameter for looking up pricing</param>
        /// <param name="Attr1">Attribute level 1</param>
        /// <param name="Attr2">Atribbute level 2</param>
        /// <param name="priceBook">Price book to use for the lookup, specify 0 to use the window's currently selected price book</param>
        /// <param name="bizSegment">Business segment to use for the lookup, configuration when the user configured the unit</param>
        /// <returns>Price of the given parameter setup in FENMERO</returns>
        /// <remarks>
        /// All overloads of this function handle both API and QA as data sources, based on clients configuration.<br/>
        /// </remarks>
        float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupAttribute(string Attr1, string Attr2, string Attr3, string Group);

        /// <summary>
        /// Provides a tabular set of data for the given QA filtering table. This data is read-only and any manipulation does not carry back
        /// to the database.
        /// </summary>
        [Obsolete("Use LookupQAFilteringTable to get the table data in rows instead of columns")]
        List<List<string>> LookupFilteringTable(int GroupID);

        /// <summary> Provides a tabular set of data for the given QA filtering table. This data is read-only and any manipulation does not carry back
        /// to the database. </summary>
        /// <remarks>
        /// The result string[][] will be an array of the rows in the filter table, each with an array of the string values
        /// for that given row.
        /// Example: <c> [[row1col1,row1col2,row1col3],[row2col1,row2col2,row2col3]] </c>
        /// </remarks>
        String[][] LookupQAFilteringTable(int GroupID);

        /// <summary>
        /// Get a list of all the attribute records known to PK for the given attribute group. If this attribute group contains Attr3, it will still only
        /// populate Attr1 and Attr2 and will provide other information as well. Makes a best effort to avoid multiple round trips to the database.
        /// </summary>
        /// <remarks>Note this method relies on reflection based auto load mechanism and should limit the
        /// properties to be lazy</remarks>
        IReadOnlyList<FullAttributeRecord> GetAttributeRecords(Int32 groupId);

        /// <summary>
        /// Attribute records whose Attr1 matches, within the group.
        /// </summary>
        IReadOnlyList<FullAttributeRecord> LookupAttributesByAttr1(Int32 groupId, string attr1);

        /// <summary>
        /// Get a list of all of the group IDs for which the current ClientID is part of the client grouping
        /// Note that this method relies on a SQL stored procedure for loading the client groupings
        /// and should not be considered to work in a migration tool setting that uses a different
        /// db connection for every statement against the user's database.
        /// </summary>
        HashSet<Int32> GetClientGroupingIds();

        /// <summary>
        /// - Get the right Attr3 for the Attr1 & Att2 for Price group ID passed in.
        /// - If no record is found looking for the Attr1 &  Attr2 then null is returned.
        ///  null means the lookup found no valid records in a table.
        /// - If a record is found then depending on the value passed to Handle Multiple Matches.
        /// </summary>
	    /// <returns></returns>
        IDictionary<string, string> LookupAttributesByAttr1And2(string Attr1, string Attr2, int GroupID);

        /// <summary>
        /// Get a neutral non-dynamic model (<see cref="AttributesTableFormat"/>) class
        /// that summarizes the attribute group for normalized UI presentation (i.e House1ProfileParameter).
        /// This can include all attribute records for groups of price code type "Attribute" (1D attribute parameters
        /// like steel, laminate, clad, etc. To get the complete dataset, subsequent lookups using <see cref="GetAttributeRecords"/>
        /// will have to be made.
        /// </summary>
        AttributesTableFormat GetAttributeTableFormat(AttributesTableType attributesTableType, Int32 groupId);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height,
            ref PricingReturnCodes ReturnCode);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup with a RoundingMode of
        /// BEST_FIT. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height,
            ref PricingReturnCodes ReturnCode, int priceBook);

        /// <summary>
        /// PKLookup Dim Pricing
        /// </summary>
        /// <param name="PriceCode">Parameter name used to find the price of this object</param>
        /// <param name="PriceGroup">Group of the parameter for looking up pricing</param>
        /// <param name="Width">Lookup width of the object to find the price of</param>
        /// <param name="Height">Lookup height of the object to find the price of</param>
        /// <param name="ReturnCode">Parameter updated by the lookup to return any lookup code information that occurs within the lookup</param>
        /// <param name="priceBook">Price book to use for the lookup, specify 0 to use the window's currently selected price book</param>
        /// <param name="bizSegment">Business segment to use for the lookup, configuration when the user configured the unit</param>
        /// <returns>Price of the given parameter setup in FENMERO</returns>
        /// <remarks>
        /// All overloads of this function handle both API and QA as data sources, based on clients configuration.<br/>
        /// </remarks>
        float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height,
                                ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup with a RoundingMode of
        /// BEST_FIT. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height,
            ref PricingReturnCodes ReturnCode);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup with a RoundingMode of
        /// BEST_FIT. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height,
            ref PricingReturnCodes ReturnCode, int priceBook);

        /// <summary>
        /// PKLookup Dim Pricing
        /// </summary>
        /// <param name="PriceCode">Parameter name used to find the price of this object</param>
        /// <param name="PriceGroup">Group of the parameter for looking up pricing</param>
        /// <param name="Width">Lookup width of the object to find the price of</param>
        /// <param name="Height">Lookup height of the object to find the price of</param>
        /// <param name="ReturnCode">Parameter updated by the lookup to return any lookup code information that occurs within the lookup</param>
        /// <param name="priceBook">Price book to use for the lookup, specify 0 to use the window's currently selected price book</param>
        /// <param name="bizSegment">Business segment to use for the lookup, configuration when the user configured the unit</param>
        /// <returns>Price of the given parameter setup in FENMERO</returns>
        /// <remarks>
        /// All overloads of this function handle both API and QA as data sources, based on clients configuration.<br/>
        /// </remarks>
        float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height,
                                ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);


        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup with a RoundingMode of
        /// BEST_FIT. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttrBestFit(string Code, string Group, float Width, float Height,
            ref PricingReturnCodes ReturnCode);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup with a RoundingMode of
        /// BEST_FIT. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttrBestFit(string Code, string Group, float Width, float Height,
            ref PricingReturnCodes ReturnCode, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup with a RoundingMode of
        /// BEST_FIT. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttrBestFit(string Code, string Group, string Width, string Height,
            ref PricingReturnCodes ReturnCode);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformDimensionLookup with a RoundingMode of
        /// BEST_FIT. See the comments in
        /// PerformDimensionLookup for more information.
        /// </summary>
        string LookupDimAttrBestFit(string Code, string Group, string Width, string Height,
            ref PricingReturnCodes ReturnCode, string bizSegment);

        /// <summary>
        /// NOTE: You should not call this method to perform price lookups and replace calculations based on prices with formulas and table
        /// lookups. Instead, you should replace all uses of this method with calls to PerformPriceLookup with a RoundingMode of
        /// INTERPOLATION. See the comments in
        /// PerformPriceLookup for more information.
        /// </summary>
        float LookupPricingDimInterpolation(string PriceCode, Int32 PriceGroup, float Width, float Height, int priceBook, EdgeInterpolation edgeInterpolation);

        /// <summary>
        /// PKLookup Dim Pricing
        /// </summary>
        /// <param name="PriceCode">Parameter name used to find the price of this object</param>
        /// <param name="PriceGroup">Group of the parameter for looking up pricing</param>
        /// <param name="Width">Lookup width of the object to find the price of</param>
        /// <param name="Height">Lookup height of the object to find the price of</param>
        /// <param name="priceBook">Price book to use for the lookup, specify 0 to use the window's currently selected price book</param>
        /// <param name="bizSegment">Business segment to use for the lookup, configuration when the user configured the unit</param>
        /// <returns>Price of the given parameter setup in FENMERO</returns>
        /// <remarks>
        /// All overloads of this function handle both API and QA as data sources, based on clients configuration.<br/>
        /// </remarks>
        float LookupPricingDimInterpolation(string PriceCode, Int32 PriceGroup, float Width, float Height, int priceBook, string bizSegment, EdgeInterpolation edgeInterpolation);

        /// <summary>
        /// Every price book, as a typed list.
        /// </summary>
        PKPriceBookList GetAllPriceBooks();


        /// <summary>
        /// Base lead time. GetLeadTimeCodeValue maps a code to its value.
        /// </summary>
        int GetBaseLeadTime();
        
        //Fills an arraylist with window set include objects
        ArrayList GetIncludes(int WSID);

        /// <summary>
        /// Inclusions found through stacking filters, as window set IDs.
        /// </summary>
        List<Int32> GetIncludes(StackingInclusionFilterList Filters);

		/// <summary>
		/// Common class and common object, both untyped.
		/// </summary>
		Object GetCommonClass();
		Object GetCommonObject();
		/// <summary>
		/// Mulled group for a wrap in the context of a window and window set.
		/// </summary>
		Object GetMullWindowGroup(int WrapID, int WID, int WSID);

        #region Not supported in the configurator -- ignore
		/// <summary>
		/// Highest PK version number stored. Compare it with PKVersion.
		/// </summary>
		int GetLatestPKVersionNumber();
		#endregion

        #region Leadtime Codes
        /// <summary>
        /// Value for a lead time code.
        /// </summary>
        int GetLeadTimeCodeValue(string LeadTimeCode);
        #endregion

		/// <summary>
		/// Writes a message to the audit record.
		/// </summary>
		void AddAuditRecord(string Message);
        /// <summary>
        /// Settable debug flag.
        /// </summary>
        Boolean DebugMode { get; set; }
		#region Item Master functions.
        #region Item Master Group functions
        //Gets the lead time of an item master part.
        double GetItemMasterPartLeadTime(string Code);

        //Gets the on hand quantity from the item master.
        double GetItemMasterPartQtyOnHand(string Code);

        //Gets the on hand quantity from the item master. Uses the specified workgroup code.
        double GetItemMasterPartQtyOnHand(string Code, string LocationCode);

        /// <summary>
        /// This method looks up the next available size for a profile. For example, the profile
        /// size group could be 'Hinge Mullion ALL EX' and the part description base
        /// could be 'Hinge Mullion EX', therefore the parts in the hinge mullion ex
        /// group will have descriptions like, 'Hinge Mullion EX x1 4.00", 
        /// 'Hinge Mullion EX x1 5.00", etc. Thus the the starting size can be a number
        /// that represents the size that is needed for a certain height. If height is
        /// 4, in this case Hinge Mullion EX x1 4.00" the starting size before 
        /// calling the method should be 4. If this method does not find a part
        /// with the exact size, 4.00 it will return part with the next available size.
        /// If none are found then 0 will be returned. If it does return a part
        /// then the part attribute are loaded into the current profile.
        ///       
        /// </summary>
        /// <param name="GroupName"> The group name of the profile parts
        /// in Item Master. Must have at least two char in the first four
        /// characters</param>
        /// <param name="StartingSize"> The minimum size needed for a profile.</param> 
        string GetItemMasterPartNextSize(string GroupName, double StartingSize);
        /* This method looks up the next available size for a profile. For example, the profile
        * size group could be 'Hinge Mullion ALL EX' and the part description base
        * could be 'Hinge Mullion EX', therefore the parts in the hinge mullion ex
        * group will have descriptions like, 'Hinge Mullion EX x1 4.00", 
        * 'Hinge Mullion EX x1 5.00", etc. Thus the the starting size can be a number
        * that represents the size that is needed for a certain height. If height is
        * 4, in this case Hinge Mullion EX x1 4.00" the starting size before 
        * calling the method should be 4. If this method does not find a part
        * with the exact size, 4.00 it will return part with the next available size.
        * If none are found then 0 will be returned. If it does return a part
        * then the part attribute are loaded into the current profile.
        *       
        * @param GroupName The group name of the profile parts
        * in Item Master. Must have at least two char in the first four
        * characters
        * @param StartingSize The minimum size needed for a profile.
        * @return The size of the part that was loaded into the current
        * profile. If no part was found in the range of sizes within the
        * group, 0 is returned.*/
        string GetItemMasterPartNextSize(string GroupName, double StartingSize, string LocationCode);

        //Gets the weight of an Item Master part. This function applies to frame, glass, grid, parts, and profiles
        double GetItemMasterPartWeight(string Code);
        //Gets the cost of an item master part. This function is useful when dealing with frame, glass, grid, parts, and profiles
        double GetItemMasterPartCost(string Code);
        /*Gets the description of an item master part. This function is useful when dealing with frame, glass, grid, parts, and profiles.
        If the command options display webitem notes attribute is true, the web item note that is associated with the item master part is returned.
        If it is false, the windows or window set attribute web item note is returned. If there is no web item note associated with the item master part
        then the windows web item note is returned. If the web item note for the windows is blank then the description is returned.*/
        string GetItemMasterPartDescription(string Code);
        /*A top level function to get the volume of a single part*/
        double GetItemMasterPartVolume(string Code);

        // Gets the protection field of an itemmaster
        string GetItemMasterAdditionalField1(string Code);

        // Gets the paint field of an itemmaster
        string GetItemMasterAdditionalField2(string Code);

        /// <summary>
        /// Whether the part is a special-order item.
        /// </summary>
        bool GetItemMasterSpecialOrder(string Code);
        #endregion
        #endregion

		/// <summary>
		/// Get a list of custom inclusions for the windowset coming in. Must pass in the location object
		/// and the WSID.
		/// </summary>
		/// <param name="windowSetID">Windowset custom are to load into product tree.</param>
		/// <param name="location">Location object to look-up custom types for.</param>
		/// <returns></returns>
        ArrayList GetCustomInclusions(int windowSetID, CustomLocation location);

        /// <summary>
        /// Given the method code, this method returns an ArrayList containing all Steps
        /// belonging to that method as MethodStep objects.
        /// </summary>
        /// <param name="RouteCode"></param>
        /// <returns></returns>
        ArrayList GetRouting(string RouteCode);

        #region Architectural

        /// <summary>
        /// Architectural results for a window set at the given width and height.
        /// </summary>
        ResultList GetResults(int WSID, float Width, float Height);

        #endregion
 
        #region Stained Glass Methods 

        #region Tree/Picture Methods

        //This function loads all the backers in Images.mdb so that the list can be
        //presented to the user in the splat tree. It uses a SimpleFileEntry
        //object in order to hide the file system of the images.mdb from the user.
        ArrayList GetSGBackerList();


        //This function loads all of the cluster shape types from Images.mdb.
        ArrayList GetSGClusterTypes();


        //This function loads all the cluster types in Images.mdb in a given cluster
        //type so that the list can be presented to the user in the splat tree. 
        //It uses a	SimpleFileEntry object in order to hide the file system of the 
        //images.mdb from the user.
        ArrayList GetSGClusterList(string sClusterType);


        //This function loads all the cluster types in Images.mdb in a given cluster
        //type so that the list can be presented to the user in the splat tree. 
        //It uses a	SimpleFileEntry object in order to hide the file system of the 
        //images.mdb from the user.
        ArrayList GetStainedGlassList();


        //This function loads all the bevel width types in Images.mdb in a given 
        //type so that the list can be presented to the user in the splat tree. 
        //It uses a	SimpleFileEntry object in order to hide the file system of the 
        //images.mdb from the user.
        ArrayList GetSGBevelWidthList();
					

        //This function loads all the spacer types in Images.mdb in a given spacer
        //type so that the list can be presented to the user in the splat tree. 
        //It uses a	SimpleFileEntry object in order to hide the file system of the 
        //images.mdb from theuser.
        ArrayList GetSGSpacerList(string sSpacerType, string sSpacerWidth, 
                                      float fSpacerMaxThickness);

	
				    
        //This function loads all the box types in Images.mdb in a given box
        //type so that the list can be presented to the user in the splat tree. 
        //It uses a	SimpleFileEntry object in order to hide the file system of the 
        //images.mdb from theuser.

        ArrayList GetSGBoxList(string sBoxType, string sBoxWidth);    
    

	    //This function loads all the Camimg type in Images.mdb in a given cluster
	    //type so that the list can be presented to the user in the splat tree. 
	    //It uses a	SimpleFileEntry object in order to hide the file system of the 
	    //images.mdb from the user.
        ArrayList GetSGCamingList(string sMaterial);

	    //This function loads all the Camimg widths in Images.mdb in a given cluster
	    //type so that the list can be presented to the user in the splat tree. 
	    //It uses a	SimpleFileEntry object in order to hide the file system of the 
	    //images.mdb from theuser.
        ArrayList GetSGCamingWidths();

	    //This function loads all the SGGrooveTypes in Images.mdb in a given cluster
	    //type so that the list can be presented to the user in the splat tree. 
	    //It uses a	SimpleFileEntry object in order to hide the file system of the 
	    //images.mdb from the user.
        ArrayList GetSGGrooveTypeList();

	
	    //This function loads all the SGGrooveTypes in Images.mdb in a given cluster
	    //type so that the list can be presented to the user in the splat tree. 
	    //It uses a	SimpleFileEntry object in order to hide the file system of the 
	    //images.mdb from the user.
        ArrayList GetSGMetalMaterialList();

        #endregion

        //Get the dimensions that have been caluclated in Stained Glass
        double GetSGDimension(ref string type);

        //Set Dimension. Use this mehtod if a user picks values from the combo boxes. 
        //This causes other values to get changed and loaded back into the config.
        bool SetSGDimension(string type, double dimensionvalue);

        //SGConfigurator - This function saves the configuration of SG object into Images.mdb
        //Returns TRUE if saved successfully or it returns FALSE
        //SG functionality completely taken out <DT-1996>
        [Obsolete("SaveSGConfiguration is no longer supported and will not save any changes.", true)]
        bool SaveSGConfiguration(ref int iID, string sFamily, Image oImg, string sXMLData,
                                    float fHeight, float fWidth, float fDim1, float fDim2,
                                    string sDescription);

        //SGConfigurator - This function Loads all the SGConfiguration from Images.mdb
        //It generates a list of configuration objects
        //Each configuration object has your configuration which included image also
        //Returns list containg all recrods from Images.mdb
        //SG functionality completely taken out <DT-1996>
        [Obsolete("GetSGConfiguration is no longer supported and will return an empty list.", true)]
        ArrayList GetSGConfiguration();

        //SGConfigurator - this function loads Unit Types from UnitTypes table
        //in Images.mdb and returns an st=tring array list containing all the values
        ArrayList GetSGUnitTypes();

        //Retrieves units from units table in images.mdb 
        //and returns them to the caller. Key of each hastable is the
        //unit type idnetifier such as UTIN and each index is the	
        //unit measurement such as in.
        Hashtable GetSGDisplayUnits();

        #region Recipe Procedures
        //*****************************Recipe Procedures***************************


        //This function aggregates all the layers in the Layer table in Images.mdb
        //and returns a string containing all the layers that should be visible by
        //default.
        string GetDefaultVisibleLayers(); 
        #endregion



        #region Generic Procedures
        //This function takes a string containing a table name as its parameter and
        //returns a SQL Server Connection containing the entire table.
        DataTable GetDataTable(string sTableName, out ArrayList oDataAdapter);

        /// <summary>
        /// closeConnection lets the caller keep the connection open after the fill. The adapters
        /// returned through oDataAdapter can then be reused against the same connection.
        /// </summary>
        DataTable GetDataTable(string sTableName, out ArrayList oDataAdapter, Boolean closeConnection);
        #endregion

        #region Specialty
        #region Backer editor
        //This function does plethora of things like saving images,modify recipe
        //for picture to reflect the image and much more
        //Returns TRUE if any modification occured 
        bool AddSGData(string AddTo, object EntryObj);

        //This function removes Things like clusters and cluster images
        //Returns TRUE if removed else sets error status and returns FALSE
        //THIS REMOVES FROM IMAGES.MDB IF THAT IS NEEDED
        bool RemoveSGData(string RemoveFrom, string EntryPath);

        //This fucntion retrives an object form backer editor
        object GetSGData(string EntryName);

        //This function retrives the entries as SimpleFileEntry 
        //MAJORY USED BY BACKER EDITOR OCX
        object GetSGEntries(string EntryPath);

        //This function retrives the image for an entry by looking it up in XMLData
        //field in the recipe in images.mdb
        //Returns requested image or returns null if not found
        Image GetSGPicture(string EntryPath);

        //This function renames an sg entry, currently only supports cluster entries...
        //MAJORY USED BY BACKER EDITOR OCX
        //Returns true if renaming succeeds else returns false if renaming fails
        bool RenameSGData(string RenameAt, string EntryPath, string NewEntry);
        #endregion
        #endregion


        #endregion

        //Library Manager
        int GetPKLibraryID(string Name);
        /// <summary>
        /// Loads a library by ID as the named class. GetPKLibraryID maps a name to the ID.
        /// </summary>
        object GetPKLibrary(int ID, string ClassName);

        /// <summary>
        /// Reads one field from a table where FilterField matches Criteria. The result is untyped.
        /// </summary>
        object GetFieldForTable(string FieldName, string TableName, string FilterField, string Criteria);

        /// <summary>
        /// Returns the matching performance rows. Ambiguous is an out parameter, so it is always
        /// assigned before return. ReturnAmbiguousEntriesLimit caps how many rows come back when
        /// the match is ambiguous.
        /// </summary>
        List<NFRCAnswerValues> GetNFRCValues(Dictionary<NFRCFields, NFRCFieldInfo> Fields, int ReturnAmbiguousEntriesLimit, out bool Ambiguous);

        /// <summary>
        /// Looks up by field values rather than by a window object. The bool result says whether a
        /// match was found. The out values are always assigned, even when it returns false, so
        /// check the bool before using them.
        /// </summary>
        bool GetNFRCValues(Dictionary<NFRCFields, string> dFields, out float UFactor, out float CR, out float SHGC,
                          out float VT, out string extraFields, out string CPD);

        // NFRC Transfer DLL
        bool GetNFRCValues(Object SourceWindow, out float UFactor, out float CR, out float SHGC, out float VT, out float AL, out string extraFields, out string CPD);

        /// <summary>
        /// Same lookup as the overload above, without the CPD output.
        /// </summary>
        bool GetNFRCValues(Object SourceWindow, out float UFactor, out float CR, out float SHGC, out float VT, out float AL, out string extraFields);

        /// <summary>
        /// Drops extraFields and CPD. Use this when only the numeric ratings are needed.
        /// </summary>
        bool GetNFRCValues(Object SourceWindow, out float UFactor, out float CR, out float SHGC,
                          out float VT, out float AL);

        /// <summary>
        /// Narrowest overload; only the U-factor is returned. The bool result still says whether
        /// the lookup succeeded.
        /// </summary>
        bool GetNFRCValues(Object SourceWindow, out float UFactor);

        /// <summary>
        /// Converts a performance row from GetNFRCValues back into the field-keyed form that the
        /// dictionary overload takes, so a row can be fed into a new lookup.
        /// </summary>
        Dictionary<NFRCFields, string> GetNFRCLookupDataForRow(NFRCAnswerValues perfRowData);

        /// <summary>
        /// Determines if the given product group applies (should be considered during configurations)
        /// given the current server context
        /// </summary>
        /// <param name="productGroupID">The backend ID corresponding to a given product group </param>
        /// <returns>True if that group applies to the configuration, false otherwise</returns>
        bool ProductGroupApplies (int productGroupID);

        /// <summary>
        /// Settable pricing version.
        /// </summary>
        PricingVersions PricingVersion { get; set; }

        /// <summary>
        /// Brand of the current context.
        /// </summary>
        int CurrentBrandID { get; }

        /// <summary>
        /// Settable culture used for reports.
        /// </summary>
        System.Globalization.CultureInfo ReportsCulture { get; set; }

        /// <summary>
        /// Read-only list of applied promotions.
        /// </summary>
        AppliedPromotionList AppliedPromotions { get; }

        /// <summary>
        /// Obsolete with no replacement named.
        /// </summary>
        [Obsolete]
        List<KeyValuePair<int, string>> GetCSDetailInfo(int windowID, int shapeID);

        /// <summary>
        /// Gets the PartMaster schema coded by this assembly and compared to traces' that occurred
        /// in the target datasource
        /// </summary>
        DBSchemaVersions CurrentSchemaVersion { get; }

        /// <summary>
        /// Item master extract for a part code.
        /// </summary>
        ItemMasterExtract GetItemMasterExtract(string Code);

		/// <summary>
		/// Dimension group for windows.
		/// </summary>
		DimensionGroup GetWindowDimensionGroup();

		/// <summary>
		/// Date used when an effective date may be missing.
		/// </summary>
		DateTime EffectiveOrCurrentDate { get; }

        /// <summary>
        /// Shipping branch lookup by name. The next call is the reverse lookup by ID.
        /// </summary>
        Guid GetShippingBranchID(string branchName);
        string GetShippingBranchName(Guid id);

        /// <summary>
        /// Entry door questions for the given window. The second call keys each question by its
        /// entry door question.
        /// </summary>
        List<Question> GetWindowEntryDoorQuestions(Object window);
        Dictionary<EntryDoorQuestion, Question> GetEntryDoorQuestions(Object window);

        /// <summary>
        /// These window-less overloads are obsolete as errors, so any call to them fails to
        /// compile.
        /// </summary>
        [Obsolete("No longer supported without a Window object parameter.", error: true)]
        QuestionList GetEntryDoorQuestions (EntryDoorQuestionCategories level);
        [Obsolete("No longer supported without a Window object parameter.", error: true)]
        QuestionList GetEntryDoorQuestions (EntryDoorQuestionCategories level, bool loadAnswers);
        /// <summary>
        /// Window-based overloads that replace the obsolete ones. loadAnswers says whether answers
        /// load as well.
        /// </summary>
        QuestionList GetEntryDoorQuestions (Object window, EntryDoorQuestionCategories level);
        QuestionList GetEntryDoorQuestions (Object window, EntryDoorQuestionCategories level, bool loadAnswers);

        /// <summary>
        /// Obsolete as an error. Use the overloads that take a window.
        /// </summary>
        [Obsolete("No longer supported without a Window object parameter.", error: true)]
        Question GetEntryDoorMainGlassQuestion ();
        [Obsolete("No longer supported without a Window object parameter.", error: true)]
        Question GetEntryDoorMainGlassQuestion (bool loadAnswers);
        /// <summary>
        /// Main glass question for the window. loadAnswers also loads its answers.
        /// </summary>
        Question GetEntryDoorMainGlassQuestion (Object window);
        Question GetEntryDoorMainGlassQuestion (Object window, bool loadAnswers);

        /// <summary>
        /// Gets a list of the entry door questions and the answers allowed for those questions
        /// for an entry door that is in a attribute group that qualifies for the entry door
        /// configuration guide.
        /// </summary>
        /// <param name="groupId"></param>
        /// <returns>A list of <see cref="EntryDoorQuestion"/> for the given group, or an empty list if this
        /// group is not for an entry door that does not qualify for the configuration guide.</returns>
        List<EntryDoorQuestion> GetEntryDoorQuestionAssignments(int groupId);

        /// <summary>
        /// Gets the given window (presumably an entry door) entry door definition.
        /// </summary>
        EntryDoorGlassDefinition GetEntryDoorGlassDefinition (Object Window);

        /// <summary>
        /// Gets a list of entry door glass rules that relate to the answers to the entry
        /// door questions.
        /// </summary>
        /// <param name="QuestionID"></param>
        /// <param name="AnswerIDs"></param>
        /// <returns></returns>
        [Obsolete("This function does not support entry door groups. Switch to using the GetEntryDoorGlassDefinitions overload that takes in the unit's entry door group ID value.",
            error: false)]
        EntryDoorGlassDefinitionList GetEntryDoorGlassDefinitions (Guid QuestionID, List<Guid> AnswerIDs);

        /// <summary>
        /// Gets a list of entry door glass rules that relate to the answers to the entry
        /// door questions.
        /// </summary>
        /// <param name="QuestionID"></param>
        /// <param name="AnswerIDs"></param>
        /// <returns></returns>
        EntryDoorGlassDefinitionList GetEntryDoorGlassDefinitions (Guid QuestionID, List<Guid> AnswerIDs,
            int GroupID);

        /// <summary>
        /// Gets the given unit's (presumably entry door) entry door slab definition.
        /// </summary>
        EntryDoorSlabDefinition GetEntryDoorSlabDefinition (Object window);

        /// <summary>
        /// Gets the given unit's (presumably entry door) entry door slab definition.
        /// </summary>
        EntryDoorSlabDefinition GetEntryDoorSlabDefinition(Object window, EntryDoorSlabDefinitionLookupParameters parameters);

        /// <summary>
        /// Gets the given unit's (presumably entry door) entry door slab definition.
        /// </summary>
        [Obsolete(
            "This function does not support entry door groups. Switch to using the GetEntryDoorSlabDefinitions(EntryDoorSlabDefinitionLookupParameters) overload.",
            error: false)]
        EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions (Answer callWidth, Answer callHeight);

        /// <summary>
        /// Gets the given unit's (presumably entry door) entry door slab definition.
        /// </summary>
        [Obsolete(
            "This function does not support entry door groups based on nominal slab size, only groups based on the Call Width and Call Height dimensions. Switch to using the GetEntryDoorSlabDefinitions(EntryDoorSlabDefinitionLookupParameters) overload.",
            error: false)]
        EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions (Answer callWidth, Answer callHeight, Int32 groupID);

        /// <summary>
        /// Gets the given unit's (presumably entry door) entry door slab definition.
        /// </summary>
        EntryDoorSlabDefinitionList GetEntryDoorSlabDefinitions(EntryDoorSlabDefinitionLookupParameters parameters);

        /// <summary>
        /// Gets the entry door slab glass offset for the provided window.
        /// </summary>
        EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(Object window);

        /// <summary>
        /// Gets the entry door slab glass offset for the provided window and entry door slab definition.
        /// </summary>
        EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(Object window, EntryDoorSlabDefinition slabDefinition);

        /// <summary>
        /// Gets the entry door slab glass offset for the provided entry door group and slab definition.
        /// </summary>
        EntryDoorSlabGlassOffsetGroup GetEntryDoorSlabGlassOffsetGroup(Int32 entryDoorGroupId,
            EntryDoorSlabDefinition slabDefinition, Answer mainGlassAnswer);

        /// <summary>
        /// Gets the entry door group's size type subclass for the entry door group with the specified ID.
        /// </summary>
        /// <param name="groupId"></param>
        /// <returns></returns>
        EntryDoorGroupSizeType GetEntryDoorGroupSizeType(Int32 groupId);

        /// <summary>
        /// BOM template data. The dictionaries are keyed by int ID and are read-only.
        /// </summary>
        IReadOnlyList<BomTemplate> GetBomTemplates();
        IReadOnlyList<UnitOfMeasureDefinition> GetBomUnitsOfMeasure();
        IReadOnlyDictionary<int, IReadOnlyList<InstructionUnitOfMeasure>> GetBomInstructionUnitsOfMeasure();
        IReadOnlyDictionary<int, AssemblyDefinition> GetBomAssemblyDefinitions();
        IReadOnlyDictionary<int, InstructionDefinition> GetBomInstructionDefinitions();
        IReadOnlyDictionary<int, PartDefinition> GetBomPartDefinitions();
        IReadOnlyDictionary<int, RoutingCodeDefinition> GetBomRoutingCodeDefinitions();

        /// <summary>
        /// Assignments for the listed template IDs.
        /// </summary>
        BomTemplateAssignments GetBomTemplateAssignments(List<int> bomTemplateIDs);

        /// <summary>
        /// Gets the configured measurement type for the current user configuration.
        /// </summary>
        /// <param name="ReturnMeasurementType"></param>
        /// <returns></returns>
        bool GetMeasurementType(out ManufacturerMeasurementTypes ReturnMeasurementType);

        /// <summary>
        /// Gets the configured measurement type for the current user configuration.
        /// </summary>
        /// <param name="TargetMeasurementType"></param>
        /// <returns></returns>
        bool LoadMeasurementType(ref ManufacturerMeasurementTypes TargetMeasurementType);

        /// <summary>
        /// Checks if the ClientID is part of the specified client grouping.
        /// Note that this method relies on a SQL stored procedure for loading the client groupings
        /// and should not be considered to work in a migration tool setting that uses a different
        /// db connection for every statement against the user's database.
        /// </summary>
        ///
        /// <param name="groupID"></param>
        /// <returns></returns>
        bool IsClientInPKClientGrouping(int groupID);

        /// <summary>
        /// Connection type in use.
        /// </summary>
        SQLConnectionType DataAccessSQLConnectionType { get; }

        /// <summary>
        /// Read-only data access mode.
        /// </summary>
        DataAccessModes DataAccessMode { get; }

        /// <summary>
        /// Creates a new connection object. The caller owns it and disposes it.
        /// </summary>
        IDbConnection CreateConnectionObject();

        /// <summary>
        /// Adapter matching the connection type.
        /// </summary>
        IDbDataAdapter CreateDataAdapterObject();

        /// <summary>
        /// Vendor backend name for a brand.
        /// </summary>
        string GetPKVendorBackendName(int brandID);

        /// <summary>
        /// Transformation mappings for the source window set IDs.
        /// </summary>
        List<TransformationMapping> GetTransformationMappings(List<int> SourceWSIDs);

        /// <summary>
        /// Product groups linked to a window set within the given tree IDs.
        /// </summary>
        List<string> GetAssociatedProductGroups(Int32 wsid, int[] treeIDs);

        /// <summary>
        /// Gets the product group for a window set or series.  Target windowsets and series are loaded from datasource but
        /// only ids are needed to be passed to the function.
        /// </summary>
        ///
        /// <param name="iWindowSet"></param>
        /// <param name="iSeriesID"></param>
        /// <returns></returns>
        bool DetermineCPRFForWindowsetOrSeries(int? iWindowSet, int? iSeriesID);

        /// <summary>
        /// getSeriesNameFromID takes a series ID and returns the
        /// short description
        /// </summary>
        /// <param name="seriesID"></param>
        /// <returns></returns>
        String GetSeriesNameFromID(int seriesID);

        /// <summary>
        /// getFamilyIDForWindowSet finds a window's family's id
        /// </summary>
        /// <param name="windowsetID"></param>
        /// <returns></returns>
        int GetSeriesFamilyIDForWindowSet(Int32 windowsetID);

        /// <summary>
        /// Translates a string based on its value, its translation table and preferences.
        /// </summary>
        /// <param name="stringValue">The value in English for the translated string value. (default value)</param>
        /// <param name="translationTable">Enumerated value, e.g. Windows which will translate to
        /// the corresponding windows table in the specified server</param>
        /// <returns>The translated string, else English</returns>
        [Obsolete("You\u00A0should\u00A0use\u00A0the\u00A0overloaded\u00A0method\u00A0which\u00A0requires\u00A0to\u00A0pass\u00A0in\u00A0key column and translate column\u00A0parameters", error: false)]
        string TranslateMessage(string stringValue, TranslationTables translationTable);

        /// <summary>
        /// Translates a string based on its value, its translation table and preferences.
        /// </summary>
        /// <param name="defaultValue">The value in English for the translated string value.</param>
        /// <param name="keyColumnValue">The value of column used as a key for translation lookup.</param>
        /// <param name="translationTable">Enumerated value, e.g. Windows which will translate to
        /// the corresponding windows table in the specified server</param>
        /// 
        /// <returns>The translated string, else English</returns>
        string TranslateMessage(string defaultValue, string keyColumnValue, TranslationTables translationTable, string toTranslateColumnName);

        /// <summary>
        /// Translation for a standard message. defaultValue is used when no translation exists.
        /// </summary>
        string GetStandardPKMessageTranslation(int messageId, string defaultValue);

        /// <summary>
        /// Layer ID by display name.
        /// </summary>
        string GetLayerIDByName(string displayName);

        /// <summary>
        /// Header text for the call-size grid, by tip-to-tip type.
        /// </summary>
        Dictionary<TipToTipTypes, string> GetCallSizeGridHeaders();

        /// <summary>
        /// Whether the window, found by short description, uses the call-size grid. The next call
        /// checks window sets.
        /// </summary>
        bool UsesCallSizeGridForWindow(string shortDescription);

        bool UsesCallSizeGridForWindowset(string shortDescription);

        /// <summary>
        /// Loads the look for the layout answer.
        /// </summary>
        ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> LoadLook(Guid layoutAnswerID);

        /// <summary>
        /// Every standard size recommendation award.
        /// </summary>
        List<IStandardSizeRecommendationAward> LoadAwards();

        /// <summary>
        /// Checks whether a test code is active for the window set and window pair. The next call
        /// does the same for an action code.
        /// </summary>
        bool IsTestCodeActive (IProductDefinition windowset, IProductDefinition window, string testCode);

        bool IsActionCodeActive(IProductDefinition windowset, IProductDefinition window, string actionCode);

        /// <summary>
        /// Gets a DoorModel using an in-memory cache to store up to 100 models by backend name.
        /// </summary>
        DoorModel GetDoorModel(string backendName, bool loadPresets);

        /// <summary>
        /// Full path of a local database from its relative path.
        /// </summary>
        string GetLocalSqlToAccessDBFullPath(string sqlToAccessDbRelativePath);

        /// <summary>
        /// Opens a connection to that local database using the password access key. The caller owns
        /// the connection.
        /// </summary>
        IDbConnection GetLocalSQLToAccessDBConnection(string sqlToAccessDbRelativePath,
                                                      string sqlToAccessPasswordAccessKey);

        /// <summary>
        /// Step set information by ID.
        /// </summary>
        AvailableStepSetInformation GetStepSetInformation(int stepSetID);

        /// <summary>
        /// Nullable, so there may be no default step set. Check HasValue before using the ID.
        /// </summary>
        int? GetDefaultStepSetID();
    }
}
