/*
 * The contract for a contact search screen. The settings dialog reads AllowedDataAccessClasses and
 * InitalConfigSettings from an instance created by reflection. The setters let the caller supply
 * the configuration, icon, data source and application object, and Contact returns the result.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.CentralizedContacts
{
    /// <summary>
    /// A screen used to search for a contact.
    /// </summary>
    public interface ISearchForm
    {
        CentralizedContactsConfiguration ConfigSettings
        {
            set;
        }

        DataAccessClassList AllowedDataAccessClasses
        {
            get;
        }

        ConfigurationDataList InitalConfigSettings
        {
            get;
        }

        ClientsStruct Contact
        {
            get;
        }

        System.Drawing.Icon FormIcon
        {
            set;
        }

        IDataAccess DataAccess
        {
            set;
        }

        clsApplicationObject AppObject
        {
            set;
        }
    }
}
