/*
 * Adapts object-based configurator calls to text-based ones. Each forwarding member turns its
 * arguments into serialization strings, calls the matching member on _c, and rebuilds objects from
 * the text it gets back. Results come back in two ways. Ref parameters are replaced by newly built
 * objects, through LoadLIM or a new list followed by LoadSerialization. Parameter objects passed
 * by value are refilled in place through their own LoadSerialization. Members with no text form
 * throw the exception that NotSerialized builds, setter-only properties drop what they are given,
 * and members that take only ints, bools, enums, Guids or strings pass them on unchanged.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Linq;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;

namespace WeltaRia
{
    // The members of IConfiguratorNoDomain that WrapConfiguratorInterface.cs lacks. Each one that IConfigurator offers in
    // serialized form crosses as text, as the members there do; the lookups IConfigurator has no serialized form for
    // (brand question lists, PK caches, custom PK functions) throw NotSupportedException, as the serialized
    // configurators do for the assessment grid.
    public partial class WrapConfiguratorInterface
    {
        /// <summary>
        /// Returns the exception instead of throwing it, so each member below writes its own throw
        /// statement. A non-void body that only throws compiles without a return, and the stack
        /// trace starts at the member that was called.
        /// </summary>
        private static NotSupportedException NotSerialized(string member)
        {
            return new NotSupportedException(member + " has no serialized form in IConfigurator.");
        }

        /// <summary>
        /// Always builds a new clsLineItemMaster from the text, so a caller's ref variable ends up
        /// pointing at a different object than the one it passed in. Any other reference to the old
        /// object keeps the state it had before the call.
        /// </summary>
        private static clsLineItemMaster LoadLIM(string serialization)
        {
            clsLineItemMaster lim = new clsLineItemMaster();
            lim.LoadSerialization(serialization);
            return lim;
        }

        public BrandList GetBrands(BrandList lBrands, bool AllowPKModifications)
        {
            BrandList result = new BrandList();
            // A null lBrands is sent as a null string instead of failing here. The result is
            // always a new BrandList loaded from whatever text comes back.
            result.LoadSerialization(_c.GetBrandsSerialized(lBrands?.GetSerialization(), AllowPKModifications));
            return result;
        }

        /// <summary>
        /// Every member from here through RunCustomPKFunction throws straight away. Callers reach
        /// none of the lookup or cache logic through this class and must catch
        /// NotSupportedException or call these on a configurator that has them.
        /// </summary>
        public List<AssessmentTQGridConfiguration> GetAssessmentGridConfiguration(List<int> brands) { throw NotSerialized(nameof(GetAssessmentGridConfiguration)); }
        public Guid? GetQuestionGroupForWindowQuestion(Guid QuestionID, int BrandID) { throw NotSerialized(nameof(GetQuestionGroupForWindowQuestion)); }
        public NameGuidValueList GetWindowQuestionGroupsForBrand(int BrandID) { throw NotSerialized(nameof(GetWindowQuestionGroupsForBrand)); }
        public NameGuidValueList GetWindowQuestionsForBrand(Guid GroupID, int BrandID) { throw NotSerialized(nameof(GetWindowQuestionsForBrand)); }
        public NameGuidValueList GetWindowAnswersForBrand(Guid QuestionID, int BrandID) { throw NotSerialized(nameof(GetWindowAnswersForBrand)); }
        public SeriesWindowSetInfoList GetSeriesForBrand(int BrandID) { throw NotSerialized(nameof(GetSeriesForBrand)); }
        public NameGuidValueList GetWrappingQuestionGroupsForBrand(int BrandID) { throw NotSerialized(nameof(GetWrappingQuestionGroupsForBrand)); }
        public NameGuidValueList GetWrappingQuestionsForBrand(Guid GroupID, int BrandID) { throw NotSerialized(nameof(GetWrappingQuestionsForBrand)); }
        public InTreeList GetProductCategoriesForBrand(int brandID) { throw NotSerialized(nameof(GetProductCategoriesForBrand)); }
        public InTreeList GetSeriesFamiliesForBrand(int brandID) { throw NotSerialized(nameof(GetSeriesFamiliesForBrand)); }
        public NameGuidValueList GetWrappingAnswersForBrand(Guid WrappingQuestionID, int BrandID) { throw NotSerialized(nameof(GetWrappingAnswersForBrand)); }
        public Guid? GetQuestionGroupForWrappingQuestion(Guid QuestionID, int BrandID) { throw NotSerialized(nameof(GetQuestionGroupForWrappingQuestion)); }
        public NameGuidValueList GetWindowsetQuestionsForBrand(int BrandID) { throw NotSerialized(nameof(GetWindowsetQuestionsForBrand)); }
        public NameGuidValueList GetWindowsetAnswersForBrand(Guid QuestionID, int BrandID) { throw NotSerialized(nameof(GetWindowsetAnswersForBrand)); }
        public NameGuidValueList GetGrilleAppQuestionsForBrand(int BrandID) { throw NotSerialized(nameof(GetGrilleAppQuestionsForBrand)); }
        public NameGuidValueList GetGrilleAppAnswersForBrand(Guid QuestionID, int BrandID) { throw NotSerialized(nameof(GetGrilleAppAnswersForBrand)); }
        public NameIDList GetGrilleAppsForBrand(int BrandID) { throw NotSerialized(nameof(GetGrilleAppsForBrand)); }
        public NameIDList GetGrillePatternsForBrand(int BrandID) { throw NotSerialized(nameof(GetGrillePatternsForBrand)); }
        public NameIDList GetMullsForBrand(int BrandID, int Orientation) { throw NotSerialized(nameof(GetMullsForBrand)); }
        public NameGuidValueList GetMullValuesForBrand(int BrandID) { throw NotSerialized(nameof(GetMullValuesForBrand)); }
        public NameIDList GetMullTypes() { throw NotSerialized(nameof(GetMullTypes)); }
        public NameIDList GetMullExtensibleQuestionsForBrand(int BrandID) { throw NotSerialized(nameof(GetMullExtensibleQuestionsForBrand)); }
        public NameIDList GetMullExtensibleAnswersForBrand(int QuestionID, int BrandID) { throw NotSerialized(nameof(GetMullExtensibleAnswersForBrand)); }
        public NameGuidValueList GetWindowDimensionsForBrand(int BrandID) { throw NotSerialized(nameof(GetWindowDimensionsForBrand)); }
        public NameGuidValueList GetWindowDimensionAnswersForBrand(Guid WindowDimensionID, int BrandID) { throw NotSerialized(nameof(GetWindowDimensionAnswersForBrand)); }
        public NameGuidValueList GetWindowsetDimensionsForBrand(int BrandID) { throw NotSerialized(nameof(GetWindowsetDimensionsForBrand)); }
        public NameGuidValueList GetWindowsetDimensionAnswersForBrand(Guid DimensionID, int BrandID) { throw NotSerialized(nameof(GetWindowsetDimensionAnswersForBrand)); }
        public InTreeList GetProductTreeForBrand(int BrandID) { throw NotSerialized(nameof(GetProductTreeForBrand)); }
        public IDictionary<string, string> GetLimitationsListForWindowset(int windowsetId) { throw NotSerialized(nameof(GetLimitationsListForWindowset)); }
        public IEnumerable<string> GetValidWindowCallSizesForWindowset(int windowsetId, FrameMeasurementType measurementType, clsLineItemMaster lim) { throw NotSerialized(nameof(GetValidWindowCallSizesForWindowset)); }
        public clsLineItemMaster GetLineItemMasterFromXML(XElement lineElem, out Dictionary<string, PKConversionErrorLevels> errors) { throw NotSerialized(nameof(GetLineItemMasterFromXML)); }
        public CustomDimension GetPKTestingCustomDimensions(int windowsetId) { throw NotSerialized(nameof(GetPKTestingCustomDimensions)); }
        public bool NewLineItemMasterFromFrameSize(int windowsetID, GlobalChangeList attributes, ref clsLineItemMaster lim, ref float frameWidth, ref float frameHeight, out GlobalChangesResultInfoList results) { throw NotSerialized(nameof(NewLineItemMasterFromFrameSize)); }
        public bool NewLineItemMasterFromCustomDimension(int windowsetID, GlobalChangeList attributes, ref clsLineItemMaster lim, Dictionary<string, string> customDimensionsAndAnswers, out GlobalChangesResultInfoList results) { throw NotSerialized(nameof(NewLineItemMasterFromCustomDimension)); }
        public object GetPKDataCache(string pkCacheMRUInformationFilePath) { throw NotSerialized(nameof(GetPKDataCache)); }
        public object GetPKDataCacheWithSpecifiedCacheExclusions(List<PKDLLTypes> PKCacheExclusions, string pkCacheMRUInformationFilePath, bool allowLimitedCache) { throw NotSerialized(nameof(GetPKDataCacheWithSpecifiedCacheExclusions)); }
        public void RunFirstLoadInitialization(object PKCache) { throw NotSerialized(nameof(RunFirstLoadInitialization)); }
        public void RunForLoadInitializationForNonPKCacheData(InitializationForNonPKCacheDataParms param) { throw NotSerialized(nameof(RunForLoadInitializationForNonPKCacheData)); }
        public void RunForLoadTranslationsData() { throw NotSerialized(nameof(RunForLoadTranslationsData)); }
        public object RunCustomPKFunction(int libraryId, string functionName, bool createWindowgroupFromFirstParameter, object[] parameters) { throw NotSerialized(nameof(RunCustomPKFunction)); }

        // Objects that can't cross as text: the wrapped configurator keeps its own.
        public object PKDataCache { set { } }
        public bool RunningCacheGeneration { set { } }
        public AProgrammingPoints ProgrammingPoints { set { } }
        public IAssessmentConfiguratorController AssessmentConfiguratorController { set { } }

        public ManufacturerMeasurementTypes GetBackendMeasurementType()
        {
            return _c.GetBackendMeasurementType();
        }

        /// <summary>
        /// The line item master crosses as text in both directions. The caller's variable is
        /// replaced with the object rebuilt from the returned text, so edits made on the other side
        /// show up only through that new object. A null lom throws before anything is forwarded.
        /// </summary>
        public bool GenerateBOM(ref clsLineItemMaster lom)
        {
            string s = lom.GetSerialization();
            bool retVal = _c.GenerateBOM(ref s);
            lom = LoadLIM(s);
            return retVal;
        }

        public bool GenerateBOMForUnitConfig(ref clsLineItemMaster lom)
        {
            string s = lom.GetSerialization();
            bool retVal = _c.GenerateBOMForUnitConfig(ref s);
            lom = LoadLIM(s);
            return retVal;
        }

        /// <summary>
        /// Params is not passed by ref, so the result can only reach the caller by reloading the
        /// same instance. LoadSerialization overwrites its state with the returned text after the
        /// call.
        /// </summary>
        public bool NewLineItemMasterFromNameValuePairs(ConfiguratorLineItemMasterFromNameValuesParams Params)
        {
            string s = Params.GetSerialization();
            bool retVal = _c.NewLineItemMasterFromNameValuePairs(ref s);
            Params.LoadSerialization(s);
            return retVal;
        }

        public bool NewLineItemMasterFromWindowSetID(ConfiguratorLineItemMasterParams parameters)
        {
            string s = parameters.GetSerialization();
            bool retVal = _c.NewLineItemMasterFromWindowSetID(ref s);
            parameters.LoadSerialization(s);
            return retVal;
        }

        public bool NewLineItemMasterFromQuickCode(ConfiguratorLineItemMasterParams Params)
        {
            string s = Params.GetSerialization();
            bool retVal = _c.NewLineItemMasterFromQuickCode(ref s);
            Params.LoadSerialization(s);
            return retVal;
        }

        /// <summary>
        /// Unlike NewLineItemMasterFromWindowSetID, which takes the same parameter type, this
        /// passes the text by value and never reloads multiParams. Only the bool result comes back
        /// to the caller.
        /// </summary>
        public bool NewQuickProject(ConfiguratorLineItemMasterParams multiParams)
        {
            return _c.NewQuickProject(multiParams.GetSerialization());
        }

        public bool NewEDILineItemMaster(ref clsLineItemMaster lom, EDIConfiguratorData EdiData, ref string ErrorMessage)
        {
            string s = lom.GetSerialization();
            // Only lom and ErrorMessage are read back after the call. EdiData goes one way, and a
            // null EdiData is sent as a null string.
            bool retVal = _c.NewEDILineItemMaster(ref s, EdiData?.GetSerialization(), ref ErrorMessage);
            lom = LoadLIM(s);
            return retVal;
        }

        public string[] GetBomItemNames(ConfiguratorBomItemTypes itemType)
        {
            return _c.GetBomItemNames(itemType);
        }

        /// <summary>
        /// The list is rebuilt as a new NameIDList instead of being refilled, so a caller holding
        /// the old list object sees no change. The same replace-by-new step is used for attributes
        /// and olim below.
        /// </summary>
        public bool GetWindowsetsForPKTesting(ref NameIDList windowsets)
        {
            string s = windowsets.GetSerialization();
            bool retVal = _c.GetWindowsetsForPKTesting(ref s);
            windowsets = new NameIDList();
            windowsets.LoadSerialization(s);
            return retVal;
        }

        public bool GetAttributeListForPKTesting(ref PreferenceGroup attributes)
        {
            string s = attributes.GetSerialization();
            bool retVal = _c.GetAttributeListForPKTesting(ref s);
            attributes = new PreferenceGroup();
            attributes.LoadSerialization(s);
            return retVal;
        }

        public bool NewLineItemMasterFromStandardSize(int windowsetID, GlobalChangeList attributes, ref clsLineItemMaster lim, ref string widthDisplayName, ref string heightDisplayName, ref string nextWidthDisplayName, ref string nextHeightDisplayName, out GlobalChangesResultInfoList Results)
        {
            string s = lim.GetSerialization();
            string sResults;
            // The four display-name strings are passed straight through by ref, while lim and the
            // results go through text. A null attributes list is sent as null.
            bool retVal = _c.NewLineItemMasterFromStandardSize(windowsetID, attributes?.GetSerialization(), ref s, ref widthDisplayName, ref heightDisplayName, ref nextWidthDisplayName, ref nextHeightDisplayName, out sResults);
            lim = LoadLIM(s);
            // Results is always set to a list, even when the text that comes back is null or
            // empty, so callers can iterate it without a null check. It is only loaded when there
            // is text to parse.
            Results = new GlobalChangesResultInfoList();
            if (!string.IsNullOrEmpty(sResults))
            {
                Results.LoadSerialization(sResults);
            }
            return retVal;
        }

        /// <summary>
        /// Only plain values cross here, so the ref count is passed straight through without any
        /// conversion.
        /// </summary>
        public bool CalculateNumberOfStandardFrameSizeAvailable(int windowsetID, ref int numberOfFrameSizeAvailable)
        {
            return _c.CalculateNumberOfStandardFrameSizeAvailable(windowsetID, ref numberOfFrameSizeAvailable);
        }

        /// <summary>
        /// Builds a new list from the returned text, leaving linesToBuild as it was. A null
        /// linesToBuild throws before the call.
        /// </summary>
        public LineItemMasterList BuildLineItemMastersFromAssessment(LineItemMasterList linesToBuild, bool configuratorCalledFromPurchaseView)
        {
            LineItemMasterList result = new LineItemMasterList();
            result.LoadSerialization(_c.BuildLineItemMastersFromAssessment(linesToBuild.GetSerialization(), configuratorCalledFromPurchaseView));
            return result;
        }

        /// <summary>
        /// The BOM is already text, so the ref string is handed through as it is.
        /// </summary>
        public bool ModifyBom(ref string BomXML, Guid LineItemID)
        {
            return _c.ModifyBom(ref BomXML, LineItemID);
        }

        /// <summary>
        /// One-way: the line item master is sent as text, and nothing is read back into lom.
        /// </summary>
        public bool LoadLineItemMaster(clsLineItemMaster lom)
        {
            return _c.LoadLineItemMaster(lom.GetSerialization());
        }

        /// <summary>
        /// Works like GenerateBOM. The current state is sent out, and the caller's variable is
        /// replaced with the object rebuilt from the text that comes back.
        /// </summary>
        public bool GetLineItemMaster(ref clsLineItemMaster lom)
        {
            string s = lom.GetSerialization();
            bool retVal = _c.GetLineItemMaster(ref s);
            lom = LoadLIM(s);
            return retVal;
        }

        /// <summary>
        /// lom goes one way while Data comes back by ref. Compare SetPKData, where Data goes in and
        /// lom is the value rebuilt on return.
        /// </summary>
        public bool GetPKData(clsLineItemMaster lom, ref string Data)
        {
            return _c.GetPKData(lom.GetSerialization(), ref Data);
        }

        public bool SetPKData(ref clsLineItemMaster lom, string Data)
        {
            string s = lom.GetSerialization();
            bool retVal = _c.SetPKData(ref s, Data);
            lom = LoadLIM(s);
            return retVal;
        }

        /// <summary>
        /// Both overloads send the line item master as text and return the ArrayList exactly as it
        /// is received. The second also passes the DrawSection number through.
        /// </summary>
        public ArrayList GetPrimeContainers(clsLineItemMaster lom)
        {
            return _c.GetPrimeContainers(lom.GetSerialization());
        }

        public ArrayList GetPrimeContainers(clsLineItemMaster lom, int DrawSection)
        {
            return _c.GetPrimeContainers(lom.GetSerialization(), DrawSection);
        }

        /// <summary>
        /// Takes a line item master that is already in text form, so the caller does the
        /// serialization.
        /// </summary>
        public string GetWindowGroupReportingXML(string sLIMSerialization)
        {
            return _c.GetWindowGroupReportingXML(sLIMSerialization);
        }

        public bool NewWindowGroupFromWSIDAndLayout(int WSID)
        {
            return _c.NewWindowGroupFromWSIDAndLayout(WSID);
        }

        /// <summary>
        /// The lead time comes back as a string. Nothing is rebuilt.
        /// </summary>
        public string GetLeadTime(clsLineItemMaster lom)
        {
            return _c.GetLeadTime(lom.GetSerialization());
        }

        public bool ValidItemCode(string Code)
        {
            return _c.ValidItemCode(Code);
        }

        /// <summary>
        /// Every method from here down to TranslateLineItemDescription follows the same in-place
        /// pattern as NewLineItemMasterFromNameValuePairs. The exceptions are ApplyQuantityChange,
        /// which replaces lom, and UpdateLineItem, which replaces olim.
        /// </summary>
        public bool UpdateLineItemMasterForCopy(CallConfiguratorCopyParams copyParams)
        {
            string s = copyParams.GetSerialization();
            bool retVal = _c.UpdateLineItemMasterForCopy(ref s);
            copyParams.LoadSerialization(s);
            return retVal;
        }

        public bool ApplyGlobalChanges(GlobalChangesParameters Params)
        {
            string s = Params.GetSerialization();
            bool retVal = _c.ApplyGlobalChanges(ref s);
            Params.LoadSerialization(s);
            return retVal;
        }

        public bool ApplyGlobalChangesSeries(GlobalChangesSeriesParameters Params)
        {
            string s = Params.GetSerialization();
            bool retVal = _c.ApplyGlobalChangesSeries(ref s);
            Params.LoadSerialization(s);
            return retVal;
        }

        public bool ApplyQuantityChange(ref clsLineItemMaster lom, float NewQuantity, ref string ErrorMessage)
        {
            string s = lom.GetSerialization();
            bool retVal = _c.ApplyQuantityChange(ref s, NewQuantity, ref ErrorMessage);
            lom = LoadLIM(s);
            return retVal;
        }

        /// <summary>
        /// Uses clsLineItem rather than a master, so LoadLIM cannot be used here and a new
        /// clsLineItem is loaded by hand. UpdatePrice is forwarded as it is.
        /// </summary>
        public bool UpdateLineItem(ref clsLineItem olim, bool UpdatePrice)
        {
            string s = olim.GetSerialization();
            bool retVal = _c.UpdateLineItem(ref s, UpdatePrice);
            olim = new clsLineItem();
            olim.LoadSerialization(s);
            return retVal;
        }

        public bool LoadNewLineItemMasterFromUnitConfig(ref clsLineItemMaster oLIM)
        {
            string s = oLIM.GetSerialization();
            bool retVal = _c.LoadNewLineItemMasterFromUnitConfig(ref s);
            oLIM = LoadLIM(s);
            return retVal;
        }

        /// <summary>
        /// The enum return code is passed straight through. The translated description comes back
        /// only inside the reloaded Params.
        /// </summary>
        public TranslatorReturnCodes TranslateLineItemDescription(CallConfiguratorTranslateLineItemDescriptionParams Params)
        {
            string s = Params.GetSerialization();
            TranslatorReturnCodes retVal = _c.TranslateLineItemDescription(ref s);
            Params.LoadSerialization(s);
            return retVal;
        }

        /// <summary>
        /// inputParam is sent as text, and the typed output returned by the call is handed back
        /// directly without any text step.
        /// </summary>
        public PKTestingReconstructConfigurationOutput ReconstructConfiguration(UpdateProductKnowledgeParams inputParam)
        {
            return _c.ReconstructConfiguration(inputParam.GetSerialization());
        }

        public bool DoStockUnitReverseLookup(clsLineItemMaster lineItemMaster, bool generateAllHashCodes, out StockUnitHashCodeList hashCodes)
        {
            string s = lineItemMaster.GetSerialization();
            string sHashCodes;
            bool retVal = _c.DoStockUnitReverseLookup(ref s, generateAllHashCodes, out sHashCodes);
            // hashCodes is always assigned to a new list. It stays empty when the returned
            // hash-code text is null or empty, and is loaded from that text otherwise.
            hashCodes = new StockUnitHashCodeList();
            if (!string.IsNullOrEmpty(sHashCodes))
            {
                hashCodes.LoadSerialization(sHashCodes);
            }
            return retVal;
        }
    }
}
