/*
 * Turns a GlobalChangeResult outcome into a text for the user, mostly by looking up a string from
 * CommonLibraryResources.
 */
namespace ZALDETIA.CommonLibrary
{
    public class GlobalChangeResultStatic
    {
        /// <summary>
        /// Each listed result maps to one fixed resource string and ignores Message. The two
        /// unexpected-error results return Message unchanged, so callers must pass the error text
        /// there.
        /// </summary>
        public static string GetStatusMessage(GlobalChangeResult Result, string Message)
        {
            switch (Result)
            {
                case GlobalChangeResult.AnswerInvisible:
                    return CommonLibraryResources.Strings.GlobalChangeAnswerInvisible;
                case GlobalChangeResult.AnswerNotAvailable:
                    return CommonLibraryResources.Strings.GlobalChangeAnswerNotAvailable;
                case GlobalChangeResult.DisallowedByQuestionChangeLogic:
                    return CommonLibraryResources.Strings.GlobalChangeDisallowedByQuestionChangeLogic;
                // Resource names do not always mirror the enum names: this case uses the
                // question-type string, and ProductDoesNotSupportNomenclature below uses the
                // search string.
                case GlobalChangeResult.GlobalChangesNotSupportedForQuestion:
                    return CommonLibraryResources.Strings.GlobalChangeNotSupportedForQuestionType;
                case GlobalChangeResult.GrillePatternCannotBeAppliedWithNoGrille:
                    return CommonLibraryResources.Strings.GlobalChangeGrillePatternButNoGrille;
                case GlobalChangeResult.GrillePatternQuestionCannotBeAppliedWithNoGrillePattern:
                    return CommonLibraryResources.Strings.GlobalChangeGrillePatternQuestionButNoGrillePattern;
                case GlobalChangeResult.GrilleTypeQuestionCannotBeAppliedWithNoGrille:
                    return CommonLibraryResources.Strings.GlobalChangeGrilleTypeQuestionButNoGrille;
                case GlobalChangeResult.HardLimitationTriggered:
                    return CommonLibraryResources.Strings.GlobalChangeHardLimitationTriggered;
                case GlobalChangeResult.InvalidGrillePattern:
                    return CommonLibraryResources.Strings.GlobalChangeInvalidGrillePattern;
                case GlobalChangeResult.InvalidGrilleType:
                    return CommonLibraryResources.Strings.GlobalChangeInvalidGrilleType;
                case GlobalChangeResult.NewlyUnansweredQuestion:
                    return CommonLibraryResources.Strings.GlobalChangeNewlyUnansweredQuestion;
                case GlobalChangeResult.NoAvailableQuestions:
                    return CommonLibraryResources.Strings.GlobalChangeNoAvailableQuestions;
                case GlobalChangeResult.QuestionInvisible:
                    return CommonLibraryResources.Strings.GlobalChangeQuestionInvisible;
                case GlobalChangeResult.QuestionWasLocked:
                    return CommonLibraryResources.Strings.GlobalChangeQuestionWasLocked;
                // Both error cases share one return; Message is handed back exactly as given, null
                // included.
                case GlobalChangeResult.UnexpectedErrorWhenApplyingGlobalChange:
                case GlobalChangeResult.UnexpectedErrorInGlobalChanges:
                    return Message;
                case GlobalChangeResult.ProductDoesNotSupportNomenclature:
                    return CommonLibraryResources.Strings.GlobalChangeProductDoesNotSupportSearch;
                case GlobalChangeResult.SearchOptionNotAvailable:
                    return CommonLibraryResources.Strings.GlobalChangeSearchOptionNotAvailable;
                case GlobalChangeResult.NoSearchResults:
                    return CommonLibraryResources.Strings.GlobalChangeNoSearchResults;
            }

            // Reached for any value without a case, so adding a GlobalChangeResult member needs a
            // case here or it yields an empty message.
            return string.Empty;
        }
    }
}
