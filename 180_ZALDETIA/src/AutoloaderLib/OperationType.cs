/*
 * Names tracked user operations by explicit codes in two ranges: 1 to 12 for quote and line
 * events, and 10000 upward for configurator screen actions, with None as 0.
 */
using System.Diagnostics.CodeAnalysis;

#pragma warning disable 1591    // do not require xml comments for all public members

namespace ZALDETIA.AutoloaderLib
{
    public enum OperationType
    {
        None = 0,
        LineCreated = 1,
        QuoteCreated = 2,
        QuoteOrdered = 3,
        PreferencesUsed = 4,
        GlobalChangesUsed = 5,
        GlobalChangesFindAndReplaceUsed = 6,
        GlobalChangesPricingUsed = 7,
        QuoteCopyCreated = 8,
        QuoteAlternateCreated = 9,
        TrainingLinkUsed = 10,
        AttributeDisplayUsed = 11,
        QuoteEditedByAnotherUser = 12,

        /// <summary>
        /// Each value is written out, so reordering members leaves their numbers unchanged.
        /// </summary>
        Accept = 10000,
        AcceptAndCopy = 10001,
        AcceptAndNew = 10002,
        LimitationDoubleClick = 10003,
        PricingTab = 10004,
        DescriptionTab = 10005,
        ChangeButton = 10006,
        ViewDataBOM = 10007,
        ViewDataPricing = 10008,
        QuestionsAnsweredByPref = 10009,
        QuestionDefaultedByPK = 10010,
        QuestionsUnanswered = 10011,
        /// <summary>
        /// QuickCodeApplied jumps to 10020, leaving 10012 to 10019 without a name. The members
        /// after it continue from 10021.
        /// </summary>
        QuickCodeApplied = 10020,

        FinishSelected = 10021,
        FinishAndCopySelected = 10022,
        FinishAndNewSelected = 10023,
        ZeroSearchResult = 10024,

        PickingNomenclature = 10025
    }
}
