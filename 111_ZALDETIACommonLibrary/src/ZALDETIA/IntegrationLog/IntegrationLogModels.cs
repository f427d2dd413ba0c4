/*
 * Log severities, and a search filter whose values match them and which adds All (3).
 */
namespace ZALDETIA.IntegrationLog
{
    public enum IntegrationLogType
    {
        Information = 0,
        Warning = 1,
        Error = 2
    }

    public enum IntegrationLogTypeSearch
    {
        Information = 0,
        Warning = 1,
        Error = 2,
        All = 3
    }
}
