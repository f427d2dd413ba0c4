// DBSecurity: the password of a local brand database, as the local database factory keeps it for that kind of file
// (BrandsHelper and 099 open a local PK database with it).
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

        /// <summary>
        /// Sets the password of the program's local database (re-keyed, and kept where the program reads it back).
        /// False, with a message, when the database cannot take one.
        /// </summary>
        public static bool SetLocalDBPassword(string databasePath, string newPassword, out string errorMessage)
        {
            return DBFactory.SetCenterpointLocalDBPassword(databasePath, newPassword, out errorMessage);
        }

        /// <summary>
        /// Compacts the program's local database in place, keeping its password (009 Developer Tools, Optimize Database).
        /// A provider with no compaction (SQLite) is left as it is. The message is empty when it went well.
        /// </summary>
        public static void CompactLocalDB(string databasePath, out string errorMessage)
        {
            DataProviderType providerType = DBFactory.GetDataProviderType(databasePath);
            string password = DBFactory.GetPassword(providerType, databasePath);
            DBFactory.CompactDatabase(providerType, databasePath, password, password, out errorMessage);
        }
    }
}
