// The line item rows' zoom cursors (the cursor shown over a line's drawing), one per screen DPI band.
// Their cursor files were missing from the part: zoom.cur beside this file is a blank placeholder
// cursor that stands for all four until the real ones are added.
namespace DorroTo.LineItemControl.resources
{
    using System.IO;

    internal static class ResourceCursors
    {
        internal static byte[] zoom { get { return Read("zoom.cur"); } }
        internal static byte[] zoom32 { get { return Read("zoom.cur"); } }
        internal static byte[] zoom48 { get { return Read("zoom.cur"); } }
        internal static byte[] zoom64 { get { return Read("zoom.cur"); } }

        private static byte[] Read(string name)
        {
            using (Stream stream = typeof(ResourceCursors).Assembly.GetManifestResourceStream("DorroTo.LineItemControl.resources." + name))
            using (MemoryStream copy = new MemoryStream())
            {
                stream.CopyTo(copy);
                return copy.ToArray();
            }
        }
    }
}
