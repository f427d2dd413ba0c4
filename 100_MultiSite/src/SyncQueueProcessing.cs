/*
 * Moves sync requests through a SQL Server queue and across a remoting link between machines.
 * Callers enqueue AddToSyncQueueArgs through the static helpers or AddToQueue, which call the
 * MultiSiteAddSyncQueue stored procedure. ProcessQueueItem fetches one row: an outgoing row is
 * turned into serialized records, zipped and sent to its destination machine, while an incoming
 * row is applied to the local database and logged to the queue history. Records arriving over the
 * remoting object are handled in m_oRemotingObject_OnMessageReceived, which queues them as
 * incoming rows for a later ProcessQueueItem call.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Xml;

namespace MultiSite
{
    public enum RemotingServerType { NotSet, Server, Client }

    /// <summary>
    /// AddToSyncQueueArgs writes this as an integer and LoadSerialization casts it straight back,
    /// so sending and receiving machines must share these values.
    /// </summary>
    public enum LockOptions { Unlock = 0, Lock = 1, NoChange = 2 }

    #region LowLevelProcessor

    /// <summary>
    /// Each instance owns one remoting endpoint, server or client, chosen at construction; that
    /// endpoint's connection string and config drive every database call below.
    /// </summary>
    public class SyncQueueProcessing
    {
        public event SerializationProgress OnSaveSerializationProgress;

        private RemotingServerType m_oServerType;

        private RemotingServer m_oRemotingServer;

        private RemotingClient m_oRemotingClient;

        private IRemotingObject m_oRemotingObject;

        /// <summary>
        /// Builds a server endpoint only for Server; both Client and NotSet take the client branch.
        /// The message handler is subscribed here, so records received by the endpoint reach the
        /// queue.
        /// </summary>
        public SyncQueueProcessing(RemotingServerType servertype, string InstallPath)
        {
            this.m_oServerType = servertype;

            if (servertype == RemotingServerType.Server)
            {
                this.m_oRemotingServer = new RemotingServer(InstallPath);
                this.m_oRemotingObject = this.m_oRemotingServer;
            }
            else
            {
                this.m_oRemotingClient = new RemotingClient(InstallPath);
                this.m_oRemotingObject = this.m_oRemotingClient;
            }
            this.m_oRemotingObject.OnMessageReceived += new MessageReceived(m_oRemotingObject_OnMessageReceived);
        }

        /// <summary>
        /// Same as the other constructor, but uses the parameterless RemotingServer and
        /// RemotingClient constructors instead of passing an install path.
        /// </summary>
        public SyncQueueProcessing(RemotingServerType servertype)
        {
            this.m_oServerType = servertype;

            if (servertype == RemotingServerType.Server)
            {
                this.m_oRemotingServer = new RemotingServer();
                this.m_oRemotingObject = this.m_oRemotingServer;
            }
            else
            {
                this.m_oRemotingClient = new RemotingClient();
                this.m_oRemotingObject = this.m_oRemotingClient;
            }
            this.m_oRemotingObject.OnMessageReceived += new MessageReceived(m_oRemotingObject_OnMessageReceived);
        }

        /// <summary>
        /// Removing a newly created delegate works because delegates compare equal by target and
        /// method.
        /// </summary>
        ~SyncQueueProcessing()
        {
            this.m_oRemotingObject.OnMessageReceived -= new MessageReceived(m_oRemotingObject_OnMessageReceived);
        }

        /// <summary>
        /// Null when this instance was built as a client.
        /// </summary>
        public RemotingServer RemotingServerObject
        {
            get { return m_oRemotingServer; }
        }

        /// <summary>
        /// Null when this instance was built as a server.
        /// </summary>
        public RemotingClient RemotingClientObject
        {
            get { return m_oRemotingClient; }
        }

        public IRemotingObject RemotingObject
        {
            get { return m_oRemotingObject; }
        }
       
        /// <summary>
        /// Opens its own connection from the endpoint's connection string and logs any failure
        /// through Config.LogError instead of throwing, so the caller gets no signal about whether
        /// the item was queued.
        /// </summary>
        public void AddToQueue(AddToSyncQueueArgs args)
        {
            SqlConnection oConn = null;
            try
            {
                oConn = new SqlConnection(this.m_oRemotingObject.ConnectionString);
                oConn.Open();
                SyncQueueProcessing.AddToQueue(args, oConn);
            }
            catch (Exception ex)
            {
                this.m_oRemotingObject.Config.LogError(ex.Message + Environment.NewLine + ex.StackTrace);
            }
            finally
            {
                if (oConn != null)
                {
                    oConn.Close();
                    oConn = null;
                }
            }
        }
        

        /// <summary>
        /// static method so we can call it without instantiating an object of this class
        /// </summary>
        public static void SyncDataOutgoing(
            string SourceMachineID, string TargetMachineID, string TableName,
            string PrimaryKeyField, string PrimaryKeyValue, SqlConnection oFENMEROConnection,
            LockOptions lockOption)
        {
            // Queues a whole-record sync of one row, identified by a single key field, on the
            // caller's open connection; failures throw from AddToQueue.
            AddToSyncQueueArgs args = new AddToSyncQueueArgs();
            args.DestinationMachine = TargetMachineID;
            args.SourceMachine = SourceMachineID;
            args.SyncDirection = SyncDirection.Outgoing;
            args.SyncType = SyncType.Normal;
            args.Table = TableName;
            args.AddPrimaryKeyValue(PrimaryKeyField, PrimaryKeyValue);
            args.LockOption = lockOption;
            SyncQueueProcessing.AddToQueue(args, oFENMEROConnection);
        }

        /// <summary>
        /// static method so we can call it without instantiating an object of this class
        /// </summary>
        public static void SyncSingleFieldOutgoing(
            string SourceMachineID, string TargetMachineID, string TableName,
            string PrimaryKeyField, string PrimaryKeyValue, string TargetField,
            string TargetFieldValue, SqlConnection oFENMEROConnection)
        {
            // The receiving side saves SingleField items with LockOptions.NoChange, so no lock
            // option is set here.
            AddToSyncQueueArgs args = new AddToSyncQueueArgs();
            args.DestinationMachine = TargetMachineID;
            args.SourceMachine = SourceMachineID;
            args.SyncDirection = SyncDirection.Outgoing;
            args.SyncType = SyncType.SingleField;
            args.SingleFieldName = TargetField;
            args.SingleFieldValue = TargetFieldValue;
            args.Table = TableName;
            args.AddPrimaryKeyValue(PrimaryKeyField, PrimaryKeyValue);
            SyncQueueProcessing.AddToQueue(args, oFENMEROConnection);
        }

        public static void SyncSingleRecordOutgoing(
            string SourceMachineID, string TargetMachineID, string TableName,
            string PrimaryKeyField, string PrimaryKeyValue, SqlConnection oFENMEROConnection, LockOptions lockOption)
        {
            // Like SyncDataOutgoing, but with SyncType.SingleRecord, which ProcessQueueItem
            // serializes with GetRecordSerializationSingle instead of GetRecordSerialization.
            AddToSyncQueueArgs args = new AddToSyncQueueArgs();
            args.DestinationMachine = TargetMachineID;
            args.SourceMachine = SourceMachineID;
            args.SyncDirection = SyncDirection.Outgoing;
            args.SyncType = SyncType.SingleRecord;
            args.Table = TableName;
            args.AddPrimaryKeyValue(PrimaryKeyField, PrimaryKeyValue);
            args.LockOption = lockOption;
            SyncQueueProcessing.AddToQueue(args, oFENMEROConnection);
        }

        public static void ExecuteCustomSqlStatement(
            string SourceMachineID, string TargetMachineID, string CustomSqlStatement,
            SqlConnection oFENMEROConnection)
        {
            // ExecuteSql items carry no table or key; ProcessQueueItem skips the SyncTables lookup
            // for them, and the receiver runs CustomSqlStatement.
            AddToSyncQueueArgs args = new AddToSyncQueueArgs();
            args.DestinationMachine = TargetMachineID;
            args.SourceMachine = SourceMachineID;
            args.SyncDirection = SyncDirection.Outgoing;
            args.SyncType = SyncType.ExecuteSql;
            args.CustomSqlStatement = CustomSqlStatement;
            SyncQueueProcessing.AddToQueue(args, oFENMEROConnection);
        }
        

        /// <summary>
        /// static method so we can call it without instantiating an object of this class
        /// It can be called in either incoming or outgoing mode
        /// depending on the values in args
        /// </summary>
        public static void AddToQueue(AddToSyncQueueArgs args, SqlConnection oFENMEROConnection)
        {            
            // The connection must already be open; this method neither opens nor closes it.
            // CommandTimeout is in seconds, so 540 allows nine minutes.
            SqlCommand oCmd = new SqlCommand("MultiSiteAddSyncQueue", oFENMEROConnection);
            oCmd.CommandTimeout = 540;
            oCmd.CommandType = CommandType.StoredProcedure;

            SqlParameter oParam = null;
            oParam = oCmd.Parameters.Add("@SyncType", SqlDbType.TinyInt);
            oParam.Value = (int)args.SyncType;
            
            oParam = oCmd.Parameters.Add("@DestinationMachine", SqlDbType.VarChar);
            oParam.Value = args.DestinationMachine;
            
            oParam = oCmd.Parameters.Add("@SourceMachine", SqlDbType.VarChar);
            oParam.Value = args.SourceMachine;

            oParam = oCmd.Parameters.Add("@SyncDirection", SqlDbType.Bit);
            // Outgoing becomes bit 0 and Incoming becomes bit 1.
            oParam.Value = (int)args.SyncDirection;

            // Record XML goes in its own xml parameter, and ProcessQueueItem later reads it from
            // the SerializedRecords column rather than from SyncData.
            if (args.SerializedRecords != null)
            {
                oParam = oCmd.Parameters.Add("@SerializedRecords", SqlDbType.Xml);
                oParam.Value = args.SerializedRecords;
            }
            // This clears the property on the caller's object too, so after enqueueing, args no
            // longer holds its records.
            args.SerializedRecords = null; // remove from arg as we don't need to pass it around
            oParam = oCmd.Parameters.Add("@SyncData", SqlDbType.Xml);
            oParam.Value = args.Serialize();

            // The procedure must report exactly one affected row; any other count, including -1
            // when row counts are suppressed, raises an exception.
            if (oCmd.ExecuteNonQuery() != 1)
            {
                throw new Exception("Could not add to multi-site sync queue.");
            }
        }
        

        /// <summary>
        /// Writes one history row for a processed queue item, with the transfer statement and error
        /// text compressed by ZipData into image parameters. Every exception, including the one
        /// thrown below, is swallowed without logging.
        /// </summary>
        public void AddToQueueHistory(int SyncQueueID, bool Success, string TransferStatement, string ErrorText)
        {
            SqlConnection oConn = null;
            try
            {
                oConn = new SqlConnection(this.m_oRemotingObject.ConnectionString);
                oConn.Open();
                SqlCommand oCmd = new SqlCommand("MultiSiteAddSyncQueueHistory", oConn);
                oCmd.CommandTimeout = 540;
                oCmd.CommandType = CommandType.StoredProcedure;

                SqlParameter oParam = null;
                oParam = oCmd.Parameters.Add("@SyncQueueID", SqlDbType.BigInt);
                oParam.Value = SyncQueueID;
                oParam = oCmd.Parameters.Add("@TransferStatementComp", SqlDbType.Image);
                oParam.Value = ZALDETIA.CommonLibrary.Zip.ZipData(TransferStatement, "");
                oParam = oCmd.Parameters.Add("@Success", SqlDbType.Bit);
                oParam.Value = Success;
                // Successful items pass null here, so they send no error parameter.
                if (ErrorText != null)
                {
                    oParam = oCmd.Parameters.Add("@ErrorTextComp", SqlDbType.Image);
                    oParam.Value = ZALDETIA.CommonLibrary.Zip.ZipData(ErrorText, "");
                }
                if (oCmd.ExecuteNonQuery() != 1)
                {
                    throw new Exception("Could not add to multi-site sync queue history.");
                }
            }
            catch { }
            finally
            {
                if (oConn != null)
                {
                    oConn.Close();
                    oConn = null;
                }
            }
        }
        

        /// <summary>
        /// Passing -1 makes ProcessQueueItem send DBNull, leaving the choice of row to the stored
        /// procedure.
        /// </summary>
        public void ProcessNextQueueItem()
        {
            ProcessQueueItem(-1);
        }

        /// <summary>
        /// Fetches one queue row by ID, or lets the stored procedure choose one when SyncQueueID is
        /// zero or negative, and handles only the first row returned. Only OutOfMemoryException is
        /// caught; any other error, such as a key missing from PrimaryKeyValues, propagates to the
        /// caller once the finally block has closed the connection.
        /// </summary>
        public void ProcessQueueItem(int SyncQueueID)
        {
            SqlConnection oConn = null;
            DataTable dt = new DataTable();
            try
            {                   
                oConn = new SqlConnection(this.m_oRemotingObject.ConnectionString);
                oConn.Open();
                SqlCommand oCmd = new SqlCommand("MultiSiteGetSyncQueueItem", oConn);
                oCmd.CommandTimeout = 540;
                oCmd.CommandType = CommandType.StoredProcedure;

                SqlParameter oParam = null;
                oParam = oCmd.Parameters.Add("@SyncQueueID", SqlDbType.BigInt);
                // Any ID up to zero, not only -1, is sent as DBNull.
                if (SyncQueueID > 0)
                {
                    oParam.Value = SyncQueueID;
                }
                else
                {
                    oParam.Value = DBNull.Value;
                }

                SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                dt = new DataTable();
                oAdapter.Fill(dt);
                if (dt != null && dt.Rows.Count > 0)
                {
                    bool Success = false;
                    string ErrorText;
                    string TransferStatement;

                    SyncDirection syncDirection = (SyncDirection)Convert.ToInt32(dt.Rows[0]["SyncDirection"]);
                    int ID = Convert.ToInt32(dt.Rows[0]["ID"]);
                    
                    // Outgoing rows are read from this database and sent to another machine; every
                    // other direction is treated as incoming and applied here.
                    if (syncDirection == SyncDirection.Outgoing)
                    {
                        string syncData = dt.Rows[0]["SyncData"].ToString();
                        AddToSyncQueueArgs syncArgs = new AddToSyncQueueArgs();
                        syncArgs.LoadSerialization(syncData);

                        SyncTable syncTable = null;
                        string primaryKeyValue = null;
                        // Table-based types need the configured sync table to learn which key
                        // field to send. For a table whose PrimaryKey is ID and PKValues holding
                        // ID=42, primaryKeyValue becomes 42; if that key is absent, the dictionary
                        // indexer throws.
                        if (syncArgs.SyncType != SyncType.ExecuteSql)
                        {
                            syncTable = this.m_oRemotingObject.Config.SyncTables[syncArgs.Table];
                            primaryKeyValue = syncArgs.PrimaryKeyValues[syncTable.PrimaryKey];
                        }
                        
                        
                        DataTransferHelper dth = new DataTransferHelper(
                            this.m_oRemotingObject.ConnectionString, this.m_oRemotingObject.Config);

                        string serializedRecords = null;
                        switch (syncArgs.SyncType)
                        {
                            case SyncType.Normal:
                                // send to post office
                                serializedRecords = dth.GetRecordSerialization(
                                    syncArgs.Table, primaryKeyValue, syncArgs.LockOption);
                                break;
                            case SyncType.SingleRecord:
                                // send to post office
                                serializedRecords = dth.GetRecordSerializationSingle(
                                    syncArgs.Table, primaryKeyValue, syncArgs.LockOption);
                                break;
                            case SyncType.SingleField:
                                serializedRecords = dth.GetRecordSerializationSingleField(
                                    syncArgs.Table, primaryKeyValue, syncArgs.SingleFieldName, syncArgs.SingleFieldValue);
                                break;
                            // A delete reuses single-field serialization on the primary-key field,
                            // with a null value.
                            case SyncType.DeleteSingleRecord:
                                serializedRecords = dth.GetRecordSerializationSingleField(
                                    syncArgs.Table, primaryKeyValue, syncTable.PrimaryKey, null);
                                break;
                            // ExecuteSql sends no records; the statement travels inside the
                            // serialized args.
                            case SyncType.ExecuteSql:
                                break;
                        }

                        // The args are re-marked Incoming so the receiver applies them, and the
                        // record XML is embedded raw in the SyncData document before zipping.
                        syncArgs.SerializedRecords = serializedRecords;
                        syncArgs.SyncDirection = SyncDirection.Incoming;
                        // The message handler below unzips with the same password literal, so the
                        // two must stay equal.
                        byte[] BinaryFile = DataTransferHelper.GetZippedString(syncArgs.Serialize(), "ZIP_PASSWORD_PLACEHOLDER");
                        // Produces status text such as "Syncing table = Orders; ID = 42; size 1350
                        // bytes"; for ExecuteSql, both the table and the ID come out empty.
                        string stCommand = "Syncing table = " + syncArgs.Table + "; ID = "
                            + primaryKeyValue + "; size " + BinaryFile.Length + " bytes";
                        // The status line is sent first and the zipped payload second, both
                        // addressed to the DestinationMachine from the queued args. No history row
                        // is written for outgoing items.
                        this.m_oRemotingObject.SendMessageToClients(
                            syncArgs.DestinationMachine, CommArgs.MessageTypeEnum.PlainText, stCommand);
                        this.m_oRemotingObject.SendMessageToClients(
                            syncArgs.DestinationMachine, CommArgs.MessageTypeEnum.SerializedSqlRecords, BinaryFile);                        
                    }
                    else
                    {
                        DataTransferHelper dth = new DataTransferHelper(
                            this.m_oRemotingObject.ConnectionString, this.m_oRemotingObject.Config);

                        // Forwards save progress to this object's own event while the apply step
                        // runs.
                        dth.OnSaveSerializationProgress += new SerializationProgress(dth_OnSaveSerializationProgress);

                        string syncData = dt.Rows[0]["SyncData"].ToString();
                        AddToSyncQueueArgs syncArgs = new AddToSyncQueueArgs();
                        syncArgs.LoadSerialization(syncData);

                        // SyncType comes from the queue row's column, defaulting to Normal when it
                        // is null, not from the deserialized args.
                        SyncType syncType = SyncType.Normal;
                        if (dt.Rows[0]["SyncType"] != DBNull.Value)
                        {
                            syncType = (SyncType)Convert.ToInt32(dt.Rows[0]["SyncType"].ToString());
                        }
                        string serializednites = null;
                        // The records come from the separate column written by AddToQueue, since
                        // that method strips them from SyncData.
                        if (dt.Rows[0]["SerializedRecords"] != DBNull.Value)
                        {
                            serializednites = dt.Rows[0]["SerializedRecords"].ToString();
                        }
                        ErrorText = null;
                        TransferStatement = null;
                        Success = false;
                        switch (syncType)
                        {
                            case SyncType.Normal:
                                Success = dth.SaveSerialization(serializednites, syncArgs.LockOption,
                                    ref TransferStatement, ref ErrorText);
                                break;
                            case SyncType.SingleRecord:
                                Success = dth.SaveSerialization(serializednites, syncArgs.LockOption,
                                    ref TransferStatement, ref ErrorText);
                                break;
                            // Single-field updates never change lock state, whatever LockOption
                            // was sent.
                            case SyncType.SingleField:
                                Success = dth.SaveSerialization(serializednites, LockOptions.NoChange, 
                                    ref TransferStatement, ref ErrorText);
                                break;
                            case SyncType.DeleteSingleRecord:
                                Success = dth.DeleteRecord(serializednites,
                                    ref TransferStatement, ref ErrorText);
                                break;
                            case SyncType.ExecuteSql:
                                Success = dth.ExecuteSql(syncArgs.CustomSqlStatement,
                                    ref TransferStatement, ref ErrorText);
                                break;
                        }
                        // A failure keeps its error text; a success records the transfer statement
                        // with no error.
                        if (!Success)
                        {
                            this.AddToQueueHistory(ID, false, TransferStatement, ErrorText);
                        }
                        else
                        {
                            this.AddToQueueHistory(ID, true, TransferStatement, null);
                        }

                        dth.OnSaveSerializationProgress -= new SerializationProgress(dth_OnSaveSerializationProgress);
                    }
                }
            }
            catch (OutOfMemoryException){}
            finally
            {
                if (oConn != null)
                {
                    oConn.Close();
                    oConn = null;
                }
            }
        }

        /// <summary>
        /// Raises OnSaveSerializationProgress only when it has subscribers, passing the helper's
        /// value through unchanged.
        /// </summary>
        private void dth_OnSaveSerializationProgress(float Progress)
        {
            if (this.OnSaveSerializationProgress != null)
            {
                this.OnSaveSerializationProgress(Progress);
            }
        }


        /// <summary>
        /// Handles only SerializedSqlRecords messages; the plain-text status lines sent by
        /// ProcessQueueItem are ignored. The payload is unzipped, loaded and queued as incoming,
        /// with the sender's ID as source and the literal "server" as destination, replacing
        /// whatever the sending machine wrote. Because the instance AddToQueue is used, failures
        /// are logged rather than thrown.
        /// </summary>
        private void m_oRemotingObject_OnMessageReceived(CommArgs e)
        {
            if (e.MessageType == CommArgs.MessageTypeEnum.SerializedSqlRecords)
            {
                string stSerializedData =
                    DataTransferHelper.GetUnZippedString(e.ByteArray, "ZIP_PASSWORD_PLACEHOLDER");

                AddToSyncQueueArgs syncArgs = new AddToSyncQueueArgs();
                syncArgs.LoadSerialization(stSerializedData);
                syncArgs.SyncDirection = SyncDirection.Incoming;
                syncArgs.SourceMachine = e.SenderID;
                syncArgs.DestinationMachine = "server";

                this.AddToQueue(syncArgs);
            }
        }
    }
    #endregion LowLevelProcessor
}
