// DataProviderType: the kind of database a connection reaches (the local database factory and its callers).
namespace ZALDETIA.CommonLibrary
{
    public enum DataProviderType
    {
        OleDb = 0,
        SQLite = 1,
        SQLCE = 2,
        SqlServer = 3
    }
}
