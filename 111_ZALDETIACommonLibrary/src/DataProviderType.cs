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
        JetOleDb = OleDb,
        SqlCe = SQLCE,
        SqlServerCE = SQLCE,
        SqlServerCe = SQLCE,
        SqlServerCe35 = SQLCE,
        SqlServerCompact = SQLCE,
        Microsoft = SqlServer,
        SQL = SqlServer,
        Sql = SqlServer,
        SQLServer = SqlServer,
        SqlServer2005 = SqlServer,
        MSAccess = OleDb,
        MSSQL = SqlServer,
        MSSQLServer = SqlServer,
        MSSQLServer2018 = SqlServer,
        LocalSQLServer = SqlServer,
        MSSQLServerCE = SQLCE,
        ProviderType_SQLCE = SQLCE,
        SQLCE40 = SQLCE,
        Sdf = SQLCE,
        SqlCe35 = SQLCE,
        ProviderType_SQLite = SQLite,
        SqlClient = SqlServer,
        // 059's ConfiguratorFilePaths: the provider of a brand's compact PK database, SQLite here.
        SQLCompact = SQLite
    }
}
