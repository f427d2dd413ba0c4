/*
 * Declares integer-backed enumerations for rule kinds, question kinds, rule actions, comparison
 * operators, drawing settings, pricing variables and lookup columns, with no methods or state of
 * their own. All but PriceModProperties give zero to a member named NotSet, NotSpecified or None,
 * so a default-initialized variable of those types holds that member. Apart from
 * BOMLookupColumnTypes, every member after the zero one takes the next integer in declaration
 * order, so a member's value depends on its position. Inserting or reordering members therefore
 * changes the integer behind every later member, and any code that handles these values as
 * integers would then see a different member. The System import supplies the ObsoleteAttribute
 * used on the drawing offset members.
 */
using System;

namespace WeltaRiaEditor.PKScriptGenerator
{
    /// <summary>
    /// Internal, so only code in this assembly can name it; after NotSet at zero the five kinds run
    /// 1 through 5, with Import as 5.
    /// </summary>
    internal enum ScriptComponentTypes
    {
        NotSet = 0,
        Subroutine,
        Function,
        Class,
        Region,
        Import
    }

    /// <summary>
    /// Values follow declaration order from NotSet at zero, so TargetBaseUnit is 9, Grille is 10
    /// and Grille_InputValue is 11.
    /// </summary>
    public enum SimpleRuleQuestionTypes
    {
        NotSet = 0,
        WindowQuestion,
        WrappingQuestion,
        GrilleAppQuestion,
        GrilleApp,
        GrillePattern,
        WindowDimension,
        TargetAssembly,
        TargetPart,
        TargetBaseUnit,

        // Named by 034's templates logic (appended).
        Grille,
        Grille_InputValue,
        List,
        Text,
        // Named by 147's BOM generator logic (appended).
        GrilleApplicationQuestionType, GrilleApplicationType, GrillePatternType, ParameterQuestionType, Question,
        /// <summary>
        /// Lower-case names such as grille_layout are kept exactly as written, so ToString returns
        /// them in that casing and a case-sensitive Enum.Parse needs the same spelling.
        /// </summary>
        WrappingParameterQuestionType, grille_layout, grille_length, grille_question, window_question, wrap_question
    }

    /// <summary>
    /// The largest enumeration here: WindowQAFilter is 1 and SetDrawingParameterValue 32, so
    /// ActionRule, the next member, is 33 and UnsetSubfolder reaches 72.
    /// </summary>
    public enum SimpleRuleTypes
    {
        NotSet = 0,
        WindowQAFilter,
        WrappingQAFilter,
        WindowQADefault,
        WindowTransform,
        WrappingQADefault,
        GrilleAppQAFilter,
        GrilleAppQADefault,
        GrilleAppAndPatternFilter,
        Pricing,
        SwitchPriceBook,
        WindowAssemblyExclusion,
        WrappingAssemblyExclusion,
        WindowAssmInstrExclusion,
        WrappingAssmInstrExclusion,
        WindowPartExclusion,
        WrappingPartExclusion,
        WindowPartInstrExclusion,
        WrappingPartInstrExclusion,
        WindowRoutingCodeExclusion,
        WrappingRoutingCodeExclusion,
        WindowAssmInstrValue,
        WrappingAssmInstrValue,
        WindowPartValue,
        WrappingPartValue,
        WindowPartCode,
        WrappingPartCode,
        WindowPartInstrValue,
        WrappingPartInstrValue,
        GrilleAppDefault,
        GrillePatternDefault,
        SwitchDrawingParametric,
        SetDrawingParameterValue,

