/*
 * Wraps the window group to describe; the reference is set once in the constructor and cannot be
 * reassigned from outside the class.
 */
namespace WeltaRia
{
    public class GenerateWindowgroupDescriptionParams
    {
        #region Public Members

        public AWindowGroup SourceWindowgroup { get; private set; }
        #endregion

        #region Constructor

        public GenerateWindowgroupDescriptionParams(AWindowGroup sourceWindowGroup)
        {
            SourceWindowgroup = sourceWindowGroup;
        }
        #endregion
    }
}
