namespace WeltaRia
{
    /// <summary>
    /// Errors
    /// </summary>
    public enum PKTestingReconstructErrorType
    {
        /// <summary>
        /// Reconstruction finished, but the result did not match the input.
        /// </summary>
        ComparisonFailed,
        /// <summary>
        /// We couldn't find the question with a valid answer that was found in the
        /// input configuration in any of the sections the algorithm considers for
        /// matching.
        /// </summary>
        QuestionNotFoundInConfiguredSections,
        /// <summary>
        /// We weren't able to locate an answer that was valid for a given question
        /// in the PK data because the DEC listed section that is used to look up the
        /// rules was empty.
        /// </summary>
        DECQuestionSectionsEmpty,
        /// <summary>
        /// Ambiguous lookup of an attribute value because multiple windowsets have the same display name.
        /// </summary>
        MultipleWindowsets,

        /// <summary>
        /// Stopped because the repeated rule evaluation looked as if it would not end.
        /// </summary>
        PossibleInfiniteLoopDuringDEC,
        /// <summary>
        /// Occurs when the Reconstruction utility ran into an unhandled error.
        /// </summary>
        UnhandledException,
        // Members the business logic names (appended).
        Full = 6,
        InfiniteLoop = 7,
        Minor = 8,
        NoConfiguration = 9,
        // Named by 059's window and door configurator (appended).
        Other = 10,
        UnRecoverableMarvSkins = 11
    }
}
