namespace WeltaRia
{
    /// <summary>
    /// Default is zero; DoNothing is a separate choice, not the default.
    /// </summary>
    public enum NoUnAnsweredIndications
    {
        Default ,
        ClearQuestionFocus ,
        SelectFirstWindowSet ,
        SelectFirstWrapping ,
        SelectAllUnits,
        DisplayUnitIsCompleteMessage ,
        DoNothing,
        // Members the business logic names (appended).
        AsyncDataCrunch = 7,
        SyncDataCruch = 8,
        // Named by the configurator's screens (132).
        AutoAdvance = 9,
        Highlight = 10,
        None = 11,
        // Named by 132's steps configurator (appended).
        Both = 12,
        NoError = 13
    }
}
