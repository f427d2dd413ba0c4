using System.Collections;
using System.Globalization;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.UpdatePKBusinessLogic;

namespace ZALDETIA.UpdatePK
{
    /// <summary>
    /// Result object for processing a line item
    /// </summary>
    public class ProcessLineItemResult
    {
        /// <summary>
        /// A new result starts with Success, LineSkipped and LineModified false, and
        /// LineSkippedReason at its enum default until a caller sets them.
        /// </summary>
        public ProcessLineItemResult()
        {
            // Created up front so callers can read UpdateResults without a null check, unless a
            // caller replaces it with null.
            UpdateResults = new UpdatePKResult();
            // Starts empty rather than null, so an empty string means no error was recorded.
            ErrorMessage = string.Empty;
        }

        /// <summary>
        /// Whether the line was updated successfully or not.
        /// </summary>
        public bool Success { get; set; }

        /// <summary>
        /// Was the line skipped.
        /// </summary>
        public bool LineSkipped { get; set; }

        /// <summary>
        /// If the line was skipped then why?
        /// </summary>
        public PerformUpdatePKSkipReason LineSkippedReason { get; set; }

        /// <summary>
        /// Was the Line modified
        /// </summary>
        public bool LineModified { get; set; }

        /// <summary>
        /// The results of the PK update call
        /// </summary>
        public UpdatePKResult UpdateResults { get; set; }

        /// <summary>
        /// Contains error if there was one.
        /// </summary>
        public string ErrorMessage { get; set; }
    }

    /// <summary>
    /// Holds the inputs for processing one line item of Quote, with CurrentIndex giving its
    /// position.
    /// </summary>
    public class ProcessLineItemParams
    {
        public clsQuotation Quote { get; set; }

        public clsLineItemMaster LineItemMaster { get; set; }

        public bool CalculateLineDifferences { get; set; }

        public bool UpdateCostInformation { get; set; }

        public bool UseUpdatePKConfiguratorFunction { get; set; }

        public ConfiguratorStructList Configurators { get; set; }

        public Hashtable ConfiguratorStructHash { get; set; }

        public PKBrandDependenciesList PKDependenciesList { get; set; }

        public int CurrentIndex { get; set; }

        public clsPreferencesList PreferenceList { get; set; }

        /// <summary>
        /// Nullable, so null means no data access mode was supplied.
        /// </summary>
        public ParadigmPlus.ConfiguratorDataAccessModes? DataAccessMode { get; set; }

        public bool ForCopy { get; set; }

        public bool UseCustomerListPriceCodes { get; set; }

        public UpdatePKChange CustomerPricingSummary { get; set; }

        public bool EnableTranslator { get; set; }

        public CultureInfo TranslationCulture { get; set; }

        public bool AlwaysAllowPKUpdate { get; set; }
    }
}
