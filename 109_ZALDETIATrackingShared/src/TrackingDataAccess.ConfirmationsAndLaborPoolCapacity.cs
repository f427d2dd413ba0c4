/*
 * Data-access routines for confirming work orders, moving their start and completion dates,
 * setting manufacturing status, and checking whether labor pools go over capacity. Most methods
 * that take a list of work order IDs first insert them into the SessionValues table under a fresh
 * GUID, then call a stored procedure or query with that GUID as @SessionID. Several methods come
 * in pairs: one opens its own connection from GetFENMEROConn and disposes it, and the other runs
 * on a connection the caller supplies. The capacity check gets the schedule IDs and a date window
 * for the work orders, builds a daily report per labor pool with added capacity and percentage
 * columns, and returns true at the first day above 100 percent. Many methods catch exceptions,
 * show them in an ErrorHandler dialog, and then return their default or partly filled result.
 */
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.Errorhandler;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

namespace ZALDETIA.TrackingShared
{
	public partial class TrackingDataAccess
	{
		/// <summary>
		/// Reads the database server's clock through the GetServerTime procedure, reading column 0
		/// of each row so the last row read wins. If there are no rows or the call fails, it
		/// returns default(DateTime), the DateTime.MinValue date.
		/// </summary>
		public DateTime GetServerTime()
		{
			// Locks on this instance, so only one thread at a time runs this body on the same
			// TrackingDataAccess object.
			lock (this)
			{
				SqlConnection oConnection = null;
				SqlCommand oCommand;
				SqlDataReader oDataReader = null;
				DateTime dtReturn = new DateTime();

				try
				{
					oConnection = GetFENMEROConn();
					oCommand = new SqlCommand("GetServerTime", oConnection);
					oCommand.CommandType = CommandType.StoredProcedure;
					SetCommandTimeOut(ref oCommand);

					oDataReader = oCommand.ExecuteReader();
					while (oDataReader.Read())
					{
						dtReturn = oDataReader.GetDateTime(0);
					}
				}
				catch (Exception exp)
				{
					ErrorHandler oError = new ErrorHandler(exp);
					oError.ShowDialog();
					oError.Dispose();
				}
				finally
				{
					if (oDataReader != null)
					{
						oDataReader.Close();
						oDataReader.Dispose();
					}

					if (oConnection != null)
					{
						oConnection.Close();
						oConnection.Dispose();
					}
				}
				return dtReturn;
			}
		}

		/// <summary>
		/// Writes one history entry per work order, then sets or clears the confirmation flag for
		/// all of them in one call on the caller's connection. The history calls and the status
		/// update run before the flag update, and the status update opens its own connection.
		/// </summary>
		public void ConfirmWorkOrder(List<WorkOrder> ConfirmationInfo, bool Confirming, SqlConnection Connection)
		{

			foreach (WorkOrder wo in ConfirmationInfo)
			{
				// When cancelling, only the "Confirmation Cancelled" history entry is written
				// here, and the flag is cleared by the call after the loop.
				if (Confirming)
				{
					string history = string.Empty;
					string shipment = null;
					if (!string.IsNullOrEmpty(wo.ShipmentNumber))
						shipment = wo.ShipmentNumber;

					// An unscheduled work order is moved to ScheduledStatus.Planned as it is
					// confirmed. Its history text reads "Status = Scheduled" rather than the enum
					// name.
					if (wo.Status == ScheduledStatus.NotScheduled)
					{
						// Passing null as the connection makes UpdateWorkOrderManufacturingStatus
						// open and close its own connection.
						UpdateWorkOrderManufacturingStatus(null, wo.WorkOrderID, wo.LineItemID, ScheduledStatus.Planned);
						history = "Work Order Confirmed, Status = Scheduled";
						if(!string.IsNullOrEmpty(shipment))
							history = history + ", Shipment # " + shipment;
						AddWorkOrdersHistory(wo.WorkOrderID, "Work Order Confirmed", history);

					}
					else
					{
						// For other statuses the enum name goes into the text, and the shipment is
						// appended when set, giving for example "Work Order Confirmed, Status =
						// Planned, Shipment # " followed by the number.
						history = "Work Order Confirmed, Status = " + wo.Status.ToString();
						if (!string.IsNullOrEmpty(shipment))
							history = history + ", Shipment # " + shipment;
						AddWorkOrdersHistory(wo.WorkOrderID, "Work Order Confirmed", history);
					}

				}

				else
					AddWorkOrdersHistory(wo.WorkOrderID, "Work Order Confirmation Cancelled", "Work Order Confirmation Cancelled, Status = NotScheduled");
			}

			// Only the IDs are passed on, in list order, and duplicates are kept.
			UpdateWorkOrderConfirmations(ConfirmationInfo.ConvertAll<int>(c => c.WorkOrderID), Confirming, Connection);
		}

		/// <summary>
		/// Sets IsConfirmed to the given value for the list of int workOrderIDs.
		/// </summary>
		/// <param name="workOrderIDs">List of ints representing the WorkOrderID that need to be 
		/// updated.</param>
		public void UpdateWorkOrderConfirmations(List<int> workOrderIDs, bool confirmed)
		{
			// The using block disposes the connection after the overload that takes a connection
			// has finished.
			using (SqlConnection oConnection = GetFENMEROConn())
			{
				UpdateWorkOrderConfirmations(workOrderIDs, confirmed, oConnection);
			}
		}

