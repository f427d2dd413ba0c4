// Types RemoteDataAccessSQL's pieces use and no file of the checkout declares, written from their callers:
// SQLSprocBuilder (RemoteDataAccessSQL.QuoteVerification), CurrentConfiguratorVersionData (.TwoStepCompanies), AccessoryManagementType (.ManagedAccessoriesAndEDI),
// MessagePayload (.ArchiveRestore: the JSON body of an API update message).
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public class SQLSprocBuilder
    {
        private readonly string m_sProcedure;
        private readonly List<SqlParameter> m_oParameters = new List<SqlParameter>();

        public SQLSprocBuilder(string procedureName)
        {
            m_sProcedure = procedureName;
        }

        public void Add(string name, SqlDbType type, object value)
        {
            m_oParameters.Add(new SqlParameter(name, type) { Value = value ?? System.DBNull.Value });
        }

        public SqlCommand GetSQLCommand(SqlConnection conn)
        {
            SqlCommand cmd = new SqlCommand(m_sProcedure, conn) { CommandType = CommandType.StoredProcedure };
            cmd.Parameters.AddRange(m_oParameters.ToArray());
            return cmd;
        }
    }

    /// <summary>What GetCurrentConfiguratorPKInformation reads; the values combine.</summary>
    [System.Flags]
    public enum CurrentConfiguratorVersionData
    {
        CUR_CONFIG_VERSION_NO = 1,
        CUR_WORKING_PATH = 2,
        CUR_PK_VERSION_NO = 4,
        CUR_PK_FILENAME = 8,
        CUR_BRAND_LIST = 16
    }

    /// <summary>An accessory's management, as the Type column of the accessory rows holds it.</summary>
    public enum AccessoryManagementType
    {
        Internal = 0,
        External = 1
    }

    /// <summary>The body of an API update message: the record's key and the value sent with it.</summary>
    public class MessagePayload<TKey, TValue>
    {
        public MessagePayload(TKey key, TValue value)
        {
            Key = key;
            Value = value;
        }

        public TKey Key { get; }
        public TValue Value { get; }
    }
}
