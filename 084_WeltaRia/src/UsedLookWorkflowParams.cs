/*
 * Wraps the source windowset; the constructor stores it and the property only reads it, so it
 * cannot be replaced after construction.
 */
namespace WeltaRia
{
    public class UsedLookWorkflowParams
    {
        #region Private Fields
        private AWindowset m_sourceWindowset;
        #endregion

        #region Public Properties
        public AWindowset SourceWindowset
        {
            get
            {
                return m_sourceWindowset;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// UsedLookWorkflowParams
        /// </summary>
        /// <param name="Source"></param>
        public UsedLookWorkflowParams(AWindowset Source)
        {
            m_sourceWindowset = Source;
        }
        #endregion
    }
}