        // Named by 034's templates logic (appended).
        ActionRule,
        AddAssemblyRule,
        AddHardwareRule,
        AddPartRule,
        AlternateHardwareRule,
        AlternatePartRule,
        AssemblyMUOMQuantityCalculationRule,
        AssemblyParameterQuantityCalculationRule,
        AssemblySubstitutionRule,
        ChangeDefaultListSelectionRule,
        ChangeDefaultNoteRule,
        ChangeDefaultSelectionRule,
        ChangeDefaultTextSelectionRule,
        DrawingRule,
        FuzzyComputeALGORule,
        GrilleClearCell,
        GrillePatternAppend,
        GrilleSetCell,
        GroupRule,
        HSActivationRule,
        HSDeactivationRule,
        HardwareSubstitutionRule,
        ItemQuantityCalculationRule,
        MDataPricingRule,
        NoteRule,
        PartMUOMQuantityCalculationRule,
        PartParameterQuantityCalculationRule,
        PartSubstitutionRule,
        ProductTypeDrawingRule,
        ResetQANote,
        SelectionRule,
        SetQANote,
        SetSubfolder,
        SubfolderApply,
        SubfolderMerge,
        SubfolderOrMerge,
        SubstituteAssemblyRule,
        SubstitutePartRule,
        UniformAnswerChangeDefaultSelectionRule,
        UnsetSubfolder,

        // Named by 188's rule view (appended).
        BOMAssemblyDown,
        BOMAssemblyOver,
        BOMAssmInstrAdd,
        BOMAssmInstrRemove,
        BOMPartInstrAdd,
        BOMPartInstrRemove,
        BOMPartAdd,
        BOMPartErase,
        BOMPartOffsetUp,
        BOMPartOffsetDown,
        BOMPartOversize,
        BOMPartUndersize,
        BOMPartAssmInstrAdd,
        BOMPartAssmInstrRemove,
        BOMPartPartInstrAdd,
        BOMPartPartInstrRemove,
        BOMOpGenAdd,
        BOMOpGenRemove,
        RuleTypeBOMAssembly,
        /// <summary>
        /// Every Predicate member sits directly after the member it extends, so the two differ by
        /// one in value; RuleTypeBOMAssembly is 91 and RuleTypeBOMAssemblyPredicate 92.
        /// </summary>
        RuleTypeBOMAssemblyPredicate,
        RuleTypeBOMInstructionAlert,
        RuleTypeBOMInstructionAlertPieceCount,
        RuleTypeBOMInstructionHasAssembly,
        RuleTypeBOMInstructionHasAssemblyPredicate,
        RuleTypeBOMPartAssemblyControl,
        RuleTypeBOMPartAssemblyControlPredicate,
        RuleTypeBOMPartInstructionHasPart,
        RuleTypeBOMPartInstructionHasPartPredicate,
        RuleTypeBOMPartInstructionQuantity,
        RuleTypeBOMPartInstructionQuantityPredicate,
        RuleTypeBOMPartIsStructure,
        RuleTypeBOMPartIsStructurePredicate,
        RuleTypeBOMPartQuantity,
        RuleTypeBOMPartQuantityPredicate,
        RuleTypeBOMRoutingCodeIsOption,
        RuleTypeBOMRoutingCodeIsOptionPredicate,