		/// <summary>
		/// Sets IsConfirmed to the given value for the list of int workOrderIDs.
		/// </summary>
		/// <param name="workOrderIDs">List of ints representing the WorkOrderID that need to be 
		/// updated.</param>
		public void UpdateWorkOrderConfirmations(List<int> workOrderIDs, bool confirmed, SqlConnection Connection)
		{
			// The work order IDs are handed to the stored procedure through SessionValues rows
			// tagged with one new GUID, not through a parameter list.
			SqlCommand oCommand = null;
			string fullText = "";

			try
			{
				Guid sessionId = Guid.NewGuid();
				foreach (int id in workOrderIDs)
				{
					// Each ID adds one INSERT statement on its own line, so three IDs give three
					// statements sent as one batch in a single ExecuteNonQuery.
					fullText = fullText + "INSERT INTO SessionValues (SessionID, WorkOrderID) VALUES ('" + sessionId.ToString() + "','" + id.ToString() + "') \r\n";
				}
				oCommand = new SqlCommand(fullText, Connection);
				oCommand.ExecuteNonQuery();

				// Update all work order wo
				oCommand = new SqlCommand("UpdateWorkOrderConfirmations", Connection);
				// The procedure receives only the flag and the session GUID, and it reads the IDs
				// from the rows inserted just before. The insert must therefore run first, on the
				// same database.
				oCommand.CommandType = System.Data.CommandType.StoredProcedure;
				CreateParams(ref oCommand, "@Confirmed", System.Data.SqlDbType.Bit, confirmed);
				CreateParams(ref oCommand, "@SessionID", System.Data.SqlDbType.UniqueIdentifier, sessionId);
				SetCommandTimeOut(ref oCommand);
				oCommand.ExecuteNonQuery();
			}
			catch (Exception exp)
			{
				ErrorHandler oError = new ErrorHandler(exp);
				oError.ShowDialog();
				oError.Dispose();
			}
		}

		/// <summary>
		/// Returns the IDs that the GetWorkOrderConfirmations procedure reports for the given work
		/// orders, using the same SessionValues hand-off as the update. Rows with a null
		/// WorkOrderID are skipped. On error, the IDs read so far are returned.
		/// </summary>
		public List<int> GetWorkOrderConfirmations(List<int> workOrderIDs)
		{
			SqlConnection oConnection = null;
			SqlCommand oCommand;
			SqlDataReader oDataReader = null;
			string fullText = "";

			List<int> returnList = new List<int>();
			int workOrderID;

			try
			{
				oConnection = GetFENMEROConn();
				// A new GUID per call keeps these rows apart from those of any other call that
				// uses SessionValues at the same time.
				Guid sessionId = Guid.NewGuid();
				foreach (int id in workOrderIDs)
				{
					fullText = fullText + "INSERT INTO SessionValues (SessionID, WorkOrderID) VALUES ('" + sessionId.ToString() + "','" + id.ToString() + "') \r\n";
				}
				oCommand = new SqlCommand(fullText, oConnection);
				oCommand.ExecuteNonQuery();

				oCommand = new SqlCommand("GetWorkOrderConfirmations", oConnection);
				oCommand.CommandType = System.Data.CommandType.StoredProcedure;
				CreateParams(ref oCommand, "@SessionID", System.Data.SqlDbType.UniqueIdentifier, sessionId);
				SetCommandTimeOut(ref oCommand);
				oDataReader = oCommand.ExecuteReader();
				while (oDataReader.Read())
				{
					if (oDataReader["WorkOrderID"] != System.DBNull.Value)
					{
						workOrderID = Convert.ToInt32(oDataReader["WorkOrderID"]);
						returnList.Add(workOrderID);
					}
				}
			}
			catch (Exception exp)
			{
				ErrorHandler oError = new ErrorHandler(exp);
				oError.ShowDialog();
				oError.Dispose();
			}
			finally
			{
				if (oConnection != null)
				{
					oConnection.Close();
					oConnection.Dispose();
				}
			}

			return returnList;
		}

		/// <summary>
		/// Opens a connection for the single call and disposes it afterwards.
		/// </summary>
		public void UpdateAssemblyStartDateByWorkOrderID(int workOrderID, int daysChanged, DateTime startDate, int scheduleID)
		{
			using (SqlConnection oConnection = GetFENMEROConn())
			{
				UpdateAssemblyStartDateByWorkOrderID(workOrderID, daysChanged, startDate, scheduleID, oConnection);
			}
		}

