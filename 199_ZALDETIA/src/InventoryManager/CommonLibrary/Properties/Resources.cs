// Resources: the search's toolbar pictures, blank placeholders of toolbar size.
using System.Drawing;

namespace ZALDETIA.InventoryManager.CommonLibrary.Properties
{
    internal static class Resources
    {
        private static Bitmap Blank()
        {
            return new Bitmap(16, 16);
        }

        internal static Bitmap XPSearch { get { return Blank(); } }
        internal static Bitmap XPClear { get { return Blank(); } }
        internal static Bitmap XPPaperwork { get { return Blank(); } }
    }
}
