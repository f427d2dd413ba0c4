// Resources: the assembly's image resources (there is no Resources.Designer.cs or .resx), used by the training editors'
// remove/enable buttons and the client grouping screens. Each image is a blank 16x16 placeholder until the real images
// are added.
using System.Drawing;

namespace ZALDETIA.AdministrativeUI.Properties
{
    internal class Resources
    {
        internal static Bitmap XPDelete { get { return Blank(); } }
        internal static Bitmap XPEnable { get { return Blank(); } }
        internal static Bitmap XPSelect { get { return Blank(); } }

        private static Bitmap Blank()
        {
            return new Bitmap(16, 16);
        }
    }
}