		/// <summary>
		/// Shifts a work order's assembly start through the UpdateAssemblyStartDateByWorkOrderID
		/// procedure. It passes both the day delta and the new date, plus two instance settings
		/// that control the work calendar and the automatic start-date override.
		/// </summary>
		public void UpdateAssemblyStartDateByWorkOrderID(int workOrderID, int daysChanged, DateTime startDate, int scheduleID, SqlConnection Connection)
		{
			SqlCommand oCommand = null;

			try
			{
				oCommand = new SqlCommand("UpdateAssemblyStartDateByWorkOrderID", Connection);
				oCommand.CommandType = System.Data.CommandType.StoredProcedure;
				CreateParams(ref oCommand, "@WorkOrderID", System.Data.SqlDbType.Int, workOrderID);
				CreateParams(ref oCommand, "@DaysChanged", System.Data.SqlDbType.Int, daysChanged);
				CreateParams(ref oCommand, "@StartDate", System.Data.SqlDbType.DateTime, startDate);
				// m_bUseWorkCalendar and m_bStartDateAutoOverRide are instance fields, so every
				// call on this object sends the same two flags.
				CreateParams(ref oCommand, "@UseWorkCalendar", System.Data.SqlDbType.Bit, m_bUseWorkCalendar);
				CreateParams(ref oCommand, "@StartDateAutoOverRide", System.Data.SqlDbType.Bit, m_bStartDateAutoOverRide);
				// A scheduleID of zero or less leaves @ScheduleID off the command, so the
				// procedure falls back to its own default for that parameter.
				if(scheduleID > 0)
					CreateParams(ref oCommand, "@ScheduleID", System.Data.SqlDbType.Int, scheduleID);

				SetCommandTimeOut(ref oCommand);
				oCommand.ExecuteNonQuery();
			}
			catch (Exception exp)
			{
				ErrorHandler oError = new ErrorHandler(exp);
				oError.ShowDialog();
				oError.Dispose();
			}
		}


		/// <summary>
		/// Update the completion date for all work orders.
		/// </summary>
		public void UpdateCompletionDate(List<int> workOrderIDs, DateTime completionDate, SqlConnection oFENMEROConnection, DateTime? dtOriginalDate = null)
		{
			// An empty list returns at once, before the lock and before any database work.
			if(workOrderIDs.Count == 0)
				return;

			try
			{
				// The lock keeps the session insert, update, history and delete of one call from
				// interleaving with another call on this object.
				lock (this)
				{
					Guid sessionId = Guid.NewGuid();
					// Distinct() removes duplicate IDs, so each work order gets one history row.
					// These inserts run on a separate connection outside the transaction below, so
					// they are committed before it starts.
					this.AddWorkOrderIdSessionValues(workOrderIDs.Distinct(), sessionId);

					// BeginTransaction needs oFENMEROConnection to be open already. If any of the
					// three commands throws, the transaction is disposed without Commit and their
					// changes roll back.
					using (SqlTransaction transaction = oFENMEROConnection.BeginTransaction())
					{
						using (var command = new SqlCommand("UpdateWorkOrdersDateCompleted", oFENMEROConnection))
						{
							command.CommandType = CommandType.StoredProcedure;
							command.CommandTimeout = m_iCommandTimeout;
							command.Transaction = transaction;

							command.Parameters.AddWithValue("@SessionID", sessionId);
							command.Parameters.AddWithValue("@DateCompleted", completionDate);
							command.ExecuteNonQuery();
						}

						StringBuilder sb = new StringBuilder();
						// Without a current user, the history rows carry Guid.Empty for both the
						// user and the machine.
						Guid userId = Guid.Empty;
						Guid machineId = Guid.Empty;
						if (m_oUser != null)
						{
							userId = m_oUser.UserID;
							machineId = m_oUser.MachineID;
						}

						var message = String.Format("Updated the completion date to {0}.", completionDate.ToShortDateString());
						// The "from ... to ..." wording is used only when an original date is
						// given and is not DateTime.MinValue. Otherwise the message names only the
						// new date.
						if (dtOriginalDate.HasValue && dtOriginalDate != DateTime.MinValue)
						{
							message = String.Format("Updated the completion date from {0} to {1}.", dtOriginalDate.Value.ToShortDateString(), completionDate.ToShortDateString());
						}
						// One set-based insert writes a history row for every work order in the
						// session, stamped with the server's GetDate().
						sb.AppendLine("INSERT INTO HistoricalWorkOrders(WorkOrderID, DateEntered, Title, Message, UserID, MachineID) ");
						sb.AppendLine("SELECT WorkOrderID, GetDate(),'Completion Date Updated', @Message, @UserID, @MachineID ");
						sb.AppendLine("FROM SessionValues WHERE SessionID = @SessionID");

						using (SqlCommand oCommand = new SqlCommand(sb.ToString(), oFENMEROConnection))
						{
							oCommand.CommandTimeout = m_iCommandTimeout;
							oCommand.Transaction = transaction;
							oCommand.Parameters.AddWithValue("@Message", message);
							oCommand.Parameters.AddWithValue("@UserID", userId);
							oCommand.Parameters.AddWithValue("@MachineID", machineId);
							oCommand.Parameters.AddWithValue("@SessionID", sessionId);
							oCommand.ExecuteNonQuery();
						}

						// Remove the values
						using (SqlCommand oCommand = new SqlCommand("DELETE FROM SessionValues WHERE SessionID = @SessionID", oFENMEROConnection))
						{
							oCommand.CommandTimeout = m_iCommandTimeout;
							oCommand.Transaction = transaction;
							oCommand.Parameters.AddWithValue("@SessionID", sessionId);
							oCommand.ExecuteNonQuery();
						}
						// The SessionValues delete commits together with the update and the
						// history rows, so a rollback leaves the session rows in place.
						transaction.Commit();
					}
				}
			}
			catch (Exception exp)
			{
				ErrorHandler oError = new ErrorHandler(exp);
				oError.ShowDialog();
				oError.Dispose();
			}
		}

