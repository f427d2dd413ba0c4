/*
 * Holds a windowset, a size recommendation and a flag, each fixed at construction and exposed only
 * through read-only properties, so code that receives the object cannot swap them.
 */
namespace WeltaRia
{
    public class ApplySizeRecommendationToWindowsetParams 
    {
        #region Private Fields
        private AWindowset          m_windowset;
        private IStandardSizeRecommendation m_sizeRecommendation;
        /// <summary>
        /// The three fields are assigned only in the constructor, and nothing checks them for null.
        /// </summary>
        private bool                m_fromUser;
        #endregion

        #region Public Methods
        public ApplySizeRecommendationToWindowsetParams(AWindowset windowset, IStandardSizeRecommendation sizeRecommendation, bool fromUser)
        {
            m_windowset = windowset;
            m_sizeRecommendation = sizeRecommendation;
            m_fromUser = fromUser;
        }
        #endregion

        #region Public Properties
        public AWindowset Windowset
        {
            get
            {
                return m_windowset;
            }
        }

        public IStandardSizeRecommendation SizeRecommendation
        {
            get
            {
                return m_sizeRecommendation;
            }
        }

        /// <summary>
        /// Returns the fromUser value exactly as given to the constructor.
        /// </summary>
        public bool FromUser
        {
            get
            {
                return m_fromUser;
            }
        }
        #endregion
    }
}
