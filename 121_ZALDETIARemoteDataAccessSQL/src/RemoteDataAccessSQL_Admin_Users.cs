using System.Data;
using System.Data.SqlClient;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL;

public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
{
    /// <summary>
    /// Reads only the first column of the first row. No row, or a NULL value, gives an empty
    /// string.
    /// </summary>
    public override System.String GetAttributeSignOffDisclaimer()
    {
        return this.m_oRetry.ExecuteWithRetry(conn =>
        {
            var signOffDisclaimer = string.Empty;

            using (var cmd = new SqlCommand("AttributeSignOffDisclaimerGet", conn))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.StoredProcedure;

                using (var reader = cmd.ExecuteReader())
                {
                    if (reader.Read() && !reader.IsDBNull(0))
                    {
                        signOffDisclaimer = reader.GetString(0);
                    }
                }
            }

            return signOffDisclaimer;
        }
          );
    }

    /// <summary>
    /// The save and the user-flag update share one transaction, so users are flagged only if the
    /// save commits.
    /// </summary>
    public override void SaveAttributeSignOffDisclaimer(string signOffDisclaimer)
    {
        m_oRetry.ExecuteWithRetry((conn, trans) =>
        {
            using (var cmd = new SqlCommand("AttributeSignOffDisclaimerSave", conn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@SignOffDisclaimer", signOffDisclaimer);
                cmd.ExecuteNonQuery();

                // Update all users to indicate that something has changed so that
                // they know to get latest data next time they log in.
                this.UpdateUsersLastServerUpdate(conn, true, trans);
            }

        }
          );
    }

    /// <summary>
    /// Deletion flags all users in the same way, so clients refresh after the disclaimer is
    /// removed.
    /// </summary>
    public override void DeleteAttributeSignOffDisclaimer()
    {
        m_oRetry.ExecuteWithRetry((conn, trans) =>
        {
            using (var cmd = new SqlCommand("AttributeSignOffDisclaimerDelete", conn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.ExecuteNonQuery();

                // Update all users to indicate that something has changed so that
                // they know to get latest data next time they log in.
                this.UpdateUsersLastServerUpdate(conn, true, trans);
            }

        }
          );
    }
}
