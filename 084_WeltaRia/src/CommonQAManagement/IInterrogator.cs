namespace WeltaRia.CommonQAManagement
{
    /// <summary>
    /// Handler that receives the new master value as a float.
    /// </summary>
    public delegate void OnChangeMasterValueEventHandler(float Master);

    /// <summary>
    /// Determines what questions are available for a specific window.
    /// </summary>
    public interface IInterrogator
    {
        /// <summary>
        /// Must be given the window group before MakeCommonQuestions is called.
        /// </summary>
        void Initialize(AWindowGroup oWG);

        /// <summary>
        /// Returns a collection of questions that exist; collection of an collection
        /// </summary>
        /// <returns></returns>
        QuestionGroupList MakeCommonQuestions();
    }
}
