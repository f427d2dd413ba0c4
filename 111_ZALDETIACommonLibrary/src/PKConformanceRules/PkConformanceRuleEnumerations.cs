namespace ZALDETIA.CommonLibrary.PKConformanceRules
{
    /// <summary>
    /// NotSpecified is 0 and the default for an unset rule type.
    /// </summary>
    public enum RuleTypes
    {
        NotSpecified,
        Dimensioning,
        PKScript,
        Images,
        StopTypes,
        Limitations,
        Questions,
        Rules,
    }

    public enum AvailableRuleContexts
    {
        All,
        PKDatabase,
        UnitTest,
        PKTest,
        // Named by 269 (PK testing: the pricing comparison run).
        PricingCompare = 4,
    }

    /// <summary>
    /// Inactive is 0, so a record that was never set reads as inactive.
    /// </summary>
    public enum RecordStatuses
    {
        Inactive,
        Active,
        Deleted
    }

    /// <summary>
    /// Waiting is 0, so new runs start out as waiting.
    /// </summary>
    public enum RuleRunStatuses
    {
        Waiting,
        Running,
        Passed,
        Failed,
        // Named by 059's window and door configurator (appended).
        RunSuccessfulItConforms = Passed,
        RunSuccessfulItDoesNotConform = Failed
    }
}
