// The invoice creator's string resources; values in Strings.resx.
namespace WeltaRia.BaseInvoiceCreatorResources
{
    internal class Strings
    {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;

        internal static global::System.Resources.ResourceManager ResourceManager =>
            resourceMan ?? (resourceMan = new global::System.Resources.ResourceManager("WeltaRia.BaseInvoiceCreatorResources.Strings", typeof(Strings).Assembly));

        internal static global::System.Globalization.CultureInfo Culture { get => resourceCulture; set => resourceCulture = value; }

        /// <summary>
        ///   Looks up a localized string similar to Gained entry flag not set.
        /// </summary>
        internal static string GainedEntryFlagNotSet => ResourceManager.GetString("GainedEntryFlagNotSet", resourceCulture);
    }
}
