namespace ZALDETIA.CommonLibrary.ConfiguratorAndEditor
{
    /// <summary>
    /// Names which database the translation table belongs to.
    /// </summary>
    public enum TranslationTableDatabase
    {
        ParadigmPlus,
        CenterPoint
    }

    /// <summary>
    /// These Correspond to the PKConformanceRuleIssueTypeID in the PKConformanceRuleIssueType table
    /// </summary>
    public enum PKConversionErrorLevelsCommonLibrary
    {
        /// <summary>
        /// Numbers match the issue type ids in the table, so they must not change; FatalError is 2
        /// even though it is the most severe.
        /// </summary>
        Error = 0,
        Warning = 1,
        FatalError = 2,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Serious = 3
    }

}