        // Named by 147's BOM rule comments (appended).
        WindowAssemblyUnitExclusion, DepartmentAssemblyUnitExclusion, DepartmentAssmInstrExclusion,
        WindowUnitAssemblyInstrValueAssignment, DepartmentUnitAssemblyInstrValueAssignment,
        /// <summary>
        /// Putting several names on one line changes nothing about numbering; each comma-separated
        /// name still takes the next integer in order.
        /// </summary>
        WindowAssmRoutingExclusion, DepartmentAssmRoutingExclusion, WindowAssmPartExclusion, DepartmentAssmPartExclusion,
        WindowAssmPartIDValueAssignment, DepartmentAssmPartIDValueAssignment, WindowAssmPartValueAssignment,
        DepartmentAssmPartValueAssignment, DepartmentPartInstrExclusion, WindowPartInstrValueAssignment,
        DepartmentPartInstrValueAssignment,
        // Named by 147's BOM generator logic (appended).
        AddAssembly, AddAssmInstr, AddBOMAssembly, AddPartInstr, AssemblyAdvancedFunction, AssemblyEqual,
        AssemblyInstructionEqual, AssemblyInstructionLike, AssemblyInstructionNoPrice, AssemblyInstructionPriced, AssemblyLike,
        BaseUnitAdvancedFunction, CopyFrame, CustomPart, ExcludeCODERule, PartEqual, PartInstructionEqual, PartInstructionLike,
        PartInstructionNoPrice, PartInstructionPriced, PartLike, PartPrefixEqual, PartPrefixLike, ProductType, RemoveAssembly,
        /// <summary>
        /// RemovePart here belongs to SimpleRuleTypes and is a distinct value from
        /// SRActions.RemovePart; the two share a name but not a type or an integer, so neither
        /// converts to the other without a cast through int.
        /// </summary>
        RemoveAssmInstr, RemovePart, RemovePartByText, RemovePartInstr, RequiredPart, RequiredPartBOM, RoutingCode, SetPart,
        SetPartByText, ShapeAdvancedFunction, StartingBay,
        // Named by 188's rule builder (appended).
        AdvancedCalcs, AssyAdd, AssyBasePartPriceAdd, AssyBasePartPriceSet, AssyBasePrice, AssyFinishCodeFixedPrice,
        AssyFinishCodeFixedPriceAdd, AssyFinishCodeFixedPriceSet, AssyFinishCodePricePerProfileInch,
        AssyFinishCodePricePerSquareFoot, AssyFinishCodeTablePrice, AssyFinishCodeTablePriceAdd,
        AssyFinishCodeTablePriceSet, AssyPricePerPart, AssyPricingTable, AssySizingComponent,
        AssySizingComponentOverride, AutoAssemblyReplacement, AutoBOMAddition, AutoBaseDrilling,
        AutoExactSubAssemblyReplacement, AutoExactSubPartReplacement, AutoPartForceHiding, AutoPartForceShowing,
        AutoPartHiding, AutoPartReflexiveDefinition, AutoPartReflexivePriceModifier, AutoPartReflexiveQuantity,
        AutoPartReplacement, AutoPartShowing, AutoSubAssemblyOmission, AutoSubPartAddition, AutoSubPartOmission,
        AutomaticField, BOMASIFunction, BOMAssemblyInstructionAdd, BOMAssemblyInstructionProductCodes,
        BOMAssemblyInstructionRemove, BOMAssemblyInstructionSerialNumbers, BOMAssmInstrProperty,
        BOMAssmInstrPropertyEvalAndSet, BOMExcludeAssembly, BOMExcludeAssemblyInstruction, BOMExcludeOccurrence,
        BOMExcludePart, BOMExcludePartInstruction, BOMIncludeAssembly, BOMIncludeAssemblyInstruction,
        BOMIncludeOccurrence, BOMIncludePart, BOMIncludePartInstruction, BOMInstructionValue,
        BOMOptionsByPartInstrProperty, BOMOptionsByPartInstrPropertyEvalAndSet, BOMOptionsProperty,
        BOMOptionsPropertyEvalAndSet, BOMOtherValue, BOMPartAssemblyAdd, BOMPartAssemblyRemove, BOMPartInstructionAdd,
        BOMPartInstructionProductCodes, BOMPartInstructionRemove, BOMPartInstructionSerialNumbers, BOMPartRemove,
        BOMPartReplace, BOMProductCodePartAdd, BOMProductCodePartRemove, BOMProductCodePartReplace, BOMProperty,
        BOMPropertyEvalAndSet, BOMQuantity, BOMRoutingCodeValue, BOMRoutingCodesAddAssembly, BOMRoutingCodesAddPart,
        BOMTotalAssemblyValue, BOMValue, BOMVarianceValue, BOMVirtualLookup, BalusterAppliedSourceRule,
        BalusterAppliedTargetRule, BuyUp, CPQModelToOracle, CPQModelToOracleForUpdateBOM, CPQModelToOracleWeb, Chain,
        ChangeLabel, ChangeTip, ConditionalExclude, ConditionalInclude, CopyHardware, CopySection, DataWarehouse,
        DeleteDrillingDefinition, DeleteDrillingHoles, DeleteDrillingHolesRectangle, DisallowanceBOMTree,
        DisallowanceBOMTreeForceHiding, DisplayMessage, DrawingDisplayByAnswer, DrawingDisplayByCustomAnswer,
        DrillingDefinition, DrillingHole, DrillingRectangle, EligibilityChange, EligibilityTransactionDefault,
        EnableDisable, Engineering, EvaluateRules, Exclude, FabLock, FillerAppliedSourceRule, FillerAppliedTargetRule,
        HardwareAppliedSourceRule, HardwareAppliedTargetRule, HideField, Include, LaborAssmProperty,
        LaborAssmPropertyEvalAndSet, LaborPartProperty, LaborPartPropertyEvalAndSet, LaborRoutingCodeProperty,
        LaborRoutingCodePropertyEvalAndSet, OpenLink, OracleToCPQModel, PartAssemblyMod, PartBaseDependentPricingTable,
        PartBaseDependentPricingTableAdd, PartBool, PartFinishCode, PartInstrProperty, PartInstrPropertyEvalAndSet,
        PartProperty, PartPropertyEvalAndSet, Pasting, PersonalizeData, PricingEvalAndSet, PricingProperty,
        PricingSection, ProductDisplayByAnswer, ProductDisplayByAnswerEvalAndSet, ProductDisplayByCustomAnswer,
        ProductDisplayByGroup, ProductDisplayByProductType, Production, QuickLiteAppliedSourceRule, ResetAnswer, Sales,
        SetCommodity, SetCosting, SetFab, SetHardware, SetLaborCost, SetMaterialCost, SetPricing, SetPricingFactor,
        SetPricingGroup, SetPricingMargin, SetVisibility, ShopDrawingQuantityFormulaCondition, ShowHide, ShowHideGrid,
        SplitterAppliedSourceRule, SplitterAppliedTargetRule, TableLookupDuringCheckout, UserSubPartAddition,
        /// <summary>
        /// These three end the list, so they hold the highest values of this type.
        /// </summary>
        Validation, ValidationPricingProperty, ValidationProductElement
    }

