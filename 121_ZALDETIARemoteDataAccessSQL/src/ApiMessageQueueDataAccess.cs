/*
 * Queues outbound API calls by inserting rows into the ApiMessageQueue table over the caller's
 * connection. Both methods use the same INSERT, stamp FirstQueuedTime with the database server's
 * UTC clock, and set TargetType by whether the path contains "webmp". Updates carry a
 * caller-chosen method (POST by default) and a body, while deletes fix the method to DELETE.
 */
using System;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.SeparationMode;

namespace ZALDETIA.RemoteDataAccessSQL;

internal static class ApiMessageQueueDataAccess
{
    /// <summary>
    /// The connection must already be open, because the row is written at once by ExecuteNonQuery.
    /// </summary>
    internal static void SendUpdateMessage(SqlConnection conn, ApiMessageKeyType keyType, string keyValue, string path, string data, string method = "POST")
    {
        using SqlCommand cmd = new SqlCommand("INSERT INTO ApiMessageQueue (FirstQueuedTime, KeyType, KeyValue, Path, ApiMethod, MethodData, TargetType) VALUES (GETUTCDATE(), @KeyType, @KeyValue, @Path, @ApiMethod, @MethodData, @TargetType)", conn);

        cmd.Parameters.AddWithValue("@KeyType", keyType);
        // A null keyValue is stored as SQL NULL through DBNull.
        cmd.Parameters.AddWithValue("@KeyValue", keyValue ?? (object)DBNull.Value);
        cmd.Parameters.AddWithValue("@Path", path);
        cmd.Parameters.AddWithValue("@ApiMethod", method);
        cmd.Parameters.AddWithValue("@MethodData", data);

        // The match is ordinal and case-sensitive, so "/api/webmp/x" goes to WebMP but
        // "/api/WebMP/x" goes to Main. A null path throws here before anything is written.
        if (path.Contains("webmp"))
            cmd.Parameters.AddWithValue("@TargetType", APIMessageAPITargetPathType.WebMP);
        else
            cmd.Parameters.AddWithValue("@TargetType", APIMessageAPITargetPathType.Main);

        cmd.ExecuteNonQuery();
    }

    internal static void SendDeleteMessage(SqlConnection conn, ApiMessageKeyType keyType, string keyValue, string path)
    {
        using SqlCommand cmd = new SqlCommand("INSERT INTO ApiMessageQueue (FirstQueuedTime, KeyType, KeyValue, Path, ApiMethod, MethodData, TargetType) VALUES (GETUTCDATE(), @KeyType, @KeyValue, @Path, @ApiMethod, @MethodData, @TargetType)", conn);

        cmd.Parameters.AddWithValue("@KeyType", keyType);
        cmd.Parameters.AddWithValue("@KeyValue", keyValue ?? (object)DBNull.Value);
        cmd.Parameters.AddWithValue("@Path", path);
        cmd.Parameters.AddWithValue("@ApiMethod", "DELETE");
        // Deletes have no body, so MethodData is always NULL.
        cmd.Parameters.AddWithValue("@MethodData", DBNull.Value);

        if (path.Contains("webmp"))
            cmd.Parameters.AddWithValue("@TargetType", APIMessageAPITargetPathType.WebMP);
        else
            cmd.Parameters.AddWithValue("@TargetType", APIMessageAPITargetPathType.Main);

        cmd.ExecuteNonQuery();
    }
}
