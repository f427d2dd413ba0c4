namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// What actions are available for windows in the mulling gui
    /// </summary>
    public enum MullingActions
    {
        AddUnit,
        RemoveUnit,
        ReplaceUnit,
        AddCopyOfUnit,
        AddCopyOfPartialUnit,
        /// <summary>
        /// A change to the mulling grid both adds and removes units.
        /// </summary>
        ChangeMullingGrid,   //Add and Remove go together
        // Named by the configurator's screens (132).
        FinishConfiguration = 6,
        TryCopyWindowAndSingleMull = 7,
        TrySideBySideStacking = 8,
        TryStandardMulling = 9,
        // Named by 132's steps configurator (appended).
        CopyWindowAndMull = TryCopyWindowAndSingleMull,
        Clear = 10,
        // The steps screen's name for copying the chosen window set and mulling it side by side, which the UX screen calls TrySideBySideStacking.
        CopyWindowSetAndMull = TrySideBySideStacking,
        GroupAll = 12,
        GroupSelected = 13,
        MonsterMull = 14,
        UngroupAll = 15,
        UngroupSelectedWindows = 16
    }
}