    /// <summary>
    /// These actions are used as return values for SimpleRule System objects
    /// </summary>
    public enum SRActions
    {
        /// <summary>
        /// None is zero, so an action that is never assigned reads as None rather than any real
        /// action.
        /// </summary>
        None = 0,
        Hide,
        Show,
        Disable,
        Enable,
        ShowAndDisable,
        ShowAndEnable,
        Set,
        PlusEquals,
        TimesEquals,
        GoTo,
        And,
        Custom,
        ConcatenateA2B,
        ConcatenateB2A,
        Or,
        MinusEquals,
        DivideEquals,

        /// <summary>
        /// Blank lines only group members visually; numbering continues, so SetQuantity is 18 right
        /// after DivideEquals at 17.
        /// </summary>
        SetQuantity,
        PlusQuantity,
        MinusQuantity,
        TimesQuantity,
        DivideQuantity,

        /// <summary>
        /// SetItemNumber is 23, following DivideQuantity at 22, and RunCustAction is 24.
        /// </summary>
        SetItemNumber,

        RunCustAction,

        /// <summary>
        /// Pass is 25, so AddPart, which follows, is 26 and RemovePart is 31.
        /// </summary>
        Pass,

        // Named by 034's templates logic (appended).
        AddPart,
        JusticeCheckAllFutureOptions,
        JusticeRemoveAllFutureOptions,
        NotExistsBeginList,
        NotExistsEndList,
        RemovePart,
        RequireAnswer,
        // Named by 147's BOM generator logic (appended).
        AddCustomValue, AppendStr, Decrease, Equal, Exit, Increase, Increment, Multiply, PrefixStr, Remove, RemoveGrilles,
        // Named by 188's rule builder (appended).
        CustomFilterFunction, Evaluate, Exclude, Include
    }

    /// <summary>
    /// Members carry no relation to one another, so nothing here makes PolygonNotRectangle a case
    /// of Polygon; code that should treat both alike has to test for each.
    /// </summary>
    public enum ShapeGroups
    {
        NotSpecified = 0,
        Radius,
        Polygon,
        PolygonNotRectangle
    }