		/// <summary>
		/// Inserts the IDs into SessionValues under sessionID using parameterized multi-row INSERT
		/// statements, one statement per group produced by Batch(499), all on one connection it
		/// opens and disposes.
		/// </summary>
		public void AddWorkOrderIdSessionValues(IEnumerable<int> workOrderIds, Guid sessionID)
		{
			// A null or empty sequence returns before any connection is opened.
			if (workOrderIds == null || !workOrderIds.Any())
				return;

			// The dictionary is shared by all batches. @SessionID is added once, and the @ValueN
			// keys are overwritten as each batch reuses indexes from 0.
			Dictionary<string, object> parameters = new Dictionary<string, object>();
			parameters.Add("@SessionID", sessionID);

			// Insert the values
			using (SqlConnection oConnection = GetFENMEROConn())
			{
				// Add in batches
				foreach (var batch in workOrderIds.Batch(499))
				{
					// With up to 499 value parameters plus @SessionID, each statement stays under
					// SQL Server's limits of 2100 parameters and 1000 rows in one VALUES list.
					string sql = "INSERT INTO SessionValues (SessionID, WorkOrderID) VALUES ";
					var valueStrings = new List<string>();
					int index = 0;
					foreach (int value in batch)
					{
						valueStrings.Add("(@SessionID, @Value" + index.ToString() + ")");

						// After a batch of 499 and then one of 2, @Value0 and @Value1 are
						// refreshed. @Value2 to @Value498 still hold earlier values and are sent
						// as well, but the shorter statement does not reference them.
						parameters["@Value" + index.ToString()] = value;

						index++;
					}

					// For two values this produces "VALUES (@SessionID, @Value0),(@SessionID,
					// @Value1)".
					sql += String.Join(",", valueStrings);

					using (SqlCommand oCommand = new SqlCommand(sql, oConnection))
					{
						oCommand.CommandTimeout = m_iCommandTimeout;
						foreach (string key in parameters.Keys)
							oCommand.Parameters.AddWithValue(key, parameters[key]);

						oCommand.ExecuteNonQuery();
					}
				}
			}
		}

		/// <summary>
		/// Sets the manufacturing status of the work order and then of its line item. A null
		/// connection makes the method open its own connection and close it at the end. Exceptions
		/// from the work order update are not caught here and reach the caller.
		/// </summary>
		public void UpdateWorkOrderManufacturingStatus(SqlConnection oSqlConnection, int WorkOrderID, Guid LineItemID, ScheduledStatus Status)
		{
			SqlConnection oConnection = null;
			if (oSqlConnection == null)
				oConnection = GetFENMEROConn();
			else
				oConnection = oSqlConnection;

			SqlCommand oCommand = new SqlCommand("UpdateWorkOrderManufacturingStatus", oConnection);
			oCommand.CommandType = System.Data.CommandType.StoredProcedure;
			CreateParams(ref oCommand, "@WorkOrderID", System.Data.SqlDbType.Int, WorkOrderID);
			// The status enum is converted to a byte to match the TinyInt parameter.
			CreateParams(ref oCommand, "@ManufacturingStatus", System.Data.SqlDbType.TinyInt, Convert.ToByte(Status));
			SetCommandTimeOut(ref oCommand);
			oCommand.ExecuteNonQuery();

			// The line item is passed as a quoted GUID string, for example a value wrapped in
			// single quotes, which the procedure receives as @LineItemsClause.
			UpdateLineItemManufacturingStatus(oConnection, "'" + LineItemID.ToString() + "'", Status);

			if (oSqlConnection == null)
			{
				oConnection.Close();
				oConnection.Dispose();
				oConnection = null;
			}
		}

		/// <summary>
		/// Sends the clause string and the status as an Int32 to the
		/// UpdateLineItemsManufacturingStatus procedure. It is virtual so a derived class can
		/// replace it.
		/// </summary>
		public virtual void UpdateLineItemManufacturingStatus(SqlConnection sqlConnection, string whereClause, ScheduledStatus manufacturingStatus)
		{
			try
			{
				SqlCommand oCommand = new SqlCommand("UpdateLineItemsManufacturingStatus", sqlConnection);
				oCommand.CommandType = CommandType.StoredProcedure;
				SetCommandTimeOut(ref oCommand);
				// The clause travels as an ordinary parameter value, and the procedure decides how
				// it is applied.
				oCommand.Parameters.AddWithValue("@LineItemsClause", whereClause);
				oCommand.Parameters.AddWithValue("@ManufacturingStatus", Convert.ToInt32(manufacturingStatus));
				oCommand.ExecuteNonQuery();
			}
			catch (Exception exp)
			{
				ErrorHandler oError = new ErrorHandler(exp);
				oError.ShowDialog();
				oError.Dispose();
			}
			finally
			{
				if (sqlConnection != null)
				{
					sqlConnection.Close();
					sqlConnection.Dispose();
				}
			}
		}


