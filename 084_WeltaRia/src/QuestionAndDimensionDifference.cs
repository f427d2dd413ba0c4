namespace WeltaRia
{
    /// <summary>
    /// Describes if QA Differences is present
    /// </summary>
    public enum QADifferenceType
    {
        /// <summary>
        /// Values are grouped in tens: each group ends in 0 for changed, 1 for added and 2 for
        /// removed. Grille pattern questions use 160 to 162 and not 60. New kinds must not reuse a
        /// taken number.
        /// </summary>
        None = 0,

        /// <summary>
        /// Changes to the WindowQuestion.
        /// </summary>
        WindowQuestionAnswerChanged = 10,
        WindowQuestionAnswerAdded = 11,
        WindowQuestionAnswerRemoved = 12,

        /// <summary>
        /// Changes to the wrapping.
        /// </summary>
        WrappingQuestionAnswerChanged = 20,
        WrappingQuestionAnswerAdded = 21,
        WrappingQuestionAnswerRemoved = 22,

        /// <summary>
        /// Changes to the grilletype.
        /// </summary>
        GrilleTypeChanged = 30,
        GrilleTypeAnswerAdded = 31,
        GrilleTypeAnswerRemoved = 32,

        /// <summary>
        /// Changes to grille type question (format, width, height, divider depth, type).
        /// </summary>
        GrilleTypeQuestionAnswerChanged = 40,
        GrilleTypeQuestionAnswerAdded = 41,
        GrilleTypeQuestionAnswerRemoved = 42,

        /// <summary>
        /// Changes to the GrillePattern (applied to Window or GrilleType).
        /// </summary>
        GrillePatternChanged = 50,
        GrillePatternAdded = 51,
        GrillePatternRemoved = 52,

        /// <summary>
        /// Changes to grille pattern question.
        /// </summary>
        GrillePatternQuestionAnswerChanged = 160,
        GrillePatternQuestionAnswerAdded = 161,
        GrillePatternQuestionAnswerRemoved = 162,

        /// <summary>
        /// Dimensions for Window
        /// </summary>
        WindowDimensionAnswerChanged = 70,
        WindowDimensionAnswerAdded = 71,
        WindowDimensionAnswerRemoved = 72,

        WindowsetDimensionAnswerChanged = 80,
        WindowsetDimensionAnswerAdded = 81,
        WindowsetDimensionAnswerRemoved = 82,

        WindowgroupDimensionAnswerChanged = 90,
        WindowgroupDimensionAnswerAdded = 91,
        WindowgroupDimensionAnswerRemoved = 92,

        MullTypeChanged = 100,
        MullTypeAdded = 101,
        MullTypeRemoved = 102,

        MullOptionChanged = 110,
        MullOptionAdded = 111,
        MullOptionRemoved = 112,

        /// <summary>
        /// Mull values and locked state have only a changed kind.
        /// </summary>
        MullValueChanged = 120,

        MullQuestionAnswerChanged = 130,
        MullQuestionAnswerAdded = 131,
        MullQuestionAnswerRemoved = 132,

        WindowsetDimensionTipToTipAnswerChanged = 140,
        WindowsetDimensionTipToTipAnswerAdded = 141,
        WindowsetDimensionTipToTipAnswerRemoved = 142,

        LockedStateChanged = 150,


        /// <summary>
        /// General
        /// </summary>
        TooManyAvailableAnswersAdded = 170,
        TooManyAvailableAnswersRemoved = 171,
        // Members the PK libraries name (appended).
        EndX_Right_ShiftDown = 216,
        EndY_Bottom_ShiftDown = 217,
        StartY_Top_ShiftDown = 218,
    };

    /// <summary>
    /// Describes the level of the control used for both Questions and Dimensions.
    /// </summary>
    public enum QuestionOrDimensionLevel
    {
        /// <summary>
        /// Numbered from the widest level, window group, down to the window, then the question
        /// kinds.
        /// </summary>
        WindowGroupDimension = 0,
        WindowSetDimension = 1,
        WindowDimension = 2,
        LayoutQuestion = 3,
        WindowQuestion = 4,
        GrilleTypeQuestion = 5,
        GrillePatternQuestion = 6,
        GlassQuestion = 7,
        WrappingQuestion = 8
    }

    public enum SGUnitType
    {
        Custom,
        Cabinet,
        Sash,
        // Named by the older DEC controls (243).
        TDU = 3,
        Standard = 4,
        Cutted = 5,
        Cameed = 6
    }

    public enum SynchronizationContext
    {
        GlobalSeriesChange,
        ChangeWindowset,
        WindowGroupTransformation,
        CopyAndMull,
        // Members the business logic names (appended).
        CBWA = 4,
        ChangingUnit = 5,
        ProductNomenclatureChange = 6,
        // Named by the configurator's screens (132).
        DEC = 7,
        Nomenclature = 8,
        // Named by 132's steps configurator (appended).
        AfterChangeUnitApplySet = 9,
        Copy = 10
    }
}
