/*
 * Lists translation tables as one enum: a long run of implicitly numbered members, then a few with
 * explicit, widely spaced numbers. The TypeConverter attribute makes TypeDescriptor.GetConverter
 * return EnumToStringUsingDescription for this type. Two members carry Description attributes
 * whose text differs from their names, so code that reads those attributes sees a different string
 * from the one ToString gives.
 */
using ZALDETIA.CommonLibrary;
namespace WeltaRia
{
    #region RetailProductZaldetiaTreevieableDataLayer
    [System.ComponentModel.TypeConverter(typeof(EnumToStringUsingDescription))]
    public enum TranslationTables
    {
        /// <summary>
        /// Answers is 0, and each member without an explicit value is one above the member before
        /// it. Inserting or reordering a member in this block therefore shifts the number of every
        /// later member in the block.
        /// </summary>
        Answers,
        Dimensions,
        DimensionAnswers,
        GrilleApp,
        GrilleAppAnswer,
        GrilleAppQuestion,
        GrillePattern,
        GrillePatternAnswer,
        GrillePatternQuestion,
        LayoutAnswers,
        LayoutQuestions,
        MullValues,
        QuestionGroups,
        Questions,
        Tree,
        WindowDimensionAnswers,
        WindowDimensions,
        Windows,
        WindowSets,
        WrappingAnswers,
        WrappingQuestionGroups,
        WrappingQuestions,
        MullQuestions,
        MullAnswers,
        Mulls,
        WindowGroupDimensions,
        WindowGroupDimensionAnswers,
        GrilleQuestionGroup,
        GrilleQuestions,
        RoomQuestions,
        RoomAnswers,
        Brands,
        WindowDimensionGroups,
        ConfiguratorSettings,
        WrappingQAGroups,
        Discounts,
        PriceMods, 
        StandardPKMessages,
        DetailDrawings,
        RetailProductCategories,
        /// <summary>
        /// Only this member and RuleActions_Limitations carry a Description attribute, and each
        /// gives text other than its own member name.
        /// </summary>
        [System.ComponentModel.Description("ProductDescriptions")]
        NomenclatureVersionsToWindowSets,
        [System.ComponentModel.Description("LimitationRuleMessages")]
        RuleActions_Limitations,
        LimitationDimLookupMessage,
        LimitationNonDimLookupMessage,
        LimitationRangeLookupMessage,
        ProductTreeMarketingText,
        AnswersHoverData,
        GrilleAppAnswerHoverData,
        WrappingAnswersHoverData,
        LayoutAnswersHoverData,
        DimensionAnswersHoverData,
        WindowDimensionAnswersHoverData,
        GrilleAppTypeAnswerHoverData,
        GrillePatternAnswerHoverData,             
        Templates,
        ProductLists,
        ProductListQuestions,
        ProductListAnswers,
        ProductListTiles,
        DoorModels,
        Steps,
        StandardSizeRecAwards,
        CallSizeGridHeaders,
        ProductListKeywords,
        AnswerTable,
        AnswerAlternativeNames,
        AnswerHoverDataTable,
        AnswerHoverDataAlternativeNames,
        QuestionAlternativeNames,
        QuestionHoverDataAlternativeNames,
        UserQuestionAlternativeNames,
        UserAnswerAlternativeNames,
        UserAnswerHoverDataAlternativeNames,
        DetailedModelVariantTable,
        DetailedModelVariantAlternativeNames,
        DetailedModelVariantHoverDataTable,
        DetailedModelVariantHoverDataAlternativeNames,
        DetailedReportTable,
        DetailedReportAlternativeNames,
        DetailedReportHoverDataTable,
        DetailedReportHoverDataAlternativeNames,
        AssessmentDimension,
        DPAssessmentDimension,
        NameOverride,
        AdvancedMeasure,
        AdvancedMeasureOption,
        DetachedAnswer,
        DimensionGroupDimension,
        Measure,
        MeasureOption,
        OpptyArea,
        QuestionOption,
        WindowQuestion,
        WindowQuestionOption,
        AttrValue,
        AttributeValues,
        DimAttrPricing,
        /// <summary>
        /// Unlike its neighbours, this name is all lower case, so Enum.Parse without ignoreCase
        /// accepts only this exact spelling.
        /// </summary>
        dimattrpricing_tooltip,
        FormulaAttrValue,
        FormulaGroupLimitationFoundValue,
        // Members the business logic names (appended).
        BrandInfo = 100,
        Description = 101,
        // Members the PK libraries name (appended).
        StandardPkLibraryStrings = 206,
        // Members the PK libraries name (appended).
        HierarchyNodes = 313,
        /// <summary>
        /// The explicit numbers below the implicit block leave gaps with no member, such as 102 to
        /// 205 and 207 to 312. Casting an int from a gap still succeeds but yields an unnamed
        /// value, and ToString prints that value as the bare number.
        /// </summary>
        STTRN = 314,
        // Named by the configurator's drawing (132).
        Details = 315,
    } 
    #endregion
}
