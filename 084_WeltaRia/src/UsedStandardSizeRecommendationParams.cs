/*
 * Carries a single source windowset, stored by the constructor in a private field and exposed only
 * through a getter; a null argument is kept as null because nothing here checks it.
 */
namespace WeltaRia
{
    public class UsedStandardSizeRecommendationParams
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
        /// UsedStandardSizeRecommendationParams
        /// </summary>
        /// <param name="Source"></param>
        public UsedStandardSizeRecommendationParams(AWindowset Source)
        {
            m_sourceWindowset = Source;
        }
        #endregion
    }
}
