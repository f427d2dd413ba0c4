namespace WeltaRiaEditor.DrawingDiscovery.UI.Properties
{
    /// <summary>
    /// The part's images: PhotoNotAvailable is shown where a parametric has no illustration.
    /// </summary>
    internal class Resources
    {
        private static readonly System.Resources.ResourceManager resourceMan = new System.Resources.ResourceManager("WeltaRiaEditor.DrawingDiscovery.UI.Properties.Resources", typeof(Resources).Assembly);

        internal static System.Drawing.Bitmap PhotoNotAvailable
        {
            get { return (System.Drawing.Bitmap)resourceMan.GetObject("PhotoNotAvailable"); }
        }
    }
}
