// The stock unit configurator's strings, which its forms read, in the manifest resource
// ZALDETIA.StockUnitConfigurator.Resources.Strings.
namespace ZALDETIA.StockUnitConfigurator.Resources {
    internal class Strings {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Strings() {
        }

        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("ZALDETIA.StockUnitConfigurator.Resources.Strings", typeof(Strings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to An error occurred while searching..
        /// </summary>
        internal static string AnErrorOccurredWhileSearching {
            get {
                return ResourceManager.GetString("AnErrorOccurredWhileSearching", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to A line item was created, but the stock unit's overrides could not be applied to it..
        /// </summary>
        internal static string CreatedALineItemButDidNotApplyTheStockUnitOverrides {
            get {
                return ResourceManager.GetString("CreatedALineItemButDidNotApplyTheStockUnitOverrides", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Description.
        /// </summary>
        internal static string Description {
            get {
                return ResourceManager.GetString("Description", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Error.
        /// </summary>
        internal static string Error {
            get {
                return ResourceManager.GetString("Error", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to A valid line item could not be created from the stock unit..
        /// </summary>
        internal static string FailedToCreateAValidLineItem {
            get {
                return ResourceManager.GetString("FailedToCreateAValidLineItem", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The full information of the stock unit could not be loaded..
        /// </summary>
        internal static string FullInformationCouldNotBeLoaded {
            get {
                return ResourceManager.GetString("FullInformationCouldNotBeLoaded", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Invalid entry.
        /// </summary>
        internal static string InvalidEntry {
            get {
                return ResourceManager.GetString("InvalidEntry", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to No results found..
        /// </summary>
        internal static string NoResultsFound {
            get {
                return ResourceManager.GetString("NoResultsFound", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to No stock unit information was found..
        /// </summary>
        internal static string NoStockUnitInformationFound {
            get {
                return ResourceManager.GetString("NoStockUnitInformationFound", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to A number or a description must be entered..
        /// </summary>
        internal static string NumberOrDescriptionMustBeEntered {
            get {
                return ResourceManager.GetString("NumberOrDescriptionMustBeEntered", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Searching....
        /// </summary>
        internal static string Searching {
            get {
                return ResourceManager.GetString("Searching", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to There are too many search words for a full text search..
        /// </summary>
        internal static string TooManySearchWordsForFullTextSearch {
            get {
                return ResourceManager.GetString("TooManySearchWordsForFullTextSearch", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Unknown error.
        /// </summary>
        internal static string UnknownError {
            get {
                return ResourceManager.GetString("UnknownError", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Canceled by the user.
        /// </summary>
        internal static string UserCanceled {
            get {
                return ResourceManager.GetString("UserCanceled", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The value must be a whole number greater than zero..
        /// </summary>
        internal static string ValueMustBeAValidIntegerGreaterThanZero {
            get {
                return ResourceManager.GetString("ValueMustBeAValidIntegerGreaterThanZero", resourceCulture);
            }
        }
    }
}