		#region Labor Pool DataAccess
		/// <summary>
		/// Opens a connection for the check, and the using block disposes it when the overload
		/// returns.
		/// </summary>
		public bool CheckLaborPoolCapacityExceeded(List<int> workOrderIDs, DateTime newStartDate,
			Dictionary<int, ShipDates> daysChangedByWO, string capacityCompareType, ref string errorType)
		{
			using (SqlConnection oConnection = GetFENMEROConn())
			{
				return CheckLaborPoolCapacityExceeded(workOrderIDs, newStartDate, daysChangedByWO, capacityCompareType, ref errorType, oConnection);
			}
		}

		/// <summary>
		/// Returns true when any selected labor pool is over 100 percent on some day, and sets
		/// errorType to "unit" or "labor" for the first check that fails. On a false result,
		/// errorType keeps whatever value the caller passed in.
		/// </summary>
		public bool CheckLaborPoolCapacityExceeded(List<int> workOrderIDs, DateTime newStartDate, Dictionary<int, ShipDates> daysChangedByWO,
			string capacityCompareType, ref string errorType, SqlConnection Connection)
		{
			// These schedule IDs decide which work centers' schedules count toward a failure. They
			// are read on a separate connection.
			List<int> scheduleIDs = GetSchedulesForWorkOrders(workOrderIDs);

			// Find the earliest and latest start dates modified to make sure we get the whole window in one pull
			DateTime minDate = DateTime.MinValue;
			DateTime maxDate = DateTime.MinValue;
			// minDate and maxDate bound the override lookups, so one pull covers every date being
			// changed.
			GetEarliestAndLatestStartDatesByWorkOrders(workOrderIDs, ref minDate, ref maxDate, Connection);

			string sPercentage = null;
			DateTime dt = DateTime.MinValue;
			try
			{

				// When the earliest date comes back as DateTime.MaxValue, both bounds become
				// MinValue, which the override query sends as DBNull.
				if (minDate == DateTime.MaxValue)
				{
					minDate = DateTime.MinValue;
					maxDate = DateTime.MinValue;
				}

				// The compare type is matched without regard to case. With "BOTH", the unit check
				// runs first, so a unit overrun is reported even if labor is also over.
				if (capacityCompareType.ToUpper() == "UNIT" || capacityCompareType.ToUpper() == "BOTH")
				{
					List<LaborPool> lpList = GetLaborPoolReportDataByWorkOrders(workOrderIDs, minDate, maxDate, newStartDate, daysChangedByWO, ("Unit"), Connection);
					foreach (LaborPool lp in lpList)
					{
						foreach (WorkCenter wc in lp.WorkCenters)
						{
							// A row fails only if some work center's schedule in this pool is
							// among the work orders' schedules. The row itself is not tied to that
							// schedule, so any over-capacity day in such a pool counts.
							foreach (int scheduleID in wc.Schedules)
							{
								foreach (DataRow dr in lp.Data.Tables[0].Rows)
								{

									// Reset
									sPercentage = null;
									dt = DateTime.MinValue;

									dt = Convert.ToDateTime(dr["Date"].ToString());
									sPercentage = dr["Percentage"].ToString();

									// Line Item capacities
									dr["UnitsMade"].ToString();
									dr["UnitCapacity"].ToString();

									// Percentage is stored as text and parsed here. A value of
									// 100.5 fails, but exactly 100 does not.
									if (Convert.ToDouble(sPercentage) > 100 && scheduleIDs.Contains(scheduleID))
									{
										errorType = "unit";
										return true;
									}
								}
							}
						}
					}
				}

				// Same scan as the unit check, but on the labor report's PercentageUsed column.
				if (capacityCompareType.ToUpper() == "LABOR" || capacityCompareType.ToUpper() == "BOTH")
				{
					// Only look at the line item schedules selected
					List<LaborPool> lpList = GetLaborPoolReportDataByWorkOrders(workOrderIDs, minDate, maxDate, newStartDate, daysChangedByWO, ("Labor"), Connection);
					foreach (LaborPool lp in lpList)
					{
						foreach (WorkCenter wc in lp.WorkCenters)
						{
							foreach (int scheduleID in wc.Schedules)
							{
								foreach (DataRow dr in lp.Data.Tables[0].Rows)
								{

									// Reset
									sPercentage = null;
									dt = DateTime.MinValue;

									dt = Convert.ToDateTime(dr["Date"].ToString());
									sPercentage = dr["PercentageUsed"].ToString();

									// Line Item capacities
									dr["LaborUsed"].ToString();
									dr["TotalLabor"].ToString();

									if (Convert.ToDouble(sPercentage) > 100 && scheduleIDs.Contains(scheduleID))
									{
										errorType = "labor";
										return true;
									}
								}
							}
						}
					}
				}
			}
			catch (Exception exp)
			{
				ErrorHandler oError = new ErrorHandler(exp);
				oError.ShowDialog();
				oError.Dispose();
			}

			// Reached when nothing exceeds 100 percent, when the compare type is neither value, or
			// after an error has been shown.
			return false;
		}

