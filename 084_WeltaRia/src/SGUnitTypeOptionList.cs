using System.ComponentModel;

namespace WeltaRia
{
    /// <summary>
    /// Collection of type SGUnitTypeOption
    /// </summary>
    public class SGUnitTypeOptionList: BindingList<SGUnitTypeOption>
    {
        #region Ctor

        /// <summary>
        /// Creates a new instance of SGUnitTypeOptionList
        /// </summary>
        public SGUnitTypeOptionList()
        {
        }// ctor

        #endregion

    }// end class
}// end namespace
