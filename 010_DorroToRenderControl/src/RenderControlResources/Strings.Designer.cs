// The strongly typed strings of the drawing control, read from Strings.resx.
namespace DorroTo.RenderControl.RenderControlResources
{
    using System.Globalization;
    using System.Resources;

    internal class Strings
    {
        private static ResourceManager resourceMan;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new ResourceManager("DorroTo.RenderControl.RenderControlResources.Strings", typeof(Strings).Assembly);
                return resourceMan;
            }
        }

        internal static CultureInfo Culture { get; set; }

        /// <summary>
        ///   Looks up a localized string similar to An exception occurred in DrawVdDXF.
        /// </summary>
        internal static string AnExceptionOccurredInDrawVdDXF => ResourceManager.GetString("AnExceptionOccurredInDrawVdDXF", Culture);

        /// <summary>
        ///   Looks up a localized string similar to Copy/Mirror Grille.
        /// </summary>
        internal static string CopyMirrorGrilleMenuItemText => ResourceManager.GetString("CopyMirrorGrilleMenuItemText", Culture);

        /// <summary>
        ///   Looks up a localized string similar to Error saving the DXF file. Check if the file is currently opened..
        /// </summary>
        internal static string ErrorSavingDXFFileCheckIfTheFileIsCurrentlyOpened => ResourceManager.GetString("ErrorSavingDXFFileCheckIfTheFileIsCurrentlyOpened", Culture);

        /// <summary>
        ///   Looks up a localized string similar to Message: .
        /// </summary>
        internal static string Message => ResourceManager.GetString("Message", Culture);

        /// <summary>
        ///   Looks up a localized string similar to more than two lines on top of each other..
        /// </summary>
        internal static string MoreThanTwoLinesOnTopOfEachOther => ResourceManager.GetString("MoreThanTwoLinesOnTopOfEachOther", Culture);

        /// <summary>
        ///   Looks up a localized string similar to Please close the exported drawing or save it to a new location..
        /// </summary>
        internal static string PleaseCloseTheExportedDrawingOrSaveItToANewLocation => ResourceManager.GetString("PleaseCloseTheExportedDrawingOrSaveItToANewLocation", Culture);

        /// <summary>
        ///   Looks up a localized string similar to Stack trace:.
        /// </summary>
        internal static string StackTrace => ResourceManager.GetString("StackTrace", Culture);

        /// <summary>
        ///   Looks up a localized string similar to There's at least one hanging line or .
        /// </summary>
        internal static string ThereSAtLeastOneHangingLineOr => ResourceManager.GetString("ThereSAtLeastOneHangingLineOr", Culture);

        /// <summary>
        ///   Looks up a localized string similar to WARNING: .
        /// </summary>
        internal static string WARNING => ResourceManager.GetString("WARNING", Culture);
    }
}