		/// <summary>
		/// Returns the MasterScheduleID values that GetSchedulesForWorkOrders reports for the work
		/// orders. Rows with a null ID are skipped, and duplicates are kept as returned.
		/// </summary>
		public List<int> GetSchedulesForWorkOrders(List<int> workOrderIDs)
		{
			List<int> returnList = new List<int>();
			SqlConnection oConnection = null;
			SqlCommand oCommand = null;
			SqlDataReader oDataReader = null;

			try
			{
				oConnection = GetFENMEROConn();
				Guid sessionID = Guid.NewGuid();

				string fullText = "";

				foreach (int id in workOrderIDs)
				{
					fullText = fullText + "INSERT into SessionValues(SessionID, WorkOrderID) VALUES ('" + sessionID.ToString() + "','" + id.ToString() + "') \r\n";
				}

				oCommand = new SqlCommand(fullText, oConnection);
				oCommand.ExecuteNonQuery();

				oCommand = new SqlCommand("GetSchedulesForWorkOrders", oConnection);
				CreateParams(ref oCommand, "@SessionID", System.Data.SqlDbType.UniqueIdentifier, sessionID);
				oCommand.CommandType = CommandType.StoredProcedure;
				SetCommandTimeOut(ref oCommand);
				oDataReader = oCommand.ExecuteReader();

				while (oDataReader.Read())
				{
					// A null MasterScheduleID adds nothing to the list.
					if (oDataReader["MasterScheduleID"] != System.DBNull.Value)
						returnList.Add(Convert.ToInt32(oDataReader["MasterScheduleID"]));
				}
			}
			catch (Exception exp)
			{
				ErrorHandler oError = new ErrorHandler(exp);
				oError.ShowDialog();
				oError.Dispose();
			}
			finally
			{
				if (oDataReader != null)
				{
					oDataReader.Close();
					oDataReader.Dispose();
				}

				if (oConnection != null)
				{
					oConnection.Close();
					oConnection.Dispose();
				}
			}

			return returnList;
		}
		/// <summary>
		/// Opens a connection for the report and disposes it once the overload has built the list.
		/// </summary>
		public List<LaborPool> GetLaborPoolReportDataByWorkOrders(List<int> alWorkOrderIDs, DateTime dtStart, DateTime dtEnd,
			DateTime newStartDate, Dictionary<int, ShipDates> daysChangedByWO, string ReportType)
		{
			using (SqlConnection oConnection = GetFENMEROConn())
			{
				return GetLaborPoolReportDataByWorkOrders(alWorkOrderIDs, dtStart, dtEnd, newStartDate, daysChangedByWO, ReportType, oConnection);
			}
		}