    public enum QuestionConditionTypes
    {
        NotSpecified = 0,
        MultiChoiceAnswer,
        FreeText,
        FreeNumeric,

        // Named by 188's rule builder (appended).
        Equals
    }

    /// <summary>
    /// NotSet is 0 and QACondition through PricingAction run 1 to 7, so ConditionString is 8.
    /// </summary>
    public enum CustomFunctionTypes
    {
        NotSet = 0,
        QACondition,
        QAAction,
        PricingCondition,
        PricingValue,
        BOMCondition,
        BOMValue,
        PricingAction,

        // Named by 034's templates logic (appended).
        ConditionString,
        ConditionInt,
        ConditionBool,
        FunctionInt,
        FunctionString,
        FunctionPriceCall,
        BOMValueFunctionString,
        // Named by 147's BOM generator logic (appended).
        Window,
        // Named by 188's rule builder (appended).
        Action, BOMValueAction, Condition, CustomAction, Filter, Part, PricingCalc, PricingCustomAction,
        PricingModifier
    }

    /// <summary>
    /// With NotSet at zero, PerWrapping is 1 and PerWoodPanel is 12.
    /// </summary>
    public enum PriceModTypes
    {
        NotSet = 0,
        PerWrapping,
        PerUnit,
        PerContinuousMull,
        PerUnitToUnitMull,
        PerGlass,
        PerSlab,
        PerMull,
        PerIntermediateStile,
        PerIntermediateRail,
        PerStile,
        PerRail,
        PerWoodPanel
    }

    public enum PriceModProperties
    {
        /// <summary>
        /// Unlike every other enumeration here, zero is a real choice rather than an unset marker,
        /// so a default-initialized PriceModProperties selects Value and cannot show that no
        /// property was chosen.
        /// </summary>
        Value = 0,
        Quantity,
        ItemNumber
    }

    public enum RoundingDirections
    {
        /// <summary>
        /// None is zero, so a direction that is never assigned means no rounding rather than
        /// Nearest.
        /// </summary>
        None = 0,
        Nearest,
        Up,
        Down
    }

    public enum ConditionTypes
    {
        /// <summary>
        /// Each member carries two operator strings, and the pairs differ only for Equal and
        /// NotEqual, which pair "=" with "==" and "&lt;&gt;" with "!="; for the four ordering
        /// comparisons both strings are the same.
        /// </summary>
        [ConditionTypeDescriptor("", "")]
        NotSpecified = 0,

        [ConditionTypeDescriptor("=", "==")]
        Equal,

        [ConditionTypeDescriptor("<>", "!=")]
        NotEqual,

        [ConditionTypeDescriptor(">", ">")]
        GreaterThan,

        [ConditionTypeDescriptor(">=", ">=")]
        GreaterThanOrEqual,

        [ConditionTypeDescriptor("<", "<")]
        LessThan,

        [ConditionTypeDescriptor("<=", "<=")]
        LessThanOrEqual
    }

    public enum DrawingRuleTypes
    {
        NotSpecified = 0,

        /// <summary>
        /// Obsolete without the error flag, so referencing StandardOffset or CustomOffset still
        /// builds but raises an obsolete-member warning; keeping them holds them at 1 and 2, so
        /// SetParameterValue stays 3 and SetParametric 4.
        /// </summary>
        [ObsoleteAttribute("Not Used")]
        StandardOffset,

        [ObsoleteAttribute("Not Used")]
        CustomOffset,

        SetParameterValue,
        SetParametric
    }

    public enum DrawingOffsetTypeCatagories
    {
        /// <summary>
        /// Values run from NotSpecified at 0 to EntryDoorOffset at 5.
        /// </summary>
        NotSpecified = 0,

        GlassOffset,

        DLOOffset,

        AdditionDetailOffset,

        PrefitOffset,

        EntryDoorOffset
    }

    /// <summary>
    /// The attribute sits on the type itself, so any use of the type warns, not only uses of its
    /// members.
    /// </summary>
    [ObsoleteAttribute("The standard offset drawing rule type is not used.")]
    public enum StandardDrawingOffsetTypes
    {
        NotSpecified = 0,
        LeftSide,
        RightSide,
        Head,
        Sill
    }

