/*
 * Reads and writes quote workflow data in SQL Server. This covers notifications shown to a user,
 * the full workflow state of one quote, the unavailable dates kept per license, and the yes/no
 * answers recorded for dealer callbacks. Each public method runs its work inside a lambda given to
 * m_oRetry.ExecuteWithRetry, which supplies a connection and, for the write paths, a transaction.
 * The private helpers receive that same connection (and transaction) and run their queries on it
 * one after another. GetQuoteWFInfo closes its own reader before calling the helpers, and each
 * helper closes its reader before returning, so only one reader is open on the shared connection
 * at a time.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Xml.Serialization;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.RemoteDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;


#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
	/// <summary>
    /// Concrete implemation of the ARemoteDataAccessSQL abstract class.
	/// </summary>
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
        #region GetNotificationsForUser

        /// <summary>
        /// Gets a list of the notifications for the given user
        /// </summary>
        /// <param name="userID">ID of the user to get notifications for</param>
        /// <param name="manufacturer">True if this user is a manufacturer</param>
        /// <returns> a list of the users notifications </returns>
        public override NotificationList GetNotificationsForUser(Guid userID, bool manufacturer)
        {
            // All state is created inside the lambda, and the lambda's return value becomes this
            // method's result.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // Holds only top-level notifications; child notifications are attached under their
                // parents in the second pass below.
                NotificationList alNotifications = new NotificationList(Guid.Empty);
                ZALDETIA.CommonLibrary.NameValue.NameGUIDList alClients = null;
                // Non-manufacturers are limited to the clients for which they hold a
                // ProductionPlus license. For manufacturers alClients stays null and no client
                // filter is applied.
                if (!manufacturer)
                {
                    alClients = GetLicensedClientsForUser(userID, manufacturer, LicensedModules.ProductionPlus.ToString());
                }

                // Keyed by NotificationID so that the second pass can look up each row's parent.
                // Add throws ArgumentException if the query ever returns the same NotificationID
                // twice.
                Dictionary<Guid, Notification> dictAllNotifications = new Dictionary<Guid, Notification>();

                // The || short-circuits, so alClients.Count is never read when alClients is null
                // for a manufacturer. A non-manufacturer with zero licensed clients skips the
                // query and gets an empty list.
                if (manufacturer || alClients.Count > 0)
                {
                    // Keeps only notifications that are not deleted (Deleted is '0' or NULL) and
                    // whose quote is not in the Archived status.
                    string strSQL = "SELECT Notifications.*, Quotes.QuoteNumber FROM Notifications JOIN Quotes ON Notifications.QuoteID = Quotes.QuoteID ";
                    strSQL += "WHERE (Deleted = '0' OR Deleted IS NULL) ";
                    strSQL += "AND Quotes.Status <> '" + Convert.ToInt32(Quotation.QuoteStatus.Archived).ToString() + "'";

                    if (!manufacturer)
                    {
                        // Builds one equality test per licensed client joined by OR, so a
                        // notification matches if its quote belongs to any of them.
                        strSQL += "AND (";
                        foreach (NameGUID client in alClients)
                        {
                            strSQL += "Quotes.ClientID = '" + client.ID.ToString() + "' OR ";
                        }
                        // Strips the trailing "OR " left by the loop. For example, with clients a
                        // and b, "... = 'a' OR ... = 'b' OR " becomes "... = 'a' OR ... = 'b' "
                        // before ")" is added. A Guid string holds only hex digits and hyphens, so
                        // the last "OR" is always the separator.
                        strSQL = strSQL.Remove(strSQL.LastIndexOf("OR"));
                        strSQL += ")";
                    }

                    using (SqlCommand command = new SqlCommand(strSQL, conn))
                    {
                        command.CommandType = CommandType.Text;
                        command.CommandTimeout = CommandTimeOut;
                        using (SqlDataReader oReader = command.ExecuteReader())
                        {
                            // Each row becomes a Notification. A NULL OldDate or TargetDate
                            // becomes DateTime.MinValue, and a NULL UnavailableDays leaves the
                            // property at whatever Notification starts with.
                            while (oReader.Read())
                            {
                                Notification oNotification = new Notification();
                                oNotification.NotificationID = (Guid)oReader["NotificationID"];
                                oNotification.ParentID = (Guid)oReader["ParentID"];
                                oNotification.QuoteID = (Guid)oReader["QuoteID"];
                                oNotification.TriggeringTaskID = (int)oReader["TriggeringTask"];
                                oNotification.AffectedTaskID = (int)oReader["AffectedTask"];
                                oNotification.TaskName = (string)oReader["TaskName"];
                                oNotification.QuoteNumber = (string)oReader["QuoteNumber"];
                                oNotification.Action = (NotificationActions)Convert.ToInt32(oReader["Action"]);
                                if (oReader["OldDate"] != System.DBNull.Value)
                                {
                                    oNotification.OldDate = (DateTime)oReader["OldDate"];
                                }
                                else
                                {
                                    oNotification.OldDate = DateTime.MinValue;
                                }

                                if (oReader["TargetDate"] != System.DBNull.Value)
                                {
                                    oNotification.TargetDate = (DateTime)oReader["TargetDate"];
                                }
                                else
                                {
                                    oNotification.TargetDate = DateTime.MinValue;
                                }
                                if (oReader["UnavailableDays"] != System.DBNull.Value)
                                {
                                    oNotification.UnavailableDays = (int)oReader["UnavailableDays"];
                                }

                                dictAllNotifications.Add(oNotification.NotificationID, oNotification);
                            }
                        }
                    }
                }

                // Linking is done only after every row is stored, so a child read before its
                // parent is still attached. A ParentID of Guid.Empty marks a root. A child whose
                // parent is not in the result set (for example, a deleted parent) is dropped from
                // the returned tree.
                foreach(KeyValuePair<Guid, Notification> notification in dictAllNotifications)
                {
                    if (notification.Value.ParentID == Guid.Empty)
                    {
                        alNotifications.Add(notification.Value);
                    }
                    else
                    {
                        Notification n;

                        if(dictAllNotifications.TryGetValue(notification.Value.ParentID, out n) && n != null)
                        {
                            if (n.NotificationList == null)
                            {
                                // Child lists are created lazily, so a notification without
                                // children keeps a null NotificationList.
                                n.NotificationList = new NotificationList();
                            }
                            n.NotificationList.Add(notification.Value);  
                        }

                    }
                }
                // Only the root list is sorted by target date; child lists keep the order in which
                // the dictionary was enumerated.
                alNotifications.Sort(NotificationList.CompareByNotificationsTargetDate);
                return alNotifications;
            });
        }

        /// <summary>
        /// Gets count of the notifications for the given user
        /// </summary>
        /// <param name="userId">ID of the user to get notifications for</param>
        /// <param name="manufacturer">True if this user is a manufacturer</param>
        /// <returns>count of he users notifications </returns>
        public override int GetNotificationsCountForUser(Guid userId, bool manufacturer)
        {
            // Applies the same license, deletion and archive filters as GetNotificationsForUser,
            // but asks the database for a count instead of building objects.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                NameGUIDList alClients = null;
                if (!manufacturer)
                {
                    // As in GetNotificationsForUser, manufacturers skip the license lookup and
                    // leave alClients null.
                    alClients = GetLicensedClientsForUser(userId, manufacturer,
                        ZALDETIA.CommonLibrary.LicensedModules.ProductionPlus.ToString());
                }

                if (manufacturer || alClients.Count > 0)
                {
                    string strSQL = "SELECT count(*) FROM Notifications JOIN Quotes ON Notifications.QuoteID = Quotes.QuoteID";
                    strSQL += " WHERE (Deleted = '0' OR Deleted IS NULL)";
                    strSQL += " AND Quotes.Status <> '" + Convert.ToInt32(Quotation.QuoteStatus.Archived).ToString() + "'";
                    // Counts only root notifications, whose ParentId equals the empty Guid, so
                    // child notifications are not included in the number.
                    strSQL += " And Notifications.ParentId = '" + Guid.Empty.ToString() + "'";

                    if (!manufacturer)
                    {
                        strSQL += "AND (";
                        foreach (NameGUID client in alClients)
                        {
                            strSQL += "Quotes.ClientID = '" + client.ID.ToString() + "' OR ";
                        }
                        // Removes the trailing "OR " in the same way as the list query, so the
                        // parenthesised client filter ends cleanly.
                        strSQL = strSQL.Remove(strSQL.LastIndexOf("OR"));
                        strSQL += ")";
                    }

                    using (SqlCommand command = new SqlCommand(strSQL, conn))
                    {
                        command.CommandType = CommandType.Text;
                        command.CommandTimeout = CommandTimeOut;
                        using (SqlDataReader oReader = command.ExecuteReader())
                        {
                            // A COUNT(*) query returns a single row, so the first column of the
                            // first row is the count.
                            if (oReader.Read())
                            {
                                return Convert.ToInt32(oReader[0]);
                            }
                        }
                    }
                }

                // Reached when a non-manufacturer has no ProductionPlus-licensed clients, so no
                // query is run.
                return 0; //if we fell through, no notifications
            });
        }

		#endregion
#region GetQuoteWFInfo

		/// <summary>
		/// Private method to implement the GetWFQuoteInfo methods.
		/// </summary>
        /// <param name="quoteID">Quote ID for which to fetch the workflow information</param>
        /// <param name="pplusConn">Sql connection object</param>
		/// <returns>byref QuoteWFInfo object with tasks, links, steps and unavailable dates</returns>
		private QuoteWFInfo GetQuoteWFInfo(Guid quoteID, SqlConnection pplusConn)
		{
			// Works on a connection supplied by the caller and is used by the public
			// GetQuoteWFInfo overload inside its retry lambda. Reads one header row for the quote,
			// then loads the related workflow collections through the helper methods on the same
			// connection.
			string strSQL;
			SqlDataReader oReader;
			QuoteWFInfo   oInfo = new QuoteWFInfo();
			
			// first the general information about this quote
			strSQL = "SELECT QuoteWFInfos.*, Quotes.QuoteNumber, Quotes.WorkflowQueueStatus, Quotes.WorkflowQueueLastChangedDate, " +
                "Quotes.ClientID, " +
                "Quotes.ConstructionType, Quotes.ConstructionSubType, " +
                "Clients.ClientName, ";
            // OverdueTaskCount counts the non-deleted tasks of this quote whose status is Overdue.
            strSQL += "OverdueTaskCount = (SELECT COUNT(1) FROM QuoteWFTasks WHERE QuoteWFTasks.QuoteID = QuoteWFInfos.QuoteID ";
            strSQL += "AND QuoteWFTasks.Status = '" + Convert.ToInt32(QuoteTaskStatuses.Overdue).ToString() + "' AND (QuoteWFTasks.Deleted = '0' OR QuoteWFTasks.Deleted IS NULL)), ";
            // NextDueDay is the smallest last working day among non-deleted tasks that are Overdue
            // or NotStarted, computed as StartDay + Length + BufferDays - 1. For example, StartDay
            // 3, Length 2 and BufferDays 1 give day 5.
            strSQL += "NextDueDay = (SELECT MIN(QuoteWFTasks.StartDay + QuoteWFTasks.Length + QuoteWFTasks.BufferDays - 1) FROM QuoteWFTasks WHERE QuoteWFTasks.QuoteID = QuoteWFInfos.QuoteID ";
            strSQL += "AND (QuoteWFTasks.Status = '" + Convert.ToInt32(QuoteTaskStatuses.Overdue).ToString() + "' OR QuoteWFTasks.Status = '" + Convert.ToInt32(QuoteTaskStatuses.NotStarted).ToString() + "') ";
            strSQL += "AND (QuoteWFTasks.Deleted = '0' OR QuoteWFTasks.Deleted IS NULL)) ";
            strSQL += "FROM QuoteWFInfos ";
            strSQL += "JOIN Quotes ON QuoteWFInfos.QuoteID = Quotes.QuoteID ";
            strSQL += "JOIN Clients ON Clients.ClientID = Quotes.ClientID ";
            // The quote ID is passed as a typed UniqueIdentifier parameter rather than being
            // concatenated into the SQL text.
            strSQL += "WHERE QuoteWFInfos.QuoteID = @QuoteID ";
            
            SqlCommand    oCommand = new SqlCommand(strSQL, pplusConn);
            SqlParameter  oParam = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
			
			oParam.Value = quoteID;
			oCommand.Parameters.Add(oParam);
			oCommand.CommandType = CommandType.Text;
            oCommand.CommandTimeout = CommandTimeOut;

            using (oReader = oCommand.ExecuteReader())
            {
                // If the quote has no QuoteWFInfos row (or no matching client row), none of these
                // fields are set and the object keeps its defaults.
                if (oReader.Read())
                {
                    oInfo.QuoteID = quoteID;
                    oInfo.QuoteNumber = (string)oReader["QuoteNumber"];
                    oInfo.Client = (Guid)oReader["ClientID"];
                    // A NULL ClientName becomes an empty string.
                    oInfo.ClientName = oReader.IsDBNull(oReader.GetOrdinal("ClientName")) ? string.Empty : (string)oReader["ClientName"];
                    // A NULL UserContext maps to UserContexts.NotApplicable.
                    oInfo.UserContext = (UserContexts)(oReader.IsDBNull(oReader.GetOrdinal("UserContext")) ? (int)UserContexts.NotApplicable : Convert.ToInt32(oReader["UserContext"]));
                    // The quote's ConstructionType is stored as Segment and its
                    // ConstructionSubType as OrderType; either becomes 0 when NULL.
                    oInfo.Segment = (oReader.IsDBNull(oReader.GetOrdinal("ConstructionType")) ? 0 : Convert.ToInt32(oReader["ConstructionType"]));
                    oInfo.OrderType = (oReader.IsDBNull(oReader.GetOrdinal("ConstructionSubType")) ? 0 : Convert.ToInt32(oReader["ConstructionSubType"]));
                    // The current step is taken from the quote's WorkflowQueueStatus, and is 0
                    // when that column is NULL.
                    if (oReader["WorkflowQueueStatus"] == System.DBNull.Value)
                    {
                        oInfo.CurrentStepID = 0;
                    }
                    else
                    {
                        oInfo.CurrentStepID = Convert.ToInt32(oReader["WorkflowQueueStatus"]);
                    }
                    if (oReader["WorkflowQueueLastChangedDate"] == System.DBNull.Value)
                    {
                        oInfo.LastUpdated = DateTime.MinValue;
                    }
                    else
                    {
                        oInfo.LastUpdated = (DateTime)oReader["WorkflowQueueLastChangedDate"];
                    }
                    oInfo.WorkflowID = (int)oReader["WorkflowID"];
                    if (oReader["StartDate"] != System.DBNull.Value)
                    {
                        oInfo.StartDate = (DateTime)oReader["StartDate"];
                    }
                    oInfo.TotalDays = (int)oReader["TotalDays"];
                    oInfo.OverdueTaskCount = (int)oReader["OverDueTaskCount"];
                    if (oReader["NextDueDay"] != System.DBNull.Value)
                    {
                        // Turns the day offset into a date by adding it to StartDate. For example,
                        // a StartDate plus NextDueDay 5 gives the date five days later. If
                        // StartDate was NULL, the offset is added to whatever value StartDate
                        // already held.
                        oInfo.NextDueDate = oInfo.StartDate.AddDays((int)oReader["NextDueDay"]);
                    }
                    // A NULL OriginalUser is stored as Guid.Empty.
                    if (oReader["OriginalUser"] == System.DBNull.Value)
                    {
                        oInfo.OriginalUser = Guid.Empty;
                    }
                    else
                    {
                        oInfo.OriginalUser = (Guid)oReader["OriginalUser"];
                    }

                    if (oReader["Completed"] != System.DBNull.Value)
                    {
                        oInfo.WorkflowCompleted = (bool)oReader["Completed"];
                    }
                }
                // The reader must be closed here because each helper below opens its own reader on
                // the same connection.
                oReader.Close();

                // And, finally, get the tasks, links, and steps.
                if (oInfo.WorkflowID > 0)
                {
                    // Notifications, tasks, links and steps are all loaded before any
                    // cross-referencing. The loop below needs Tasks to be filled, and UpdateLinks
                    // runs only after both tasks and links are present.
                    oInfo.Notifications = GetNotificationsForQuote(oInfo.QuoteID, pplusConn);
                    // Tasks and TaskLinks are cleared and refilled rather than replaced, so the
                    // existing list objects on oInfo are kept.
                    oInfo.Tasks.Clear();
                    oInfo.Tasks.AddRange(GetQuoteTasksForQuote(oInfo.QuoteID, pplusConn));
                    oInfo.TaskLinks.Clear();
                    oInfo.TaskLinks.AddRange(GetQuoteTaskLinksForQuote(oInfo.QuoteID, pplusConn));
                    oInfo.Steps = GetStepsForQuote(oInfo.QuoteID, pplusConn);
                    
                    foreach (Notification oNotification in oInfo.Notifications)
                    {
                        // Resolves each notification's task references against the tasks just
                        // loaded for this quote.
                        oNotification.UpdateTaskReferences(oInfo.Tasks);
                    }

                    oInfo.UpdateLinks();

                    // Collects each positive GroupID once, in the order in which it first appears
                    // among the tasks.
                    foreach (QuoteTask oTask in oInfo.Tasks)
                    {
                        if (!oInfo.GroupIDs.Contains(oTask.GroupID) &&
                            oTask.GroupID > 0)
                        {
                            oInfo.GroupIDs.Add(oTask.GroupID);
                        }
                    }
                }
			}
				
			return oInfo;
		}

		/// <summary>
		/// Fetches the given quote information from the database, including tasks, links, steps and unavailable dates.
		/// </summary>
		/// <param name="quoteID">ID of the quote to fetch</param>
		/// <returns>QuoteWFInfo object populated by this method</returns>
        public override QuoteWFInfo GetQuoteWFInfo(Guid quoteID)
		{
            // Runs the private overload inside the retry lambda, passing it the connection that
            // the lambda supplies.
            return m_oRetry.ExecuteWithRetry(conn => {
                return GetQuoteWFInfo(quoteID, conn);
            });
		}
		#endregion
		#region GetQuoteTaskList

        /// <summary>
        /// Fetches the tasks of the given quote from the database.
        /// </summary>
        /// <param name="quoteID">ID of the quote to fetch</param>
        /// <param name="pplusConn">Sql connection object</param>
        private QuoteTaskList GetQuoteTasksForQuote(Guid quoteID, SqlConnection pplusConn)
		{
			// Returns every non-deleted task instance of the quote, joined to its Tasks row and to
			// the quote number. Rows come in the database's order because the query has no ORDER
			// BY.
			string		  strSQL;
			SqlDataReader oReader;
			QuoteTaskList alTasks = new QuoteTaskList();

			// Get all the actual tasks that go in this quote
			strSQL = "SELECT QuoteWFTasks.*, Tasks.*, Quotes.QuoteNumber from QuoteWFTasks JOIN Quotes ON QuoteWFTasks.QuoteID = Quotes.QuoteID ";
            strSQL += "JOIN Tasks ON QuoteWFTasks.TaskID = Tasks.TaskID ";
            strSQL += "WHERE QuoteWFTasks.QuoteID = '" + quoteID.ToString() + "' ";
			strSQL += "AND (QuoteWFTasks.Deleted = '0' OR QuoteWFTasks.Deleted IS NULL) ";

			SqlCommand oCommand = new SqlCommand(strSQL, pplusConn);
			oCommand.CommandType = CommandType.Text;
            oCommand.CommandTimeout = CommandTimeOut;

            oReader = oCommand.ExecuteReader();
			while (oReader.Read())
			{
				QuoteTask oTask = new QuoteTask();

				// Instance is read from the ID column and is kept separate from TaskID, which is
				// the join key into Tasks.
				oTask.Instance = (int)oReader["ID"];
				oTask.TaskID = (int)oReader["TaskID"];
				oTask.Name = (string)oReader["Name"];
				oTask.Type = (TaskTypes)Convert.ToInt32(oReader["Type"]);
				// A NULL Description or Message becomes an empty string.
				if (oReader["Description"] == System.DBNull.Value)
				{
					oTask.Description = "";
				}
				else
				{
					oTask.Description = (string)oReader["Description"];
				}
				if (oReader["Message"] == System.DBNull.Value)
				{
					oTask.Message = "";
				}
				else
				{
					oTask.Message = (string)oReader["Message"];
				}

				oTask.QuoteID = (Guid)oReader["QuoteID"];
				oTask.GroupID = (int)oReader["WorkflowGroupID"];
				oTask.Step = (int)oReader["WorkflowStep"];
				oTask.StartDay = (int)oReader["StartDay"];
				oTask.Length = (int)oReader["Length"];
				oTask.BufferDays = (int)oReader["BufferDays"];
				oTask.Row = (int)oReader["Row"];
				// A NULL StartDate or CompletedDate becomes DateTime.MinValue.
				if (oReader["StartDate"] != System.DBNull.Value)
				{
					oTask.StartDate = (DateTime)oReader["StartDate"];
				}
				else
				{
					oTask.StartDate = DateTime.MinValue;
				}
				if (oReader["CompletedDate"] != System.DBNull.Value)
				{
					oTask.CompletedDate = (DateTime)oReader["CompletedDate"];
				}
				else
				{
					oTask.CompletedDate = DateTime.MinValue;
				}
				oTask.Notes = (string)oReader["Notes"];
				oTask.Required = (bool)oReader["Required"];
				oTask.Status = (QuoteTaskStatuses)Convert.ToInt32(oReader["Status"]);
				oTask.PercentComplete = (int)oReader["PercentComplete"];
				oTask.IsAdHoc = (bool)oReader["IsAdHoc"];
                // A NULL IsSilentProcess is treated as false.
                oTask.IsSilentProcess = (oReader["IsSilentProcess"] != System.DBNull.Value && (bool)oReader["IsSilentProcess"]);
				oTask.Priority = (QuoteTaskPriorities)Convert.ToInt32(oReader["Priority"]);

                oTask.QuoteNumber = (string)oReader["QuoteNumber"];
                oTask.UnavailableDays = (int)oReader["UnavailableDays"];
                // A NULL LineItemID becomes Guid.Empty.
                if (oReader["LineItemID"] == System.DBNull.Value)
                {
                    oTask.LineItemID = Guid.Empty;
                }
                else
                {
                    oTask.LineItemID = (Guid)oReader["LineItemID"];
                }
                // A NULL EmailGroup leaves the property at the value QuoteTask starts with.
                if (oReader["EmailGroup"] != System.DBNull.Value)
                {
                    oTask.EmailGroup = (bool)oReader["EmailGroup"];
                }

				alTasks.Add(oTask);
			}
			oReader.Close();

			return alTasks;
		}

        /// <summary>
        /// Fetches the notifications of the given quote from the database.
        /// </summary>
        /// <param name="quoteID">ID of the quote to fetch</param>
        /// <param name="pplusConn">Sql connection object</param>
        private NotificationList GetNotificationsForQuote(Guid quoteID, SqlConnection pplusConn)
        {
            // Unlike GetNotificationsForUser, this query does not filter by quote status, so
            // notifications on archived quotes are also returned.
            string        strSQL;
            SqlDataReader oReader;
            NotificationList oNotifications = new NotificationList(Guid.Empty);

            // Get all the notifications for this quote
            strSQL = "SELECT Notifications.*, Quotes.QuoteNumber FROM Notifications JOIN Quotes ON Notifications.QuoteID = Quotes.QuoteID ";
            strSQL += "WHERE Notifications.QuoteID = '" + quoteID.ToString() + "' ";
            strSQL += "AND (Deleted = '0' OR Deleted IS NULL) ";

            SqlCommand oCommand = new SqlCommand(strSQL, pplusConn);
            oCommand.CommandType = CommandType.Text;
            oCommand.CommandTimeout = CommandTimeOut;

            oReader = oCommand.ExecuteReader();
            // Rows are mapped with the same NULL handling as GetNotificationsForUser: missing
            // dates become DateTime.MinValue, and a missing UnavailableDays is left at its
            // starting value.
            while (oReader.Read())
            {
                Notification oNotification = new Notification();
                oNotification.NotificationID = (Guid)oReader["NotificationID"];
                oNotification.ParentID = (Guid)oReader["ParentID"];
                oNotification.QuoteID = (Guid)oReader["QuoteID"];
                oNotification.TriggeringTaskID = (int)oReader["TriggeringTask"];
                oNotification.AffectedTaskID = (int)oReader["AffectedTask"];
                oNotification.TaskName = (string)oReader["TaskName"];
                oNotification.QuoteNumber = (string)oReader["QuoteNumber"];
                oNotification.Action = (NotificationActions)Convert.ToInt32(oReader["Action"]);
                if (oReader["OldDate"] != System.DBNull.Value)
                {
                    oNotification.OldDate = (DateTime)oReader["OldDate"];
                }
                else
                {
                    oNotification.OldDate = DateTime.MinValue;
                }
                if (oReader["TargetDate"] != System.DBNull.Value)
                {
                    oNotification.TargetDate = (DateTime)oReader["TargetDate"];
                }
                else
                {
                    oNotification.TargetDate = DateTime.MinValue;
                }
                if (oReader["UnavailableDays"] != System.DBNull.Value)
                {
                    oNotification.UnavailableDays = (int)oReader["UnavailableDays"];
                }

                oNotifications.Add(oNotification);
            }
            oReader.Close();
            // BuildTree is called only after every row has been added, so parents and children are
            // all present in the list when the tree is built.
            oNotifications.BuildTree();

            return oNotifications;
        }
		#endregion
		#region GetQuoteTaskLinkList

        /// <summary>
        /// Fetches the task links of the given quote from the database.
        /// </summary>
        /// <param name="quoteID">ID of the quote to fetch</param>
        /// <param name="pplusConn">Sql connection object</param>
        private QuoteWFLinkList GetQuoteTaskLinksForQuote(Guid quoteID, SqlConnection pplusConn)
		{
			// Reads the dependency links between tasks of the quote, skipping deleted links.
			// Parent and child are task IDs stored as ints.
			SqlDataReader	 oReader;
			QuoteWFLinkList alLinks = new QuoteWFLinkList();
			
			SqlCommand oCommand = new SqlCommand("SELECT * from QuoteWFTaskLinks WHERE QuoteID = @QuoteID " +
				"AND (Deleted = '0' OR Deleted IS NULL) ", pplusConn);
			oCommand.CommandType = CommandType.Text;
            oCommand.CommandTimeout = CommandTimeOut;
			oCommand.Parameters.AddWithValue("@QuoteID", quoteID);


			oReader = oCommand.ExecuteReader();
			while (oReader.Read())
			{
				QuoteWFLink oLink = new QuoteWFLink();

				oLink.ParentID = (int)oReader["ParentTaskID"];
				oLink.ChildID = (int)oReader["ChildTaskID"];
				oLink.Type = (WorkflowLinkTypes)Convert.ToInt32(oReader["Type"]);
				// A NULL SameDayAllowed is treated as false.
				if (oReader["SameDayAllowed"] == System.DBNull.Value)
				{
					oLink.SameDayAllowed = false;
				}
				else
				{
					oLink.SameDayAllowed = Convert.ToBoolean(oReader["SameDayAllowed"]);
				}

				alLinks.Add(oLink);
			}
			oReader.Close();

			return alLinks;
		}
		#endregion

		#region GetStepList

        /// <summary>
        /// Fetches the workflow steps of the given quote from the database.
        /// </summary>
        /// <param name="quoteID">ID of the quote to fetch</param>
        /// <param name="pplusConn">Sql connection object</param>
        private WorkflowStepList GetStepsForQuote(Guid quoteID, SqlConnection pplusConn)
		{
			// Returns the workflow steps of the quote and gives each one a cumulative StartDay.
			SqlDataReader oReader;
			WorkflowStepList alSteps = new WorkflowStepList();

			// The query has no ORDER BY, so StartDay values depend on the order in which the
			// database returns the rows.
			SqlCommand oCommand = new SqlCommand("SELECT * from QuoteSteps WHERE QuoteID = '" + 
				quoteID.ToString() + "'", pplusConn);
			oCommand.CommandType = CommandType.Text;
            oCommand.CommandTimeout = CommandTimeOut;

            oReader = oCommand.ExecuteReader();
			// Running total of days. For example, steps with NumDays 5, 3 and 4 get StartDay 0, 5
			// and 8.
			int nStartDay = 0;
			while (oReader.Read())
			{
				WorkflowStep oStep = new WorkflowStep();

				oStep.Order = (int)oReader["WorkflowStepID"];
				oStep.Name = (string)oReader["Name"];
				oStep.NumDays = (int)oReader["NumDays"];
				alSteps.Add(oStep);
				oStep.StartDay = nStartDay;
				nStartDay += oStep.NumDays;
			}
			oReader.Close();
			
			return alSteps;
		}


		/// <summary>
		/// get the unavailable days for the given licence
		/// </summary>
		/// <param name="licenseID"></param>
		/// <returns></returns>
        public override List<DateTime> GetWorkflowUnavailableDates(int licenseID)
		{		
            // Returns every DateOut value for the license, in database order.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                string strSQL;
                List<DateTime> alDates = new List<DateTime>();

                strSQL = "SELECT * from WorkflowUnavailableDates WHERE LicenseID ";
                // A licenseID of 0 selects rows whose LicenseID is NULL; any other value matches
                // that exact license.
                if (licenseID == 0)
                {
                    strSQL += "IS NULL";
                }
                else
                {
                    strSQL += "= '" + licenseID.ToString() + "'";
                }

                using (SqlCommand command = new SqlCommand(strSQL, conn))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            DateTime dtDate = (DateTime)reader["DateOut"];
                            alDates.Add(dtDate);
                        }
                    }
                }
                return alDates;
            });
		}
		/// <summary>
		/// set the unavailable days for the given licence
		/// </summary>
		/// <param name="alDates"></param>
		/// <param name="licenseID"></param>
		/// <returns></returns>
        public override bool SaveWorkflowUnavailableDates(List<DateTime> alDates, int licenseID)
		{
            // Replaces the whole stored set of dates for the license within one transaction:
            // existing rows are deleted first, then one row is inserted for each given date. An
            // empty list leaves the license with no dates.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                string strSQL;

                // The delete uses the same rule as the read: 0 targets rows with a NULL LicenseID.
                strSQL = "DELETE FROM WorkflowUnavailableDates WHERE LicenseID ";
                if (licenseID == 0)
                {
                    strSQL += "IS NULL";
                }
                else
                {
                    strSQL += "= '" + licenseID.ToString() + "'";
                }

                using (SqlCommand command = new SqlCommand(strSQL, conn, trans))
                {
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;
                    command.ExecuteNonQuery();
                }
                // WHERE 1 = 0 returns no rows but still supplies the table schema. The adapter
                // needs that schema to create new rows, and the SqlCommandBuilder derives its
                // INSERT command from this SELECT.
                strSQL = "SELECT * FROM WorkflowUnavailableDates ";
                strSQL += "WHERE 1 = 0";

                using (SqlCommand command = new SqlCommand(strSQL, conn, trans))
                {

                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;

                    SqlDataAdapter dataAdapter = new SqlDataAdapter(command);

                    SqlCommandBuilder commandBuilder = new SqlCommandBuilder(dataAdapter);

                    DataSet dataSet = new DataSet();

                    // AddWithKey also loads the table's key information into the DataSet when Fill
                    // runs.
                    dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    dataAdapter.Fill(dataSet, "WorkflowUnavailableDates");

                    // Each date becomes one new row, so duplicates in alDates are submitted as
                    // separate rows. LicenseID is stored as NULL for 0, matching the delete and
                    // read queries.
                    foreach (DateTime date in alDates)
                    {
                        DataRow dataRow = dataSet.Tables[0].NewRow();

                        dataRow["DateOut"] = date;
                        if (licenseID == 0)
                        {
                            dataRow["LicenseID"] = System.DBNull.Value;
                        }
                        else
                        {
                            dataRow["LicenseID"] = licenseID;
                        }

                        dataSet.Tables[0].Rows.Add(dataRow);
                    }

                    // Sends the added rows to the database through the generated INSERT, on the
                    // connection and transaction given to the SELECT command.
                    dataAdapter.Update(dataSet, "WorkflowUnavailableDates");
                }

                // Receives the same connection and transaction, so it runs as part of this save.
                UpdateUsersLastServerUpdate(conn, false, trans);

                // Always returns true when the lambda completes; any failure surfaces as an
                // exception instead.
                return true;
            });
		}
		#endregion
		#region DealerCallBack Methods
		/// <summary>
		/// See if we need to ask the dealer a question.
		/// </summary>
		/// <param name="DealerVendorID"></param>
		/// <param name="DealerCallBackQuestionFrequency"></param>
		/// <returns></returns>
        public override bool DealerCallBackNeedsQuestion(int DealerVendorID, int DealerCallBackQuestionFrequency)
		{
            // Returns true when the dealer should be asked again. A vendor with no record gets one
            // inserted (callback not allowed, dated now) and is asked. A vendor who has not
            // allowed callbacks is asked once DealerCallBackQuestionFrequency days have passed
            // since the last answer; for example, with frequency 30, an answer 31 days old gives
            // true and one 29 days old gives false. A vendor who allowed callbacks is not asked.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                bool bResult = false;
                DealerCallBackAnswer oDCBA;
                //try to get the record from the database
                if (DealerCallBackHasVendorRecord(DealerVendorID, conn, out oDCBA, trans))
                {
                    //if we have a record (the DCBA has been initialized) then process it else create one
                    if (!oDCBA.AllowFENMEROCallBack)
                    {
                        if (DateTime.Compare(DateTime.Now, oDCBA.AllowFENMEROCallBackLastDate.AddDays(DealerCallBackQuestionFrequency)) > 0)
                            bResult = true;
                    }
                }
                else
                {
                    // oDCBA is already a new DealerCallBackAnswer created by
                    // DealerCallBackHasVendorRecord, so its click counters keep their starting
                    // values when the record is inserted.
                    oDCBA.DealerVendorID = DealerVendorID;
                    oDCBA.AllowFENMEROCallBack = false;
                    oDCBA.AllowFENMEROCallBackLastDate = DateTime.Now;

                    DealerCallBackInsertVendorRecord(oDCBA, conn, trans);

                    bResult = true;
                }

                return bResult;
            });

		}
        /// <summary>
        /// Calls the stored procedure and reads columns by position: 0 vendor ID, 1 allow flag, 2
        /// last date, 3 yes clicks, 4 no clicks. If several rows come back, the last one read wins.
        /// Returns true if at least one row was read.
        /// </summary>
        private bool DealerCallBackHasVendorRecord(int DealerVendorID, SqlConnection pplusConn, out DealerCallBackAnswer oData, SqlTransaction trans)
		{
            bool hasRecord = false;

            oData = new DealerCallBackAnswer();
            SqlCommand oCommand = new SqlCommand("DealerCallBackAnswersHasVendorRecord", pplusConn, trans);

            oCommand.Parameters.AddWithValue("@VendorID", DealerVendorID);
            oCommand.CommandType = CommandType.StoredProcedure;

            using (SqlDataReader oReader = oCommand.ExecuteReader())
            {
                while (oReader.Read())
                {
                    oData.DealerVendorID = Convert.ToInt32(oReader.GetValue(0));
                    oData.AllowFENMEROCallBack = oReader.GetBoolean(1);
                    oData.AllowFENMEROCallBackLastDate = oReader.GetDateTime(2);
                    oData.NumYesClicks = Convert.ToInt32(oReader.GetValue(3));
                    oData.NumNoClicks = Convert.ToInt32(oReader.GetValue(4));

                    hasRecord = true;
                }
            }

            return hasRecord;
		}
        /// <summary>
        /// Inserts a new answer row through a stored procedure, using the caller's connection and
        /// transaction.
        /// </summary>
        private void DealerCallBackInsertVendorRecord(DealerCallBackAnswer oDCBA,
            SqlConnection pplusConn, SqlTransaction trans)
		{
            SqlCommand oCommand = new SqlCommand("DealerCallBackAnswersInsertVendorRecord", pplusConn, trans);

            oCommand.Parameters.AddWithValue("@VendorID", oDCBA.DealerVendorID);
            oCommand.Parameters.AddWithValue("@AllowCallBack", oDCBA.AllowFENMEROCallBack);
            oCommand.Parameters.AddWithValue("@Date", oDCBA.AllowFENMEROCallBackLastDate);
            oCommand.Parameters.AddWithValue("@NumYes", oDCBA.NumYesClicks);
            oCommand.Parameters.AddWithValue("@NumNo", oDCBA.NumNoClicks);
            oCommand.CommandType = CommandType.StoredProcedure;
            oCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Writes all five fields of an existing answer back through a stored procedure, using the
        /// caller's connection and transaction.
        /// </summary>
        private void DealerCallBackUpdateVendorRecord(DealerCallBackAnswer oDCBA, SqlConnection conn, SqlTransaction trans)
        {
            SqlCommand oCommand = new SqlCommand("DealerCallBackAnswersUpdateVendorRecord", conn, trans);

            oCommand.Parameters.AddWithValue("@VendorID", oDCBA.DealerVendorID);
            oCommand.Parameters.AddWithValue("@AllowCallBack", oDCBA.AllowFENMEROCallBack);
            oCommand.Parameters.AddWithValue("@Date", oDCBA.AllowFENMEROCallBackLastDate);
            oCommand.Parameters.AddWithValue("@NumYes", oDCBA.NumYesClicks);
            oCommand.Parameters.AddWithValue("@NumNo", oDCBA.NumNoClicks);
            oCommand.CommandType = CommandType.StoredProcedure;
            oCommand.ExecuteNonQuery();
        }

		/// <summary>
		/// this saves the users response between questions
		/// update or create a record
		/// </summary>
		/// <param name="DealerVendorID"></param>
		/// <param name="Response"></param>
        public override void DealerCallBackSaveResponse(int DealerVendorID, bool Response)
		{
            // Records the dealer's answer. An existing record gets the new answer, the current
            // time, and one more yes or no click. Otherwise a new record is inserted with that
            // answer and a count of 1 for the matching counter.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                DealerCallBackAnswer oDCBA;
                if (DealerCallBackHasVendorRecord(DealerVendorID, conn, out oDCBA, trans))
                {
                    //if we have record then do an update
                    oDCBA.AllowFENMEROCallBack = Response;
                    // Resetting the date restarts the interval that DealerCallBackNeedsQuestion
                    // measures before asking again.
                    oDCBA.AllowFENMEROCallBackLastDate = System.DateTime.Now;
                    if (Response) oDCBA.NumYesClicks++; else oDCBA.NumNoClicks++;
                    DealerCallBackUpdateVendorRecord(oDCBA, conn, trans);
                }
                else
                {
                    oDCBA = new DealerCallBackAnswer();
                    //if we don't have a record then do an insert
                    oDCBA.DealerVendorID = DealerVendorID;
                    oDCBA.AllowFENMEROCallBack = Response;
                    oDCBA.AllowFENMEROCallBackLastDate = System.DateTime.Now;

                    if (Response) oDCBA.NumYesClicks = 1; else oDCBA.NumNoClicks = 1;
                    DealerCallBackInsertVendorRecord(oDCBA, conn, trans);
                }
            });
        }
		#endregion

	}
}