		/// <summary>
		/// Builds a per-day report for each labor pool that has at least one work center. The work
		/// orders' raw usage is combined with capacity summed over the pool's work centers, after
		/// date-specific overrides. Any ReportType other than exactly "Labor", which is
		/// case-sensitive, produces the unit report.
		/// </summary>
		public List<LaborPool> GetLaborPoolReportDataByWorkOrders(List<int> alWorkOrderIDs, DateTime dtStart, DateTime dtEnd,
			DateTime newStartDate, Dictionary<int, ShipDates> daysChangedByWO, string ReportType, SqlConnection Connection)
		{
			List<LaborPool> returnList = new List<LaborPool>();
			// The LaborPool objects from this list are the ones returned, with their Data property
			// replaced by the new report.
			List<LaborPool> alLaborPools = GetLaborPoolsList();

			if (ReportType.Equals("Labor"))
			{
				// Get the overrides
				DataSet dsOverrides = GetLaborPoolLaborOverridesByDateRange(dtStart, dtEnd);
				foreach (LaborPool lp in alLaborPools)
				{
					// Pools without work centers are left out of the result entirely.
					if (lp.WorkCenters.Count > 0)
					{
						//Gets raw data assigned to line item and workorder
						DataSet dsThisLaborReport = this.LoadLaborDataByWorkOrders(alWorkOrderIDs, lp, newStartDate, daysChangedByWO, Connection);

						double dLaborUsed = 0.0;
						double dTotalLabor = 0.0;
						double dPercentage = 0.0;

						// Columns.Add with only a name creates string columns, so the totals and
						// percentages are stored as text and callers parse them back.
						dsThisLaborReport.Tables[0].Columns.Add("TotalLabor");
						dsThisLaborReport.Tables[0].Columns.Add("PercentageUsed");

						for (int i = 0; i < dsThisLaborReport.Tables[0].Rows.Count; i++)
						{
							DataRow dr = dsThisLaborReport.Tables[0].Rows[i];

							// The totals are reset for each row, which is one date, before the
							// work centers are summed.
							dPercentage = 0.0;
							dLaborUsed = 0.0;
							dTotalLabor = 0.0;

							// Go through each WC and the pool to account for overrides at the pool and WC rate
							foreach (WorkCenter wc in lp.WorkCenters)
							{

								// The work center's normal values are kept in locals so that an
								// override row can replace any of them independently.
								int numemp = wc.NumberOfEmployees;
								double hrsadd = wc.AdditionalHours;
								double hrsper = wc.HoursPerEmployee;
								bool isOverridden = false;

								// Check for overrides!
								string theDate = Convert.ToDateTime(dr["Date"].ToString()).ToString("yyyy-MM-dd");
								// Overrides are matched on the row's date in yyyy-MM-dd form, the
								// pool ID and the work center ID. Only the first matching row is
								// used.
								string strFind = "TheDate = '{0}' AND LaborPoolID = '{1}' AND WorkStationID = '{2}'";
								strFind = string.Format(strFind, theDate, lp.LaborPoolID.ToString(), wc.WorkCenterID.ToString());

								DataRow[] rowsOverrides = null;
								try
								{
									rowsOverrides = dsOverrides.Tables[0].Select(strFind);
								}
								catch
								{ }

								// Any non-null override column sets isOverridden, and the other
								// two values keep the work center's normal numbers.
								if (rowsOverrides.Length > 0)
								{
									// Number of employees
									if (rowsOverrides[0]["NumberOfEmployees"] != System.DBNull.Value)
									{
										numemp = Convert.ToInt32(rowsOverrides[0]["NumberOfEmployees"].ToString());
										isOverridden = true;
									}

									// Additional hours
									if (rowsOverrides[0]["AdditionalHoursPerDay"] != System.DBNull.Value)
									{
										hrsadd = (double)Convert.ToDouble(rowsOverrides[0]["AdditionalHoursPerDay"].ToString());
										isOverridden = true;
									}

									// Hours per employee
									if (rowsOverrides[0]["HoursPerEmployee"] != System.DBNull.Value)
									{
										hrsper = (double)Convert.ToDouble(rowsOverrides[0]["HoursPerEmployee"].ToString());
										isOverridden = true;
									}
								}

								// Do the calculation
								if (isOverridden)
								{
									// With an override the capacity is recomputed. For example, 5
									// employees (overridden) at 8 hours each plus 2 additional
									// hours gives 5 × 8 + 2 = 42.
									dTotalLabor += (double)numemp * hrsper + hrsadd;
								}
								else
								{
									// Without an override, the work center's own TotalLabor is
									// added as it stands.
									dTotalLabor += wc.TotalLabor;
								}
							}

							// Round it off
							dTotalLabor = (double)Math.Round(dTotalLabor, 2);

							// Calculate the percentage
							if (dTotalLabor > 0)
							{
								// A null LaborUsed leaves the percentage at 0.
								if (dsThisLaborReport.Tables[0].Rows[i]["LaborUsed"] != System.DBNull.Value)
								{
									dLaborUsed = double.Parse(dsThisLaborReport.Tables[0].Rows[i]["LaborUsed"].ToString());
									// Usage is rounded to two places and then passed through a
									// float, so it can carry float precision error before the
									// division.
									dLaborUsed = Convert.ToSingle(Math.Round(dLaborUsed, 2));

									// For example, 30 hours used against 42 available gives 71.43
									// after rounding.
									dPercentage = dLaborUsed / dTotalLabor * 100;

									// Update some labels for display
									dsThisLaborReport.Tables[0].Rows[i]["LaborUsed"] = Math.Round(Convert.ToDouble(dLaborUsed), 2);
								}
							}
							else if (dTotalLabor == 0 && dr["LaborUsed"] != System.DBNull.Value && double.Parse(dr["LaborUsed"].ToString()) > 0)
							{
								// A day with no capacity but some usage counts as exactly 100
								// percent, which the capacity check does not treat as exceeding.
								dPercentage = 100;
							}

							// Rounded to two places, the percentage is what the capacity check
							// compares with 100.
							dPercentage = (double)Math.Round(dPercentage, 2);

							// Update the data set
							dsThisLaborReport.Tables[0].Rows[i]["TotalLabor"] = dTotalLabor;
							dsThisLaborReport.Tables[0].Rows[i]["PercentageUsed"] = dPercentage;

						}

						// Add to the final object
						lp.Data = dsThisLaborReport;
						// The same pool instance can be added to lists from more than one call,
						// and each call overwrites its Data.
						returnList.Add(lp);
					}
				}
			}
			else
			{
				// Get the overrides
				DataSet dsOverrides = GetLaborPoolUnitOverridesByDateRange(dtStart, dtEnd);

				// The unit branch mirrors the labor one, but it sums UnitsPerDay per work center
				// instead of labor hours.
				foreach (LaborPool lp in alLaborPools)
				{
					if (lp.WorkCenters.Count > 0)
					{
						//Gets raw data assigned to line item and workorder
						DataSet dsThisLaborReport = this.LoadUnitDataByWorkOrders(alWorkOrderIDs, lp, newStartDate, daysChangedByWO, Connection);

						double dTotalUnitCapacity = 0.0;
						double unitsMade = 0.0;
						double percentage = 0.0;

						// Populate them
						dsThisLaborReport.Tables[0].Columns.Add("UnitCapacity");
						dsThisLaborReport.Tables[0].Columns.Add("Percentage");

						for (int i = 0; i < dsThisLaborReport.Tables[0].Rows.Count; i++)
						{
							DataRow dr = dsThisLaborReport.Tables[0].Rows[i];

							dTotalUnitCapacity = 0.0;
							unitsMade = 0.0;
							percentage = 0.0;
							foreach (WorkCenter wc in lp.WorkCenters)
							{

								// The work center's UnitsPerDay is used unless a matching override
								// row has a non-null UnitsPerDay.
								int unitsOverride = wc.UnitsPerDay;

								// Check for overrides!
								string theDate = Convert.ToDateTime(dr["Date"].ToString()).ToString("yyyy-MM-dd");
								string strFind = "TheDate = '{0}' AND LaborPoolID = '{1}' AND WorkStationID = '{2}'";
								strFind = string.Format(strFind, theDate, lp.LaborPoolID.ToString(), wc.WorkCenterID.ToString());

								DataRow[] rowsOverrides = null;
								try
								{
									rowsOverrides = dsOverrides.Tables[0].Select(strFind);
								}
								catch
								{ }

								if (rowsOverrides.Length > 0 && rowsOverrides[0]["UnitsPerDay"] != System.DBNull.Value)
								{
									// use the override
									unitsOverride = Convert.ToInt32(rowsOverrides[0]["UnitsPerDay"].ToString());
								}

								// Add them up
								dTotalUnitCapacity += unitsOverride;
							}

							// Round it off
							dTotalUnitCapacity = Math.Round(dTotalUnitCapacity, 2);

							// Calculate the percentage
							if (dTotalUnitCapacity > 0)
							{
								if (dsThisLaborReport.Tables[0].Rows[i]["UnitsMade"] != System.DBNull.Value)
								{
									unitsMade = double.Parse(dsThisLaborReport.Tables[0].Rows[i]["UnitsMade"].ToString());
									unitsMade = Math.Round(unitsMade, 2);

									// For example, centers at 40 (overridden) and 30 give 70
									// units. Making 84 units gives 120 percent, which the capacity
									// check reports as exceeded.
									percentage = unitsMade / dTotalUnitCapacity * 100;
								}
							}
							else if (dTotalUnitCapacity == 0 && dr["UnitsMade"] != System.DBNull.Value && double.Parse(dr["UnitsMade"].ToString()) > 0)
							{
								// A day with zero capacity but units made is set to 100 percent,
								// the same rule as in the labor branch.
								percentage = 100;
							}

							percentage = Math.Round(percentage, 2);

							// Update the data set
							dsThisLaborReport.Tables[0].Rows[i]["UnitCapacity"] = dTotalUnitCapacity;
							dsThisLaborReport.Tables[0].Rows[i]["Percentage"] = percentage;

						}

						// Add it to the final collection
						lp.Data = dsThisLaborReport;
						returnList.Add(lp);
					}
				}
			}

			return returnList;
		}