    public enum ParametricParameterValueTypes
    {
        /// <summary>
        /// A parameter value whose kind was never set is NotSpecified, neither StringValue (1) nor
        /// NumericValue (2).
        /// </summary>
        NotSpecified = 0,
        StringValue,
        NumericValue
    }

    public enum CustomSizings
    {
        /// <summary>
        /// NotSpecified and None are separate: a default-initialized value is NotSpecified (0),
        /// while None (1) has to be assigned explicitly.
        /// </summary>
        NotSpecified = 0,
        None,
        CustomWidth,
        CustomHeight,
        CustomBoth
    }

    public enum PricingVariableDimensions
    {
        NotSet = 0,
        Frame,
        Glass,
        RoughOpening,
        Wrapping,
        WindowGroup,
        SubUnit
    }

    public enum PricingVariableVariables
    {
        NotSet = 0,
        UnitedInch,
        Area,
        PerimeterLineal,
        PerimeterRadius,
        UnitedInchRadius
    }

    /// <summary>
    /// Same member names and values as BOMLookupTableTypes (Dimension 1, Attribute 2, Range 3), but
    /// a distinct type, so moving a value between the two needs an explicit cast and relies on both
    /// orders staying aligned.
    /// </summary>
    public enum PricingLookupTypes
    {
        NotSet = 0,
        Dimension,
        Attribute,
        Range
    }

    public enum PricingLookupQuestionTypes
    {
        NotSet = 0,
        SimpleRuleQuestion,
        Template,
        MullValue,
        GrilleApp,
        GrillePattern,
        PricingLookup
    }

    /// <summary>
    /// FrameWidth is 1 and SubUnitFace 20, so PlatformUnitComboledFace is 21 and
    /// WrappingWidthAllUnits 25.
    /// </summary>
    public enum PricingStandardVariables
    {
        NotSet = 0,
        FrameWidth,
        FrameHeight,
        GlassWidth,
        GlassHeight,
        ROHeight,
        ROWidth,
        CallWidth,
        CallHeight,
        TotalLites,
        RectangleLites,
        RadiusLites,
        SpokeLites,
        GothicLites,
        SpiderLites,
        MullThickness,
        WindowGroupHeight,
        WindowGroupWidth,
        SubUnitHeight,
        SubUnitWidth,
        SubUnitFace,
        // Named by 188's rule builder (appended).
        PlatformUnitComboledFace, PlatformUnitComboledHeight, PlatformUnitComboledWidth, WrappingHeightAllUnits,
        WrappingWidthAllUnits
    }

    public enum PricingDimLookupRoundingOrders
    {
        NotSet = 0,
        WidthTotal,
        HeightWidthBoth,
        WidthHeightBoth,
        WidthBoth,
        HeightBoth,
        InterpolateWidthAndHeight
    }

    public enum BOMLookupColumnTypes
    {
        NotSet = 0,
        SimpleRuleQuestion,
        Template,
        /// <summary>
        /// The explicit 4 leaves 3 unused, so no member has value 3 and casting 3 to this type
        /// yields a value Enum.IsDefined rejects; counting resumes from 5, making Dimension 6,
        /// TableLookup 8 and CustomFunction 9.
        /// </summary>
        GrilleApp = 4,
        GrillePattern,
        Dimension,
        SecondaryTarget,
        TableLookup,
        // Named by 147's BOM generator logic (appended).
        CustomFunction, RangeLookupTable, Series,
        // Named by 188's rule builder (appended).
        BOM, CustomColumn, GrilleApplication, MultiSelect, NormalCustom, Question, QuestionColumn,
        SecondaryTargetColumn, TemplateColumn, WindowDimension
    }

    /// <summary>
    /// Mirrors PricingLookupTypes member for member, NotSet 0 through Range 3.
    /// </summary>
    public enum BOMLookupTableTypes
    {
        NotSet = 0,
        Dimension,
        Attribute,
        Range
    }
}
