namespace ZALDETIA.CenterpointUI.Properties
{
    /// <summary>
    /// The part's images: its Resources.resx is missing, so the toolbar images the forms name are blank
    /// placeholders of the usual 16 x 16 size.
    /// </summary>
    internal static class Resources
    {
        internal static System.Drawing.Bitmap XPEdit
        {
            get { return new System.Drawing.Bitmap(16, 16); }
        }

        internal static System.Drawing.Bitmap XPWarning
        {
            get { return new System.Drawing.Bitmap(16, 16); }
        }
    }
}
