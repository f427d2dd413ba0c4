using System;

namespace WeltaRia
{
    /// <summary>
    /// Extend Bar application options for a window.
    /// </summary>
    public enum ExtendFrom
    {
        Inside,
        Outside,
        Center,
        BigPiece,
        Both,
        E1,
        E2,
        XyPoint
    }

    public enum FromTakeoffAfterProductSelectionResult
    {
        Success,
        MeasurementTypeRequired,
        MeasurementTypeInvalid,
        // Members the PK libraries name (appended).
        PartialTakeoffDataSet = 4,
        TakeoffDataCanNotBeSet = 5,
    }

    public enum BuildMoreQuestionDisplayType
    {
        QuestionAsColumn,
        AnswersAsColumn,
        Comment,
        Quantity,
        FreeTextQuestionAsColumn,
        FreeNumericQuestionAsColumn,
        // Members the business logic names (appended).
        Dropdown = 6,
        FreeEntryNumeric = 7,
        List = 8,
        OpenText = 9,
        // Named by the configurator's screens (132).
        DropDown = 10,
        Qty = 11,
        QtyOptions = 12,
        QtyText = 13,
        Text = 14
    }

    /// <summary>
    /// Bit flags, so classes can be combined. All is -1, which sets every bit, so it also takes in
    /// any flag added later.
    /// </summary>
    [Flags]
    public enum NomenclatureQuestionClass
    {
        /// <summary>
        /// All matches every class, None matches none.
        /// </summary>
        All = -1,
        None = 0,
        /// <summary>
        /// Question must select a Nomenclature(part) sometime before Build.  If this is missed the Questions will be sent to Production without creating the nomenclature
        /// and the PO's will all be missing the Part.
        /// </summary>
        ProductSelectionRequired = 1 << 0,

        /// <summary>
        /// Question may select a Part.  These should be Question within the same Window as the ProductSelectionRequired Questions and will reference the same Nomenclature as the ProductSelectionRequired
        /// however they will not select a Part themselves and thus need to link to the ProductSelectionRequired Questions
        /// </summary>
        ProductSelectionOptional = 1 << 1,

        /// <summary>
        /// Used in Pricing/Building.  Signifies that the Question is one that should bring the New product into the iMaster Nomenclature table from Book or Takeoff
        /// If this is not set Standard/NonStandard will not be figured correctly
        /// </summary>
        QuestionsToApply = 1 << 2,

        /// <summary>
        /// ReverseMapped and ProductSearch have no comment of their own. Their bits must stay
        /// unique when more classes are added.
        /// </summary>
        ReverseMapped = 1 << 3,

        ProductSearch = 1 << 4,
        // Members the business logic names (appended).
        SearchResultOutput = 32,
        // Named by the configurator's screens (132).
        AssessmentAndSelectAttribute = 64,
        AvailableAttribute = 128,
        DimensionQuestion = 256
    }

    /// <summary>
    /// NotSpecified comes first, so it is the default value.
    /// </summary>
    public enum MirrorGrilleDirections
    {
        NotSpecified,
        Left,
        Right,
        Up,
        Down,
        None = NotSpecified,
        // Members the PK libraries name (appended).
        Bottom_To_Top = 7,
        Horizontal90 = 8,
        HorizontalOnly = 9,
        Left_To_Right = 10,
        Right_To_Left = 11,
        Top_To_Bottom = 12,
        Vertical90 = 13,
        VerticalOnly = 14,
    }

    /// <summary>
    /// Dynamic bar code applications support with filtering
    /// </summary>
    public delegate void GrilleAppQuestionChangeHandler(AGrilleApp changedapp, System.Collections.ArrayList orig_ques_b4_change);

    /// <summary>
    /// Dynamic bar code applications support with filtering
    /// </summary>
    public delegate void GrillePatternQuestionChangeHandler(AGrillePattern changedapp, System.Collections.ArrayList orig_ques_b4_change);

    /// <summary>
    /// Dynamic bar code applications support with filtering
    /// </summary>
    public delegate void LayoutQuestionChangeHandler(AWindow changedwindow, System.Collections.ArrayList orig_ques_b4_change);

    /// <summary>
    /// Dynamic bar code applications support with filtering
    /// </summary>
    public delegate void WindowQuestionChangeHandler(AWindow changedwindow, System.Collections.ArrayList orig_ques_b4_change);
}
