namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// Manages the saves errors for a rule detail
    /// </summary>
    public class RuleDetailSaveErrorManager : RuleDetailErrorManager
    {
        #region Constructors
        /// <summary>
        /// Adds nothing over the base; all save-error handling comes from RuleDetailErrorManager.
        /// </summary>
        public RuleDetailSaveErrorManager()
        {
        }
        #endregion
    }
}
