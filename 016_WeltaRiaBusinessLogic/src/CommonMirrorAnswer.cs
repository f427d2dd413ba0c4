namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Values for a mirrored common question.
    /// * Yes = all selectedtive window units agree that the value matches these common question acceptable values.  Conversely, use No if any match but not all.
    /// * No = all window units are off the same a these acceptable values
    /// * AnswersDiffer = the answers differ on the window units and the common question must be set on each go set by set in order to mirror the layout
    /// </summary>
    public enum CommonMirrorAnswer { NotSet, No, Yes, AnswersDiffer,
        // 165's MullControlB names the state before the mulls are read.
        AnswerUnknown = NotSet }
}
