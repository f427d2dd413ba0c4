// CLSNameValueSQLToAccessTables: 106's GetCLSNameValuesFromSQLToAccessTables takes the name of the table to read
// from it; no caller names a member.
namespace ZALDETIA.CommonLibrary
{
    public enum CLSNameValueSQLToAccessTables
    {
    }
}
