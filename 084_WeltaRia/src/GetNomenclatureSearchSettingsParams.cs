/*
 * Holds a windowset and two search flags for nomenclature search settings; the windowset is fixed
 * at construction.
 */
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public class GetNomenclatureSearchSettingsParams
    {
        #region Public Members

        public AWindowset SourceWindowset { get; private set; }
        public bool ValidateAgainstDefaultLayoutOnly { get; set; }
        public bool DimensionsRequiredForSearch { get; set; }
        #endregion

        #region Constructor

        public GetNomenclatureSearchSettingsParams(AWindowset sourceWindowset)
        {
            SourceWindowset = sourceWindowset;
            // The defaults do not limit validation to the default layout and do require
            // dimensions; callers can change either flag afterward.
            ValidateAgainstDefaultLayoutOnly = false;
            DimensionsRequiredForSearch = true;
        }
        #endregion
    }
}
