// Strings: the manual line's validation texts, one property per name the callers read, each text spelled out from its
// name (with {0} where callers format it).
namespace ManualLineConfigurator.resources
{
    /// <summary>
    /// Every text is read through one shared ResourceManager, so all lookups share its cache and
    /// the Culture setting below.
    /// </summary>
    internal class Strings
    {
        /// <summary>
        /// Stays null until ResourceManager is first read; nothing else assigns it.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // The check and creation are not locked, so two threads reading at once can each
                // build a manager, and the last assignment is kept.
                if (resourceMan == null)
                    resourceMan = new global::System.Resources.ResourceManager("ManualLineConfigurator.resources.Strings", typeof(Strings).Assembly);
                return resourceMan;
            }
        }

        /// <summary>
        /// Left null, GetString uses the current thread's UI culture; setting it forces every text
        /// below into that one culture.
        /// </summary>
        internal static global::System.Globalization.CultureInfo Culture { get; set; }

        /// <summary>
        /// Each property looks its text up again on every read, and GetString returns null when the
        /// key is missing.
        /// </summary>
        internal static string DealerPriceCannotBeANegativeNumber { get { return ResourceManager.GetString("DealerPriceCannotBeANegativeNumber", Culture); } }
        internal static string DealerPriceInvalid { get { return ResourceManager.GetString("DealerPriceInvalid", Culture); } }
        internal static string DescriptionIsRequired { get { return ResourceManager.GetString("DescriptionIsRequired", Culture); } }
        internal static string LineQuantityMustBeAPositiveNumber { get { return ResourceManager.GetString("LineQuantityMustBeAPositiveNumber", Culture); } }
        internal static string ListPriceCannotANegativeNumber { get { return ResourceManager.GetString("ListPriceCannotANegativeNumber", Culture); } }
        internal static string NoSourceLineItemProvided { get { return ResourceManager.GetString("NoSourceLineItemProvided", Culture); } }
        internal static string QuantityCannotBeGreaterThanP0 { get { return ResourceManager.GetString("QuantityCannotBeGreaterThanP0", Culture); } }
        internal static string TheDescriptionsMaxLengthIs_P0_Characters { get { return ResourceManager.GetString("TheDescriptionsMaxLengthIs_P0_Characters", Culture); } }
    }
}
