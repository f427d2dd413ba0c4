using System;
using System.Data;
using System.Windows.Forms;
using System.Net;
using ZALDETIA.SchedulerNET;
using System.Data.SqlClient;
using System.Data.Sql;
using ZALDETIA.CommonLibrary;


namespace ZALDETIA.SchedulerNET.Data
{
    /// <summary>
    /// Master locking mechanism to avoid concurrent updates.
    /// </summary>
    public class MasterLock
    {
        /// <summary>
        /// Only referenced by the direct SQL text in the Guid-schema lookups, which repeats the
        /// name literally; changing this constant does not change those queries.
        /// </summary>
        private const string MASTER_LOCK_TABLE = "MasterLockTable";
        private const string SP_REQUEST_LOCK = "MP_RequestLock";
        private const string SP_RELEASE_LOCK = "MP_ReleaseLock";

        #region Request lock actions

        /// <summary>Request lock for an assembly sequence record</summary>
        /// <param name="lockConn">database connection string for locking</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        public static LockInfo RequestLock(string lockConn, string userID, string moduleName,
            MasterTables tableName, string rowID, double lockExpiration, bool UseFENMEROSchema)
        {
            // The FENMERO schema keys rows by integer, the other schema by Guid; the flag must match
            // the database behind lockConn.
            if (UseFENMEROSchema)
            {
                return RequestLock(lockConn, new Guid(userID), moduleName, tableName, Convert.ToInt32(rowID), lockExpiration);
            }
            else
            {
                return RequestLock(lockConn, new Guid(userID), moduleName, tableName, new Guid(rowID), lockExpiration);
            } 
        }

