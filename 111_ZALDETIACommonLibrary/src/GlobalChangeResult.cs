// GlobalChangeResult: missing from the first commit; written from its callers. The outcome of applying one global change; GlobalChangeResultStatic gives each its message.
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
        Successful = Success
    }
}
