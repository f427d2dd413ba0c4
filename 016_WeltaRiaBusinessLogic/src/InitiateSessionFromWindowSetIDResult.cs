namespace WeltaRia.BusinessLogic
{
    public enum InitiateSessionFromWindowSetIDResult
    {
        /// <summary>
        /// Designates if we were able to get to a selected state at all
        /// </summary>
        Success,
        /// <summary>
        /// Success is 0. Every other member is a reason for failure.
        /// </summary>
        InvalidBrand,
        InvalidWindowSet,
        WindowSetNotPresentInProductTree,
        CouldNotSetSpecifiedNumberWide,
        CouldNotAnswerAllLayoutQuestions,
        // Members the business logic names (appended).
        NoError = 6
    }
}
