/*
 * Declares a single Copy method that takes any object as its source.
 */
namespace ZALDETIA.BOMGenerator.Logic
{
    public interface ICopyable
    {

        #region Methods
        void Copy(object SourceObject);
        #endregion
    }
}
