// GlobalChangeResult: the outcome of applying one global change; GlobalChangeResultStatic gives each its message.
namespace ZALDETIA.CommonLibrary
{
    public enum GlobalChangeResult
    {
        AnswerInvisible = 0,
        AnswerNotAvailable,
        DisallowedByQuestionChangeLogic,
        GlobalChangesNotSupportedForQuestion,
        GrillePatternCannotBeAppliedWithNoGrille,
        GrillePatternQuestionCannotBeAppliedWithNoGrillePattern,
        GrilleTypeQuestionCannotBeAppliedWithNoGrille,
        HardLimitationTriggered,
        InvalidGrillePattern,
        InvalidGrilleType,
        NewlyUnansweredQuestion,
        NoAvailableQuestions,
        NoSearchResults,
        ProductDoesNotSupportNomenclature,
        QuestionInvisible,
        QuestionWasLocked,
        SearchOptionNotAvailable,
        UnexpectedErrorInGlobalChanges,
        UnexpectedErrorWhenApplyingGlobalChange,
        Success,
        NotChanged,
        UnSuccessful,
        CanceledFromOverride,
        IndividualLineSeriesChangesCanceled,
        Successful = Success,
        // Members the business logic names (appended).
        GrilleAppQuestionDoesNotExistOnWindow = 24,
        GrillePatternQuestionDoesNotExistOnWindow = 25,
        NotApplied = 26,
        QuestionLeftNotAnswered = 27,
        QuestionLocked = 28,
        SuccessButChangedAnswerToStayInLimits = 29,
        SuccessButChangedToExistingValueToStayInLimits = 30,
        SuccessfulChangeToQuestionObject = 31,
        UnableToApplyBecausePreviousQuestionIsNone = 32,
        UnableToFindRequestedValue = 33,
        UnableToTranslationResult = 34,
        // 233's result for a line the change cannot apply to (shown as the line's status, then dropped).
        NoResultAffects = 35,
        // Named by 059's window and door configurator (appended).
        AnswerNotFound = 36,
        BrandProductChangeInRoomConfigurator = 37,
        Cancelled = 38,
        Exception = 39,
        NoMatchingOrders = 40,
        NoResult = 41,
        PartialResult = 42,
        UnexpectedError = UnexpectedErrorInGlobalChanges,
        UnsupportedQuestionType = GlobalChangesNotSupportedForQuestion,
        ValueNotAccepted = 43,
        ViolatesLimitations = HardLimitationTriggered
    }
}
