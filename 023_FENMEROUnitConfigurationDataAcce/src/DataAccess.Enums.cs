/*
 * Defines a six-level logging severity scale and the form a caller wants unit configuration data
 * returned in.
 */
namespace FENMERO.UnitConfigurationDataAccess
{
    public enum UnitDataAccessLoggingLevel
    {
        Verbose = 0,
        Debug = 1,
        Information = 2,
        Warning = 3,
        Error = 4,
        Fatal = 5,
    }

    public enum DesiredUnitConfigurationFormat
    {
        Native = 0,
        XML = 1,
        NoPreference = 2,
    }

}
