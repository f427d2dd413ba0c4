namespace WeltaRia
{
    /// <summary>
    /// Assessment modes; No is the default value 0.
    /// </summary>
    public enum AssessmentModes { No, New, NewFromCopy, Edit,
        // The configurator call names these too: a line with an assessment and no configuration yet, and a check of an assessment.
        PreConfigure, VERIFY_ASSESSMENT,
        // Named by 009 (WeltaRia.ClientApplication).
        DynamicDimensions = 7, MulledUnit = 8, StaticDimensions = 9, Y = 10,
        // Members the configurator's screens name (appended).
        AssessmentForConfigure = 11,
        AssessmentForFabs = 12,
        AssessmentForQuote = 13 }
}
