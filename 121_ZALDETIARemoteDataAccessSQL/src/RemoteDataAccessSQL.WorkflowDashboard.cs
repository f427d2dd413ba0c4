/*
 * Builds and runs the SQL behind a quote workflow dashboard. It returns four things: per-quote
 * workflow summaries, a paged list of ordinary workflow tasks, the custom-process tasks tied to
 * special-order line items, and the custom-process workflow tasks in link order. Each method does
 * all its work inside m_oRetry.ExecuteWithRetry, which supplies the SqlConnection used by its
 * command and by helper calls such as GetStepsForQuote, GetWorkflowTasksForWorkflow and
 * GetLinksForWorkflow. The first two methods ask GetLicensedClientsForUser for Quoting-licensed
 * clients and limit non-manufacturer users to those clients. They then sort and page the rows in
 * memory. Enum and ID values are written into the SQL text, and only the task type is bound as a
 * parameter.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{

		/// <summary>
		/// Returns one page of open quote workflows (QuoteWFInfos.Completed = 0) whose quote status
		/// is not Deleted. An overdue-task count and the next due date are computed per quote in
		/// SQL. The list is sorted by eOption, sliced from iStartIndex for iPageLength items, and
		/// given step details. If the user is not a manufacturer and has no licensed clients, no
		/// query runs and an empty list is returned.
		/// </summary>
		public override QuoteWFInfoList GetQuoteWFInfosForUser(Guid userID, Boolean manufacturer, int iStartIndex, int iPageLength, QuoteWFInfoSortOptions eOption)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				String sSqlCommand = "";
				// Created inside the lambda, so each execution of the lambda starts from an empty
				// list.
				QuoteWFInfoList lReturn = new QuoteWFInfoList();

				// This call is not given the retry connection. The client IDs it returns become
				// the ClientID OR-filter below.
				NameGUIDList lClients = GetLicensedClientsForUser(userID, manufacturer, LicensedModules.Quoting.ToString());
				// Only do this if there are any clients that the user has for clients OR they are a manufacturer user
				if (lClients.Count > 0 || manufacturer == true)
				{
					sSqlCommand = "SELECT QuoteWFInfos.*, Quotes.QuoteNumber, Quotes.WorkflowQueueStatus, Quotes.WorkflowQueueLastChangedDate, Quotes.ClientID, Quotes.ConstructionType, Quotes.ConstructionSubType, Clients.ClientName, ";
					// Counts only this quote's tasks whose status is Overdue; a NULL Deleted flag
					// is treated the same as 0 (not deleted).
					sSqlCommand += "OverdueTaskCount = (SELECT COUNT(1) FROM QuoteWFTasks WHERE QuoteWFTasks.QuoteID = QuoteWFInfos.QuoteID ";
					sSqlCommand += "AND QuoteWFTasks.Status = '" + (int)QuoteTaskStatuses.Overdue + "' AND (QuoteWFTasks.Deleted = '" + 0 + "' OR QuoteWFTasks.Deleted IS NULL)), ";
					// NextDueDay is the smallest last-due day offset among non-deleted Available
					// or Overdue tasks, computed as StartDay + Length + BufferDays - 1. For
					// example, StartDay 3, Length 2 and BufferDays 1 give 5. When no task
					// qualifies, MIN yields NULL, which is checked before use below.
					sSqlCommand += "NextDueDay = (SELECT MIN(QuoteWFTasks.StartDay + QuoteWFTasks.Length + QuoteWFTasks.BufferDays - 1) FROM QuoteWFTasks WHERE QuoteWFTasks.QuoteID = QuoteWFInfos.QuoteID ";
					sSqlCommand += "AND (QuoteWFTasks.Status = '" + (int)QuoteTaskStatuses.Overdue + "' OR QuoteWFTasks.Status = '" + (int)QuoteTaskStatuses.Available + "') ";
					sSqlCommand += "AND (QuoteWFTasks.Deleted = '" + 0 + "' OR QuoteWFTasks.Deleted IS NULL)) ";
					sSqlCommand += "FROM QuoteWFInfos ";
					sSqlCommand += "JOIN Quotes ON QuoteWFInfos.QuoteID = Quotes.QuoteID ";
					sSqlCommand += "JOIN Clients ON Clients.ClientID = Quotes.ClientID ";
					sSqlCommand += "WHERE QuoteWFInfos.Completed = '" + 0 + "' ";
					sSqlCommand += "AND Quotes.Status <> '" + Convert.ToInt32(Quotation.QuoteStatus.Deleted) + "'";
					if (manufacturer == false)
					{
						// With two clients the text grows to "AND (Quotes.ClientID = 'a' OR
						// Quotes.ClientID = 'b' OR ". Removing from the last "OR" then leaves a
						// clean list before ")". GUID text holds only hex digits and hyphens, so
						// an uppercase "OR" can never come from a client ID. This branch runs only
						// when lClients is non-empty, because of the outer check.
						sSqlCommand += "AND (";
						foreach (NameGUID xClient in lClients)
						{
							sSqlCommand += "Quotes.ClientID = '" + xClient.ID + "' OR ";
						}
						 // Remove the last or
						sSqlCommand = sSqlCommand.Remove(sSqlCommand.LastIndexOf("OR"));
						sSqlCommand += ")";
					}

					using (SqlCommand cmd = new SqlCommand(sSqlCommand, conn))
					{
						cmd.CommandType = CommandType.Text;
					   cmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
						// The reader is disposed before GetStepsForQuote runs below on the same
						// connection. This ordering matters because a SqlConnection normally
						// allows only one open reader at a time.
						using (SqlDataReader reader = cmd.ExecuteReader())
						{
							while (reader.Read())
							{
								QuoteWFInfo item = new QuoteWFInfo();
								// QuoteID, QuoteNumber and ClientID are cast with no NULL check,
								// so every row is expected to carry them.
								item.QuoteID = (Guid)reader["QuoteID"];
								item.QuoteNumber = (String)reader["QuoteNumber"];
								item.Client = (Guid)reader["ClientID"];
								item.ClientName = reader.IsDBNull(reader.GetOrdinal("ClientName")) ? String.Empty : (String)reader["ClientName"];
								// A NULL UserContext maps to UserContexts.Default; any other
								// stored integer is converted straight to the enum.
								item.UserContext = reader.IsDBNull(reader.GetOrdinal("UserContext")) ? UserContexts.Default : (UserContexts)Convert.ToInt32(reader["UserContext"]);
								// Segment and OrderType come from the quote's ConstructionType and
								// ConstructionSubType columns, with 0 standing in for NULL.
								item.Segment = reader.IsDBNull(reader.GetOrdinal("ConstructionType")) ? 0 : Convert.ToInt32(reader["ConstructionType"]);
								item.OrderType = reader.IsDBNull(reader.GetOrdinal("ConstructionSubType")) ? 0 : Convert.ToInt32(reader["ConstructionSubType"]);
								// A quote with no queue status is reported at step 0, and one with
								// no change date gets DateTime.MinValue.
								if (reader["WorkflowQueueStatus"] == System.DBNull.Value)
								{
									item.CurrentStepID = 0;
								}
								else
								{
									item.CurrentStepID = Convert.ToInt32(reader["WorkflowQueueStatus"]);
								}
								if (reader["WorkflowQueueLastChangedDate"] == System.DBNull.Value)
								{
									item.LastUpdated = DateTime.MinValue;
								}
								else
								{
									item.LastUpdated = (DateTime)reader["WorkflowQueueLastChangedDate"];
								}
								item.WorkflowID = (int)reader["WorkflowID"];
								// When StartDate is NULL the property keeps whatever default
								// QuoteWFInfo gives it.
								if (reader["StartDate"] != System.DBNull.Value)
								{
									item.StartDate = (DateTime)reader["StartDate"];
								}
								item.TotalDays = (int)reader["TotalDays"];
								// The overdue task count is gathered from the DB.
								item.OverdueTaskCount = (int)reader["OverDueTaskCount"];
								// The day offset is added to StartDate, so a StartDate plus a
								// NextDueDay of 5 gives a NextDueDate five days later. No due date
								// is set when no open task exists.
								if (reader["NextDueDay"] != System.DBNull.Value)
								{
									item.NextDueDate = item.StartDate.AddDays((int)reader["NextDueDay"]);
								}
								// A NULL OriginalUser becomes Guid.Empty rather than leaving the
								// field unset.
								if (reader["OriginalUser"] == System.DBNull.Value)
								{
									item.OriginalUser = Guid.Empty;
								}
								else
								{
									item.OriginalUser = (Guid)reader["OriginalUser"];
								}
								lReturn.Add(item);
							}
						}
					}
					// Sorting happens before slicing so that the requested page follows the chosen
					// order over the full result.
					lReturn.Sort(eOption);
					int iQuoteCount = lReturn.Count;
					// For example, 45 rows with start 20 and length 20 keep rows 20 to 39.
					// TotalQuoteCount still reports 45 so callers can size their paging.
					lReturn = lReturn.GetRange(iStartIndex, iPageLength);
					lReturn.TotalQuoteCount = iQuoteCount;
					// Steps are loaded only for the quotes on the returned page, with one
					// GetStepsForQuote call per quote on the same connection.
					foreach (QuoteWFInfo xQuoteWFInfo in lReturn)
					{
						xQuoteWFInfo.Steps = GetStepsForQuote(xQuoteWFInfo.QuoteID, conn);
					}
				}
				return lReturn;
			});
		}

		/// <summary>
		/// Returns one page of non-deleted tasks, excluding custom-process tasks, on quotes that
		/// are not Deleted. Results are limited to licensed clients for non-manufacturers, to group
		/// 0 plus groupIDs, and to Available or Overdue status, optionally widened by bShowInactive
		/// and bShowFinished. Sorting and paging run outside the client check, so an unlicensed
		/// user still gets an empty list with TotalTaskCount 0.
		/// </summary>
		public override QuoteTaskList GetQuoteTasksForUser(Guid userID, Boolean manufacturer, List<int> groupIDs, Boolean bShowInactive, Boolean bShowFinished, int iStartIndex, int iPageLength, QuoteTaskSortOptions eOption)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				String sSqlCommand = "";
				QuoteTaskList lReturn = new QuoteTaskList();

				NameGUIDList lClients = GetLicensedClientsForUser(userID, manufacturer, LicensedModules.Quoting.ToString());
				// Only do this if there are any clients that the user has for clients OR they are a manufacturer user
				if (lClients.Count > 0 || manufacturer == true)
				{
					// Both QuoteWFTasks.* and Tasks.* are selected. Where a column name appears in
					// both, such as TaskID, reading by name returns the first match.
					sSqlCommand = "SELECT QuoteWFTasks.*, Tasks.*, Quotes.QuoteNumber, Clients.ClientName, Quotes.QuoteName, Quotes.ProjectName ";
					sSqlCommand += " FROM QuoteWFTasks JOIN Quotes ON QuoteWFTasks.QuoteID = Quotes.QuoteID ";
					sSqlCommand += "JOIN Tasks ON QuoteWFTasks.TaskID = Tasks.TaskID ";
					sSqlCommand += " INNER JOIN Clients ON Clients.ClientID = Quotes.ClientID ";
					sSqlCommand += "WHERE (QuoteWFTasks.Deleted = '" + 0 + "' OR QuoteWFTasks.Deleted IS NULL) ";
					sSqlCommand += "AND Quotes.Status <> '" + Convert.ToInt32(Quotation.QuoteStatus.Deleted) + "'";
					// @TaskType is bound below to TaskTypes.CustomProcess. This query therefore
					// leaves out the tasks that GetCustomProcessQuoteTasksForUser returns.
					sSqlCommand += "AND Tasks.Type <> @TaskType ";
					// Only do this part if the user is not a manufacturer
					if (manufacturer == false)
					{
						sSqlCommand += "AND (";
						foreach (NameGUID xClient in lClients)
						{
							sSqlCommand += "Quotes.ClientID = '" + xClient.ID + "' OR ";
						}
						// Remove the last or
						sSqlCommand = sSqlCommand.Remove(sSqlCommand.LastIndexOf("OR"));
						sSqlCommand += ") ";
					}
					// Group 0 is always included, so an empty groupIDs list gives
					// "(QuoteWFTasks.WorkflowGroupID = '0' )" once the trailing OR is trimmed.
					// With groupIDs [4], the clause also matches '4'.
					sSqlCommand += "AND (QuoteWFTasks.WorkflowGroupID = '" + 0 + "' OR ";
					foreach (int GroupID in groupIDs)
					{
						sSqlCommand += "QuoteWFTasks.WorkflowGroupID = '" + GroupID + "' OR ";
					}
					// Remove the last or
					sSqlCommand = sSqlCommand.Remove(sSqlCommand.LastIndexOf("OR"));
					sSqlCommand += ") AND (";
					// Tasks that must always be included
					sSqlCommand += "QuoteWFTasks.Status = '" + (int)QuoteTaskStatuses.Available + "' OR ";
					sSqlCommand += "QuoteWFTasks.Status = '" + (int)QuoteTaskStatuses.Overdue + "' OR ";
					if (bShowInactive == true)
					{
						sSqlCommand += "QuoteWFTasks.Status = '" + (int)QuoteTaskStatuses.Inactive + "' OR ";
					}
					if (bShowFinished == true)
					{
						sSqlCommand += "QuoteWFTasks.Status = '" + (int)QuoteTaskStatuses.Completed + "' OR ";
						sSqlCommand += "QuoteWFTasks.Status = '" + (int)QuoteTaskStatuses.CompletedLate + "' OR ";
					}
					// Remove the last or
					sSqlCommand = sSqlCommand.Remove(sSqlCommand.LastIndexOf("OR"));
					sSqlCommand += ") ";
					using (SqlCommand cmd = new SqlCommand(sSqlCommand, conn))
					{
						cmd.Parameters.AddWithValue("@TaskType", TaskTypes.CustomProcess);
						cmd.CommandType = CommandType.Text;
						cmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
						using (SqlDataReader reader = cmd.ExecuteReader())
						{
							while (reader.Read())
							{
								QuoteTask item = new QuoteTask();
								// Instance holds the ID column of the row, which is separate from
								// TaskID.
								item.Instance = (int)reader["ID"];
								item.TaskID = (int)reader["TaskID"];
								item.Name = (String)reader["Name"];
								item.Type = (TaskTypes)Convert.ToInt32(reader["Type"]);
								if (reader["Description"] == System.DBNull.Value)
								{
									item.Description = "";
								}
								else
								{
									item.Description = (String)reader["Description"];
								}
								if (reader["Message"] == System.DBNull.Value)
								{
									item.Message = "";
								}
								else
								{
									item.Message = (String)reader["Message"];
								}
								item.QuoteID = (Guid)reader["QuoteID"];
								item.GroupID = (int)reader["WorkflowGroupID"];
								item.Step = (int)reader["WorkflowStep"];
								item.StartDay = (int)reader["StartDay"];
								item.Length = (int)reader["Length"];
								item.BufferDays = (int)reader["BufferDays"];
								item.Row = (int)reader["Row"];
								// StartDate and CompletedDate use DateTime.MinValue for NULL, so
								// callers can test for that value instead of null.
								if (reader["StartDate"] != System.DBNull.Value)
								{
									item.StartDate = (DateTime)reader["StartDate"];
								}
								else
								{
									item.StartDate = DateTime.MinValue;
								}
								if (reader["CompletedDate"] != System.DBNull.Value)
								{
									item.CompletedDate = (DateTime)reader["CompletedDate"];
								}
								else
								{
									item.CompletedDate = DateTime.MinValue;
								}
								// Notes, Required, PercentComplete, IsAdHoc, Priority, QuoteNumber
								// and UnavailableDays are cast without NULL checks.
								item.Notes = (String)reader["Notes"];
								item.Required = (bool)reader["Required"];
								item.Status = (QuoteTaskStatuses)Convert.ToInt32(reader["Status"]);
								item.PercentComplete = (int)reader["PercentComplete"];
								item.IsAdHoc = (bool)reader["IsAdHoc"];
								// A NULL IsSilentProcess counts as false. The && short-circuit
								// keeps DBNull from ever reaching the bool cast.
								item.IsSilentProcess = reader["IsSilentProcess"] != System.DBNull.Value && (bool)reader["IsSilentProcess"];
								item.Priority = (QuoteTaskPriorities)Convert.ToInt32(reader["Priority"]);
								item.QuoteNumber = (String)reader["QuoteNumber"];
								item.UnavailableDays = (int)reader["UnavailableDays"];
								if (reader["LineItemID"] == System.DBNull.Value)
								{
									item.LineItemID = Guid.Empty;
								}
								else
								{
									item.LineItemID = (Guid)reader["LineItemID"];
								}
								// EmailGroup, ClientName, QuoteName and ProjectName keep the
								// QuoteTask defaults when their column is NULL.
								if (reader["EmailGroup"] != System.DBNull.Value)
								{
									item.EmailGroup = (bool)reader["EmailGroup"];
								}
								if (reader["ClientName"] != System.DBNull.Value)
								{
									item.ClientName = Convert.ToString(reader["ClientName"]);
								}

								if (reader["QuoteName"] != System.DBNull.Value)
								{
									item.QuoteName = Convert.ToString(reader["QuoteName"]);
								}

								if (reader["ProjectName"] != System.DBNull.Value)
								{
									item.ProjectName = Convert.ToString(reader["ProjectName"]);
								}

								lReturn.Add(item);
							}
						}
					}
				}

				lReturn.Sort(eOption);
				int iTaskCount = lReturn.Count;
				// The slice is converted back to QuoteTaskList so that TotalTaskCount can be set
				// on it. That count is the total before paging, not the page size.
				lReturn = lReturn.GetRange(iStartIndex, iPageLength) as QuoteTaskList;

				lReturn.TotalTaskCount = iTaskCount;

				return lReturn;
			});
		}

		/// <summary>
		/// Returns every non-deleted Available or Overdue custom-process task that belongs to a
		/// special-order line item. The results are limited to group 0 plus groupIDs, and
		/// optionally filtered by brand and sales territory. SQL orders them by quote number, then
		/// master line number, then line number, and there is no in-memory sorting or paging.
		/// </summary>
		public override QuoteTaskList GetCustomProcessQuoteTasksForUser(Guid userID, Boolean manufacturer, List<int> groupIDs, List<int> brandIDs, List<int> salesTerritories)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				StringBuilder SqlCommand = new StringBuilder();
				QuoteTaskList lReturn = new QuoteTaskList();

				// Integers are appended without quotes here. AppendLine supplies the newline that
				// separates clauses, so those lines need no trailing space.
				SqlCommand.Append("SELECT QuoteWFTasks.*, Tasks.*, LISOU.SpecialOrderChangesDocumentComp, Brands.DisplayName, C.ClientName, ST.Name as Territory");
				SqlCommand.Append(", Quotes.QuoteNumber,Quotes.EngineeringDate, Quotes.FirstSentToEngineeringDate, Quotes.QuoteName, Quotes.ProjectName ");
				SqlCommand.AppendLine("FROM QuoteWFTasks ");
				SqlCommand.AppendLine("INNER JOIN Quotes ON QuoteWFTasks.QuoteID = Quotes.QuoteID ");
				SqlCommand.AppendLine("INNER JOIN Tasks ON QuoteWFTasks.TaskID = Tasks.TaskID ");
				// The INNER JOINs to LineItems, LineItemMaster and LineItemsSpecialOrderUnit drop
				// any task without a matching line item and special-order unit row. Brands and
				// SalesTerritories are LEFT JOINs, so a missing brand or territory shows up as
				// NULL and is mapped to an empty string below.
				SqlCommand.AppendLine("INNER JOIN LineItems LI ON QuoteWFTasks.LineItemID = LI.LineItemID ");
				SqlCommand.AppendLine("INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID ");
				SqlCommand.AppendLine("LEFT JOIN Brands ON Brands.BrandID = LIM.BrandID");
				SqlCommand.AppendLine("INNER JOIN LineItemsSpecialOrderUnit LISOU ON LISOU.LineItemID=LI.LineItemID");
				SqlCommand.AppendLine("INNER JOIN Clients C ON C.ClientID = Quotes.ClientID ");
				SqlCommand.AppendLine("LEFT JOIN SalesTerritories ST ON C.SalesTerritoryID = ST.ID");

				// Don't get deleted...
				SqlCommand.AppendLine("WHERE (QuoteWFTasks.Deleted = 0 OR QuoteWFTasks.Deleted IS NULL) ");
				SqlCommand.AppendLine("AND Quotes.Status <> " + Convert.ToInt32(Quotation.QuoteStatus.Deleted));

				// only get workflow type tasks
				SqlCommand.AppendLine("AND Tasks.Type = @TaskType ");

				// Tasks that must always be included
				SqlCommand.Append("AND (QuoteWFTasks.Status = " + Convert.ToInt32(QuoteTaskStatuses.Available));
				SqlCommand.AppendLine(" OR QuoteWFTasks.Status = " + Convert.ToInt32(QuoteTaskStatuses.Overdue) + ")");

				// Group 0 always matches; each entry of groupIDs adds one more OR alternative.
				SqlCommand.Append("AND (QuoteWFTasks.WorkflowGroupID = 0");

				// if tasks are only for particular groups, apply the group filter
				foreach (int GroupID in groupIDs)
				{
					SqlCommand.Append(" OR QuoteWFTasks.WorkflowGroupID = " + GroupID);
				}
				SqlCommand.AppendLine(") ");

				// With an empty brandIDs there is no brand filter. Otherwise rows with brand 0 or
				// NULL always pass. For example, [0, 7, 9] gives "AND (LIM.BrandID = 0 OR
				// LIM.BrandID IS NULL  OR LIM.BrandID IN (7, 9)) ".
				if (brandIDs.Count > 0)
				{
					SqlCommand.Append("AND (LIM.BrandID = 0 OR LIM.BrandID IS NULL ");

					// The list is copied so that the Remove below does not change the caller's
					// brandIDs. List.Remove drops only the first 0, so a second 0 would still
					// reach the IN list.
					List<int> lBrandIDs = new List<int>(brandIDs);

					if (lBrandIDs.Contains(0))
					{
						// This removes 0 from a local copy of the list, because brand 0 is already
						// covered by the first condition. If 0 was the only entry, no IN list is
						// added.
						lBrandIDs.Remove(0);
					}

					if (lBrandIDs.Count > 0)
					{
						SqlCommand.Append(" OR LIM.BrandID IN (");

						for (int i = 0; i < lBrandIDs.Count; i++)
						{
							if (i > 0)
							{
								SqlCommand.Append(", ");
							}

							SqlCommand.Append(lBrandIDs[i]);
						}

						SqlCommand.Append(")");
					}

					SqlCommand.AppendLine(") ");
				}

				// Unlike brands, territories have no 0 or NULL fallback. A non-empty list such as
				// [2, 5] gives "AND C.SalesTerritoryID IN (2, 5) " and drops clients with no
				// territory, while an empty list applies no territory filter at all.
				if (salesTerritories.Count > 0)
				{
					SqlCommand.Append("AND C.SalesTerritoryID IN (");
					for (int i = 0; i < salesTerritories.Count; i++)
					{
						if (i > 0)
						{
							SqlCommand.Append(", ");
						}

						SqlCommand.Append(salesTerritories[i]);
					}

					SqlCommand.AppendLine(") ");
				}

				SqlCommand.AppendLine("ORDER BY Quotes.QuoteNumber, LIM.LineNumber, LI.LineNumber ");

				using (SqlCommand cmd = new SqlCommand(SqlCommand.ToString(), conn))
				{
					// Here the same parameter selects only custom-process tasks, the reverse of
					// the exclusion in GetQuoteTasksForUser.
					cmd.Parameters.AddWithValue("@TaskType", TaskTypes.CustomProcess);
					cmd.CommandType = CommandType.Text;
					cmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;

					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						while (reader.Read())
						{
							QuoteTask item = new QuoteTask();
							item.Instance = (int)reader["ID"];
							item.TaskID = (int)reader["TaskID"];
							item.Name = (String)reader["Name"];
							item.Type = (TaskTypes)Convert.ToInt32(reader["Type"]);

							if (reader["Description"] == System.DBNull.Value)
							{
								item.Description = "";
							}
							else
							{
								item.Description = (String)reader["Description"];
							}

							if (reader["Message"] == System.DBNull.Value)
							{
								item.Message = "";
							}
							else
							{
								item.Message = (String)reader["Message"];
							}

							item.QuoteID = (Guid)reader["QuoteID"];
							item.GroupID = (int)reader["WorkflowGroupID"];
							item.Step = (int)reader["WorkflowStep"];
							item.StartDay = (int)reader["StartDay"];
							item.Length = (int)reader["Length"];
							item.BufferDays = (int)reader["BufferDays"];
							item.Row = (int)reader["Row"];

							if (reader["StartDate"] != System.DBNull.Value)
							{
								item.StartDate = (DateTime)reader["StartDate"];
							}
							else
							{
								item.StartDate = DateTime.MinValue;
							}

							if (reader["CompletedDate"] != System.DBNull.Value)
							{
								item.CompletedDate = (DateTime)reader["CompletedDate"];
							}
							else
							{
								item.CompletedDate = DateTime.MinValue;
							}

							item.Notes = (String)reader["Notes"];
							item.Required = (bool)reader["Required"];
							item.Status = (QuoteTaskStatuses)Convert.ToInt32(reader["Status"]);
							item.PercentComplete = (int)reader["PercentComplete"];
							item.IsAdHoc = (bool)reader["IsAdHoc"];
							item.IsSilentProcess = reader["IsSilentProcess"] != System.DBNull.Value && (bool)reader["IsSilentProcess"];
							item.Priority = (QuoteTaskPriorities)Convert.ToInt32(reader["Priority"]);
							item.QuoteNumber = (String)reader["QuoteNumber"];
							item.UnavailableDays = (int)reader["UnavailableDays"];

							if (reader["LineItemID"] == System.DBNull.Value)
							{
								item.LineItemID = Guid.Empty;
							}
							else
							{
								item.LineItemID = (Guid)reader["LineItemID"];
							}

							if (reader["EmailGroup"] != System.DBNull.Value)
							{
								item.EmailGroup = (bool)reader["EmailGroup"];
							}

							// ClientName is cast directly here, whereas GetQuoteTasksForUser
							// checks it for NULL.
							item.ClientName = (String)reader["ClientName"];

							if (reader["DisplayName"] == System.DBNull.Value)
							{
								item.Brand = String.Empty;
							}
							else
							{
								item.Brand = (String)reader["DisplayName"];
							}

							if (reader["Territory"] == System.DBNull.Value)
							{
								item.Territory = String.Empty;
							}
							else
							{
								item.Territory = (String)reader["Territory"];
							}

							// SubmissionDate contains the date to display in the Days Late column. 
							// The priority list displays the days late by subtracting the SubmissionDate from current date.
							// By default SubmissionDate has been set to the EngineeringDate of the quote.
							// But in the event that a line item is waiting to be processed and the quote has 
							// additional line items pass through the engineering step then the Days Late column  
							// should display the number of days since the waiting line item got submitted to engineering even 
							// though the other line items were submitted later.
							if (reader["EngineeringDate"] != System.DBNull.Value)
							{
								// Each date is left unset when its column is NULL.
								// OriginalSubmissionDate comes from FirstSentToEngineeringDate.
								item.SubmissionDate = (DateTime)reader["EngineeringDate"];
							}

							if (reader["FirstSentToEngineeringDate"] != System.DBNull.Value)
							{
								item.OriginalSubmissionDate = (DateTime)reader["FirstSentToEngineeringDate"];
							}					 

							if (reader["SpecialOrderChangesDocumentComp"] != System.DBNull.Value)
							{
								// The stored bytes are compressed, and Zip.UnZipData unpacks them
								// into Comments. A NULL column leaves Comments at its default.
								item.Comments = Zip.UnZipData((Byte[])reader["SpecialOrderChangesDocumentComp"]);
							}

							if (reader["QuoteName"] != System.DBNull.Value)
							{
								item.QuoteName = Convert.ToString(reader["QuoteName"]);
							}

							if (reader["ProjectName"] != System.DBNull.Value)
							{
								item.ProjectName = Convert.ToString(reader["ProjectName"]);
							}

							lReturn.Add(item);
						}
					}
				}

				return lReturn;
			});
		}

		/// <summary>
		/// Returns the custom-process workflow tasks for group 0 plus groupIDs, ordered along a
		/// workflow's link chain. It reads the matching tasks into lTemp, loads all tasks and links
		/// of one workflow, and wires up their parent and child lists. It then walks from a
		/// parentless task through first children, emitting each step whose task ID is also in
		/// lTemp.
		/// </summary>
		public override WorkflowTaskList GetCustomProcessTasksForUser(Guid userID, Boolean manufacturer, List<int> groupIDs)
		{
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				String sSqlCommand = "";

				// This is overwritten for each row read, so it ends as the WorkflowID of the last
				// row. Only that workflow's chain is walked, and with no rows the workflow with ID
				// 0 is loaded.
				int iWorkflowID = 0;

				WorkflowTaskList lTemp = new WorkflowTaskList();
				WorkflowTaskList lReturn = new WorkflowTaskList();

				sSqlCommand = "SELECT WorkflowTasks.*, Tasks.* FROM WorkflowTasks ";
				sSqlCommand += "JOIN Tasks ON Tasks.TaskID = WorkflowTasks.TaskID ";
				sSqlCommand += "WHERE Tasks.Type = @TaskType ";
				sSqlCommand += "AND (WorkflowTasks.WorkflowGroupID = '" + 0 + "' ";
				foreach (int GroupID in groupIDs)
				{
					sSqlCommand += "OR WorkflowTasks.WorkflowGroupID = '" + GroupID + "' ";
				}
				sSqlCommand += ") ";
				using (SqlCommand cmd = new SqlCommand(sSqlCommand, conn))
				{
					cmd.Parameters.AddWithValue("@TaskType", TaskTypes.CustomProcess);
					cmd.CommandType = CommandType.Text;
					cmd.CommandTimeout = RemoteDataAccessSQL.CommandTimeOut;
					using (SqlDataReader reader = cmd.ExecuteReader())
					{
						while (reader.Read())
						{
							WorkflowTask item = new WorkflowTask();
							item.TaskID = (int)reader["TaskID"];
							item.WorkflowID = (int)reader["WorkflowID"];
							item.Name = (String)reader["Name"];
							item.Type = (TaskTypes)Convert.ToInt32(reader["Type"]);
							if (reader["Description"] == System.DBNull.Value)
							{
								item.Description = "";
							}
							else
							{
								item.Description = (String)reader["Description"];
							}
							if (reader["Message"] == System.DBNull.Value)
							{
								item.Message = "";
							}
							else
							{
								item.Message = (String)reader["Message"];
							}
							item.GroupID = (int)reader["WorkflowGroupID"];
							item.Step = (int)reader["WorkflowStep"];
							item.StartDay = (int)reader["StartDay"];
							item.Length = (int)reader["Length"];
							item.BufferDays = (int)reader["BufferDays"];
							item.Row = (int)reader["Row"];
							item.Notes = (String)reader["Notes"];
							item.Required = (bool)reader["Required"];
							if (reader["EmailGroup"] != System.DBNull.Value)
							{
								item.EmailGroup = (bool)reader["EmailGroup"];
							}
							lTemp.Add(item);
							iWorkflowID = item.WorkflowID;
						}
					}
				}
				// These helper queries run after the reader is disposed and reuse the same
				// connection.
				WorkflowTaskList lAllTasks = GetWorkflowTasksForWorkflow(iWorkflowID, conn);
				foreach (WorkflowLink CurrentLink in GetLinksForWorkflow(iWorkflowID, conn))
				{
					// A link is applied only when both ends resolve in lAllTasks, where null from
					// the indexer means the task was not found. The link is recorded in both
					// directions so that roots and next steps can be found.
					if (lAllTasks[CurrentLink.ParentID] != null && lAllTasks[CurrentLink.ChildID] != null)
					{
						lAllTasks[CurrentLink.ParentID].ChildTasks.Add(CurrentLink.ChildID);
						lAllTasks[CurrentLink.ChildID].ParentTasks.Add(CurrentLink.ParentID);
					}
				}
				WorkflowTask StartTask = null;
				WorkflowTask ReturnTask = null;
				// The start is the first task in lAllTasks order with no parents. If every task
				// has a parent, StartTask stays null and an empty list is returned.
				foreach (WorkflowTask TempTask in lAllTasks)
				{
					if (TempTask.ParentTasks.Count == 0)
					{
						StartTask = TempTask;
						break;
					}
				}
				// The walk follows only ChildTasks[0] and ends at a task with no children. For
				// links A→B, B→C and A→D, it visits A, B and C but never D. Only the visited tasks
				// that are also in lTemp are added to lReturn.
				while (StartTask != null)
				{
					ReturnTask = lTemp[StartTask.TaskID];
					if (ReturnTask != null)
					{
						lReturn.Add(ReturnTask);
					}
					if (StartTask.ChildTasks.Count > 0)
					{
						StartTask = lAllTasks[StartTask.ChildTasks[0]];
					}
					else
					{
						StartTask = null;
					}
				}
				return lReturn;
			});
		}
	}
}
