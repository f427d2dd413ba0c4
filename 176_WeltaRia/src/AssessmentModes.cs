namespace WeltaRia
{
    /// <summary>
    /// Assessment modes; No is the default value 0.
    /// </summary>
    public enum AssessmentModes { No, New, NewFromCopy, Edit }
}
