// DataProviderType: missing from the first commit; written from its callers. The kind of database a connection reaches (the local database factory and its callers).
namespace ZALDETIA.CommonLibrary
{
    public enum DataProviderType
    {
        OleDb = 0,
        SQLite = 1,
        SQLCE = 2,
        SqlServer = 3,
        Access = OleDb,
        Jet = OleDb,
        MSJet = OleDb,
        SqlLite = SQLite,
        Sqlite = SQLite,
        DP_TYPE_SQLSERVERCE = SQLCE,
        SqlCE = SQLCE,
        SqlCe = SQLCE,
        SqlServerCE = SQLCE,
        SqlServerCe = SQLCE,
        SqlServerCe35 = SQLCE,
        SqlServerCompact = SQLCE,
        Microsoft = SqlServer,
        SQL = SqlServer,
        Sql = SqlServer,
        SQLServer = SqlServer,
        SqlServer2005 = SqlServer
    }
}
