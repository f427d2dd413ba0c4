using System.Drawing;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Represents a single configuration that may apply to one or more
    /// WindowGroups.  This includes the assembly image, XML as well as the
    /// measured width and height assembly has.
    /// </summary>
    public class SGConfiguration
    {
        #region Data Members
        /// <summary>
        /// ID starts at -1. Strings start empty rather than null, and Image starts null.
        /// </summary>
        public int ID;
        public string Family;
        public System.Drawing.Image Image;
        public string XML;
        public float Width;
        public float Height;
        /// <summary>
        /// Measured values start at 0 until a configuration is loaded.
        /// </summary>
        public float Dimension1;
        public float Dimension2;
        public string Description;
        #endregion

        public SGConfiguration()
        {
            ID = -1;
            Family = "";
            XML = "";
            Width = 0f;
            Height = 0f;
            Dimension1 = 0f;
            Dimension2 = 0f;
            Description = "";
        }
    }
}
