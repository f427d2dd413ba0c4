using System;
using System.Data.SqlClient;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL;
public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
{
    /// <summary>
    /// Get the status of a Client.
    /// </summary>
    /// <param name="ClientID">ID of the client</param>
    /// <returns>Client status, or the default status when none is stored</returns>
    public override ZALDETIA.CommonLibrary.StatusTypes GetClientStatus(Guid ClientID)
    {
        // A missing row and a NULL result both give default(StatusTypes), which is the enum's zero
        // value.
        return m_oRetry.ExecuteWithRetry(conn =>
        {
            var oStatusType = default(ZALDETIA.CommonLibrary.StatusTypes);

            using (var cmd = new SqlCommand("dbo.GetClientStatus", conn))
            {
                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@ClientID", ClientID);
                object status = cmd.ExecuteScalar();

                if (status != null && status != System.DBNull.Value)
                {
                    // Convert.ToInt32 accepts any numeric column type. The result is cast without
                    // checking that it is a defined enum value.
                    oStatusType = (CommonLibrary.StatusTypes)(Convert.ToInt32(status));
                }
            }

            return oStatusType;
        }
          );
    }
}
