/*
 * Audits one method call in the SQL database and records how long it ran. The constructor writes
 * the call row through the InsertRemotingFunctionLog stored procedure and keeps the key it
 * returns. Dispose then writes a timing detail row tied to that key through
 * InsertRemotingFunctionLogDetail. Both writes go through the one SqlServerRetry built from the
 * constructor's connection string, and the stopwatch runs from construction to Dispose.
 */
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    internal class LogMethod : IDisposable
    {
        private string _memberName;
        private Guid _machineID;
        private Guid _userID;
        private SqlServerRetry _sqlServerRetry;
        private Stopwatch _stopWatch;
        private Int32 _key;

        /// <summary>
        /// When memberName is omitted, the compiler passes the calling member's name.
        /// </summary>
        public LogMethod(Guid machineID, Guid userID, string connectionString, [CallerMemberName] string memberName = "")
        {
            _memberName = memberName;
            _machineID = machineID;
            _userID = userID;
            _sqlServerRetry = new SqlServerRetry(connectionString, null);
            // The stopwatch starts only after this insert, so the time of the audit insert is not
            // part of the measured span.
            _key = LogFunctionCall();
            _stopWatch = new Stopwatch();
            _stopWatch.Start();
        }

        public void Dispose()
        {
            _stopWatch.Stop();
            //log detail entry for timing information
            if (_key > 0)
            {
                var rmLog = new RemotingMessageLogDetail();
                rmLog.RemoteSQLAccessFunctionAuditKey = _key;
                rmLog.RemotingMessageLogType = RemotingMessageLogTypes.MethodEllapsedTime;
                DetailData d = new DetailData();
                // The elapsed milliseconds go into ByteSize. Convert.ToInt32 throws
                // OverflowException once the span passes Int32.MaxValue milliseconds, about 24.8
                // days.
                d.ByteSize = Convert.ToInt32(_stopWatch.ElapsedMilliseconds);
                d.Name = "RDATiming";
                d.Value = String.Empty;
                rmLog.DetailData.Add(d);
                CreateLogEntry(rmLog);
            }
            return;
        }

        private Int32 LogFunctionCall()
        {
            var rmLog = new BaseRemotingMessageLog();
            rmLog.MachineID = _machineID;
            rmLog.MethodName = _memberName;
            // The call row is always written with token -1.
            rmLog.TokenID = -1;
            rmLog.UserID = _userID;
            int Key = CreateLogEntry(rmLog);
            return Key;
        }

        private Int32 CreateLogEntry(BaseRemotingMessageLog log)
        {
            Int32 toRet = _sqlServerRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("InsertRemotingFunctionLog", conn, trans))
                {
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@TokenID", log.TokenID);
                    cmd.Parameters.AddWithValue("@UserID", log.UserID);
                    cmd.Parameters.AddWithValue("@MachineID", log.MachineID);
                    cmd.Parameters.AddWithValue("@MethodName", log.MethodName);
                    // The first column of the first row returned by the procedure becomes the key.
                    // A null result converts to 0, which Dispose treats as having no row to attach
                    // timing to.
                    return Convert.ToInt32(cmd.ExecuteScalar());
                }
            });
            return toRet;
        }

        private void CreateLogEntry(RemotingMessageLogDetail log)
        {
            _sqlServerRetry.ExecuteWithRetry((conn, trans) =>
            {
                SqlCommand cmd = new SqlCommand("InsertRemotingFunctionLogDetail", conn, trans);
                cmd.CommandType = System.Data.CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@RemoteSQLAccessFunctionAuditID", log.RemoteSQLAccessFunctionAuditKey);
                // The enum is stored as its integer value.
                cmd.Parameters.AddWithValue("@Type", Convert.ToInt32(log.RemotingMessageLogType));
                // The payload is serialized only when there are detail entries; otherwise both
                // payload parameters are sent as DBNull.
                if (log.DetailData.Count > 0)
                {
                    // The Image type is set explicitly so the serialized bytes go in as binary.
                    SqlParameter p = new SqlParameter("@PayLoad", System.Data.SqlDbType.Image);
                    p.Value = log.DetailData.GetBinarySerialization();
                    cmd.Parameters.Add(p);
                    cmd.Parameters.AddWithValue("@PayloadSize", log.DetailData.Size);
                }
                else
                {
                    SqlParameter p = new SqlParameter("@PayLoad", System.Data.SqlDbType.Image);
                    p.Value = DBNull.Value;
                    cmd.Parameters.Add(p);
                    cmd.Parameters.AddWithValue("@PayloadSize", DBNull.Value);
                }
                cmd.ExecuteNonQuery();
            });
        }
    }
}
