namespace WeltaRia.DECGraphic
{
	/// <summary>
	/// This enum is used to indicate the action to take after the unit complete display.
	/// </summary>
    public enum PostSubconfiguratorAction
    {
        /// <summary>
        /// None means no action follows the unit complete display.
        /// </summary>
        None,
        Finish,
        FinishAndCopy,
        MullUnit,
        FinishAndNew,
        FinishAndNext,
        /// <summary>
        /// These two values add or remove a mull assessment unit.
        /// </summary>
        MullAssessmentUnit,
        RemoveMullAssessmentUnit
    }
}
