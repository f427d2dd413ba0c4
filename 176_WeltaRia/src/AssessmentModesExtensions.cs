namespace WeltaRia
{
    /// <summary>
    /// Extension methods on AssessmentModes
    /// </summary>
    public static class AssessmentModesExtensions
    {
        /// <summary>
        /// Method to check if an assessment mode is not default
        /// </summary>
        /// <param name="mode">The Assessment Mode.</param>
        /// <returns>true if mode is not the default mode</returns>
        public static bool IsTrue(this AssessmentModes mode)
        {
            // Any value other than the enum's zero value counts as true, including values not
            // named in the enum.
            return mode != default(AssessmentModes);
        }
    }
}
