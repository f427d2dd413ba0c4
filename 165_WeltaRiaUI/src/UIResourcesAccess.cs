namespace WeltaRia.UI
{
    /// <summary>
    /// The UI library's resources for the configurator's screens in other assemblies: its strings
    /// are internal, and its pictures are those of the business logic.
    /// </summary>
    public static class UIResourcesAccess
    {
        public static string InvalidCode()
        {
            return Strings.InvalidCode;
        }

        public static string QuickCode()
        {
            return Strings.QuickCode;
        }

        public static System.Drawing.Bitmap ComingSoon()
        {
            return WeltaRia.BusinessLogic.Resources.Resources.ComingSoon;
        }

        public static System.Drawing.Bitmap XPMissingImage()
        {
            return WeltaRia.BusinessLogic.Resources.Resources.XPMissingImage;
        }
    }
}