		/// <summary>
		/// Loads labor overrides for the date range into a table named "LaborOverrides". On error,
		/// the DataSet is returned with no tables.
		/// </summary>
		public System.Data.DataSet GetLaborPoolLaborOverridesByDateRange(DateTime dtStart, DateTime dtEnd)
		{
			DataSet returnDS = new DataSet();
			SqlConnection oConnection = null;
			SqlCommand oCommand = null;
			try
			{
				oConnection = this.GetFENMEROConn();

				oCommand = new SqlCommand("GetLaborPoolLaborOverridesByDateRange", oConnection);
				oCommand.CommandType = System.Data.CommandType.StoredProcedure;

				// Dates
				if (dtStart == DateTime.MinValue)
					CreateParams(ref oCommand, "@DateStart", System.Data.SqlDbType.DateTime, System.DBNull.Value);
				else
					CreateParams(ref oCommand, "@DateStart", System.Data.SqlDbType.DateTime, dtStart);

				// A DateTime.MinValue bound is sent as DBNull, so the procedure handles that side
				// of the range itself.
				if (dtEnd == DateTime.MinValue)
					CreateParams(ref oCommand, "@DateEnd", System.Data.SqlDbType.DateTime, System.DBNull.Value);
				else
					CreateParams(ref oCommand, "@DateEnd", System.Data.SqlDbType.DateTime, dtEnd);

				SetCommandTimeOut(ref oCommand);

				// The adapter fills the DataSet through the command's connection, which the
				// finally block closes afterwards.
				SqlDataAdapter adapter = new SqlDataAdapter(oCommand);
				adapter.Fill(returnDS, "LaborOverrides");
			}
			catch (Exception exp)
			{
				ErrorHandler oError = new ErrorHandler(exp);
				oError.ShowDialog();
				oError.Dispose();
			}
			finally
			{
				if (oConnection != null)
				{
					oConnection.Close();
					oConnection.Dispose();
				}
			}
			return returnDS;
		}

		/// <summary>
		/// Opens a connection, passes it to the overload that takes a connection, and disposes it
		/// once the unit data set has been returned.
		/// </summary>
		public DataSet LoadUnitDataByWorkOrders(List<int> workOrderIDs, LaborPool lp, DateTime newStartDate, Dictionary<int, ShipDates> daysChangedByWO)
		{
			using (SqlConnection oConnection = GetFENMEROConn())
			{
				return LoadUnitDataByWorkOrders(workOrderIDs, lp, newStartDate, daysChangedByWO, oConnection);
			}
		}
		#endregion
	}
}
