// DBSecurity: missing from the first commit; written from its callers (BrandsHelper and 099 open a local PK database
// with it). The password of a local brand database, as the local database factory keeps it for that kind of file.
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.LocalDataAccess;

namespace ZALDETIA.CommonLibrary
{
    public static class DBSecurity
    {
        /// <summary>Null when no database file was found.</summary>
        public static string GetLocalDBPassword(BrandDatabaseType dbType, string databasePath)
        {
            switch (dbType)
            {
                case BrandDatabaseType.Access:
                    return DBFactory.GetPassword(DataProviderType.OleDb, databasePath);
                case BrandDatabaseType.SqlLite:
                    return DBFactory.GetPassword(DataProviderType.SQLite, databasePath);
                default:
                    return null;
            }
        }
    }
}
