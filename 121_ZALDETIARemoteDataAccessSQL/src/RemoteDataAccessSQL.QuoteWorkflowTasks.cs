/*
 * Writes one quote's workflow to SQL Server, deletes it, and reads back every workflow that is not
 * completed. The four private Save methods each sync one table through a connection and
 * transaction supplied by the caller. SaveQuoteTasks writes each task's database ID back into its
 * Instance. New link rows store those Instance values, so tasks are saved before links.
 * DeleteQuoteWFInfo and GetAllQuoteWFInfos do their database work inside delegates passed to
 * m_oRetry. GetAllQuoteWFInfos reads all quote headers first, then loads each quote's child
 * collections on the same connection.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using System.Xml.Serialization;
using System.Linq;

using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.History;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.RemoteDataAccessSQL
{	
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
        #region Public Methods
        /// <summary>
        /// Upserts the quote's tasks one at a time: first an UPDATE, then an INSERT if nothing
        /// matched. Either way, the ID from OUTPUT INSERTED.ID is stored in task.Instance, so the
        /// in-memory task matches its row afterwards.
        /// </summary>
        private void SaveQuoteTasks(QuoteWFInfo quote, SqlConnection connection, SqlTransaction trans)
        {
            // Build the update/insert/delete query.
            //  1) Delete the removed tasks from the database
            //  2) Update each quote task in the database
            //  3) If update did not update any records, it means that it is a 
            //      new task, so insert it into the database
            if (quote.TasksToDelete.Count > 0)
            {
                // The ID list is joined as text from the tasks' Instance values; for Instances 12
                // and 15 the statement ends "WHERE ID IN ( 12, 15 )". The Count > 0 guard avoids
                // an empty IN list, which SQL Server rejects as a syntax error. Cast<QuoteTask>
                // throws if an entry is not a QuoteTask.
                SqlCommand cm = new SqlCommand("DELETE FROM QuoteWFTasks WHERE ID IN ( " +
                                            string.Join(", ", quote.TasksToDelete.Cast<QuoteTask>().Select(oTaskToDelete => oTaskToDelete.Instance.ToString()).ToArray()) + " )", connection, trans);
                cm.CommandType = CommandType.Text;
                cm.CommandTimeout = CommandTimeOut;
                cm.ExecuteNonQuery();
                cm.Dispose();

            }
            // Tasks are processed by TaskID, then by Instance from highest to lowest. ToList
            // builds the ordered list before the loop runs, so reassigning Instance inside the
            // loop cannot change the order.
            foreach (QuoteTask task in quote.Tasks.OrderBy(t => t.TaskID).ThenByDescending(t => ((QuoteTask)t).Instance).ToList())
            {
                // The UPDATE matches the row by ID; only when no row with that ID exists does it
                // fall back to a row with the same QuoteID, TaskID and LineItemID whose Row
                // equals the new value. OUTPUT INSERTED.ID returns one ID per updated row,
                // so an empty result means nothing matched.
                SqlCommand myCommand = new SqlCommand(
                            "UPDATE QuoteWFTasks \r\n" +
                            "                             SET WorkflowGroupID = @WorkflowGroupID, \r\n" +
                            "                                 WorkflowStep    = @WorkflowStep, \r\n" +
                            "                                 StartDay        = @StartDay, \r\n" +
                            "                                 Length          = @Length, \r\n" +
                            "                                 BufferDays      = @BufferDays, \r\n" +
                            "                                 Row             = @Row, \r\n" +
                            "                                 StartDate       = @StartDate, \r\n" +
                            "                                 CompletedDate   = @CompletedDate, \r\n" +
                            "                                 Notes           = @Notes, \r\n" +
                            "                                 Required        = @Required, \r\n" +
                            "                                 Status          = @Status, \r\n" +
                            "                                 PercentComplete = @PercentComplete, \r\n" +
                            "                                 IsAdhoc         = @IsAdhoc, \r\n" +
                            "                                 Priority        = @Priority, \r\n" +
                            "                                 UnavailableDays = @UnavailableDays, \r\n" +
                            "                                 LineItemID      = @LineItemID, \r\n" +
                            "                                 QuoteID         = @QuoteID, \r\n" +
                            "                                 TaskID          = @TaskID,\r\n" +
                            "                                 IsSilentProcess = @IsSilentProcess\r\n" +
                            "                             OUTPUT INSERTED.ID \r\n" +
                            "                             WHERE ID = @ID OR\r\n" +
                            "                                    (NOT EXISTS (SELECT ID FROM QuoteWFTasks WHERE ID = @ID) AND\r\n" +
                            "                                     (Row = @Row AND \r\n" +
                            "                                      QuoteID = @QuoteID AND \r\n" +
                            "                                      TaskID = @TaskID AND \r\n" +
                            "                                      LineItemID = @LineItemID))", connection, trans);
                myCommand.CommandType = CommandType.Text;
                myCommand.CommandTimeout = CommandTimeOut;

                // Disposes the update command once the update and any fallback insert have
                // finished.
                using (myCommand)
                {
                    myCommand.Parameters.AddWithValue("@WorkflowGroupID", task.GroupID);
                    myCommand.Parameters.AddWithValue("@WorkflowStep", task.Step);
                    myCommand.Parameters.AddWithValue("@StartDay", task.StartDay);
                    myCommand.Parameters.AddWithValue("@Length", task.Length);
                    myCommand.Parameters.AddWithValue("@BufferDays", task.BufferDays);
                    myCommand.Parameters.AddWithValue("@Row", task.Row);
                    // DateTime.MinValue counts as "no date" and is stored as NULL. CompletedDate
                    // below follows the same rule.
                    if (task.StartDate == DateTime.MinValue)
                    {
                        myCommand.Parameters.AddWithValue("@StartDate", DBNull.Value);
                    }
                    else
                    {
                        myCommand.Parameters.AddWithValue("@StartDate", task.StartDate);
                    }
                    if (task.CompletedDate == DateTime.MinValue)
                    {
                        myCommand.Parameters.AddWithValue("@CompletedDate", DBNull.Value);
                    }
                    else
                    {
                        myCommand.Parameters.AddWithValue("@CompletedDate", task.CompletedDate);
                    }
                    myCommand.Parameters.AddWithValue("@Notes", task.Notes);
                    myCommand.Parameters.AddWithValue("@Required", task.Required);
                    myCommand.Parameters.AddWithValue("@Status", task.Status);
                    myCommand.Parameters.AddWithValue("@PercentComplete", task.PercentComplete);
                    myCommand.Parameters.AddWithValue("@IsAdhoc", task.IsAdHoc);
                    myCommand.Parameters.AddWithValue("@Priority", task.Priority);
                    myCommand.Parameters.AddWithValue("@UnavailableDays", task.UnavailableDays);
                    // Guid.Empty is stored as NULL. In that case the fallback "LineItemID =
                    // @LineItemID" test is not true under the default ANSI_NULLS setting, so only
                    // the ID match can find the row.
                    if (task.LineItemID == Guid.Empty)
                    {
                        myCommand.Parameters.AddWithValue("@LineItemID", DBNull.Value);
                    }
                    else
                    {
                        myCommand.Parameters.AddWithValue("@LineItemID", task.LineItemID);
                    }
                    myCommand.Parameters.AddWithValue("@QuoteID", task.QuoteID);
                    myCommand.Parameters.AddWithValue("@TaskID", task.TaskID);
                    myCommand.Parameters.AddWithValue("@IsSilentProcess", task.IsSilentProcess);
                    // @ID is the task's current Instance. If no row has that ID, the WHERE clause
                    // falls back to matching the row by Row, QuoteID, TaskID and LineItemID.
                    myCommand.Parameters.AddWithValue("@ID", task.Instance);
                    // -1 marks "no row updated". If the fallback matches several rows, each
                    // returns an ID and the loop keeps the last one read.
                    int retID = -1;
                    using (SqlDataReader oReader = myCommand.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            retID = Convert.ToInt32(oReader[0]);
                        }
                    }
                    // Any ID read back means the UPDATE hit a row; -1 means nothing matched, so
                    // the task is inserted instead.
                    if (retID != -1)
                    {
                        // With the fallback match this ID can differ from the old Instance, so the
                        // task takes the ID of the row actually updated.
                        task.Instance = retID;
                    }
                    else
                    {
                        //update failed so do insert
                        SqlCommand cmd = new SqlCommand(
                                "INSERT INTO QuoteWFTasks (WorkflowGroupID, \r\n" +
                                "                                                               WorkflowStep, \r\n" +
                                "                                                               StartDay, \r\n" +
                                "                                                               Length, \r\n" +
                                "                                                               BufferDays, \r\n" +
                                "                                                               Row, \r\n" +
                                "                                                               StartDate, \r\n" +
                                "                                                               CompletedDate, \r\n" +
                                "                                                               Notes, \r\n" +
                                "                                                               Required, \r\n" +
                                "                                                               Status, \r\n" +
                                "                                                               PercentComplete, \r\n" +
                                "                                                               IsAdhoc, \r\n" +
                                "                                                               Priority, \r\n" +
                                "                                                               UnavailableDays, \r\n" +
                                "                                                               LineItemID, \r\n" +
                                "                                                               QuoteID, \r\n" +
                                "                                                               TaskID,\r\n" +
                                "                                                               IsSilentProcess)\r\n" +
                                "                                     OUTPUT INSERTED.ID\r\n" +
                                "                                     VALUES (@WorkflowGroupID, \r\n" +
                                "                                             @WorkflowStep, \r\n" +
                                "                                             @StartDay, \r\n" +
                                "                                             @Length, \r\n" +
                                "                                             @BufferDays, \r\n" +
                                "                                             @Row, \r\n" +
                                "                                             @StartDate, \r\n" +
                                "                                             @CompletedDate, \r\n" +
                                "                                             @Notes, \r\n" +
                                "                                             @Required, \r\n" +
                                "                                             @Status, \r\n" +
                                "                                             @PercentComplete, \r\n" +
                                "                                             @IsAdhoc, \r\n" +
                                "                                             @Priority, \r\n" +
                                "                                             @UnavailableDays, \r\n" +
                                "                                             @LineItemID, \r\n" +
                                "                                             @QuoteID, \r\n" +
                                "                                             @TaskID,\r\n" +
                                "                                             @IsSilentProcess)", connection, trans);
                        // The INSERT has the same columns as the UPDATE except ID. The database
                        // assigns the new ID and returns it through OUTPUT INSERTED.ID.
                        cmd.CommandType = System.Data.CommandType.Text;
                        cmd.CommandTimeout = CommandTimeOut;
                        using (cmd)
                        {
                            // Same parameter mapping as the UPDATE, including NULL for MinValue
                            // dates and for Guid.Empty line items, but with no @ID.
                            cmd.Parameters.AddWithValue("@WorkflowGroupID", task.GroupID);
                            cmd.Parameters.AddWithValue("@WorkflowStep", task.Step);
                            cmd.Parameters.AddWithValue("@StartDay", task.StartDay);
                            cmd.Parameters.AddWithValue("@Length", task.Length);
                            cmd.Parameters.AddWithValue("@BufferDays", task.BufferDays);
                            cmd.Parameters.AddWithValue("@Row", task.Row);
                            if (task.StartDate == DateTime.MinValue)
                            {
                                cmd.Parameters.AddWithValue("@StartDate", DBNull.Value);
                            }
                            else
                            {
                                cmd.Parameters.AddWithValue("@StartDate", task.StartDate);
                            }
                            if (task.CompletedDate == DateTime.MinValue)
                            {
                                cmd.Parameters.AddWithValue("@CompletedDate", DBNull.Value);
                            }
                            else
                            {
                                cmd.Parameters.AddWithValue("@CompletedDate", task.CompletedDate);
                            }
                            cmd.Parameters.AddWithValue("@Notes", task.Notes);
                            cmd.Parameters.AddWithValue("@Required", task.Required);
                            cmd.Parameters.AddWithValue("@Status", task.Status);
                            cmd.Parameters.AddWithValue("@PercentComplete", task.PercentComplete);
                            cmd.Parameters.AddWithValue("@IsAdhoc", task.IsAdHoc);
                            cmd.Parameters.AddWithValue("@Priority", task.Priority);
                            cmd.Parameters.AddWithValue("@UnavailableDays", task.UnavailableDays);
                            if (task.LineItemID == Guid.Empty)
                            {
                                cmd.Parameters.AddWithValue("@LineItemID", DBNull.Value);
                            }
                            else
                            {
                                cmd.Parameters.AddWithValue("@LineItemID", task.LineItemID);
                            }
                            cmd.Parameters.AddWithValue("@QuoteID", task.QuoteID);
                            cmd.Parameters.AddWithValue("@TaskID", task.TaskID);
                            cmd.Parameters.AddWithValue("@IsSilentProcess", task.IsSilentProcess);

                            using (SqlDataReader oReader = cmd.ExecuteReader())
                            {
                                while (oReader.Read())
                                {
                                    // The new row's database ID becomes the task's Instance, so
                                    // later link rows can refer to it.
                                    task.Instance = Convert.ToInt32(oReader[0]);
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Syncs the Notifications table with the quote's notifications through a DataSet. Rows are
        /// matched by NotificationID; matched rows are updated, unmatched rows are flagged Deleted,
        /// and notifications without a row are added as new rows. One adapter Update then writes
        /// all of it.
        /// </summary>
        private void SaveQuoteNotifications(QuoteWFInfo oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {

            // Save notifications
            SqlCommand oCommand = new SqlCommand(
                "SELECT * from Notifications WHERE QuoteID = @QuoteID", pplusConn, trans);
            // The SELECT limits the sync to this quote's rows, so other quotes' notifications are
            // never touched.
            oCommand.CommandType = System.Data.CommandType.Text; oCommand.CommandTimeout = CommandTimeOut;
            oCommand.Parameters.AddWithValue("@QuoteID", oQuote.QuoteID);
            SqlDataAdapter oAdapter = new SqlDataAdapter(oCommand);
            // The builder is not used directly. Attached to the adapter, it generates the INSERT
            // and UPDATE commands that oAdapter.Update needs, working from the SELECT above.
            SqlCommandBuilder cmd = new SqlCommandBuilder(oAdapter);

            DataSet oSet = new DataSet();
            // AddWithKey loads the table's primary key into the DataTable during Fill.
            oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            oAdapter.Fill(oSet, "Notifications");

            // create a copy list to keep track of old values
            // each time the quote is saved 
            NotificationList oNewList = new NotificationList();
            // The copy lets matched notifications be removed without changing oQuote.Notifications
            // itself. UnbuildTree is called on the copy before any lookups, and BuildTree after
            // the rows are filled.
            oNewList.AddRange(oQuote.Notifications);
            oNewList.UnbuildTree();

            foreach (DataRow oRow in oSet.Tables[0].Rows)
            {
                // The list indexer looks up a notification by its Guid; null means the quote no
                // longer has it. The (Guid) cast throws if the column is NULL.
                Notification notification = oNewList[(Guid)oRow["NotificationID"]];
                if (notification == null)
                {
                    // A removed notification is flagged rather than deleted. The row stays in the
                    // table and is sent as an UPDATE.
                    oRow["Deleted"] = true;
                }
                else
                {
                    // After this loop the copy holds only notifications that have no row yet; the
                    // next loop inserts them.
                    oNewList.Remove(notification);
                    oRow["AffectedTask"] = notification.AffectedTaskID;
                    oRow["TriggeringTask"] = notification.TriggeringTaskID;
                    oRow["TaskName"] = notification.TaskName;
                    oRow["Action"] = notification.Action;
                    // DateTime.MinValue is written as NULL, here and for TargetDate.
                    if (notification.OldDate != DateTime.MinValue)
                    {
                        oRow["OldDate"] = notification.OldDate;
                    }
                    else
                    {
                        oRow["OldDate"] = DBNull.Value;
                    }
                    if (notification.TargetDate != DateTime.MinValue)
                    {
                        oRow["TargetDate"] = notification.TargetDate;
                    }
                    else
                    {
                        oRow["TargetDate"] = DBNull.Value;
                    }
                    oRow["ParentID"] = notification.ParentID;

                    // Zero unavailable days is stored as NULL on existing rows.
                    if (notification.UnavailableDays != 0)
                    {
                        oRow["UnavailableDays"] = notification.UnavailableDays;
                    }
                    else
                    {
                        oRow["UnavailableDays"] = DBNull.Value;
                    }
                }
            }

            foreach (Notification notification in oNewList)
            {
                // Each remaining notification becomes a new row stamped with the quote's ID, so
                // the SELECT above finds it on the next save.
                DataRow oRow = oSet.Tables[0].NewRow();
                oRow["NotificationID"] = notification.NotificationID;
                oRow["QuoteID"] = oQuote.QuoteID;
                oRow["AffectedTask"] = notification.AffectedTaskID;
                oRow["TriggeringTask"] = notification.TriggeringTaskID;
                oRow["TaskName"] = notification.TaskName;
                oRow["Action"] = notification.Action;
                if (notification.OldDate != DateTime.MinValue)
                {
                    oRow["OldDate"] = notification.OldDate;
                }
                else
                {
                    oRow["OldDate"] = DBNull.Value;
                }
                if (notification.TargetDate != DateTime.MinValue)
                {
                    oRow["TargetDate"] = notification.TargetDate;
                }
                else
                {
                    oRow["TargetDate"] = DBNull.Value;
                }
                oRow["ParentID"] = notification.ParentID;
                // Unlike the update branch above, zero is written as 0 here, not NULL.
                oRow["UnavailableDays"] = notification.UnavailableDays;
                oSet.Tables[0].Rows.Add(oRow);
            }

            // Called on the copy after both loops have used it.
            oNewList.BuildTree();

            // Modified rows become UPDATEs and added rows become INSERTs. No row is marked with
            // Delete, so the adapter issues no DELETE.
            oAdapter.Update(oSet, "Notifications");
        }

        /// <summary>
        /// Syncs QuoteWFTaskLinks with the quote's links, using the same match, update, flag and
        /// insert steps as SaveQuoteNotifications. Rows are matched by their ParentTaskID and
        /// ChildTaskID pair.
        /// </summary>
        private void SaveQuoteTaskLinks(QuoteWFInfo oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {

            //Save task links
            SqlCommand oCommand = new SqlCommand(
                "SELECT * from QuoteWFTaskLinks WHERE QuoteID = @QuoteID", pplusConn, trans);
            oCommand.CommandType = System.Data.CommandType.Text; oCommand.CommandTimeout = CommandTimeOut;
            oCommand.Parameters.AddWithValue("@QuoteID", oQuote.QuoteID);
            SqlDataAdapter oAdapter = new SqlDataAdapter(oCommand);
            SqlCommandBuilder cmd = new SqlCommandBuilder(oAdapter);

            DataSet oSet = new DataSet();
            oAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            oAdapter.Fill(oSet, "QuoteWFTaskLinks");

            QuoteWFLinkList oNewList = new QuoteWFLinkList();
            oNewList.AddRange(oQuote.TaskLinks);

            foreach (DataRow oRow in oSet.Tables[0].Rows)
            {
                // The row's task IDs are cast straight to int, so a NULL in either column throws.
                QuoteWFLink link = oNewList.GetLink((int)oRow["ParentTaskID"], (int)oRow["ChildTaskID"]);
                if (link == null)
                {
                    // A link that is gone from the quote is flagged Deleted; the row is kept.
                    oRow["Deleted"] = true;
                }
                else
                {
                    oNewList.Remove(link);
                    // Only these two columns change on an existing row; the key columns stay as
                    // loaded.
                    oRow["SameDayAllowed"] = link.SameDayAllowed;
                    oRow["Type"] = link.Type;
                }
            }

            // What is left in the copy are links with no row yet.
            foreach (QuoteWFLink link in oNewList)
            {
                DataRow oRow = oSet.Tables[0].NewRow();
                oRow["QuoteID"] = oQuote.QuoteID;
                // New rows store the tasks' Instance values. SaveQuoteTasks sets these to database
                // IDs, so newly added tasks get real IDs here only if tasks are saved first.
                oRow["ParentTaskID"] = link.ParentTask.Instance;
                oRow["ChildTaskID"] = link.ChildTask.Instance;
                oRow["SameDayAllowed"] = link.SameDayAllowed;
                oRow["Type"] = link.Type;
                oSet.Tables[0].Rows.Add(oRow);
            }

            // Sends UPDATEs for changed rows and INSERTs for added rows; no rows are deleted.
            oAdapter.Update(oSet, "QuoteWFTaskLinks");
        }

        /// <summary>
        /// Replaces the quote's steps completely: every existing row is deleted, then one row is
        /// inserted per step.
        /// </summary>
        private void SaveQuoteSteps(QuoteWFInfo oQuote, SqlConnection pplusConn, SqlTransaction trans)
        {

            // Save Steps
            SqlCommand oCommand = new SqlCommand("DELETE FROM QuoteSteps WHERE QuoteID = @QuoteID", pplusConn, trans);
            oCommand.CommandType = System.Data.CommandType.Text; oCommand.CommandTimeout = CommandTimeOut;
            oCommand.Parameters.AddWithValue("@QuoteID", oQuote.QuoteID);

            // This delete really removes rows, unlike the Deleted flag used for notifications and
            // links.
            oCommand.ExecuteNonQuery();

            // The SELECT runs inside the same transaction after the delete. It is used for the
            // table schema and for the command builder's INSERT.
            SqlCommand oCommand2 = new SqlCommand("SELECT * FROM QuoteSteps WHERE QuoteID = @QuoteID", pplusConn, trans);
            oCommand2.CommandType = System.Data.CommandType.Text; oCommand2.CommandTimeout = CommandTimeOut;
            oCommand2.Parameters.AddWithValue("@QuoteID", oQuote.QuoteID);
            SqlDataAdapter oAdapter2 = new SqlDataAdapter(oCommand2);
            SqlCommandBuilder cmd2 = new SqlCommandBuilder(oAdapter2);

            DataSet oSet2 = new DataSet();
            oAdapter2.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            oAdapter2.Fill(oSet2, "QuoteSteps");

            // Clears any rows the fill loaded. Rows.Clear does not mark them for deletion, so
            // Update sends only the INSERTs added below.
            oSet2.Tables[0].Rows.Clear();

            foreach (WorkflowStep oStep in oQuote.Steps)
            {
                DataRow oRow = oSet2.Tables[0].NewRow();
                // The step's Order is stored as its WorkflowStepID.
                oRow["WorkflowStepID"] = oStep.Order;
                oRow["Name"] = oStep.Name;
                oRow["NumDays"] = oStep.NumDays;
                oRow["QuoteID"] = oQuote.QuoteID;
                oSet2.Tables[0].Rows.Add(oRow);
            }

            // Each added row becomes one INSERT.
            oAdapter2.Update(oSet2, "QuoteSteps");

        }

        /// <summary>
        /// Delete Workflow from QuoteWFInfo and WFTable tables for a given quote
        /// </summary>
        /// <param name="quoteID">ID of the quote</param>
        public override bool DeleteQuoteWFInfo(Guid quoteID)
        {
            // The deletes, the status change and the last-update stamp all run in the one
            // delegate, on the connection and transaction handed in by m_oRetry.
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                // Use SQL transaction to remote workflow
                using (SqlCommand oCommand = new SqlCommand("Delete from QuoteWFInfos WHERE QuoteID = @QuoteID " + 
                            "Delete from QuoteWFTasks WHERE QuoteID = @QuoteID " + 
                            "Delete from QuoteWFTaskLinks WHERE QuoteID = @QuoteID " + 
                            "Delete from QuoteSteps WHERE QuoteID = @QuoteID " + 
                            "Delete from Notifications WHERE QuoteID = @QuoteID ", conn, trans))
                {                
                    // The command holds five DELETE statements run as one batch. All of them share
                    // the single @QuoteID parameter.
                    oCommand.CommandType = CommandType.Text;
                    oCommand.CommandTimeout = CommandTimeOut;
                    oCommand.Parameters.AddWithValue("@QuoteID", quoteID);
                    oCommand.ExecuteNonQuery();
                }

                // After the rows are removed, the stored procedure sets the quote's workflow
                // status to NONE.
                using (SqlCommand myCommand = new SqlCommand("UpdateQuoteWorkflowStatus", conn, trans))
                {
                    myCommand.CommandType = CommandType.StoredProcedure;
                    myCommand.CommandTimeout = CommandTimeOut;

                    myCommand.Parameters.Add("@WorkflowStatus", SqlDbType.Int);
                    myCommand.Parameters["@WorkflowStatus"].Value = (int)QuoteWFInfo.QUOTEWORKFLOWSTATUS.NONE;

                    myCommand.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                    myCommand.Parameters["@QuoteID"].Value = quoteID;

                    myCommand.ExecuteNonQuery();
                }
                // Stamps the quote with the server's time, not the client clock, and tags the
                // stamp with this method's name.
                SetLastUpdateTime(quoteID, GetServerTime(), conn, trans, "DeleteQuoteWFInfo");
            });

            // The history entry is written after ExecuteWithRetry returns. It is outside the
            // delegate and gets neither its connection nor its transaction.
            HistoryEntry oItem = new HistoryEntry();
            oItem.HistoryAction = HistoryAction.zaldetiaOrderPad_WorkFlow_Cancelled;
            oItem.ID = Guid.NewGuid();
            oItem.QuoteID = quoteID;
            oItem.Note = "Workflow cancelled";
            _historyService.SaveQuoteHistory(oItem, UserID, MachineID, DateTime.MinValue);
            // Returns true whenever no exception was thrown.
            return true;
        }

        public override QuoteWFInfoList GetAllQuoteWFInfos()
        {
            // The delegate takes only a connection; nothing here writes.
            return m_oRetry.ExecuteWithRetry<QuoteWFInfoList>(delegate(SqlConnection conn)
            {
                    QuoteWFInfoList list = new QuoteWFInfoList();
                    // Only workflows whose Completed flag is 0 are read. The inner joins drop any
                    // workflow without a matching quote or client.
                    string commStr = "SELECT QuoteWFInfos.*, Quotes.QuoteNumber, Quotes.WorkflowQueueStatus, Quotes.WorkflowQueueLastChangedDate, Quotes.ClientID, Quotes.ConstructionType, Quotes.ConstructionSubType, Clients.ClientName, ";
                    // Counts this quote's overdue tasks. A Deleted value of NULL counts as not
                    // deleted.
                    commStr += "OverdueTaskCount = (SELECT COUNT(1) FROM QuoteWFTasks WHERE QuoteWFTasks.QuoteID = QuoteWFInfos.QuoteID ";
                    commStr += "AND QuoteWFTasks.Status = '" + ((int)WorkflowTask.STATUS.OVERDUE).ToString() + "' AND (QuoteWFTasks.Deleted = '0' OR QuoteWFTasks.Deleted IS NULL)), ";
                    // Picks the earliest last day among overdue or current tasks. For example,
                    // StartDay 3, Length 2 and BufferDays 1 give 3 + 2 + 1 - 1 = 5.
                    commStr += "NextDueDay = (SELECT MIN(QuoteWFTasks.StartDay + QuoteWFTasks.Length + QuoteWFTasks.BufferDays - 1) FROM QuoteWFTasks WHERE QuoteWFTasks.QuoteID = QuoteWFInfos.QuoteID ";
                    // The status numbers come from the enum and are embedded in the SQL as quoted
                    // text.
                    commStr += "AND (QuoteWFTasks.Status = '" + ((int)WorkflowTask.STATUS.OVERDUE).ToString() + "' OR QuoteWFTasks.Status = '" + ((int)WorkflowTask.STATUS.CURRENT).ToString() + "') ";
                    commStr += "AND (QuoteWFTasks.Deleted = '0' OR QuoteWFTasks.Deleted IS NULL)) ";
                    commStr += "FROM QuoteWFInfos ";
                    commStr += "JOIN Quotes ON QuoteWFInfos.QuoteID = Quotes.QuoteID ";
                    commStr += "JOIN Clients ON Clients.ClientID = Quotes.ClientID ";
                    commStr += "WHERE QuoteWFInfos.Completed = '0' ";
                    using (SqlCommand myCommand = new SqlCommand(commStr, conn))
                    {
                        myCommand.CommandType = System.Data.CommandType.Text;
                        myCommand.CommandTimeout = CommandTimeOut;

                        // This reader is closed before the loop below sends more commands. Without
                        // MARS, a connection cannot run another command while a reader is open.
                        using (SqlDataReader dr = myCommand.ExecuteReader())
                        {
                            while (dr.Read())
                            {
                                QuoteWFInfo quote = new QuoteWFInfo();
                                quote.QuoteID = (Guid)dr["QuoteID"];
                                // These direct casts throw if the column holds NULL.
                                quote.QuoteNumber = (string)dr["QuoteNumber"];
                                quote.Client = (Guid)dr["ClientID"];
                                quote.ClientName = (string)dr["ClientName"];

                                // Convert.ToInt32 accepts any numeric column type. The plain (int)
                                // casts further down need an exact int column.
                                quote.UserContext = (UserContexts)Convert.ToInt32(dr["UserContext"]);
                                quote.Segment = Convert.ToInt32(dr["ConstructionType"]);
                                quote.OrderType = Convert.ToInt32(dr["ConstructionSubType"]);

                                // NULL queue status becomes step 0, and NULL last-changed date
                                // becomes DateTime.MinValue.
                                if (dr["WorkflowQueueStatus"] == DBNull.Value)
                                {
                                    quote.CurrentStepID = 0;
                                }
                                else
                                {
                                    quote.CurrentStepID = Convert.ToInt32(dr["WorkflowQueueStatus"]);
                                }
                                if (dr["WorkflowQueueLastChangedDate"] == DBNull.Value)
                                {
                                    quote.LastUpdated = DateTime.MinValue;
                                }
                                else
                                {
                                    quote.LastUpdated = (DateTime)dr["WorkflowQueueLastChangedDate"];
                                }

                                quote.WorkflowID = (int)dr["WorkflowID"];

                                // For a NULL StartDate the property keeps the value QuoteWFInfo
                                // already had.
                                if (dr["StartDate"] != DBNull.Value)
                                {
                                    quote.StartDate = (DateTime)dr["StartDate"];
                                }
                                quote.TotalDays = (int)dr["TotalDays"];
                                // The name here differs in case from the OverdueTaskCount alias.
                                // The reader's name lookup falls back to a case-insensitive match,
                                // so it still resolves.
                                quote.OverdueTaskCount = (int)dr["OverDueTaskCount"];

                                if (dr["NextDueDay"] != DBNull.Value)
                                {
                                    // NextDueDay is a day offset from the workflow start; with the
                                    // example above, NextDueDate = StartDate + 5 days. It stays
                                    // unset when no task is overdue or current.
                                    quote.NextDueDate = quote.StartDate.AddDays((int)dr["NextDueDay"]);
                                }

                                // A NULL OriginalUser becomes Guid.Empty.
                                if (dr["OriginalUser"] == DBNull.Value)
                                {
                                    quote.OriginalUser = Guid.Empty;
                                }
                                else
                                {
                                    quote.OriginalUser = (Guid)dr["OriginalUser"];
                                }
                                list.Add(quote);
                            }
                        }
                    }

                    foreach (QuoteWFInfo quote in list)
                    {
                        // Each quote's child collections are loaded on the same connection. Tasks
                        // and links are cleared first, so only database rows remain.
                        quote.Notifications = GetNotificationsForQuote(quote.QuoteID, conn);
                        quote.Tasks.Clear();
                        quote.Tasks.AddRange(GetQuoteTasksForQuote(quote.QuoteID, conn));
                        quote.TaskLinks.Clear();
                        quote.TaskLinks.AddRange(GetQuoteTaskLinksForQuote(quote.QuoteID, conn));
                        quote.Steps = GetStepsForQuote(quote.QuoteID, conn);
                        // Called once both tasks and links are loaded.
                        quote.UpdateLinks();
                        foreach (QuoteTask task in quote.Tasks)
                        {
                            // Collects distinct positive group IDs; zero and negative IDs are
                            // skipped. GroupIDs is not cleared first, so these are added to
                            // whatever it already holds.
                            if (!quote.GroupIDs.Contains(task.GroupID) && task.GroupID > 0)
                            {
                                quote.GroupIDs.Add(task.GroupID);
                            }
                        }
                    }
                    return list;
            });
        }

        #endregion

    }
}
