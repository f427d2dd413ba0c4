using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.CentralizedContacts
{
    /// <summary>
    /// A data source that contact search screens can use to find contacts.
    /// </summary>
    public interface IDataAccess
    {
        /// <summary>
        /// Runs a search using the given parameters and returns the matching contacts.
        /// </summary>
        ClientsStructList Search(SearchParmList searchParms);

        CentralizedContactsConfiguration ConfigSettings
        {
            set;
        }

        /// <summary>
        /// Default settings shown in the configuration dialog. The dialog treats matching names as
        /// keys.
        /// </summary>
        ConfigurationDataList InitalConfigSettings
        {
            get;
        }

        SearchParmList GetSearchParms();

        clsApplicationObject AppObject
        {
            set;
        }
    }
}
