namespace WeltaRia.BusinessLogic.SavedState
{
    /// <summary>
    /// The actions that a user might take that could be saved to the recorded actions
    /// </summary>
    public enum RecordedActions
    {
        /// <summary>
        /// We are not tracking any actions
        /// </summary>
        NotSet,
        /// <summary>
        /// Values are implicit and follow NotSet = 0. Recorded actions may be stored as ints, so
        /// new members belong at the end.
        /// </summary>
        ApplyMultichoiceAnswer,
        ApplyTextAnswer,
        SetQuestionBreakoutMode,
        StartProductSelectionForMullUnit,
        CopyAndMullUnit,
        FinishMullingSubsession,
        DeleteUnit,
        TryInitiateSessionFromWindowSetID,
        ChangeQty,
        Custom,
        FinishAndCopy,
        ApplyNewProductListTile,
        FinishAndNext,
        FinishAndNew,
        ChangeUnitSelection,
        ConvertFavoriteToWindowGroup,
        CancelMullingSubsession,
        ApplyWebPreferences,
        ApplySecondLineDefaults
    }
}
