/*
 * Stores and reads a per-user message queue in the MessageQueue table, keeps each message's error
 * text in MessageQueueProcessingErrors keyed by MessageID, and reads single values from the
 * Clients and ClientsInitials tables. Every queue method holds m_oMessageLockObject, and the
 * client lookups use m_oLockObject (GetClientFieldAsString only in VendorMode); each method gets
 * its own connection from GetDBConnection and closes it at the end. SaveMessages inserts only
 * messages whose IDs aren't stored yet, in one transaction, and fills QuoteID from the message
 * XML. GetNextMessage, GetDisplayMessages and GetMessagesForQuote map rows into Message objects
 * and then attach any error text with a follow-up scalar query. SQL text is built per
 * DataProviderType, since the row-limit syntax differs between providers.
 */
namespace ZALDETIA.LocalDataAccess
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Data.Common;
    using System.Linq;
    using System.Threading;

    using ZALDETIA.ApplicationConfiguration;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using ZALDETIA.IDataAccess;
    using System.Xml;
    using System.Data.SqlServerCe;

    public partial class clsDataAccess : IDataAccess
    {
        /// <summary>
        /// Returns the single pending background message (BackGroundProcessing 1,
        /// ProcessingFinished 0) for the current user gUserID, or null when none match. Rows are
        /// ordered by ErrorOccurred ascending, then Priority and ReasonForLocalDL descending, then
        /// oldest MessageDate. A row with ErrorOccurred 1 is therefore returned only when no
        /// error-free pending row remains. Between two error-free rows with Priority 5 and 3, the 5
        /// wins whatever their dates.
        /// </summary>
        public Message GetNextMessage()
        {

            lock (m_oMessageLockObject)
            {

                // the following method is used to retrieve the next message to be processed in the message queue

                string sSQL = "";
                // Access accepts only "TOP 1", SQLite takes "LIMIT 1" at the end, and the other
                // providers are given "TOP (1)"; all select one row.
                if (m_eCenterpointDBType == DataProviderType.OleDb)
                {
                    sSQL = "select top 1 * from MessageQueue where UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
                }
                else if (m_eCenterpointDBType == DataProviderType.SQLite)
                {
                    sSQL = "select * from MessageQueue where UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
                }
                else
                {
                    sSQL = "select top (1) * from MessageQueue where UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
                }
                sSQL += " and BackGroundProcessing = 1 and ProcessingFinished = 0 ORDER BY ErrorOccurred, Priority DESC, ReasonForLocalDL DESC, MessageDate";
                // SQLite needs LIMIT after ORDER BY, so it is appended only once the shared filter
                // and sort clause are in place; the other forms limit the rows in the SELECT list
                // instead.
                if (m_eCenterpointDBType == DataProviderType.SQLite)
                {
                    sSQL += " LIMIT 1";
                }

                Message oReturn = null;

                DbConnection connPPlus = GetDBConnection();

                DbCommand cmdPPlus = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                cmdPPlus.CommandType = CommandType.Text;
                DataSet dsRecords;
                using (DbDataAdapter adpPPlus = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmdPPlus))
                {
                    dsRecords = new DataSet();
                    adpPPlus.Fill(dsRecords, "MessageQueue");
                }

                // Only row 0 is mapped, and the row limit makes it the only row. Columns read
                // without a DBNull check (UserID, MessageText, MessageDate, MessageName, MessageID
                // and the four flags) must hold values, or the cast or Convert throws. The checked
                // columns keep the Message defaults when they are NULL.
                if (dsRecords.Tables[0].Rows.Count > 0)
                {

                    oReturn = new Message();

                    DataRow drRecordToParse = dsRecords.Tables[0].Rows[0];

                    oReturn.UserID = (Guid)drRecordToParse["UserID"];
                    oReturn.MessageText = (string)drRecordToParse["MessageText"];
                    oReturn.MessageDate = (DateTime)drRecordToParse["MessageDate"];
                    oReturn.MessageName = (string)drRecordToParse["MessageName"];
                    oReturn.MessageID = (Guid)drRecordToParse["MessageID"];
                    oReturn.BackGroundProcessing = Convert.ToBoolean(drRecordToParse["BackGroundProcessing"]);
                    oReturn.DisplayMessageToUser = Convert.ToBoolean(drRecordToParse["DisplayMessageToUser"]);
                    oReturn.ProcessingFinished = Convert.ToBoolean(drRecordToParse["ProcessingFinished"]);
                    oReturn.MessageRead = Convert.ToBoolean(drRecordToParse["MessageRead"]);

                    if (drRecordToParse["QuoteID"] != System.DBNull.Value)
                    {
                        oReturn.QuoteID = (Guid)drRecordToParse["QuoteID"];
                    }

                    if (drRecordToParse["ErrorOccurred"] != System.DBNull.Value)
                    {
                        oReturn.ErrorOccurred = Convert.ToBoolean(drRecordToParse["ErrorOccurred"]);
                    }

                    if (drRecordToParse["LocallyIssued"] != System.DBNull.Value)
                    {
                        oReturn.LocallyIssued = Convert.ToBoolean(drRecordToParse["LocallyIssued"]);
                    }

                    if (drRecordToParse["ReasonForLocalDL"] != System.DBNull.Value)
                    {
                        oReturn.ReasonForLocalDL = Convert.ToInt32(drRecordToParse["ReasonForLocalDL"]);
                    }

                    if (drRecordToParse["OverWriteLocalQuote"] != System.DBNull.Value)
                    {
                        oReturn.OverWriteLocalQuote = Convert.ToBoolean(drRecordToParse["OverWriteLocalQuote"]);
                    }
                }

                // The dataset is released here, but the connection stays open because the error
                // lookup below reuses it.
                dsRecords.Dispose();
                dsRecords = null;

                if (oReturn != null)
                {
                    // The error text lives in a separate table, so a second query is needed.
                    // ExecuteScalar returns null when no error row exists; null passes the DBNull
                    // test, and the string cast then leaves ErrorMessage null.
                    if (oReturn.ErrorOccurred)
                    {
                        // If there was an error get the error message
                        sSQL = "SELECT ErrorMessage FROM MessageQueueProcessingErrors WHERE MessageID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oReturn.MessageID);
                        DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                        cmd.CommandType = CommandType.Text;
                        object scalarObj = cmd.ExecuteScalar();
                        if (scalarObj != System.DBNull.Value)
                        {
                            oReturn.ErrorMessage = (string)scalarObj;
                        }

                    }
                }


                connPPlus.Close();

                return oReturn;

            }

        }

        /// <summary>
        /// Returns every message of the current user that is meant for display, newest first. AND
        /// binds tighter than OR, so the WHERE has two branches, each repeating the user filter:
        /// foreground messages (BackGroundProcessing 0), and background messages already marked
        /// finished. A background message still pending stays hidden until it is finished. QuoteID,
        /// LocallyIssued, ReasonForLocalDL and OverWriteLocalQuote aren't read, so those properties
        /// keep their defaults.
        /// </summary>
        public MessageList GetDisplayMessages()
        {

            lock (m_oMessageLockObject)
            {

                MessageList oReturn = new MessageList();

                string sSQL = "select * from MessageQueue ";
                sSQL += " WHERE (userid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID) + ") AND (DisplayMessageToUser = 1) AND (BackGroundProcessing = 0) OR "
                     + "(userid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID) + ") AND (DisplayMessageToUser = 1) AND (ProcessingFinished = 1)";
                sSQL += " order by MessageDate desc";

                Message oMessageToAdd = null;

                DbConnection connPPlus = GetDBConnection();

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                cmd.CommandType = CommandType.Text;
                DataSet dsRecords;
                using (DbDataAdapter adpPPlus = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                {
                    dsRecords = new DataSet();
                    adpPPlus.Fill(dsRecords, "MessageQueue");
                }

                if (dsRecords.Tables[0].Rows.Count > 0)
                {

                    foreach (DataRow drRecord in dsRecords.Tables[0].Rows)
                    {

                        oMessageToAdd = new Message();

                        oMessageToAdd.UserID = (Guid)drRecord["UserID"];
                        oMessageToAdd.MessageText = (string)drRecord["MessageText"];
                        oMessageToAdd.MessageDate = (DateTime)drRecord["MessageDate"];
                        oMessageToAdd.MessageName = (string)drRecord["MessageName"];
                        oMessageToAdd.MessageID = (Guid)drRecord["MessageID"];
                        oMessageToAdd.BackGroundProcessing = Convert.ToBoolean(drRecord["BackGroundProcessing"]);
                        oMessageToAdd.DisplayMessageToUser = Convert.ToBoolean(drRecord["DisplayMessageToUser"]);
                        oMessageToAdd.ProcessingFinished = Convert.ToBoolean(drRecord["ProcessingFinished"]);
                        oMessageToAdd.MessageRead = Convert.ToBoolean(drRecord["MessageRead"]);

                        if (drRecord["ErrorOccurred"] != System.DBNull.Value)
                        {
                            oMessageToAdd.ErrorOccurred = Convert.ToBoolean(drRecord["ErrorOccurred"]);
                        }

                        oReturn.Add(oMessageToAdd);

                    }
                }

                dsRecords.Dispose();
                dsRecords = null;

                // Error text is attached after the dataset is gone, with one scalar query per
                // errored message on the still-open connection; a list holding three errored
                // messages costs three extra queries.
                foreach (Message oMessageProcessed in oReturn)
                {
                    if (oMessageProcessed.ErrorOccurred)
                    {
                        // If there was an error get the error message
                        sSQL = "SELECT ErrorMessage FROM MessageQueueProcessingErrors WHERE MessageID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oMessageProcessed.MessageID);
                        DbCommand cmd1 = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                        cmd1.CommandType = CommandType.Text;
                        object scalarObj = cmd1.ExecuteScalar();
                        if (scalarObj != System.DBNull.Value)
                        {
                            oMessageProcessed.ErrorMessage = (string)scalarObj;
                        }

                    }

                }

                CloseDBConnection(connPPlus);

                return oReturn;

            }

        }

        /// <summary>
        /// Empties both tables with no UserID filter, so every user's messages and all stored error
        /// text are removed. Queue rows go first, then error rows. Returns true whenever no
        /// exception escapes.
        /// </summary>
        public bool DeleteAllMessages()
        {

            lock (m_oMessageLockObject)
            {

                DbConnection connPPlus = GetDBConnection();

                string sSQL = "delete from MessageQueue";

                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus))
                {
                    cmd.ExecuteNonQuery();
                }

                sSQL = "DELETE FROM MessageQueueProcessingErrors";
                DbCommand cmdX = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                cmdX.CommandType = CommandType.Text;
                cmdX.ExecuteNonQuery();

                CloseDBConnection(connPPlus);

                return true;

            }

        }

        /// <summary>
        /// Removes one queue row and then its error row. A MessageID that matches nothing deletes
        /// nothing and still returns true.
        /// </summary>
        public bool DeleteMessage(Guid MessageID)
        {

            lock (m_oMessageLockObject)
            {

                DbConnection pplusConn = GetDBConnection();

                string sSQL = "delete from MessageQueue where messageid = '" + MessageID.ToString() + "'";

                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn))
                {
                    cmd.ExecuteNonQuery();
                }

                sSQL = "DELETE FROM MessageQueueProcessingErrors WHERE MessageID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, MessageID);
                DbCommand cmdX = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
                cmdX.CommandType = CommandType.Text;
                cmdX.ExecuteNonQuery();

                CloseDBConnection(pplusConn);

                return true;

            }

        }

        /// <summary>
        /// Loads the queue row for m.MessageID, overwrites its core columns from m, and writes it
        /// back with the adapter's Update. BuildCommand is given the adapter before Fill so that
        /// Update can write the change. Priority, QuoteID, LocallyIssued, ReasonForLocalDL and
        /// OverWriteLocalQuote are left untouched. When no row has that ID nothing is written, and
        /// true is still returned.
        /// </summary>
        public bool UpdateMessage(Message m)
        {

            lock (m_oMessageLockObject)
            {

                string sSQL = "select * from MessageQueue where MessageID = '" + m.MessageID.ToString() + "'";

                DbConnection pplusConn = GetDBConnection();

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
                cmd.CommandType = CommandType.Text;
                using (DbDataAdapter adpPPlus = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                {

                    DBFactory.BuildCommand(m_eCenterpointDBType, adpPPlus);
                    DataSet ds = new DataSet();
                    adpPPlus.Fill(ds, "MessageQueue");

                    if (ds.Tables[0].Rows.Count > 0)
                    {
                        DataRow drRecord = ds.Tables[0].Rows[0];

                        drRecord["UserID"] = m.UserID;
                        drRecord["MessageText"] = m.MessageText;
                        drRecord["MessageDate"] = m.MessageDate;
                        drRecord["MessageName"] = m.MessageName;
                        drRecord["MessageID"] = m.MessageID;
                        drRecord["BackGroundProcessing"] = Convert.ToBoolean(m.BackGroundProcessing);
                        drRecord["DisplayMessageToUser"] = Convert.ToBoolean(m.DisplayMessageToUser);
                        drRecord["ProcessingFinished"] = Convert.ToBoolean(m.ProcessingFinished);
                        drRecord["MessageRead"] = Convert.ToBoolean(m.MessageRead);
                        drRecord["ErrorOccurred"] = m.ErrorOccurred;

                        adpPPlus.Update(ds, "MessageQueue");

                        // Error text is written only when ErrorOccurred is set and ErrorMessage
                        // isn't empty. An existing error row for the ID is updated, otherwise a
                        // new one is added, so there is at most one row per MessageID from this
                        // path. Clearing ErrorOccurred leaves any stored error row in place, and
                        // an empty ErrorMessage keeps the old text.
                        if (m.ErrorOccurred)
                        {
                            if (!string.IsNullOrEmpty(m.ErrorMessage))
                            {

                                string sCommand = "SELECT * FROM MessageQueueProcessingErrors WHERE MessageID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, m.MessageID);

                                DbCommand cmdMQPE = DBFactory.GetCommand(m_eCenterpointDBType, sCommand, pplusConn);
                                cmdMQPE.CommandType = CommandType.Text;
                                using (DbDataAdapter adpMQPE = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmdMQPE))
                                {

                                    DBFactory.BuildCommand(m_eCenterpointDBType, adpMQPE);
                                    DataSet dsMQPE = new DataSet();
                                    adpMQPE.Fill(dsMQPE, "MessageQueueProcessingErrors");

                                    DataRow drRecordMQPE;

                                    if (dsMQPE.Tables[0].Rows.Count > 0)
                                    {
                                        drRecordMQPE = dsMQPE.Tables[0].Rows[0];
                                        drRecordMQPE["ErrorMessage"] = m.ErrorMessage;
                                    }
                                    else
                                    {
                                        drRecordMQPE = dsMQPE.Tables[0].NewRow();
                                        drRecordMQPE["MessageID"] = m.MessageID;
                                        drRecordMQPE["ErrorMessage"] = m.ErrorMessage;
                                        dsMQPE.Tables[0].Rows.Add(drRecordMQPE);
                                    }

                                    adpMQPE.Update(dsMQPE, "MessageQueueProcessingErrors");

                                    dsMQPE.Dispose();
                                    dsMQPE = null;

                                }
                            }
                        }

                    }

                    ds.Dispose();
                    ds = null;

                }

                CloseDBConnection(pplusConn);

                return true;

            }

        }

        /// <summary>
        /// True when any pending background message carries this QuoteID, for any user; unlike
        /// GetMessagesForQuote, there is no UserID filter. The ORDER BY has no effect on the
        /// result, since all matching rows are filled only to test the count.
        /// </summary>
        public bool HasUnProcessedMessagesInQuote(Guid QuoteID)
        {

            lock (m_oMessageLockObject)
            {

                bool blnReturn = false;
                string sSQL = "select * from MessageQueue where QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID) + " and BackGroundProcessing = 1 and ProcessingFinished = 0 ORDER BY Priority DESC, MessageDate";

                DbConnection pplusConn = GetDBConnection();

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
                cmd.CommandType = CommandType.Text;
                DataSet dsRecords;
                using (DbDataAdapter adpPPlus = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                {
                    dsRecords = new DataSet();
                    adpPPlus.Fill(dsRecords, "MessageQueue");
                }

                if (dsRecords.Tables[0].Rows.Count > 0)
                {
                    blnReturn = true;
                }

                dsRecords.Dispose();
                dsRecords = null;

                CloseDBConnection(pplusConn);

                return blnReturn;

            }

        }

        /// <summary>
        /// Returns all pending background messages of the current user for one quote, ordered by
        /// Priority descending and then oldest first. Unlike GetNextMessage, errored messages are
        /// not pushed to the end. Of the optional columns only QuoteID and ErrorOccurred are read.
        /// The list is empty when nothing matches.
        /// </summary>
        public List<Message> GetMessagesForQuote(Guid QuoteID)
        {

            lock (m_oMessageLockObject)
            {

                List<Message> alReturn = new List<Message>();

                string sSQL = "select * from MessageQueue where QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID) + " and UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID)
                    + " and BackGroundProcessing = 1 and ProcessingFinished = 0 ORDER BY Priority DESC, MessageDate";

                DbConnection connPPlus = GetDBConnection();

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                cmd.CommandType = CommandType.Text;
                using (DbDataAdapter adpPPlus = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                {
                    DataSet dsRecords = new DataSet();
                    adpPPlus.Fill(dsRecords, "MessageQueue");

                    if (dsRecords.Tables[0].Rows.Count > 0)
                    {
                        Message oReturn;

                        foreach (DataRow drRecordToParse in dsRecords.Tables[0].Rows)
                        {

                            oReturn = new Message();

                            oReturn.UserID = (Guid)drRecordToParse["UserID"];
                            oReturn.MessageText = (string)drRecordToParse["MessageText"];
                            oReturn.MessageDate = (DateTime)drRecordToParse["MessageDate"];
                            oReturn.MessageName = (string)drRecordToParse["MessageName"];
                            oReturn.MessageID = (Guid)drRecordToParse["MessageID"];
                            oReturn.BackGroundProcessing = Convert.ToBoolean(drRecordToParse["BackGroundProcessing"]);
                            oReturn.DisplayMessageToUser = Convert.ToBoolean(drRecordToParse["DisplayMessageToUser"]);
                            oReturn.ProcessingFinished = Convert.ToBoolean(drRecordToParse["ProcessingFinished"]);
                            oReturn.MessageRead = Convert.ToBoolean(drRecordToParse["MessageRead"]);

                            if (drRecordToParse["QuoteID"] != System.DBNull.Value)
                            {
                                oReturn.QuoteID = (Guid)drRecordToParse["QuoteID"];
                            }

                            if (drRecordToParse["ErrorOccurred"] != System.DBNull.Value)
                            {
                                oReturn.ErrorOccurred = Convert.ToBoolean(drRecordToParse["ErrorOccurred"]);
                            }
                            
                            alReturn.Add(oReturn);
                        }
                    }
                    dsRecords.Dispose();
                    dsRecords = null;
                }

                // This loop runs after the adapter's using block, on the connection that is still
                // open, with one error-text query per errored message.
                foreach (Message m in alReturn)
                {
                    if (m.ErrorOccurred)
                    {
                        // If there was an error get the error message
                        sSQL = "SELECT ErrorMessage FROM MessageQueueProcessingErrors WHERE MessageID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, m.MessageID);
                        DbCommand cmd1 = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                        cmd1.CommandType = CommandType.Text;
                        object scalarObj = cmd1.ExecuteScalar();
                        if (scalarObj != System.DBNull.Value)
                        {
                            m.ErrorMessage = (string)scalarObj;
                        }
                    }
                }

                CloseDBConnection(connPPlus);

                return alReturn;

            }

        }

        /// <summary>
        /// Reads Quotes.status as an Int32 and casts it to QuoteStatus, giving QuoteUnknown when
        /// the quote has no row. A stored number with no matching enum member still casts, giving
        /// an unnamed enum value. The method holds the message lock, not m_oLockObject.
        /// </summary>
        public QuoteStatus GetQuoteStatus(Guid QuoteID)
        {

            lock (m_oMessageLockObject)
            {

                string sSQL = "select status from quotes where quoteid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                QuoteStatus qsReturn = QuoteStatus.QuoteUnknown;

                DbConnection pplusConn = GetDBConnection();

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
                cmd.CommandType = CommandType.Text;
                DbDataReader rd = cmd.ExecuteReader();

                if (rd.Read())
                {
                    qsReturn = (QuoteStatus)rd.GetInt32(0);
                }

                rd.Close();
                CloseDBConnection(pplusConn);

                return qsReturn;

            }

        }

        /// <summary>
        /// Inserts each message whose MessageID isn't stored yet. Existing IDs are skipped
        /// silently, never updated. All inserts run in one transaction that is committed only after
        /// the whole list is handled. Returns true once the commit is reached.
        /// </summary>
        public bool SaveMessages(List<Message> alMessages)
        {
            lock (m_oMessageLockObject)
            {

                // The always-false filter fills an empty MessageQueue table that carries only the
                // schema, so NewRow below gets the right columns.
                string sSQL = "select * from MessageQueue where 1=0";

                DbConnection connPPlus = GetDBConnection();
                // GetDBConnection must hand back an open connection, as BeginTransaction is called
                // straight away. The transaction is set on the fill command and passed to
                // MessageExists and to the error insert, so every command of the batch shares it.
                DbTransaction trans = connPPlus.BeginTransaction();

                DbCommand cmdPPlus = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                cmdPPlus.CommandType = CommandType.Text;
                cmdPPlus.Transaction = trans;
                DataSet dsRecords;
                using (DbDataAdapter adpPPlus = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmdPPlus))
                {
                    DBFactory.BuildCommand(m_eCenterpointDBType, adpPPlus);
                    dsRecords = new DataSet();
                    adpPPlus.Fill(dsRecords, "MessageQueue");

                    foreach (Message m in alMessages)
                    {
                        // Update runs after each added row, so a later duplicate in the same list
                        // finds the row already inserted: a list with IDs A, B, A inserts A and B
                        // once each.
                        if (MessageExists(connPPlus, trans, m.MessageID) == false)
                        {
                            // An empty MessageText is replaced by a fixed placeholder element so
                            // the column still gets XML text; a null MessageText throws at the
                            // Length check.
                            string sMessageText = "<ZALDETIAMessage type=\"deleteme\" />";

                            if (m.MessageText.Length > 0)
                            {
                                sMessageText = m.MessageText;
                            }

                            DataRow dr = dsRecords.Tables[0].NewRow();
                            dr["UserID"] = m.UserID;
                            dr["MessageText"] = sMessageText;
                            dr["MessageDate"] = m.MessageDate;
                            dr["MessageName"] = m.MessageName;
                            dr["MessageID"] = m.MessageID;
                            dr["BackGroundProcessing"] = Convert.ToBoolean(m.BackGroundProcessing);
                            dr["DisplayMessageToUser"] = Convert.ToBoolean(m.DisplayMessageToUser);
                            dr["ProcessingFinished"] = Convert.ToBoolean(m.ProcessingFinished);
                            dr["MessageRead"] = Convert.ToBoolean(m.MessageRead);
                            dr["ErrorOccurred"] = m.ErrorOccurred;
                            dr["LocallyIssued"] = m.LocallyIssued;
                            dr["ReasonForLocalDL"] = m.ReasonForLocalDL;

                            // QuoteID is filled only for background messages, parsed from
                            // m.MessageText rather than from the placeholder. When parsing yields
                            // Guid.Empty the column is left unset, and
                            // HasUnProcessedMessagesInQuote and GetMessagesForQuote then won't
                            // match the message.
                            if (m.BackGroundProcessing)
                            {
                                Guid qGUID = ParseQuoteIDFromMessage(m.MessageText);
                                if (qGUID != Guid.Empty)
                                {
                                    dr["QuoteID"] = qGUID;
                                }
                            }

                            dr["OverWriteLocalQuote"] = m.OverWriteLocalQuote;

                            dsRecords.Tables[0].Rows.Add(dr);
                            // The adapter sends only rows in the Added state and accepts changes
                            // afterwards by default. Rows inserted in earlier iterations are
                            // therefore not sent again.
                            adpPPlus.Update(dsRecords, "MessageQueue");

                            // Error text is inserted whenever ErrorMessage is non-empty, whatever
                            // ErrorOccurred says; the text goes in as a parameter while the ID is
                            // built into the SQL string.
                            if (string.IsNullOrEmpty(m.ErrorMessage) == false)
                            {
                                DbCommand cmdX = DBFactory.GetCommand(m_eCenterpointDBType, "INSERT INTO MessageQueueProcessingErrors (MessageID,ErrorMessage) VALUES ('" + m.MessageID.ToString() + "',@ErrorMessage)", connPPlus, trans);
                                cmdX.CommandType = CommandType.Text;
                                DbParameter prmErrorMessage = cmdX.CreateParameter();
                                prmErrorMessage.ParameterName = "@ErrorMessage";
                                prmErrorMessage.Value = m.ErrorMessage;
                                cmdX.Parameters.Add(prmErrorMessage);
                                cmdX.ExecuteNonQuery();
                            }
                        }
                    }
                }

                // Reached only if every insert succeeded; an exception anywhere above skips the
                // commit.
                trans.Commit();

                CloseDBConnection(connPPlus);

                return true;

            }

        }

        /// <summary>
        /// Deletes every queue row whose ReasonForLocalDL equals the code, for all users; for code
        /// 2 the SQL ends in "ReasonForLocalDL = 2". Their error rows in
        /// MessageQueueProcessingErrors are left in place. The finally block closes the connection
        /// only when one was obtained and isn't already closed, and any exception still reaches the
        /// caller.
        /// </summary>
        public void DeleteLocalMessagesWithReasonCode(int iCodeForMessagesToDelete)
        {

            lock (m_oMessageLockObject)
            {

                DbConnection connPPlus = null;

                try
                {

                    connPPlus = GetDBConnection();
                    string sSQL = "delete from messagequeue where ReasonForLocalDL = " + iCodeForMessagesToDelete.ToString();

                    DbCommand cmdPPlus = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                    cmdPPlus.CommandType = CommandType.Text;
                    cmdPPlus.ExecuteNonQuery();

                }
                finally
                {

                    if (connPPlus != null)
                    {

                        if (connPPlus.State != ConnectionState.Closed)
                        {
                            CloseDBConnection(connPPlus);
                        }
                    }
                }

            }
        }
        

        /// <summary>
        /// Counts the current user's unread displayable messages. MessageRead = 0 applies to both
        /// the foreground branch and the finished-background branch.
        /// </summary>
        public int GetUnreadMessageCount()
        {

            lock (m_oMessageLockObject)
            {

                // MessageRead = 0 already excludes NULLs, so count(MessageRead) equals the number
                // of matching rows. An aggregate always yields one row, so Read succeeds and
                // returns 0 when nothing matches.
                string sSQL = "select count(MessageRead) from MessageQueue where UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID)
                        + " AND (((DisplayMessageToUser = 1) AND (BackGroundProcessing = 0)) OR ((ProcessingFinished = 1) AND (DisplayMessageToUser = 1))) AND (MessageRead = 0)";

                int iReturn = 0;

                DbConnection pplusConn = GetDBConnection();

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
                cmd.CommandType = CommandType.Text;
                DbDataReader rd = cmd.ExecuteReader();

                if (rd.Read())
                {
                    iReturn = rd.GetInt32(0);
                }

                rd.Close();

                CloseDBConnection(pplusConn);

                return iReturn;


            }

        }

        /// <summary>
        /// True when any queue row has this MessageID. It takes the caller's connection and
        /// transaction, so it sees rows inserted earlier in the same uncommitted SaveMessages
        /// batch. It takes no lock itself; SaveMessages, its caller, already holds the message
        /// lock. The reader is closed before returning because the connection runs further
        /// commands.
        /// </summary>
        private bool MessageExists(DbConnection pplusConn, DbTransaction trans, Guid MessageID)
        {


            string sSQL = "select MessageID from MessageQueue where messageid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, MessageID);

            bool blnReturn = false;

            DbCommand cmdMessage = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn, trans);
            cmdMessage.CommandType = CommandType.Text;
            DbDataReader rdMessagesExist = cmdMessage.ExecuteReader();

            if (rdMessagesExist.Read())
            {
                blnReturn = true;
            }
            rdMessagesExist.Close();

            return blnReturn;

        }

        /// <summary>
        /// Returns the quote ID named in the message XML, or Guid.Empty. It first looks for
        /// messagedata/quoteid under the root element, whatever the root is named, then for
        /// messagedata/updatedatabase/quote/quoteid. Malformed or empty XML is caught and gives
        /// Guid.Empty. The Guid constructor sits outside the try, so quoteid text that isn't a Guid
        /// throws to the caller.
        /// </summary>
        private Guid ParseQuoteIDFromMessage(string sMessageXML)
        {

            Guid gOurQuoteID = Guid.Empty;

            XmlDocument xdoc = null;

            try
            {
                xdoc = new XmlDocument();
                xdoc.LoadXml(sMessageXML);
            }
            catch
            {
                xdoc = null;
            }

            if (xdoc != null)
            {

                XmlNode xnMessageData = xdoc.DocumentElement.SelectSingleNode("messagedata");
                if (xnMessageData != null)
                {

                    XmlNode xnQuoteID = xnMessageData.SelectSingleNode("quoteid");

                    if (xnQuoteID != null)
                    {
                        // For example, a root holding messagedata with a quoteid child returns
                        // that Guid, and the updatedatabase branch is never consulted.
                        gOurQuoteID = new Guid(xnQuoteID.InnerText);
                    }
                    else
                    {
                        XmlNode xnUpdateDB = xnMessageData.SelectSingleNode("updatedatabase");
                        if (xnUpdateDB != null)
                        {
                            XmlNode xnQuote = xnUpdateDB.SelectSingleNode("quote");
                            if (xnQuote != null)
                            {
                                xnQuoteID = xnQuote.SelectSingleNode("quoteid");
                                gOurQuoteID = new Guid(xnQuoteID.InnerText);
                            }
                        }
                    }
                }
            }

            return gOurQuoteID;

        }

        /// <summary>
        /// Returns Clients.PORequired for the client. The result is false when the client has no
        /// row, when the value is NULL, or when anything throws, because the catch is empty.
        /// </summary>
        public bool GetClientPORequired(Guid ClientID)
        {

            lock (m_oLockObject)
            {

                bool blnPORequired = false;
                string sSQL;


                DbConnection connPPlus = GetDBConnection();
                try
                {

                    sSQL = "SELECT PORequired FROM Clients WHERE ClientID = '" + ClientID.ToString() + "'";
                    DbCommand cmdClient = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                    cmdClient.CommandType = CommandType.Text;
                    DataSet dsClients;
                    using (DbDataAdapter adpClient = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmdClient))
                    {
                        dsClients = new DataSet();
                        adpClient.Fill(dsClients, "Clients");
                    }

                    if (dsClients.Tables[0].Rows.Count > 0)
                    {
                        if (dsClients.Tables[0].Rows[0].IsNull(0) == false)
                        {
                            // The value goes through its text form, then Convert.ToByte, then
                            // ToBoolean: "1" gives 1 and true, "0" gives false. Text that isn't a
                            // byte number throws here and ends as false.
                            blnPORequired = Convert.ToBoolean(Convert.ToByte(dsClients.Tables[0].Rows[0][0].ToString()));
                        }
                    }

                }
                catch
                {

                }
                finally
                {
                    CloseDBConnection(connPPlus);
                }
                
                return blnPORequired;
            }
        }

        /// <summary>
        /// Gets a field from the clients table based on the given client id.
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="Field">FirstName, LastName, Email, Company, etc</param>
        /// <returns></returns>
        public string GetClientFieldAsString(Guid ClientID, string Field)
        {

            string sFieldValue = "";
            if (VendorMode)
            {
                Monitor.Enter(m_oLockObject);
            }
            try
            {

                string sSQL = null;

                DbConnection connPPlus = GetDBConnection();

                try
                {
                    // Field is put into the SQL as a column name, so only letters, digits and
                    // underscores pass: "FirstName" or "ExtraField3" are accepted, while "First
                    // Name" or "a;b" return "". This return is inside the inner try, so the
                    // finally still closes the connection. char.IsLetterOrDigit also accepts
                    // non-ASCII letters and digits.
                    if (string.IsNullOrEmpty(Field) || !Field.All(c => char.IsLetterOrDigit(c) || c == '_'))
                    {
                        return sFieldValue;
                    }

                    // Only Access, SqlCe and SQLite have a query form. For any other provider sSQL
                    // stays null, the command fails, and the catch gives an empty string.
                    switch (m_eCenterpointDBType)
                    {
                        case DataProviderType.OleDb:
                            sSQL = "SELECT TOP 1 " + Field.ToString() + " FROM Clients WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
                            break;
                        case DataProviderType.SQLCE:
                            sSQL = "SELECT TOP (1) " + Field.ToString() + " FROM Clients WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
                            break;
                        case DataProviderType.SQLite:
                            sSQL = "SELECT " + Field.ToString() + " FROM Clients WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + " LIMIT 1";
                            break;
                    }

                    DbCommand cmdClient = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus);
                    cmdClient.CommandType = CommandType.Text;
                    DataSet dsClients;
                    using (DbDataAdapter adpClient = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmdClient))
                    {
                        dsClients = new DataSet();
                        adpClient.Fill(dsClients, "Clients");
                    }

                    if (dsClients.Tables[0].Rows.Count > 0)
                    {
                        if (dsClients.Tables[0].Rows[0].IsNull(0) == false)
                        {
                            // The value is turned into text with ToString, so dates and numbers
                            // come back in the current culture's format.
                            sFieldValue = dsClients.Tables[0].Rows[0][0].ToString();
                        }
                    }

                }
                catch { }
                finally
                {
                    CloseDBConnection(connPPlus);
                }

                return sFieldValue;
            }
            finally
            {
                if (VendorMode)
                {
                    Monitor.Exit(m_oLockObject);
                }
            }
        }

        /// <summary>
        /// Gets an extra field from the clients table based on the given client id.
        /// Valid values for Field are 1-25
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="Field">1-25</param>
        /// <returns></returns>
        public string GetClientExtraField(Guid ClientID, int Field)
        {

            lock (m_oLockObject)
            {

                string sSQL = null;

                DbConnection connPPlus = GetDBConnection();

                string sReturnVal = "";

                int iField = 1;
                if (Field > 1 && Field <= NumberOfExtraFields)
                {
                    iField = Field;
                }

                // Same three provider forms as GetClientFieldAsString; any other provider leaves
                // sSQL null.
                switch (m_eCenterpointDBType)
                {
                    case DataProviderType.OleDb:
                        sSQL = "SELECT TOP 1 ExtraField" + iField.ToString() + " FROM Clients WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
                        break;
                    case DataProviderType.SQLCE:
                        sSQL = "SELECT TOP (1) ExtraField" + iField.ToString() + " FROM Clients WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
                        break;
                    case DataProviderType.SQLite:
                        sSQL = "SELECT ExtraField" + iField.ToString() + " FROM Clients WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + " LIMIT 1";
                        break;
                }

                using (DbCommand cmdClient = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connPPlus))
                {
                    cmdClient.CommandType = CommandType.Text;
                    DataSet dsClients;
                    using (DbDataAdapter adpClient = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmdClient))
                    {
                        dsClients = new DataSet();
                        adpClient.Fill(dsClients, "Clients");
                    }

                    if (dsClients.Tables[0].Rows.Count > 0)
                    {
                        if (dsClients.Tables[0].Rows[0].IsNull(0) == false)
                        {
                            sReturnVal = dsClients.Tables[0].Rows[0][0].ToString();
                        }
                    }
                }

                CloseDBConnection(connPPlus);

                return sReturnVal;
            }

        }


        /// <summary>
        /// Returns a list of intials for the given client
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public List<string> GetClientInitials(Guid ClientID)
        {

            lock (m_oLockObject)
            {
                List<string> returnVals = new List<string>();

                using (IDbConnection sqlCeCentepointDB = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
                {
                    if (sqlCeCentepointDB != null)
                    {

                        sqlCeCentepointDB.Open();

                        using (DbCommand cmd = DBFactory.GetCommand("SELECT Initial FROM ClientsInitials WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID), sqlCeCentepointDB))
                        {
                            cmd.CommandType = CommandType.Text;

                            using (DbDataReader rd = cmd.ExecuteReader())
                            {
                                while (rd.Read())
                                {
                                    if (rd.IsDBNull(0) == false)
                                    {
                                        returnVals.Add(rd.GetString(0).ToUpper());
                                    }
                                }
                            }
                        }
                    }
                }

                return returnVals;
            }
        } 
    }
}
