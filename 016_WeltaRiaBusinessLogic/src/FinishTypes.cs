namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// FinishAndExit - Finish and exit.
    /// FinishAndNew - Finish and new.
    /// FinishAndCopy - Finish and copy.
    /// FinishAndNext - Finish and next.
    /// </summary>
    public enum FinishTypes
    {
        /// <summary>
        /// FinishAndNew and FinishAndCopy also appear in PerformanceSessionInitType and
        /// RecordedActions, but with different numbers there.
        /// </summary>
        FinishAndExit,//finish and exit the configurator
        FinishAndNew, //finish and continue with a new configuration
        FinishAndCopy,//finish and copy to create a new configuration based off the prexisting unit
        FinishAndNext, //Will Select the next non handled unit and enter the configurator for it
        // Named by the configurator's screens (132).
        Back = 4,
        CopyConfiguration = 5,
        FinishAndProcess = 6,
        New = 7,
        Next = 8,
        // Named by 059's window and door configurator (appended).
        ValidateBOM = 9,
        // Named by 132's steps configurator (appended).
        CancelModifications = 10,
        FinishAndSaveProject = 11
    }
}
