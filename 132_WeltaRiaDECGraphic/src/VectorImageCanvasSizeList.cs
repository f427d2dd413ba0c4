/*
 * Keeps a process-wide list of named vector image sizes that ImageNameConverter fills as images
 * are resolved. It answers whether a name is present and what width and height it has. Lookups
 * scan the list in order and take the first exact, case-sensitive name match.
 */
using System.Collections.Generic;
using System.Windows;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Size of the Vector Image
    /// </summary>
    public class VectorImageCanvasSize
    {
        public string Name { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }

        /// <summary>
        /// Resets to an empty name and zero size. The constructor calls it, so every new instance
        /// starts this way.
        /// </summary>
        public void Init()
        {
            this.Name = string.Empty;
            this.Width = 0;
            this.Height = 0;
        }

        public VectorImageCanvasSize()
        {
            this.Init();
        }
   }

    /// <summary>
    /// List of all Vector Images created so far
    /// </summary>
    public static class VectorImageCanvasSizeList
    {
        /// <summary>
        /// The list of defined vector images. Used for saving each vector image's size.
        /// </summary>
        public static List<VectorImageCanvasSize> VectorImages { get; set; }

        /// <summary>
        /// The static constructor creates the list before any member is first used, so it starts
        /// empty rather than null.
        /// </summary>
        static VectorImageCanvasSizeList()
        {
            VectorImages = new List<VectorImageCanvasSize>();
        }

        public static bool ContainsVectorImageName(string vectorImageName)
        {
            return (GetItemByName(vectorImageName) != null);
        }

        /// <summary>
        /// An unknown name yields a 0 by 0 size rather than an error, so a caller cannot tell a
        /// missing entry from a recorded zero size.
        /// </summary>
        public static Size GetImageSize(string vectorImageName)
        {
            Size size = new Size(0, 0);

            VectorImageCanvasSize vectorImage = GetItemByName(vectorImageName);

            if (vectorImage != null)
            {
                size.Width = vectorImage.Width;
                size.Height = vectorImage.Height;
            }
            return size;
        }


        /// <summary>
        /// Returns null when nothing matches. A later entry with a duplicate name is never reached,
        /// because the earlier one is found first.
        /// </summary>
        private static VectorImageCanvasSize GetItemByName(string vectorImageName)
        {
            VectorImageCanvasSize vectorImage = null;
            foreach (VectorImageCanvasSize item in VectorImages)
            {
                if (item.Name == vectorImageName)
                {
                    vectorImage = item;
                    break;
                }
            }
            return vectorImage;
        }
    }
}
