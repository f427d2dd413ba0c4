/*
 * Holds the configurator's settings as public properties with defaults, and fills them by name
 * through reflection. Load hands each child of the file's root element to Set, then each
 * configurator name value parsed from the user's XML, so a user value overrides the file's value
 * for the same setting. Set finds a property by its exact name and converts the trimmed text with
 * that property type's TypeConverter, skipping names it can't place. The copying constructors and
 * CopyAndAddReferenceBrand copy another instance's properties by reflection, then read both
 * sources again over them and record the brand.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Xml;

namespace WeltaRia
{
    /// <summary>
    /// The configurator's application settings. The configuration file is XML whose root holds
    /// one element per setting, named after its property; settings the file leaves out keep
    /// their defaults, and a missing file leaves every default. It is the file given, or
    /// ParadigmPlus.config in the folder given (the configurator call gives the configurator's
    /// folder) or, with none given, in the application's (the configurator's domain's) folder.
    /// </summary>
    public class ParadigmPlusAppConfig
    {
        /// <summary>
        /// The configuration file path or folder as given; null or empty makes Load use the
        /// application domain's base directory. It is kept so Load can read it again and a copy can
        /// carry it over.
        /// </summary>
        private string m_sConfigFile;
        /// <summary>
        /// The user's XML whose configurator name values Load applies after the file; the
        /// one-argument constructor leaves it null.
        /// </summary>
        private string m_sUserXML;

        /// <summary>
        /// Passes no user XML, so the result is the defaults with the file's settings read over
        /// them.
        /// </summary>
        public ParadigmPlusAppConfig(string configFile)
            : this(null, configFile)
        {
        }

        /// <summary>The window and door configurator's: the settings of the configuration file it was given, then the
        /// configurator name values of the user's XML that name a setting.</summary>
        public ParadigmPlusAppConfig(string userXML, string configFile)
        {
            // Both fields are set before Load because Load reads them.
            m_sUserXML = userXML;
            m_sConfigFile = configFile;
            // Property initializers have already run by this point, so anything Load doesn't name
            // keeps its default.
            Load();
        }

        /// <summary>A copy of the settings for another brand's data access (059's window and door configurator).</summary>
        public ParadigmPlusAppConfig(ParadigmPlusAppConfig source)
            : this(source, source.LoadedBrandID)
        {
        }

        /// <summary>A copy of another brand's settings, then loaded for this brand.</summary>
        public ParadigmPlusAppConfig(ParadigmPlusAppConfig source, int brandID)
        {
            // The property initializers run before this call, then CopyAndAddReferenceBrand writes
            // over them with the source's values.
            CopyAndAddReferenceBrand(source, brandID);
        }

        /// <summary>Takes source's settings, then reads the configuration file for brandID over them.</summary>
        public void CopyAndAddReferenceBrand(ParadigmPlusAppConfig source, int brandID)
        {
            // The source's file and user XML are copied so the Load that follows reads the same
            // inputs the source read.
            m_sConfigFile = source.m_sConfigFile;
            m_sUserXML = source.m_sUserXML;
            // Each public property with a setter is copied by reflection as it stands, so
            // reference-typed settings such as Brands and TipToTipTypesWrapper end up as the same
            // objects in both instances.
            foreach (PropertyInfo p in GetType().GetProperties())
                if (p.CanWrite) p.SetValue(this, p.GetValue(source, null), null);
            // PKCacheExclusion alone is given a fresh list holding the source's items, so adding
            // or removing exclusions on the copy leaves the source's list untouched.
            PKCacheExclusion = new List<ZALDETIA.CommonLibrary.PKDLLTypes>(source.PKCacheExclusion);
            // Reading again after the copy puts the file's and user XML's values back over any the
            // source had changed since it loaded; properties neither names keep the source's
            // values.
            LoadConfigurationFile(brandID);
        }

        /// <summary>Reads the configuration file again and records the brand it was loaded for.</summary>
        public void LoadConfigurationFile(int brandID)
        {
            // Load reads the same file whatever brandID is; the brand only decides what is
            // recorded in LoadedBrandID.
            Load();
            // Set after Load, so a LoadedBrandID element in the file or user XML is overwritten by
            // brandID.
            LoadedBrandID = brandID;
        }

        private void Load()
        {
            // Example: a null or empty m_sConfigFile gives the base directory, a folder, so the
            // next line makes it ParadigmPlus.config inside that folder; a path to a file is used
            // as it is.
            string file = string.IsNullOrEmpty(m_sConfigFile) ? AppDomain.CurrentDomain.BaseDirectory : m_sConfigFile;
            // Directory.Exists is false for a file path, so only a folder gets the file name
            // appended.
            if (Directory.Exists(file)) file = Path.Combine(file, "ParadigmPlus.config");
            // Without the file nothing is read from disk, but the user XML step below still runs.
            if (File.Exists(file))
            {
                XmlDocument doc = new XmlDocument();
                // A file that is not well-formed XML makes XmlDocument.Load throw; nothing here
                // catches it, so the exception reaches whoever called the constructor or
                // LoadConfigurationFile.
                doc.Load(file);
                // Every child node goes to Set, comments and text included; their names (#comment,
                // #text) match no property, so Set ignores them. When a setting appears twice, the
                // later element wins.
                foreach (XmlNode node in doc.DocumentElement.ChildNodes)
                    Set(node.Name, node.InnerText);
            }
            // This runs after the file, so a name value overrides the file's value for the same
            // setting: a file giving CommandTimeOut 45 and user XML giving 60 ends at 60.
            foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValue setting in new ConfigNameValue(m_sUserXML).ConfiguratorNameValues)
                Set(setting.Name, setting.Value);
        }

        private void Set(string name, string value)
        {
            // Type.GetProperty matches public properties by exact, case-sensitive name, so an
            // element named commandtimeout sets nothing.
            PropertyInfo p = GetType().GetProperty(name);
            // A missing or read-only property yields no converter, and the setting is dropped
            // without an error.
            TypeConverter tc = p == null || !p.CanWrite ? null : TypeDescriptor.GetConverter(p.PropertyType);
            // A property whose converter can't read a string is left as it is. Otherwise the text
            // is trimmed, so indented XML values still parse, and converted with the invariant
            // culture, so "1.5" means one and a half on any machine locale. A text the converter
            // can't parse throws.
            if (tc != null && tc.CanConvertFrom(typeof(string)))
                p.SetValue(this, tc.ConvertFromInvariantString(value.Trim()), null);
        }

        /// <summary>
        /// Values combine bitwise; the enum converter reads comma-separated names, so the text
        /// "LogPKCacheHitMessages, LogPKCacheMissMessages" gives 3 (1 | 2).
        /// </summary>
        [Flags]
        public enum PKCacheLogUsageOptions
        {
            /// <summary>
            /// None is the zero value and so the default of LogPKCacheUsage: nothing is logged
            /// about the cache unless a setting turns it on.
            /// </summary>
            None = 0,
            LogPKCacheHitMessages = 1,
            LogPKCacheMissMessages = 2,
            LogPKCacheClassAdd = 4,
        }

        /// <summary>
        /// With no initializer a property starts at its type's default; here 30 stands when neither
        /// the file nor the user XML names CommandTimeOut.
        /// </summary>
        public int CommandTimeOut { get; set; } = 30;
        /// <summary>
        /// The file-based constructors leave this at zero unless the file or user XML names it;
        /// LoadConfigurationFile sets it after each load.
        /// </summary>
        public int LoadedBrandID { get; set; }
        public PKCacheLogUsageOptions LogPKCacheUsage { get; set; }
        /// <summary>
        /// Starts empty; each copy made by CopyAndAddReferenceBrand gets a list of its own.
        /// </summary>
        public List<ZALDETIA.CommonLibrary.PKDLLTypes> PKCacheExclusion { get; set; } = new List<ZALDETIA.CommonLibrary.PKDLLTypes>();
        public string CommentDefaultValue { get; set; } = string.Empty;
        public string PKCustomSetupChargeName { get; set; } = string.Empty;
        public bool UseProductGroupDates { get; set; }
        public bool SetParentWindowsetOnLoad { get; set; }
        public bool AllowLooks { get; set; }
        public bool WindowGrilleAppsAndGrillePatternsContainGenericObjects { get; set; }
        /// <summary>
        /// Enum settings without an initializer, like this one and TraceLevel, start at their zero
        /// value.
        /// </summary>
        public ZALDETIA.CommonLibrary.SharedDatabasesForTerminalServices SharedDatabasesForTerminalServices { get; set; }
        public bool UseSharedAppFolderForTerminalServices { get; set; }
        // Settings the older DEC controls and the stained glass configurator read (243).
        public bool AllNamesCapitalized { get; set; }
        public bool UseUnderscore { get; set; }
        public bool AllowLocalChanges { get; set; }
        public bool AllowRotationInRenderControl { get; set; }
        public bool EnableVectorDrawLib { get; set; }
        public bool ExportPolylineAsLineArcs { get; set; }
        /// <summary>
        /// String settings without an initializer, like this one, start null rather than empty.
        /// </summary>
        public string LogoName { get; set; }
        public string BannerName { get; set; }
        public string BoxOrChannelTerm { get; set; }
        public double CamingDistanceFromBox { get; set; }
        public bool CamingIDLayer { get; set; }
        public bool CanAddClusters { get; set; }
        public bool ConstructionLine { get; set; }
        public string DefaultSpaceGap { get; set; }
        public bool ShowSpaceGap { get; set; }
        public bool GlassGapFixed { get; set; }
        /// <summary>
        /// Read with the invariant culture, so a decimal point is always written as a dot.
        /// </summary>
        public float GlassGap { get; set; }
        public bool RemoveSpacerCornerCut { get; set; }
        public bool CombineAllDimensionsWithQuestions { get; set; }
        public int CommentRoomFieldLength { get; set; }
        public bool GrillePatternBackgroundIndication { get; set; }
        public bool MeasurementsUseFixedPositions { get; set; }
        public bool ShowWrappingQuestionsWithAllUnits { get; set; }
        // Where terminal-server sessions keep their databases, and the lowest PK version whose database they share (059's ConfiguratorFilePaths).
        public string TerminalServerDatabaseDirectory { get; set; }
        public int TerminalServicesSharedPKDatabaseMinimumPKVersion { get; set; } = -1;
        public bool EnableMarketingText { get; set; }
        public bool UseTokenFiltering { get; set; }
        public bool UseRaptorDB { get; set; }
        public bool CacheNFRCDataToFileSystem { get; set; }
        public bool Trace { get; set; }
        public TraceLevels TraceLevel { get; set; }
        public bool EnableDataAccessCache { get; set; }
        /// <summary>The data access cache's time-to-live settings, as XML.</summary>
        public string DataAccessCacheTimeToLiveSetting { get; set; }
        public bool LogPKCacheLoadingErrors { get; set; }
        public bool TraceShowStack { get; set; }
        public bool TraceShowCaller { get; set; }
        public bool DisplayPKUpdateUnansweredErrors { get; set; }
        public bool UseExtendedMullDatabaseStructure { get; set; }
        public bool ResolveADPStockUnitMatching { get; set; }
        public bool RunSecondPassForMullingGroups { get; set; }
        public bool DoNotSyncMWGsWithMullsAndWithoutMulls { get; set; }
        public bool CloseEnds { get; set; }
        public bool SwapFlankersOnFacingChange { get; set; }
        public bool GenerateBOMDuringLeadTimeCalculation { get; set; }
        public bool UnlockVertMullsWhenStacked { get; set; }
        public bool SplitHMullsBasedOnVMulls { get; set; }
        public bool SkipPricingBeforeGenerateBOM { get; set; }
        public bool HideFactoryMull { get; set; }
        /// <summary>
        /// ShowFieldMull, ShowCommonMull and ShowAlignedWithMull default to true, while
        /// HideFactoryMull defaults to false; a false element turns each of these off.
        /// </summary>
        public bool ShowFieldMull { get; set; } = true;
        public bool ShowCommonMull { get; set; } = true;
        public bool ShowAlignedWithMull { get; set; } = true;
        public bool LockMullType { get; set; }
        public bool SerializeDimensionAnswerList { get; set; }
        public bool PKSetsStockUnitHash { get; set; }
        // Settings the window and door configurator (059) reads: its screens and workflows, the SQL Server database of the brands
        // (the setting's own name), the stained glass unit it opens, and the text shown when an empty line is edited.
        public bool AlwaysUseStepConfigurator { get; set; }
        public bool StainedGlassConfigurator { get; set; }
        public int RunStainedGlassOnlyUnit { get; set; }
        public bool UseMixedModeDataAccess { get; set; }
        public string SqlSeverConnectionString { get; set; } = string.Empty;
        public bool ApplyGlobalChangesToInvisibleQandA { get; set; }
        public bool ApplyPrefsToLostAnswersOnUpdate { get; set; }
        public string EditEmptyLineError { get; set; } = string.Empty;
        public bool EnableTranslator { get; set; }
        public bool GeneratePerformanceCounters { get; set; }
        public bool SameSeriesChangeOK { get; set; }
        public bool ShowPartsButton { get; set; }
        public bool SkipVerticalMullSyncOnSeriesChange { get; set; }
        public bool GrillesOnGlassSubunits { get; set; }
        public bool CloneBeforeHashing { get; set; }
        public bool ApplyUnansweredInsteadOfDefaultAnswer { get; set; }
        public bool AlternateValuesEnabled { get; set; }
        /// <summary>The unit a dimension's alternate value is shown in (MILLIMETERS, CENTIMETERS, METERS, INCHES, YARDS, FEET,
        /// FEETANDINCHES), whether as a fraction, and the fraction's tolerance (the PK libraries' dimension display).</summary>
        public string AlternateUOM { get; set; } = string.Empty;
        public bool ShowAlternateUOMAsFractional { get; set; }
        public float AlternateUOMFractionalTolerance { get; set; }
        public string AllowedCharactersRegEx { get; set; } = string.Empty;
        public string CustomDimensionNameWidth { get; set; } = string.Empty;
        public string CustomDimensionNameHeight { get; set; } = string.Empty;
        /// <summary>
        /// The mull, grille and custom item names default to fixed English texts; a file element or
        /// user value of the same property name replaces them.
        /// </summary>
        public string MullWidthQuestionName { get; set; } = "Mull Width";
        public string MullHeightQuestionName { get; set; } = "Mull Height";
        public string MullOptionQuestionName { get; set; } = "Mull Option";
        public string InteriorGrilleName { get; set; } = "Interior";
        public string ExteriorGrilleName { get; set; } = "Exterior";
        public string BetweenGlassGrilleName { get; set; } = "Between Glass";
        /// <summary>
        /// Defaults to Color.White; the color converter reads a name such as "Black" or components
        /// such as "0, 0, 0".
        /// </summary>
        public Color DrawingLineColorInsteadOfWhite { get; set; } = Color.White;
        // Settings the configurator screens (165 WeltaRia.UI) read.
        public bool AutoAdvanceToAnyProperty { get; set; }
        // Read by 132's steps configurator: whether answering a step moves on to the next question.
        public bool StepAutoAdvance { get; set; }
        public bool CompressTreeOnCustomItems { get; set; }
        public bool DisplayImagesForProductTreeNodes { get; set; }
        public bool SelectNumberWideFromProductTreeImages { get; set; }
        public bool HideCustomItemButton { get; set; }
        /// <summary>
        /// Defaults to "Custom" when no setting names the button.
        /// </summary>
        public string CustomItemButtonName { get; set; } = "Custom";
        public bool AlwaysUseUXConfigurator { get; set; }
        public string CopyAndMullGroupedUnitsRadioText { get; set; }
        public string CopyAndMullGroupedUnitsRadioToolTip { get; set; }
        public string CopyAndMullSingleUnitRadioText { get; set; }
        public string CopyAndMullSingleUnitRadioToolTip { get; set; }
        public string MullNewUnitRadioText { get; set; }
        public string MullNewUnitRadioToolTip { get; set; }
        public string IntegralUnitsNote { get; set; }
        /// <summary>The drawings' highlight (the render control's own defaults: red, opaque, window fill in the hot color).</summary>
        public Color DrawingHighlightColor { get; set; } = Color.Red;
        public Color NonConfiguratorDrawingHighlightColor { get; set; } = Color.Red;
        public byte DrawingUnhighlightOpacity { get; set; } = 255;
        public DorroTo.RenderControl.Primes.WindowFillOptions DrawingWindowFillOption { get; set; }
        public Color DrawingWindowFillInnerColor { get; set; } = Color.White;
        public Color DrawingWindowFillOuterColor { get; set; } = Color.Blue;
        public bool DrawingWindowFillWithHotColor { get; set; } = true;
        public bool ExpandProductTree { get; set; }
        public bool FilterQuickCodesByProductTree { get; set; }
        public bool LoadAllBrandsIntoProductTree { get; set; }
        public bool HideMullsOnStackingScreen { get; set; }
        public int InfoLinkPopUpHeight { get; set; }
        public int InfoLinkPopUpWidth { get; set; }
        /// <summary>The most rows the side-by-side form offers; -1 keeps the form's own maximum.</summary>
        public int SideBySideMaxHeight { get; set; } = -1;
        public bool UseGraphicDec { get; set; }
        public bool UseGrayBackgroundForLockedFields { get; set; }
        /// <summary>
        /// The background defaults to black, and the window fill to white inside and blue outside.
        /// </summary>
        public Color DrawingBackgroundColor { get; set; } = Color.Black;
        public CalculateStartYsVersions CalculateStartYsVersion { get; set; }
        /// <summary>
        /// No initializer, so null until set; CopyAndAddReferenceBrand hands the copy the source's
        /// list object rather than a new one.
        /// </summary>
        public ZALDETIA.CommonLibrary.Brands.BrandList Brands { get; set; }
        // Settings the business logic (016) reads.
        public bool AddSideBySide { get; set; }
        public bool AllowAddForKeepSizeWG { get; set; }
        public bool AllowCopyAndMull { get; set; }
        public bool AllowGrilleBarTruncation { get; set; }
        public bool AllowResizingOfStackedUnits { get; set; }
        public bool AllowSpecialOrderLineBOMEdit { get; set; }
        public bool AllowSyncingByCallSize { get; set; }
        public bool AlwaysShowRODimensions { get; set; }
        public bool ApplyPreferencesBeforeCopyQuestions { get; set; }
        public bool CalculateCost { get; set; }
        public bool CalculateDPRatings { get; set; }
        public bool CalculatePKLimitationsOnceWhenConvertWindowGroup { get; set; }
        public bool CanViewQAScriptHistory { get; set; }
        public bool DisableChangeButton { get; set; }
        public bool DisableChangeButtonForBookedOrOrderedQuotes { get; set; }
        public bool DisableDefaultIcon { get; set; }
        public bool DisableSpecialOrderCheckboxOnOrder { get; set; }
        public bool DisplayUnansweredAnswer { get; set; }
        public bool DrawMullWindowGroupsWhenProcessingWindowGroupings { get; set; }
        public bool EachBrandUsesSeparateNodeInProductTree { get; set; }
        public bool EmptyWindowGroupsAreCustomProcess { get; set; }
        public bool Enable3DParametricDrawings { get; set; }
        public bool EnableGuidedProductSelection { get; set; }
        public bool EnableSelectiveAnswerImageHover { get; set; }
        public bool FilterQuickCodesByBrand { get; set; }
        public bool ForceDiffersForTouchQuote { get; set; }
        public bool GenerateNewDescriptionForSpecialOrderUpdates { get; set; }
        public bool HideCommentRoomField { get; set; }
        public bool HideMullUnit { get; set; }
        public bool HideStackingRules { get; set; }
        public bool HideWindowsetNumberOnSelectionForm { get; set; }
        public bool KeepSpecialOrderEstimates { get; set; }
        public bool LetPKSetCommentRoomField { get; set; }
        public bool LookAtWrapSeperatlyForBOM { get; set; }
        public bool MatchIDsWhenSynchingLineItems { get; set; }
        public bool MeasurementTypeMovedUp { get; set; }
        public bool PKSetsDealerHandlingCharge { get; set; }
        public bool PKSetsDealerMiscCharge { get; set; }
        public bool PKSetsDealerShippingCharge { get; set; }
        public bool PKSetsSpecialOrderPrice { get; set; }
        public bool PredictConflictNotificationMessages { get; set; }
        public bool PreserveMinorLineNumbers { get; set; }
        public bool RecalculateDiscounts { get; set; }
        public bool RunStainedGlassOnly { get; set; }
        public bool SaveStockUnitHashCode { get; set; }
        public bool ShowConflictNotificationMessages { get; set; }
        public bool ShowCustomerPriceDifferenceOnAnswers { get; set; }
        public bool ShowCustomerPricing { get; set; }
        public bool ShowLockedProductSelections { get; set; }
        public bool ShowPromotionalCustomerPricing { get; set; }
        public bool ShowSpecialOrderUnit { get; set; }
        public bool ShowVisualizationDrawings { get; set; }
        public bool ShowWindowGroupDimensions { get; set; }
        public bool SkipDescriptionsForBackgroundPricing { get; set; }
        public bool SkipExtraDataXMLForBackgroundPricing { get; set; }
        public bool SkipExtraFieldsOnParentLine { get; set; }
        public bool SkipFinalizationPKScriptsAfterGenerateBOM { get; set; }
        public bool SkipLimitationsForBackgroundPricing { get; set; }
        public bool SkipSaveDrawingsForBackgroundPricing { get; set; }
        public bool SkipUnitConfigForBackgroundPricing { get; set; }
        public bool SpecialOrderStatusIDSetByPK { get; set; }
        public bool TimeBusinessLogicOnlyForPerformanceData { get; set; }
        public bool TipToTip { get; set; }
        public bool TrackProductSelectionChangesForDec { get; set; }
        public bool UnlockSpecialOrderQuestionOnApprovedLine { get; set; }
        public bool UseAnswerStringForTouchQuoteDisplay { get; set; }
        public bool UseMultiLevelBom { get; set; }
        public bool UsePKGeneratedLineID { get; set; }
        public bool UseRetailProductCategory { get; set; }
        public bool UtilizeMD5DrawingHashCodes { get; set; }
        /// <summary>
        /// One of the few business logic switches that defaults to true, so quantity shows unless
        /// turned off.
        /// </summary>
        public bool QtyVisible { get; set; } = true;
        public string ApplicationName { get; set; } = string.Empty;
        public string ApplyDefaultsQuestionName { get; set; } = string.Empty;
        public string CalculateCostAssembly { get; set; } = string.Empty;
        public string CalculateCostClass { get; set; } = string.Empty;
        public string CenterpointConnectionString { get; set; } = string.Empty;
        public string CommentRoomFieldTitle { get; set; } = string.Empty;
        public string DefaultDrawingName { get; set; } = string.Empty;
        public string InfoLinkDefaultToolTipMessage { get; set; } = string.Empty;
        public string ProductSearchOrSelectionQuestionName { get; set; } = string.Empty;
        public string ProductSelectionBrandQuestionName { get; set; } = string.Empty;
        public string ProductSelectionHeaderName { get; set; } = string.Empty;
        public string RetailProductCategoryQuestionName { get; set; } = string.Empty;
        public string SelectByBrandAnswerImageFile { get; set; } = string.Empty;
        public string SelectByBrandAnswerName { get; set; } = string.Empty;
        public string SizingGrowAsNeededAnswerName { get; set; } = string.Empty;
        public string SizingKeepSizeAnswerName { get; set; } = string.Empty;
        public string SizingQuestionName { get; set; } = string.Empty;
        public string VisualizationText { get; set; } = string.Empty;
        /// <summary>
        /// Defaults to "Mull Type", and the group display text to "Mull Group".
        /// </summary>
        public string MullTypeQuestionName { get; set; } = "Mull Type";
        public string MullGroupDisplayText { get; set; } = "Mull Group";
        public int DefaultDrawingDisplayOrder { get; set; }
        /// <summary>Groups with more windowsets than this are taken as mullable without the full check.</summary>
        public int MaxWindowsetsForMullCheck { get; set; } = 10;
        /// <summary>The most windowsets a group may have stacked; 0 for no limit.</summary>
        public int NumberHighLimit { get; set; }
        /// <summary>
        /// The full double range by default, so until bounds are configured no customer price falls
        /// outside them.
        /// </summary>
        public double CustomerPricingMinValue { get; set; } = double.MinValue;
        public double CustomerPricingMaxValue { get; set; } = double.MaxValue;
        public NoUnAnsweredIndications NoUnAnsweredIndication { get; set; }
        public ConfiguratorTitleDisplayOptions ConfiguratorTitleDisplayOptions { get; set; }
        /// <summary>The names the tip-to-tip measurement types are shown by.</summary>
        public TipToTipTypesWrapperList TipToTipTypesWrapper { get; set; } = new TipToTipTypesWrapperList();
        // The configurator screens' settings (132): image sizes in pixels, texts, and switches.
        public int AnswerImageSize { get; set; } = 64;
        /// <summary>
        /// The step screens' answer images default to 64 pixels, their small ones to 32 and the
        /// product image to 128.
        /// </summary>
        public int StepAnswerImageSize { get; set; } = 64;
        public int StepAnswerImageSmallSize { get; set; } = 32;
        public int StepProductImageSize { get; set; } = 128;
        public bool AlwaysMaximizeConfigurator { get; set; }
        public bool AutoBuildAssessmentConfiguration { get; set; }
        public bool UseDisplayNameForGrillePatternQuestionChanges { get; set; }
        /// <summary>The drawing's background image settings, as the render control reads them; empty for none.</summary>
        public string CustomRenderBackgroundImage { get; set; } = string.Empty;
        public string CustomerPricingLabelText { get; set; } = string.Empty;
        public string InvalidCustomerPriceMessage { get; set; } = string.Empty;
        public string DefaultIconLegendText { get; set; } = string.Empty;
        public string DefaultIconTooltip { get; set; } = string.Empty;
        public string DefaultInfolinkIconURL { get; set; } = string.Empty;
        public string InfoLinkDefaultToolTipMessageQuestion { get; set; } = string.Empty;
        // The configurator's main screen's settings (132): switches, texts, its tabs, and the post-process plug-in it runs on
        // finishing (the assembly file, its folder, and the class, derived from AConfiguratorPostProcess; none by default).
        public bool AllowCustomSpecialOrderDrawings { get; set; }
        public bool CanFinishAndNewWhenEditingLine { get; set; }
        public bool ClearAnswersToBrand { get; set; }
        public bool DisallowAcceptingConfigurationIfPricingIsInvalid { get; set; }
        public bool DisplayCurrentPKVersionInConfigurator { get; set; }
        public bool EnableGrilleCopyMirror { get; set; }
        public bool EnableSizeLimitationsPrediction { get; set; }
        public bool HideImportExportButton { get; set; }
        public bool HideSpecialOrderOnLimitationsForm { get; set; }
        public bool ImportUnit { get; set; }
        public bool PromptUserAboutUnsavedChangesWhenCancellingConfiguration { get; set; }
        public bool SetSpecialOrderCommentsOnLineItemChildLines { get; set; }
        public bool ShowMoreButton { get; set; }
        public bool UsePerformanceTabInGraphicDEC { get; set; }
        public bool UsePreferencesTab { get; set; }
        public bool UseSimplifiedDefaultFocus { get; set; }
        public bool ViewBOM { get; set; }
        public bool ViewSizingCalculations { get; set; }
        /// <summary>The graphic DEC screen's (FormMain) older question tree in place of its question property list.</summary>
        public bool UseGraphicDecQuestionTreeControl { get; set; }
        /// <summary>The view the graphic DEC screen's View button opens at once; None for its menu.</summary>
        public DecDefaultViewDataOptions DecDefaultViewDataOption { get; set; }
        /// <summary>The most product search results shown; 0 for no limit.</summary>
        public int LimitNumberProductSearchResults { get; set; }
        /// <summary>
        /// int.MaxValue puts no practical limit on nomenclature results by default, whereas
        /// LimitNumberProductSearchResults uses 0 for no limit.
        /// </summary>
        public int MaxNomenclatureSearchResults { get; set; } = int.MaxValue;
        /// <summary>The product tree's answer image size in pixels (135 is the default the screens check for).</summary>
        public int ProductTreeImageSize { get; set; } = 135;
        public GraphicDecDefaultTabOptions DefaultTab { get; set; }
        public InfolinkIconDrawLocation DefaultInfolinkIconDrawLocation { get; set; }
        public ProductSearchImageDisplayTypes ProductSearchImageDisplayType { get; set; }
        public string ClearAnswersButtonText { get; set; } = string.Empty;
        public string ClearAnswersButtonToolTip { get; set; } = string.Empty;
        public string ConfiguratorViewWarningMessage { get; set; } = string.Empty;
        public string CustomerPricingTabName { get; set; } = string.Empty;
        public string InfoLinkDefaultToolTipMessageQuestionGroup { get; set; } = string.Empty;
        public string InvalidCustomerPriceMessageForAnswers { get; set; } = string.Empty;
        public string LoadingCustomerPriceMessageForAnswers { get; set; } = string.Empty;
        public string PartsAnswerImageDisplayName { get; set; } = string.Empty;
        public string ProductSearchPriceName { get; set; } = string.Empty;
        /// <summary>
        /// The three post-process settings start null rather than empty, so no plug-in is named
        /// until the file or user XML gives all three.
        /// </summary>
        public string PostProcessAssembly { get; set; }
        public string PostProcessAssemblyLocation { get; set; }
        public string PostProcessClass { get; set; }
    }
}
