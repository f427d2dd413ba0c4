// Creates the local database file from the schema shipped with the local data access (LocalDatabaseSchema.sql, an
// embedded resource), where Initialize expects the file and finds none.
using System.Data.Common;
using System.IO;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess
    {
        private const string LOCAL_SCHEMA_RESOURCE = "ZALDETIA.LocalDataAccess.LocalDatabaseSchema.sql";

        /// <summary>
        /// Opening a SQLite connection creates the file; the schema's statements then make its tables.
        /// </summary>
        private static void CreateDataBase(string sDataBasePath)
        {
            string schema;
            using (Stream stream = typeof(clsDataAccess).Assembly.GetManifestResourceStream(LOCAL_SCHEMA_RESOURCE))
            using (StreamReader reader = new StreamReader(stream))
                schema = reader.ReadToEnd();

            DataProviderType providerType = DBFactory.GetDataProviderType(sDataBasePath);
            using (DbConnection conn = DBFactory.GetConnection(providerType, DBFactory.GetConnectionString(providerType, sDataBasePath, DBFactory.GetPassword(providerType, sDataBasePath))))
            {
                conn.Open();
                using (DbCommand cmd = DBFactory.GetCommand(providerType, schema, conn))
                    cmd.ExecuteNonQuery();
            }
        }
    }
}