        /// <summary>Request lock for an assembly sequence record</summary>
        /// <param name="lockConn">database connection string for locking</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        private static LockInfo RequestLock(string lockConn, Guid userID, string moduleName,
            MasterTables tableName, int rowID, double lockExpiration)
        {
             // collect host name and IP
            string hostName = Dns.GetHostName();
            // Stays null when the host has no address, so @HostIP is then sent as a null-valued
            // parameter.
            string hostIP = null;

            // Only the first resolved address is used; on a machine with several adapters it may
            // not be the one the database server sees.
            IPHostEntry hostEntry = Dns.GetHostByName(hostName);
            if (hostEntry.AddressList.Length > 0)
            {
                hostIP = hostEntry.AddressList[0].ToString();
            }

            // create command parameters
            SqlCommand command = new SqlCommand("RequestLock");
            command.CommandType = CommandType.StoredProcedure;
            SqlParameter param;
            SqlConnection dbConnection = null;
          

            param = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
            param.Value = userID;
            command.Parameters.Add(param);

            param = new SqlParameter("@HostName", SqlDbType.VarChar, 100);
            param.Value = hostName;
            command.Parameters.Add(param);

            param = new SqlParameter("@HostIP", SqlDbType.VarChar, 15);
            param.Value = hostIP;
            command.Parameters.Add(param);

            param = new SqlParameter("@ModuleName", SqlDbType.VarChar, 100);
            param.Value = moduleName;
            command.Parameters.Add(param);

            param = new SqlParameter("@TableName", SqlDbType.VarChar, 50);
            // The enum member name, not its number, is stored as the table name, so renaming a
            // MasterTables member changes which existing locks match.
            param.Value = Enum.GetName(typeof(MasterTables), tableName);
            command.Parameters.Add(param);
            // Exactly one of the three key parameters carries the row ID and the other two are -1.
            // For example, locking purchase order 42 sends PurchasedPartID -1, PurchaseOrderID 42
            // and AssemblyInstanceID -1. Any other enum value adds no key parameter.
            switch (tableName)
            {
                case MasterTables.AssemblySequence:
                    param = new SqlParameter("@PurchasedPartID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@PurchaseOrderID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@AssemblyInstanceID", SqlDbType.Int);
                    param.Value = rowID;
                    command.Parameters.Add(param);
                    break;
                case MasterTables.PurchasedPart:
                    param = new SqlParameter("@PurchasedPartID", SqlDbType.Int);
                    param.Value = rowID;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@PurchaseOrderID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@AssemblyInstanceID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);
                    break;
                case MasterTables.PurchaseOrder:
                    param = new SqlParameter("@PurchasedPartID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@PurchaseOrderID", SqlDbType.Int);
                    param.Value = rowID;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@AssemblyInstanceID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);
                    break;
            }
            // Zero or a negative value leaves @LockExpiration out, so the procedure's own default
            // applies.
            if (lockExpiration > 0)
            {
                param = new SqlParameter("@LockExpiration", SqlDbType.Float);
                param.Value = lockExpiration;
                command.Parameters.Add(param);
            }

            SqlDataReader dr = null;
            // "0" is the marker for "lock not obtained". Callers compare against it, so it must
            // stay the same as the comparisons in the config and connection overloads.
            string lockID = "0";// default to no lock obtained.

            LockInfo lockInfo = new LockInfo();
            // Any failure here (connection, procedure, or a null LockTime cast) is swallowed.
            // LockID then stays "0", and the caller treats the record as locked by someone else.
            try
            {
                dbConnection = new SqlConnection(lockConn);
                dbConnection.Open();
                command.Connection = dbConnection;
                dr = command.ExecuteReader();
                while (dr.Read())
                {
                    // A non-null first column means the lock was granted and holds the new lock
                    // ID. A null first column means another lock exists, and the row then
                    // describes that holder.
                    if (dr[0] != System.DBNull.Value)
                    {
                        lockID = Convert.ToString(dr[0]);
                        lockInfo.ExistingLockID = "0";
                    }
                    else
                    {
                        // These overwrite the local host values, so when the lock is refused
                        // HostName and HostIP describe the holder's machine. The autoUnlock check
                        // relies on this.
                        hostIP = Convert.ToString(dr["HostIP"]);
                        hostName = Convert.ToString(dr["HostName"]);
                        lockInfo.ExistingLockID = Convert.ToString(dr["ExistingLockID"]);
                    }

                    // The cast requires LockTime to be non-null in every returned row, granted or
                    // not.
                    lockInfo.LockTime = (DateTime)dr["LockTime"];
                    lockInfo.UserID = Convert.ToString(dr["UserID"]);
                }
            }
            catch
            {
            }
            finally
            {
                // The reader is closed before the connection, so the reader is never left open on
                // a closed connection.
                if (dr != null)
                    dr.Close();
                if (dbConnection != null)
                {
                    dbConnection.Close();
                    dbConnection.Dispose();
                }
            }

            // If no row was read, these keep the local machine's values and LockID stays "0".
            lockInfo.HostIP = hostIP;
            lockInfo.HostName = hostName;
            lockInfo.LockID = lockID;

            return lockInfo;
        }

        /// <summary>Request lock for an assembly sequence record</summary>
        /// <param name="lockConn">database connection string for locking</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        private static LockInfo RequestLock(string lockConn, Guid userID, string moduleName,
            MasterTables tableName, Guid rowID, double lockExpiration)
        {
            // collect host name and IP
            string hostName = Dns.GetHostName();
            string hostIP = null;

            IPHostEntry hostEntry = Dns.GetHostByName(hostName);
            if (hostEntry.AddressList.Length > 0)
            {
                hostIP = hostEntry.AddressList[0].ToString();
            }

            // create command parameters
            SqlCommand command = new SqlCommand(SP_REQUEST_LOCK);
            command.CommandType = CommandType.StoredProcedure;
            SqlParameter param;
            SqlConnection dbConnection = null;

            param = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
            param.Value = userID;
            command.Parameters.Add(param);

            param = new SqlParameter("@HostName", SqlDbType.VarChar, 100);
            param.Value = hostName;
            command.Parameters.Add(param);

            param = new SqlParameter("@HostIP", SqlDbType.VarChar, 15);
            param.Value = hostIP;
            command.Parameters.Add(param);

            param = new SqlParameter("@ModuleName", SqlDbType.VarChar, 100);
            param.Value = moduleName;
            command.Parameters.Add(param);

            param = new SqlParameter("@TableName", SqlDbType.VarChar, 50);
            param.Value = Enum.GetName(typeof(MasterTables), tableName);
            command.Parameters.Add(param);

            param = new SqlParameter("@RowID", SqlDbType.UniqueIdentifier);
            param.Value = rowID;
            command.Parameters.Add(param);

            if (lockExpiration > 0)
            {
                param = new SqlParameter("@LockExpiration", SqlDbType.Float);
                param.Value = lockExpiration;
                command.Parameters.Add(param);
            }

            SqlDataReader dr = null;
            // Guid.Empty in text form is the marker for "lock not obtained" in the Guid schema.
            // Callers compare against Guid.Empty.ToString(), so the text format must match.
            string lockID = Guid.Empty.ToString(); // default to no lock obtained.

            LockInfo lockInfo = new LockInfo();
            try
            {
                dbConnection = new SqlConnection(lockConn);
                dbConnection.Open();
                command.Connection = dbConnection;
                // CloseConnection closes the connection when the reader closes, so the Dispose
                // below only cleans up.
                dr = command.ExecuteReader(CommandBehavior.CloseConnection);
                while (dr.Read())
                {
                    // The same row contract as the integer overload applies: a non-null first
                    // column is the granted lock ID, and a null first column means the row
                    // describes the current holder.
                    if (dr[0] != System.DBNull.Value)
                    {
                        lockID = Convert.ToString(dr[0]);
                        lockInfo.ExistingLockID = System.Guid.Empty.ToString();
                    }
                    else
                    {
                        // The holder's host replaces the local one, so HostName means "machine
                        // holding the lock" whenever LockID is Guid.Empty.
                        hostIP = Convert.ToString(dr["HostIP"]);
                        hostName = Convert.ToString(dr["HostName"]);
                        lockInfo.ExistingLockID = Convert.ToString(dr["ExistingLockID"]);
                    }

                    lockInfo.LockTime = (DateTime)dr["LockTime"];
                    lockInfo.UserID = Convert.ToString(dr["UserID"]);
                }
            }
            catch
            {
            }
            finally
            {
                if (dr != null)
                    dr.Close();

                if (dbConnection != null)
                    dbConnection.Dispose();
            }

            lockInfo.HostIP = hostIP;
            lockInfo.HostName = hostName;
            lockInfo.LockID = lockID;

            return lockInfo;
        }

        /// <summary>Request lock for an assembly sequence record</summary>
        /// <param name="lockConn">database connection string for locking</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        public static LockInfo RequestLock(string lockConn, string userID, string moduleName,
            MasterTables tableName, string rowID, bool UseFENMEROSchema)
        {
            if (UseFENMEROSchema)
            {
                // Passing 0 omits @LockExpiration, so this overload never sets an expiration.
                return RequestLock(lockConn, new Guid(userID), moduleName, tableName, Convert.ToInt32(rowID), 0);
            }
            else
            {
                return RequestLock(lockConn, new Guid(userID), moduleName, tableName, new Guid(rowID), 0);
            } 
        }

        /// <summary>Request lock</summary>
        /// <param name="config">Scheduler configuration</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <param name="allowUnlock">Allow releasing the lock</param>
        /// <returns>Lock ID</returns>
        public static LockInfo RequestLock(SchedulerConfiguration config, string userID, string moduleName, MasterTables tableName, string rowID, bool allowUnlock, bool autoUnlock, bool HideDialog)
        {
            // The user ID is parsed as a Guid in both schemas; only the row ID changes type.
            // Convert.ToInt32 and new Guid throw on text that does not parse, before any database
            // call.
            if (config.UseFENMEROSchema)
            {
                return RequestLock(config, new Guid(userID), moduleName, tableName, Convert.ToInt32(rowID), allowUnlock, autoUnlock, HideDialog);
            }
            else
            {
                return RequestLock(config, new Guid(userID), moduleName, tableName, new Guid(rowID), allowUnlock, autoUnlock, HideDialog);
            } 
        }

        /// <summary>Request lock</summary>
        /// <param name="config">Scheduler configuration</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <param name="allowUnlock">Allow releasing the lock</param>
        /// <returns>Lock ID</returns>
        public static LockInfo RequestLock(SchedulerConfiguration config, string userID, string moduleName, MasterTables tableName, string rowID, bool allowUnlock)
        {
            if (config.UseFENMEROSchema)
            {
                // allowUnlock only: no silent same-host takeover and the dialogs are shown.
                return RequestLock(config, new Guid(userID), moduleName, tableName, Convert.ToInt32(rowID), allowUnlock, false, false);
            }
            else
            {
                return RequestLock(config, new Guid(userID), moduleName, tableName, new Guid(rowID), allowUnlock, false, false);
            }            
        }

        public static LockInfo RequestLock(SchedulerConfiguration config, string userID, string moduleName, MasterTables tableName, string rowID, bool allowUnlock, bool autoUnlock)
        {
            if (config.UseFENMEROSchema)
            {
                return RequestLock(config, new Guid(userID), moduleName, tableName, Convert.ToInt32(rowID), allowUnlock, autoUnlock, false);
            }
            else
            {
                return RequestLock(config, new Guid(userID), moduleName, tableName, new Guid(rowID), allowUnlock, autoUnlock, false);
            } 
        }

        /// <summary>Request lock</summary>
        /// <param name="config">Scheduler configuration</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <param name="allowUnlock">Allow releasing the lock</param>
        /// <returns>Lock ID</returns>
        private static LockInfo RequestLock(SchedulerConfiguration config, Guid userID, string moduleName, MasterTables tableName, int rowID, bool allowUnlock, bool autoUnlock, bool HideDialog)
        {
            LockInfo lockInfo;
            // The expiration comes only from configuration; zero or less means none is sent.
            double lockExpiration = config.RowLockExpiration;
                       
            lockInfo = RequestLock(config.FENMEROConnectionString, userID, moduleName, tableName, rowID, lockExpiration);

            // LockID "0" means another lock is held, or the request failed in a way that left no
            // row.
            if (lockInfo.LockID == "0")
            {
                string userName = "";
                // Only when the holder's host name equals this machine's name is the old lock
                // released without asking, even if it belongs to another user on the same machine.
                // The comparison is case-sensitive.
                if (autoUnlock && Dns.GetHostName() == lockInfo.HostName)
                {
                    //Locked ourself ... take away the lock and move on.
                    ReleaseLock(config.FENMEROConnectionString, lockInfo.ExistingLockID, config.UseFENMEROSchema);

                    // The re-request result is returned as is; if it still fails, no message is
                    // shown.
                    lockInfo = RequestLock(config.FENMEROConnectionString, userID, moduleName, tableName, rowID, lockExpiration);
                }
                else if (allowUnlock && !String.IsNullOrEmpty(lockInfo.ExistingLockID) && lockInfo.ExistingLockID != "0")
                {
                    // When the dialog is hidden the lock is neither released nor reported; the
                    // refused LockInfo is returned.
                    if (!HideDialog)
                    {
                        userName = GetUserName(lockInfo.UserID, config);
                        if (ZALDETIABox.Show(String.Format("{0} locked this record at {1}.\n", userName, lockInfo.LockTime.ToString()) +
                                          "Do you want to unlock this record?",
                                          "Confirm",
                                          MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            // Release happens before the new request; if the new request then
                            // loses to a third user, the old holder's lock is already gone.
                            ReleaseLock(config.FENMEROConnectionString, lockInfo.ExistingLockID, config.UseFENMEROSchema);
                            lockInfo = RequestLock(config.FENMEROConnectionString, userID, moduleName, tableName, rowID, lockExpiration);
                        }
                    }
                }
                else
                {
                    if (!HideDialog)
                    {
                        //get the username to display in message box ... bad display otherwise
                        userName = GetUserName(lockInfo.UserID, config);
                        ZALDETIABox.Show(String.Format("{0} locked this record at {1}", userName, lockInfo.LockTime.ToString()),
                                "Information");
                    }
                }
            }

            return lockInfo;
        }

        /// <summary>Request lock
        /// Hostname is checked before releasing, so that only same host can release the previous lock</summary>
        /// <param name="config">Scheduler configuration</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <param name="allowUnlock">Allow releasing the lock</param>
        /// <returns>Lock ID</returns>
        private static LockInfo RequestLock(SchedulerConfiguration config, Guid userID, string moduleName, MasterTables tableName, Guid rowID, bool allowUnlock, bool autoUnlock, bool HideDialog)
        {
            LockInfo lockInfo;
            double lockExpiration = config.RowLockExpiration;

            // In the Guid schema the lock lives in the scheduler database, while the integer
            // overload uses the FENMERO database.
            lockInfo = RequestLock(config.SchedulerConnectionString, userID, moduleName, tableName, rowID, lockExpiration);

            // we didn't get the lock, get details of the existing lock            
            if (lockInfo.LockID == Guid.Empty.ToString())                 
            {
                string userName = "";
                // The same same-host rule as in the integer overload applies: a matching host name
                // releases the existing lock with no prompt.
                if (autoUnlock && !String.IsNullOrEmpty(lockInfo.ExistingLockID) && Dns.GetHostName() == lockInfo.HostName)
                {
                    //Locked ourself ... take away the lock and move on.
                    ReleaseLock(config.SchedulerConnectionString, lockInfo.ExistingLockID, config.UseFENMEROSchema);

                    lockInfo = RequestLock(config.SchedulerConnectionString, userID, moduleName, tableName, rowID, lockExpiration);
                }
                else
                {
                    // A null or Guid.Empty ExistingLockID means no holder was described, so
                    // unlocking is not offered.
                    if(allowUnlock && !String.IsNullOrEmpty(lockInfo.ExistingLockID) && lockInfo.ExistingLockID != System.Guid.Empty.ToString())
                    {
                        if (!HideDialog)
                        {
                            userName = GetUserName(lockInfo.UserID, config);
                            if (ZALDETIABox.Show(String.Format("{0} locked this record at {1}.\n", userName, lockInfo.LockTime.ToString()) +
                                "Do you want to unlock this record?",
                                "Confirm",
                                MessageBoxButtons.YesNo) == DialogResult.Yes)
                            {
                                // This uses config.UseFENMEROSchema, which is false on this path when
                                // called through the public config overloads, so the lock ID is
                                // parsed as a Guid.
                                ReleaseLock(config.SchedulerConnectionString, lockInfo.ExistingLockID, config.UseFENMEROSchema);
                                lockInfo = RequestLock(config.SchedulerConnectionString, userID, moduleName, tableName, rowID, lockExpiration);
                            }
                        }
                    }
                    else
                    {
                        if (!HideDialog)
                        {
                            //get the username to display in message box ... bad display otherwise
                            userName = GetUserName(lockInfo.UserID, config);
                            ZALDETIABox.Show(String.Format("{0} locked this record at {1}", userName, lockInfo.LockTime.ToString()),
                                    "Information");
                        }
                    } 
                }
            }

            return lockInfo;
        }

        /// <summary>Request lock</summary>
        /// <param name="SchedulerConnection">database connection string for Scheduler locking</param>
        /// <param name="centerPointConn">database connection string for centerpoint username</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <param name="allowUnlock">Allow releasing the lock</param>
        /// <returns>Lock ID</returns>
        public static LockInfo RequestLock(string SchedulerConnection, string centerPointConn, string userID,
            string moduleName, MasterTables tableName, string rowID, bool allowUnlock, double lockExpiration, bool UseFENMEROSchema)
        {
            if (UseFENMEROSchema)
            {
                // In the integer schema centerPointConn is unused; user names are looked up in the
                // FENMERO database instead.
                return RequestLock(SchedulerConnection, new Guid(userID), moduleName, tableName, Convert.ToInt32(rowID),
                    allowUnlock, lockExpiration);
            }
            else
            {
                return RequestLock(SchedulerConnection, centerPointConn, new Guid(userID), moduleName, tableName, new Guid(rowID),
                    allowUnlock, lockExpiration);
            } 
        }

        /// <summary>Request lock</summary>
        /// <param name="FENMEROConnection">database connection string for FENMERO locking</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <param name="allowUnlock">Allow releasing the lock</param>
        /// <returns>Lock ID</returns>
        private static LockInfo RequestLock(string FENMEROConnection, Guid userID, string moduleName,
            MasterTables tableName, int rowID, bool allowUnlock, double lockExpiration)
        {
            LockInfo lockInfo = RequestLock(FENMEROConnection, userID, moduleName, tableName, rowID, lockExpiration);

            if (lockInfo.LockID == "0")
            {
                // The user name is looked up before the branch so both messages can show it; a
                // failed lookup gives "Unspecified". The timeout is 90 seconds.
                string userName = GetUserName(lockInfo.UserID, FENMEROConnection, 90);

                // we didn't get the lock, get details of the existing lock
                if (allowUnlock && !String.IsNullOrEmpty(lockInfo.ExistingLockID) && lockInfo.ExistingLockID != "0")
                {
                    if (ZALDETIABox.Show(String.Format("{0} locked this record at {1}.\n", userName, lockInfo.LockTime.ToString()) +
                        "Do you want to unlock this record?",
                        "Confirm",
                        MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        ReleaseLock(FENMEROConnection, lockInfo.ExistingLockID, true);
                        // The re-request goes through the public string overload, which passes 0
                        // for expiration, so the retry drops lockExpiration.
                        lockInfo = RequestLock(FENMEROConnection, userID.ToString(), moduleName, tableName, rowID.ToString(), true);
                    }
                }
                else
                {
                    ZALDETIABox.Show(String.Format("{0} locked this record at {1}", userName, lockInfo.LockTime.ToString()),
                            "Information");
                }
            }

            return lockInfo;
        }

        /// <summary>Request lock
        /// Hostname is checked before releasing, so that only same host can release the previous lock</summary>
        /// <param name="schedulerConn">database connection string for scheduler locking</param>
        /// <param name="centerPointConn">database connection string for centerpoint username</param>
        /// <param name="userID">User ID requests the lock</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <param name="allowUnlock">Allow releasing the lock</param>
        /// <returns>Lock ID</returns>
        private static LockInfo RequestLock(string schedulerConn, string centerPointConn, Guid userID,
            string moduleName, MasterTables tableName, Guid rowID, bool allowUnlock, double lockExpiration)
        {
            LockInfo lockInfo = RequestLock(schedulerConn, userID, moduleName, tableName, rowID, lockExpiration);

            // we didn't get the lock, get details of the existing lock            
            if (lockInfo.LockID == Guid.Empty.ToString())
            {                
                // User names come from the centerpoint database, while the lock itself lives in
                // the scheduler database.
                string userName = GetUserName(lockInfo.UserID, centerPointConn, 90);
                if (allowUnlock && !String.IsNullOrEmpty(lockInfo.ExistingLockID) && lockInfo.ExistingLockID != System.Guid.Empty.ToString())
                {
                    if (ZALDETIABox.Show(String.Format("{0} locked this record at {1}.\n", userName, lockInfo.LockTime.ToString()) +
                    "Do you want to unlock this record?",
                    "Confirm",
                    MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        ReleaseLock(schedulerConn, lockInfo.ExistingLockID,false);
                        // The retry also goes through the string overload without expiration,
                        // unlike the first request.
                        lockInfo = RequestLock(schedulerConn, userID.ToString(), moduleName, tableName, rowID.ToString(), false);
                    }
                }
                else
                {
                    ZALDETIABox.Show(String.Format("{0} locked this record at {1}", userName, lockInfo.LockTime.ToString()),
                            "Information");
                }
            }

            return lockInfo;
        }

        #endregion


        #region Release lock actions

        /// <summary>Release lock</summary>
        /// <param name="config">Application configuration</param>
        /// <param name="lockID">Lock ID to release</param>
        public static void ReleaseLock(SchedulerConfiguration config, string lockID)
        {
            // The procedure name depends on the schema: "ReleaseLock" for FENMERO and SP_RELEASE_LOCK
            // for the scheduler database. Each must match the database behind the connection
            // string chosen.
            if (config.UseFENMEROSchema)
            {
                ReleaseLock(config.FENMEROConnectionString, lockID, "ReleaseLock", config.UseFENMEROSchema);
            }
            else
            {
                ReleaseLock(config.SchedulerConnectionString, lockID, MasterLock.SP_RELEASE_LOCK, config.UseFENMEROSchema);
            }
        }

        /// <summary>Release lock</summary>
        /// <param name="lockConn">Database connection string for lock</param>
        /// <param name="lockID">Lock ID to release</param>
        /// <param name="UseFENMEROSchema">indicator that FENMERO schema is used or not</param>
        public static void ReleaseLock(string lockConn, string lockID, bool UseFENMEROSchema)
        {
            if (UseFENMEROSchema)
            {
                ReleaseLock(lockConn, lockID, "ReleaseLock", UseFENMEROSchema);
            }
            else
            {
                ReleaseLock(lockConn, lockID, MasterLock.SP_RELEASE_LOCK, UseFENMEROSchema);
            } 
        }

        /// <summary>Release lock</summary>
        /// <param name="lockConn">Database connection string for lock</param>
        /// <param name="lockID">Lock ID to release</param>
        private static void ReleaseLock(string lockConn, string lockID, string sqlProcedure, bool UseFENMEROSchema)
        {
            // Unlike the request path, no exception is caught here; a failed connection or
            // procedure call reaches the caller.
            using (SqlConnection conn = new SqlConnection(lockConn))
            {
                using (SqlCommand cmd = new SqlCommand(sqlProcedure, conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    if (UseFENMEROSchema)
                    {
                        // The lock ID must parse as an integer in the FENMERO schema and as a Guid
                        // otherwise. Passing a sentinel from the other schema, or an empty string,
                        // throws before the connection opens.
                        cmd.Parameters.AddWithValue("@LockID", Convert.ToInt32(lockID));
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@LockID", new Guid(lockID));
                    } 

                    conn.Open();

                    cmd.ExecuteNonQuery();
                }
            }
        }

        #endregion

        #region Get existing lock ID

        /// <summary>Get existing lock ID</summary>
        /// <param name="config">Scheduler configuration</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        public static string GetExistingLockID(SchedulerConfiguration config, string moduleName,
            MasterTables tableName, string rowID)
        {
            if (config.UseFENMEROSchema)
            {
                return GetExistingLockID(config, moduleName, tableName, Convert.ToInt32(rowID));
            }
            else
            {
                return GetExistingLockID(config, moduleName, tableName, new Guid(rowID));
            } 
        }

        /// <summary>Get existing lock ID</summary>
        /// <param name="config">Scheduler configuration</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        private static string GetExistingLockID(SchedulerConfiguration config, string moduleName, MasterTables tableName, int rowID)
        {
            // A missing lock returns string.Empty, not "0"; callers must not test for the request
            // sentinels.
            SqlConnection dbConnection = null;
            SqlDataReader dr = null;            
            string existingLockID = string.Empty;

            SqlParameter param;
            SqlCommand command = new SqlCommand("GetExistingLockID");
            command.CommandType = CommandType.StoredProcedure;
            // The timeout comes from configuration here; the connection-string overloads use fixed
            // values.
            command.CommandTimeout = config.CommandTimeOut;
            param = new SqlParameter("@ModuleName", SqlDbType.VarChar, 100);
            param.Value = moduleName;
            command.Parameters.Add(param);

            param = new SqlParameter("@TableName", SqlDbType.VarChar, 50);
            param.Value = Enum.GetName(typeof(MasterTables), tableName);
            command.Parameters.Add(param);

            // The key parameters follow the same -1 convention as RequestLock, so the lookup
            // matches the same row a request would.
            switch (tableName)
            {
                case MasterTables.AssemblySequence: 
                    param = new SqlParameter("@PurchasedPartID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@PurchaseOrderID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@AssemblyInstanceID", SqlDbType.Int);
                    param.Value = rowID;
                    command.Parameters.Add(param);
                    break;
                case MasterTables.PurchasedPart:
                    param = new SqlParameter("@PurchasedPartID", SqlDbType.Int);
                    param.Value = rowID;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@PurchaseOrderID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@AssemblyInstanceID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);
                    break;
                case MasterTables.PurchaseOrder:
                    param = new SqlParameter("@PurchasedPartID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@PurchaseOrderID", SqlDbType.Int);
                    param.Value = rowID;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@AssemblyInstanceID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);
                    break;
            }

            // There is no catch block, so database errors propagate to the caller, unlike
            // RequestLock.
            try
            {
                dbConnection = new SqlConnection(config.FENMEROConnectionString);
                dbConnection.Open();
                command.Connection = dbConnection;
                dr = command.ExecuteReader();
                // If several rows come back, the last non-null ID wins.
                while (dr.Read())
                {
                    if (dr[0] != System.DBNull.Value)
                        existingLockID = Convert.ToString(dr[0]);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
                if (dbConnection != null)
                {
                    dbConnection.Close();
                    dbConnection.Dispose();
                }
            }
            return existingLockID;
        }

        /// <summary>Get existing lock ID</summary>
        /// <param name="config">Scheduler configuration</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        private static string GetExistingLockID(SchedulerConfiguration config, string moduleName,
            MasterTables tableName, Guid rowID)
        {
            SqlConnection dbConnection = null;
            SqlDataReader dr = null;
            string existingLockID = string.Empty;

            SqlParameter param;
            // The Guid schema queries MasterLockTable directly instead of calling a procedure; the
            // column names must match that table.
            SqlCommand command = new SqlCommand("SELECT LockID FROM MasterLockTable WHERE ModuleName = @ModuleName AND TableName= @TableName AND RowID = @RowID");
            command.CommandType = CommandType.Text;
            command.CommandTimeout = config.CommandTimeOut;

            param = new SqlParameter("@ModuleName", SqlDbType.VarChar, 100);
            param.Value = moduleName;
            command.Parameters.Add(param);

            param = new SqlParameter("@TableName", SqlDbType.VarChar, 50);
            param.Value = Enum.GetName(typeof(MasterTables), tableName);
            command.Parameters.Add(param);

            param = new SqlParameter("@RowID", SqlDbType.UniqueIdentifier);
            param.Value = rowID;
            command.Parameters.Add(param);

            try
            {
                dbConnection = new SqlConnection(config.SchedulerConnectionString);
                dbConnection.Open();
                command.Connection = dbConnection;
                dr = command.ExecuteReader(CommandBehavior.CloseConnection);
                while (dr.Read())
                {
                    if (dr[0] != System.DBNull.Value)
                        existingLockID = Convert.ToString(dr[0]);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
                if (dbConnection != null)
                    dbConnection.Dispose();
            }
            return existingLockID;
        }


        /// <summary>Get existing lock ID</summary>
        /// <param name="schedulerConn">Database connection string for Scheduler</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        public static string GetExistingLockID(string schedulerConn, string moduleName,
            MasterTables tableName, string rowID, bool UseFENMEROSchema)
        {
            if (UseFENMEROSchema)
            {
                return GetExistingLockID(schedulerConn, moduleName, tableName, Convert.ToInt32(rowID));
            }
            else
            {
                return GetExistingLockID(schedulerConn, moduleName, tableName, new Guid(rowID));
            } 
        }

        /// <summary>Get existing lock ID</summary>
        /// <param name="FENMEROConnection">Database connection string for FENMERO</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        private static string GetExistingLockID(string FENMEROConnection, string moduleName,
            MasterTables tableName, int rowID)
        {
            SqlConnection dbConnection = null;
            SqlDataReader dr = null;
            string existingLockID = string.Empty;

            SqlParameter param;
            SqlCommand command = new SqlCommand("GetExistingLockID");
            command.CommandType = CommandType.StoredProcedure;
            // The timeout is fixed at 900 seconds, independent of configuration.
            command.CommandTimeout = 900;

            param = new SqlParameter("@ModuleName", SqlDbType.VarChar, 100);
            param.Value = moduleName;
            command.Parameters.Add(param);

            param = new SqlParameter("@TableName", SqlDbType.VarChar, 50);
            param.Value = Enum.GetName(typeof(MasterTables), tableName);
            command.Parameters.Add(param);

            switch (tableName)
            {
                case MasterTables.AssemblySequence: 
                    param = new SqlParameter("@PurchasedPartID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@PurchaseOrderID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@AssemblyInstanceID", SqlDbType.Int);
                    param.Value = rowID;
                    command.Parameters.Add(param);
                    break;
                case MasterTables.PurchasedPart:
                    param = new SqlParameter("@PurchasedPartID", SqlDbType.Int);
                    param.Value = rowID;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@PurchaseOrderID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@AssemblyInstanceID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);
                    break;
                case MasterTables.PurchaseOrder:
                    param = new SqlParameter("@PurchasedPartID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@PurchaseOrderID", SqlDbType.Int);
                    param.Value = rowID;
                    command.Parameters.Add(param);

                    param = new SqlParameter("@AssemblyInstanceID", SqlDbType.Int);
                    param.Value = -1;
                    command.Parameters.Add(param);
                    break;
            }

            try
            {
                dbConnection = new SqlConnection(FENMEROConnection);
                dbConnection.Open();
                command.Connection = dbConnection;
                dr = command.ExecuteReader();
                while (dr.Read())
                {
                    if (dr[0] != System.DBNull.Value)
                        existingLockID = Convert.ToString(dr[0]);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
                if (dbConnection != null)
                {
                    dbConnection.Close();
                    dbConnection.Dispose();
                }
            }
            return existingLockID;
        }

        /// <summary>Get existing lock ID</summary>
        /// <param name="schedulerConn">Database connection string for Scheduler</param>
        /// <param name="moduleName">Module name requesting the lock</param>
        /// <param name="tableName">Table the lock is requested for</param>
        /// <param name="rowID">Row ID requests the lock - assembly instance ID</param>
        /// <returns>Lock ID</returns>
        private static string GetExistingLockID(string schedulerConn, string moduleName,
            MasterTables tableName, Guid rowID)
        {
            SqlConnection dbConnection = null;
            SqlDataReader dr = null;
            string existingLockID = string.Empty;

            SqlParameter param;
            SqlCommand command = new SqlCommand("SELECT LockID FROM MasterLockTable WHERE ModuleName = @ModuleName AND TableName= @TableName AND RowID = @RowID");
            command.CommandType = CommandType.Text;
            // The timeout is fixed at 50 seconds, much shorter than the 900 used by the integer
            // schema.
            command.CommandTimeout = 50;

            param = new SqlParameter("@ModuleName", SqlDbType.VarChar, 100);
            param.Value = moduleName;
            command.Parameters.Add(param);

            param = new SqlParameter("@TableName", SqlDbType.VarChar, 50);
            param.Value = Enum.GetName(typeof(MasterTables), tableName);
            command.Parameters.Add(param);

            param = new SqlParameter("@RowID", SqlDbType.UniqueIdentifier);
            param.Value = rowID;
            command.Parameters.Add(param);

            try
            {
                dbConnection = new SqlConnection(schedulerConn);
                dbConnection.Open();
                command.Connection = dbConnection;
                dr = command.ExecuteReader(CommandBehavior.CloseConnection);
                while (dr.Read())
                {
                    if (dr[0] != DBNull.Value)
                        existingLockID = Convert.ToString(dr[0]);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
                if (dbConnection != null)
                {
                    dbConnection.Dispose();
                }
            }
            return existingLockID;
        }

        /// <summary>Get user name from the user guid</summary>
        /// <param name="UserID">User guid</param>
        /// <param name="config">Scheduler configuration</param>
        /// <returns>User name</returns>
        public static string GetUserName(string UserID,SchedulerConfiguration config)
        {
            // The schema decides which database holds user names: FENMERO for the integer schema and
            // centerpoint for the Guid schema.
            if (config.UseFENMEROSchema)
            {
                return GetUserName(UserID, config.FENMEROConnectionString, config.CommandTimeOut);
            }
            else
            {
                return GetUserName(UserID, config.CenterpointConnectionString, config.CommandTimeOut);
            }
        }

        /// <summary>Get user name from the user guid</summary>
        /// <param name="userID">User guid</param>
        /// <param name="centerPointConn">Database connection string</param>
        /// <returns>User name</returns>
        private static string GetUserName(string userID, string centerPointConn, int sqlTimeout)
        {
            string userName = string.Empty;
            try
            {
                using (SqlConnection conn = new SqlConnection(centerPointConn))
                {
                    using (SqlCommand cmd = new SqlCommand("GetUserName", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandTimeout = sqlTimeout;                        
                        // A user ID that is not Guid text throws here and is swallowed below,
                        // giving "Unspecified".
                        cmd.Parameters.AddWithValue("@UserID", new Guid(userID));

                        conn.Open();
                        // ExecuteScalar returns null when there are no rows; Convert.ToString
                        // turns that into an empty string, which falls through to "Unspecified".
                        userName = Convert.ToString(cmd.ExecuteScalar());
                    }
                }
            }
            catch
            {
            }

            // If the GetUserName call fails, we should return something, not just an empty string.
            if (!String.IsNullOrEmpty(userName))
            {
                return userName;
            }

            // Every failure, a missing user and an empty name all give this same text, so the lock
            // messages always have a name to show.
            return "Unspecified";
        }

        #endregion
    }
    /// <summary>Table names will be returned per Enum</summary>
    public enum MasterTables
    {
        /// <summary>Purchase order</summary>
        PurchaseOrder = 0,
        /// <summary>Assembly sequence</summary>
        AssemblySequence = (PurchaseOrder + 1),
        /// <summary>Purchased part</summary>
        PurchasedPart = (AssemblySequence + 1),
    }
}
