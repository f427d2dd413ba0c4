using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Class that is used as a parameter when invoking the <see cref="CommonProgrammingPointID.UpdateQuotePreferencesbyContactPreferences"/> programming point.
    /// </summary>
    public class UpdateQuotePreferencesbyContactPreferencesParameters : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// Gets or sets the clsPreferencesList.
        /// </summary>
        public clsPreferencesList ConfiguratorPreferences { get; set; }

        /// <summary>
        /// Gets or sets the ClientsStruct
        /// </summary>
        public ClientsStruct Contact { get; set; }

        /// <summary>
        /// Only the base values are set here; ConfiguratorPreferences and Contact start null until
        /// assigned.
        /// </summary>
        public UpdateQuotePreferencesbyContactPreferencesParameters(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
        { }
    }
}
