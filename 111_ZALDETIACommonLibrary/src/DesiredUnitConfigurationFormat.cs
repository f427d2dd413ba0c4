/*
 * Three format choices with default values Native 0, XML 1, NoPreference 2.
 */
using Microsoft.VisualBasic;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary
{
    public enum DesiredUnitConfigurationFormat
    {
        Native,
        XML,
        NoPreference
    }
}
