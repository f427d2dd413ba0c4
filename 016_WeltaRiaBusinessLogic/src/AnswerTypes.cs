namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Types of answers.
    /// </summary>
    internal enum AnswerTypes { Float, String, AnswerObj }
}
