/*
 * Adds IsTouchQuoteNomenclature to AWindowGroup, which is true when the group's data access
 * reports a nomenclature brand.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.DECGraphic
{
    public static class WindowGroupExtentions
    {
        public static bool IsTouchQuoteNomenclature(this AWindowGroup windowGroup, bool checkWindowCount)
        {
            if (checkWindowCount)
            {
                // With checkWindowCount set, a group with zero windows also counts, whatever its
                // brand.
                return windowGroup.DataAccess.IsNomenclatureBrand || windowGroup.WindowCount() == 0;
            }
            else
            {
                return windowGroup.DataAccess.IsNomenclatureBrand;
            }

        }
    }
}
