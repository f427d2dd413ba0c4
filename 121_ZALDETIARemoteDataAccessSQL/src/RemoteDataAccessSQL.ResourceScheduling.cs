/*
 * Holds part of the SQL Server data access class: saving and deleting custom training links,
 * reading and updating the per-user message queue, writing quote fields from an XML node, and a
 * long set of resource scheduling and install calls passed straight to
 * m_oResourceSchedulingDataAccess. Direct database work runs inside m_oRetry.ExecuteWithRetry,
 * whose delegate receives a connection, plus a transaction for writes. The private delete helpers
 * take that connection and transaction from the caller rather than opening their own. Message
 * reads filter on the shared gUserID and gMachineID fields, and the two message-building reads
 * serialise on m_oLockObject.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Xml;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
	{
		#region TrainingLibrary



		#region InsertUpdateQueries
		/// <summary>
		/// Saves or removes one custom training link inside a retried transaction and returns the
		/// id the stored procedure hands back, or 0 when nothing was saved. A link is attached to a
		/// standard group when GroupID is positive, otherwise to a custom group.
		/// </summary>
		public override int UpdateCustomTrainingLink(int GroupID, int CustomGroupID, TrainingLink Link)
		{
			return m_oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction trans)
			{
				// Stays 0 for a null link and for the delete path, so callers cannot tell those
				// two outcomes apart by the return value alone.
				int newUID = 0;

				if (Link == null)
					return newUID;

				// Chooses save or delete. A link with data and LinkID 5 is saved even when its
				// Status is Deleted, which passes @Status to the procedure. A link with LinkID 0
				// and Status Deleted goes to the delete branch instead. So does any link whose
				// HasData() is false.
				if (Link.HasData() && (Link.LinkID != 0 || (Link.LinkID == 0 && Link.Status != TrainingStatus.Deleted)))
				{
					using (SqlCommand sqlCommand = new SqlCommand("UpdateCustomTrainingLink", conn, trans))
					{
						sqlCommand.CommandTimeout = CommandTimeOut;
						sqlCommand.CommandType = CommandType.StoredProcedure;

						// Each optional parameter is added only when the link carries a value, so
						// unset ids, empty strings, a None status and a null sort order are left
						// out of the call entirely rather than sent as null.
						if (Link.CustomLinkID > 0)
							sqlCommand.Parameters.AddWithValue("@CustomLinkID", Link.CustomLinkID);

						if (Link.LinkID > 0)
							sqlCommand.Parameters.AddWithValue("@LinkID", Link.LinkID);

						// GroupID wins when both ids are positive: GroupID 3 with CustomGroupID 8
						// sends only @GroupID 3. When neither is positive, no group parameter is
						// sent.
						if (GroupID > 0)
							sqlCommand.Parameters.AddWithValue("@GroupID", GroupID);
						else if (CustomGroupID > 0)
							sqlCommand.Parameters.AddWithValue("@CustomGroupID", CustomGroupID);

						if (!string.IsNullOrEmpty(Link.Name))
							sqlCommand.Parameters.AddWithValue("@Name", Link.Name);

						if (!string.IsNullOrEmpty(Link.Link))
							sqlCommand.Parameters.AddWithValue("@Link", Link.Link);

						if (Link.Status != TrainingStatus.None)
							sqlCommand.Parameters.AddWithValue("@Status", Link.Status);

						if (Link.SortOrder.HasValue)
							sqlCommand.Parameters.AddWithValue("@SortOrder", Link.SortOrder.Value);

						// Convert.ToInt32 turns a null scalar, which means no row was returned,
						// into 0.
						newUID = Convert.ToInt32(sqlCommand.ExecuteScalar());
						// Runs on the same connection and transaction, so the user's timestamp
						// change commits or rolls back together with the link write.
						UpdateUsersLastServerUpdate(conn, false, trans);
					}
				}
				else
				{
					// The delete is keyed on CustomLinkID, not LinkID, and shares the caller's
					// transaction.
					DeleteCustomTrainingLink(Link.CustomLinkID, conn, trans);
				}
				return newUID;
			});
		}



		/// <summary>
		/// Removes one custom training area by id using the caller's connection and transaction. It
		/// then stamps the user's last server update in that same unit of work, so both commit or
		/// roll back together.
		/// </summary>
		private void DeleteCustomTrainingArea(int ID, SqlConnection conn, SqlTransaction trans)
		{
			using (SqlCommand sqlCommand = new SqlCommand("DeleteCustomTrainingArea", conn, trans))
			{
				sqlCommand.CommandTimeout = CommandTimeOut;
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.Parameters.AddWithValue("@ID", ID);
				sqlCommand.ExecuteNonQuery();
				UpdateUsersLastServerUpdate(conn, false, trans);
			}
		}

		/// <summary>
		/// Same pattern as the area delete, applied to a custom training group: the caller's
		/// transaction covers both the delete and the timestamp update.
		/// </summary>
		private void DeleteCustomTrainingGroup(int ID, SqlConnection conn, SqlTransaction trans)
		{
			using (SqlCommand sqlCommand = new SqlCommand("DeleteCustomTrainingGroup", conn, trans))
			{
				sqlCommand.CommandTimeout = CommandTimeOut;
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.Parameters.AddWithValue("@ID", ID);
				sqlCommand.ExecuteNonQuery();
				UpdateUsersLastServerUpdate(conn, false, trans);
			}
		}

		/// <summary>
		/// Called from UpdateCustomTrainingLink's delete branch with the link's CustomLinkID. It
		/// reuses the open transaction so the delete and the timestamp update commit together.
		/// </summary>
		private void DeleteCustomTrainingLink(int ID, SqlConnection conn, SqlTransaction trans)
		{
			using (SqlCommand sqlCommand = new SqlCommand("DeleteCustomTrainingLink", conn, trans))
			{
				sqlCommand.CommandTimeout = CommandTimeOut;
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.Parameters.AddWithValue("@ID", ID);
				sqlCommand.ExecuteNonQuery();
				UpdateUsersLastServerUpdate(conn, false, trans);
			}
		}
		#endregion

		public override bool DeleteAllMessages()
		{
			// Message bulk deletion is not available through this SQL implementation; callers get
			// NotSupportedException.
			throw new NotSupportedException();
		}

		public override bool DeleteMessage(Guid MessageID)
		{
			// Returns true whenever the procedure runs without throwing. The procedure's own
			// outcome, such as an unknown MessageID, is not inspected. No CommandTimeout is set
			// here, so the command's default applies.
			return m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand objSQLCommand = new SqlCommand("InsertMessageIntoMessageHistoryAndDelete", conn, trans))
				{
					objSQLCommand.CommandType = CommandType.StoredProcedure;
					objSQLCommand.Parameters.AddWithValue("@MessageID", MessageID);
					objSQLCommand.ExecuteNonQuery();
				}

				return true;
			});
		}


		public override int GetUnreadMessageCount()
		{
			// Reads only the first column of the first row, scoped to the current user and
			// machine, and returns 0 when the procedure yields no row.
			return m_oRetry.ExecuteWithRetry(conn =>
			{
				int iMessageCount = 0;

				using (SqlCommand objSQLCommand = new SqlCommand("GetUnreadMessageCountForUser", conn))
				{
					objSQLCommand.CommandType = CommandType.StoredProcedure;
					objSQLCommand.Parameters.AddWithValue("@UserID", gUserID);
					objSQLCommand.Parameters.AddWithValue("@MachineID", gMachineID);

					using (SqlDataReader objReader = objSQLCommand.ExecuteReader())
					{
						if (objReader.Read())
							iMessageCount = objReader.GetInt32(0);
					}
				}

				return iMessageCount;
			});
		}
		/// <summary>
		/// Writes selected Quotes columns for one quote from the child elements of quoteNode. Each
		/// element's name is used as the column name and its inner text as the value. The row is
		/// loaded into a DataSet, changed in memory, and then pushed back through the adapter. If
		/// no quote row matches, nothing is written and the method still returns true.
		/// </summary>
		public override bool UpdateQuoteFields(XmlNode quoteNode, Guid QuoteID, IFormatProvider format)
		{
			return m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				string selectString;
				SqlDataAdapter objAdapter;
				DataSet objDataSet;
				DataRow objDataRow;
				string value;
				string fieldName;
				selectString = "select * from Quotes where QuoteID = @QuoteID";
				using (SqlCommand objSQLCommand = new SqlCommand(selectString, conn, trans))
				{
					objSQLCommand.CommandType = CommandType.Text;
					objSQLCommand.Parameters.AddWithValue("@QuoteID", QuoteID);
					objAdapter = new SqlDataAdapter(objSQLCommand);
					// The builder attaches itself to the adapter and supplies the UPDATE command
					// that objAdapter.Update needs. It must be created even though the variable is
					// never read again.
					SqlCommandBuilder objCommandBuilder = new SqlCommandBuilder(objAdapter);
					objDataSet = new DataSet();
					objAdapter.Fill(objDataSet, "Quotes");
					if (objDataSet.Tables[0].Rows.Count > 0)
					{
						objDataRow = objDataSet.Tables[0].Rows[0];
						foreach (XmlNode node in quoteNode)
						{
							fieldName = node.Name;
							value = node.InnerText;
							// Only the switch test is lower-cased; the row is still indexed with
							// the element name exactly as written.
							switch (fieldName.ToLower())
							{
								case "quoteid":
									// A quoteid element is converted with new Guid, so text that
									// is not a valid GUID throws and the whole retried transaction
									// fails.
									objDataRow[fieldName] = new Guid(value);
									break;
								case "expirationdate":
								case "creationdate":
								case "daterequested":
								case "orderdate":
								case "shipdate":
								case "lastserverupdate":

									// These date columns are parsed with the caller's
									// IFormatProvider, so the same text can produce different
									// dates under different cultures. Text that does not parse
									// throws.
									DateTime theDate = DateTime.Parse(value, format);

									objDataRow[fieldName] = theDate;

									break;
								default:
									// Every other element is assigned as a string, leaving any
									// conversion to the column's DataColumn type.
									objDataRow[fieldName] = value;
									break;

							}


						}
						// Sends only the changed row back, using the UPDATE command built from the
						// select above.
						objAdapter.Update(objDataSet, "Quotes");
					}
				}

				return true;
			});
		}
		/// <summary>
		/// Overwrites every listed MessageQueue column for m.MessageID with the values on m. It
		/// returns false when no row has that id and true after a successful update.
		/// </summary>
		public override bool UpdateMessage(Message m)
		{
			return m_oRetry.ExecuteWithRetry((conn, trans) =>
			{
				bool bSuccess = false;
				string selectString;

				SqlDataAdapter objAdapter;
				DataSet objDataSet;
				selectString = "select * from MessageQueue where MessageID = @MessageID";
				using (SqlCommand objSQLCommand = new SqlCommand(selectString, conn, trans))
				{
					objSQLCommand.CommandType = CommandType.Text;
					objSQLCommand.Parameters.AddWithValue("@MessageID", m.MessageID);
					objAdapter = new SqlDataAdapter(objSQLCommand);
					// Needed for the Update call below, for the same reason as in
					// UpdateQuoteFields.
					SqlCommandBuilder objCommandBuilder = new SqlCommandBuilder(objAdapter);
					objDataSet = new DataSet();
					objAdapter.Fill(objDataSet, "MessageQueue");
					if (objDataSet.Tables[0].Rows.Count > 0)
					{
						DataRow objDataRow = objDataSet.Tables[0].Rows[0];
						objDataRow["UserID"] = m.UserID;
						objDataRow["MessageText"] = m.MessageText;
						objDataRow["MessageDate"] = m.MessageDate;
						objDataRow["MessageName"] = m.MessageName;
						objDataRow["MessageID"] = m.MessageID;
						objDataRow["BackGroundProcessing"] = System.Convert.ToBoolean(m.BackGroundProcessing);
						objDataRow["DisplayMessageToUser"] = System.Convert.ToBoolean(m.DisplayMessageToUser);
						objDataRow["ProcessingFinished"] = System.Convert.ToBoolean(m.ProcessingFinished);
						objDataRow["MessageRead"] = System.Convert.ToBoolean(m.MessageRead);
						objDataRow["ErrorOccurred"] = m.ErrorOccurred;


						objAdapter.Update(objDataSet, "MessageQueue");

						// Error text is stored separately through a procedure, and only when the
						// error flag is set and the text is non-empty. A message flagged with an
						// error but carrying no text updates the row alone.
						if (m.ErrorOccurred && !string.IsNullOrEmpty(m.ErrorMessage))
						{
							using (SqlCommand ser = new SqlCommand("AddEditMessageQueueProcessingError", conn, trans))
							{
								ser.CommandType = CommandType.StoredProcedure;
								CreateParams(ser, @"@MessageID", SqlDbType.UniqueIdentifier, m.MessageID);
								CreateParams(ser, @"@ErrorMessage", SqlDbType.VarChar, m.ErrorMessage);
								ser.ExecuteNonQuery();
							}
						}

						bSuccess = true;
					}
				}
				return bSuccess;
			});
		}

		/// <summary>
		/// Always returns a new empty list; no query is run.
		/// </summary>
		public override List<Message> GetMessagesForQuote(Guid QuoteID)
		{
			return new List<Message>();
		}

		/// <summary>
		/// Fetches the next queued message for the current user and machine, or null when there is
		/// none. The lock keeps concurrent callers in this process from running the fetch at the
		/// same time.
		/// </summary>
		public override Message GetNextMessage()
		{
			lock (m_oLockObject)
			{
				return m_oRetry.ExecuteWithRetry(conn =>
				{
					using (SqlCommand objSQLCommand = new SqlCommand("GetNextMessageForUser", conn))
					{
						objSQLCommand.CommandType = CommandType.StoredProcedure;
						objSQLCommand.Parameters.AddWithValue("@UserID", gUserID);
						objSQLCommand.Parameters.AddWithValue("@MachineID", gMachineID);
						SqlDataAdapter objAdapter = new SqlDataAdapter(objSQLCommand);
						DataSet objDataSet = new DataSet();
						objAdapter.Fill(objDataSet, "MessageQueue");

						Message m = null;
						if (objDataSet.Tables[0].Rows.Count > 0)
						{
							m = new Message();
							DataRow objDataRow = objDataSet.Tables[0].Rows[0];
							// UserID is taken from the session's gUserID, not from the row.
							m.UserID = gUserID;
							m.MessageText = (string)objDataRow["MessageText"];
							m.MessageDate = (DateTime)objDataRow["MessageDate"];
							m.MessageName = (string)objDataRow["MessageName"];
							m.MessageID = (Guid)objDataRow["MessageID"];
							// BackGroundProcessing is forced to true and ProcessingFinished to
							// false whatever the row holds, so the returned message always reads
							// as unfinished background work.
							m.BackGroundProcessing = true;
							m.DisplayMessageToUser = System.Convert.ToBoolean(objDataRow["DisplayMessageToUser"]);
							m.ProcessingFinished = false;
							m.MessageRead = System.Convert.ToBoolean(objDataRow["MessageRead"]);

							// A NULL ErrorOccurred leaves the message's default error state and
							// skips the error-text lookup.
							if (objDataRow["ErrorOccurred"] != DBNull.Value)
							{
								m.ErrorOccurred = System.Convert.ToBoolean(objDataRow["ErrorOccurred"]);

								if (m.ErrorOccurred)
								{
									// The error text is looked up on the same connection, and only
									// for rows whose flag is true. A DBNull result leaves
									// ErrorMessage unchanged.
									using (SqlCommand sqlCommandError = new SqlCommand("AcquireProcessingErrorForMessage", conn))
									{
										sqlCommandError.CommandType = CommandType.StoredProcedure;
										CreateParams(sqlCommandError, @"@MessageID", SqlDbType.UniqueIdentifier, m.MessageID);

										object result = sqlCommandError.ExecuteScalar();

										if (result != DBNull.Value)
										{
											m.ErrorMessage = (string)result;
										}
									}
								}
							}
						}

						return m;
					}
				});
			}
		}
		public override bool UpdateLeadTime(Guid QuoteID, XmlNode LineItemMasters)
		{
			// Lead-time updates are not available here; callers get NotSupportedException.
			throw new NotSupportedException();
		}
		/// <summary>
		/// Builds the list of messages to show the current user on this machine, newest first. The
		/// whole read runs under m_oLockObject.
		/// </summary>
		public override MessageList GetDisplayMessages()
		{
			lock (m_oLockObject)
			{
				return m_oRetry.ExecuteWithRetry(conn =>
				{
					MessageList l = new MessageList();
					Message m = null;
					// A row is included when DisplayMessageToUser is 1 and either processing has
					// finished or the message is not background work. For example, Display 1,
					// Background 1, Finished 0 is held back until processing finishes, while
					// Display 1, Background 0 shows at once.
					string query = "select * from MessageQueue where UserID = @UserID AND MachineID = @MachineID AND ((DisplayMessageToUser = 1 AND ProcessingFinished = 1) OR (DisplayMessageToUser = 1 AND BackGroundProcessing = 0)) order by messagedate desc";
					using (SqlCommand cmd = new SqlCommand(query, conn))
					{
						cmd.CommandType = CommandType.Text;
						cmd.Parameters.AddWithValue("@UserID", gUserID);
						cmd.Parameters.AddWithValue("@MachineID", gMachineID);

						SqlDataAdapter objAdapter = new SqlDataAdapter(cmd);
						DataSet objDataSet = new DataSet();
						objAdapter.Fill(objDataSet, "MessageQueue");
						if (objDataSet.Tables[0].Rows.Count > 0)
						{
							foreach (DataRow dr in objDataSet.Tables[0].Rows)
							{
								m = new Message();
								m.UserID = (Guid)dr["UserID"];
								m.MessageText = (string)dr["MessageText"];
								m.MessageDate = (DateTime)dr["MessageDate"];
								m.MessageName = (string)dr["MessageName"];
								m.MessageID = (Guid)dr["MessageID"];
								m.BackGroundProcessing = System.Convert.ToBoolean(dr["BackGroundProcessing"]);
								m.DisplayMessageToUser = System.Convert.ToBoolean(dr["DisplayMessageToUser"]);
								m.ProcessingFinished = System.Convert.ToBoolean(dr["ProcessingFinished"]);
								m.MessageRead = System.Convert.ToBoolean(dr["MessageRead"]);

								if (dr["ErrorOccurred"] != DBNull.Value)
								{
									m.ErrorOccurred = System.Convert.ToBoolean(dr["ErrorOccurred"]);

									if (m.ErrorOccurred)
									{
										// The error-text lookup runs as its own retried call on
										// the connection that call supplies, conn2. It runs once
										// for each row whose error flag is true.
										m_oRetry.ExecuteWithRetry(conn2 =>
										{
											using (SqlCommand sqlCommandError = new SqlCommand("AcquireProcessingErrorForMessage", conn2))
											{
												sqlCommandError.CommandType = CommandType.StoredProcedure;
												CreateParams(sqlCommandError, @"@MessageID", SqlDbType.UniqueIdentifier, m.MessageID);

												object result = sqlCommandError.ExecuteScalar();

												if (result != DBNull.Value)
												{
													m.ErrorMessage = (string)result;
												}
											}
										});
									}
								}

								// Each row gets a new message object, so the list holds one
								// independent entry per row.
								l.Add(m);
							}
						}
					}
					return l;
				});
			}
		}
		#endregion

		#region Resource Scheduling

		/// <summary>
		/// Every method in this region forwards its arguments unchanged to
		/// m_oResourceSchedulingDataAccess and returns its result. No retry wrapper or lock is
		/// added at this level.
		/// </summary>
		public override Dictionary<Guid, string> GetQuoteNotesForQuotes(List<Guid> quoteIDs)
		{
			return m_oResourceSchedulingDataAccess.GetQuoteNotesForQuotes(quoteIDs);
		}

		public override void AddToEmailQueue(Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText)
		{
			m_oResourceSchedulingDataAccess.AddToEmailQueue(lineItemID, fromAddress, toAddresses, body, subject, calendarText);
		}
		public override bool CheckUserAccessToResourceSchedules(Guid UserID)
		{
			return m_oResourceSchedulingDataAccess.CheckUserAccessToResourceSchedules(UserID);
		}
		public override List<DateTime> CheckUserAvailability(Guid userID, List<DateTime> dateTimes)
		{
			return m_oResourceSchedulingDataAccess.CheckUserAvailability(userID, dateTimes);
		}
		public override void DeleteAppointment(string AppointmentID)
		{
			m_oResourceSchedulingDataAccess.DeleteAppointment(AppointmentID);
		}
		public override void DeleteResourceGroup(ResourceSchedulingClassLibrary.ResourceGroup oGroup)
		{
			m_oResourceSchedulingDataAccess.DeleteResourceGroup(oGroup);
		}
		/// <summary>
		/// The table is passed by ref, so the callee can either fill the caller's table or replace
		/// the reference.
		/// </summary>
		public override void FillHistoricalServiceTable(Guid QuoteID, ref DataTable HistoricalInfo)
		{
			m_oResourceSchedulingDataAccess.FillHistoricalServiceTable(QuoteID, ref HistoricalInfo);
		}
		public override DataTable GetAllUsers(int resourceGroupID, bool allowExternalUsers, int licenseID)
		{
			return m_oResourceSchedulingDataAccess.GetAllUsers(resourceGroupID, allowExternalUsers, licenseID);
		}
		public override DataTable GetAppointmentCancellationReasons(int licenseID)
		{
			return m_oResourceSchedulingDataAccess.GetAppointmentCancellationReasons(licenseID);
		}
		public override List<MindFusion.Scheduling.WinForms.DateStyle> GetAvailableSchedulePercentages(DateTime dtStart, DateTime dtEnd, int iResourceGroupID)
		{
			return m_oResourceSchedulingDataAccess.GetAvailableSchedulePercentages(dtStart, dtEnd, iResourceGroupID);
		}
		public override DataTable GetClientInformation(Guid UserID, bool manufacturer, int userContext)
		{
			return m_oResourceSchedulingDataAccess.GetClientInformation(UserID, manufacturer, userContext);
		}
		public override List<ResourceSchedulingClassLibrary.ContactObject> GetContactsForResourceGroup(int iResourceGroupID)
		{
			return m_oResourceSchedulingDataAccess.GetContactsForResourceGroup(iResourceGroupID);
		}
		public override DataTable GetHistoricalServiceTable(Guid QuoteID)
		{
			return m_oResourceSchedulingDataAccess.GetHistoricalServiceTable(QuoteID);
		}
		public override List<ResourceSchedulingClassLibrary.LineItemInformation> GetLineItemsForQuote(Guid QuoteID, int UserContext)
		{
			return m_oResourceSchedulingDataAccess.GetLineItemsForQuote(QuoteID, UserContext);
		}
		public override DataTable GetScheduleInfoForGroupByDate(DateTime dtDate, int iResourceGroupID)
		{
			return m_oResourceSchedulingDataAccess.GetScheduleInfoForGroupByDate(dtDate, iResourceGroupID);
		}
		public override List<ResourceSchedulingClassLibrary.ContactObject> GetSchedulableUsers(int licenseID)
		{
			return m_oResourceSchedulingDataAccess.GetSchedulableUsers(licenseID);
		}
		public override ResourceSchedulingClassLibrary.ServiceInformation GetServiceInfoForAppointment(ResourceSchedulingClassLibrary.AppointmentObject Appointment, int userContext)
		{
			return m_oResourceSchedulingDataAccess.GetServiceInfoForAppointment(Appointment, userContext);
		}
		public override ResourceSchedulingClassLibrary.ServiceInformation GetServiceInfoForQuote(Guid QuoteID, int userContext)
		{
			return m_oResourceSchedulingDataAccess.GetServiceInfoForQuote(QuoteID, userContext);
		}
		public override DataTable GetServiceQuoteSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters)
		{
			return m_oResourceSchedulingDataAccess.GetServiceQuoteSearchResults(SearchParameters);
		}
		public override DataSet GetTouchTimeData(int licenseID)
		{
			return m_oResourceSchedulingDataAccess.GetTouchTimeData(licenseID);
		}
		public override DataTable GetTouchTimeInfoForQuote(ResourceSchedulingClassLibrary.QuoteInformation Quote)
		{
			return m_oResourceSchedulingDataAccess.GetTouchTimeInfoForQuote(Quote);
		}
		public override List<DateTime> GetUnavailableDatesForResourceGroup(int resourceGroupID, bool recentOnly)
		{
			return m_oResourceSchedulingDataAccess.GetUnavailableDatesForResourceGroup(resourceGroupID, recentOnly);
		}
		public override List<DateTime> GetUnavailableDatesForUser(Guid userID, bool recentOnly)
		{
			return m_oResourceSchedulingDataAccess.GetUnavailableDatesForUser(userID, recentOnly);
		}
		public override List<ResourceSchedulingClassLibrary.AppointmentObject> LoadAppointmentsForContacts(List<MindFusion.Scheduling.Contact> alUsers, DateTime dtStartDate, DateTime dtEndDate, int userContext)
		{
			return m_oResourceSchedulingDataAccess.LoadAppointmentsForContacts(alUsers, dtStartDate, dtEndDate, userContext);
		}
		public override List<ResourceSchedulingClassLibrary.ResourceGroup> LoadResourceGroups(Guid UserID, int licenseID)
		{
			return m_oResourceSchedulingDataAccess.LoadResourceGroups(UserID, licenseID);
		}
		public override string SaveAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext)
		{
			return m_oResourceSchedulingDataAccess.SaveAppointment(oAppointment, UserContext);
		}
		public override void SaveAppointmentCancellationReasons(DataTable reasons)
		{
			m_oResourceSchedulingDataAccess.SaveAppointmentCancellationReasons(reasons);
		}
		public override void SaveResourceGroup(ResourceSchedulingClassLibrary.ResourceGroup oGroup, int licenseID)
		{
			m_oResourceSchedulingDataAccess.SaveResourceGroup(oGroup, licenseID);
		}
		public override void SaveTouchTimeInfoForQuote(DataTable LineItemTouchTimes)
		{
			m_oResourceSchedulingDataAccess.SaveTouchTimeInfoForQuote(LineItemTouchTimes);
		}
		public override void SaveUsers(DataTable dtUsers)
		{
			m_oResourceSchedulingDataAccess.SaveUsers(dtUsers);
		}
		public override void SaveUnavailableDatesForUser(Guid userID, List<DateTime> modifiedDateTimes)
		{
			m_oResourceSchedulingDataAccess.SaveUnavailableDatesForUser(userID, modifiedDateTimes);
		}
		public override void SaveUnavailableDatesForResourceGroup(int resourceGroupID, List<DateTime> modifiedDateTimes)
		{
			m_oResourceSchedulingDataAccess.SaveUnavailableDatesForResourceGroup(resourceGroupID, modifiedDateTimes);
		}
		public override void SaveUserContactType(Guid userID, ResourceSchedulingClassLibrary.ContactType type)
		{
			m_oResourceSchedulingDataAccess.SaveUserContactType(userID, type);
		}
		public override void UpdateLineItemDescriptions(List<ResourceSchedulingClassLibrary.LineItemInformation> LineItems)
		{
			m_oResourceSchedulingDataAccess.UpdateLineItemDescriptions(LineItems);
		}
		public override void UpdatePlannedShipDates(Guid QuoteID)
		{
			m_oResourceSchedulingDataAccess.UpdatePlannedShipDates(QuoteID);
		}
		public override void UpdatePlannedShipDates(Guid QuoteID, DateTime Date)
		{
			m_oResourceSchedulingDataAccess.UpdatePlannedShipDates(QuoteID, Date);
		}
		public override void UpdateQuoteToScheduledStatus(ResourceSchedulingClassLibrary.QuoteInformation oQuote)
		{
			m_oResourceSchedulingDataAccess.UpdateQuoteToScheduledStatus(oQuote);
		}
		#endregion

		#region Base Camp
		/// <summary>
		/// Apart from GetServiceReasonCodes and UpdatePriceProtectionStatus, the methods below also
		/// forward straight to m_oResourceSchedulingDataAccess with their arguments unchanged.
		/// </summary>
		public override DataTable GetLineItemInstallationChargesForQuote(Guid QuoteID, UserContexts userContext)
		{
			return m_oResourceSchedulingDataAccess.GetLineItemInstallationChargesForQuote(QuoteID, userContext);
		}
		public override void UpdateConfirmedByForQuotes(string quoteIDs, Guid userID)
		{
			m_oResourceSchedulingDataAccess.UpdateConfirmedByForQuotes(quoteIDs, userID);
		}
		public override ReasonCodeList GetServiceReasonCodes()
		{
			// Reuses GetReasonCodes with a fixed set of flags: the first four false and the last
			// two true.
			return GetReasonCodes(false, false, false, false, true, true);
		}
		public override DataTable GetLineItemAdditionalCharges(Guid gQuoteID)
		{
			return m_oResourceSchedulingDataAccess.GetLineItemAdditionalCharges(gQuoteID);
		}
		public override void SaveLineItemAdditionalCharges(DataTable dtCharges)
		{
			m_oResourceSchedulingDataAccess.SaveLineItemAdditionalCharges(dtCharges);
		}
		public override void SaveLineItemInstallLineModification(LineItemInstallLineModification oLineItemInstallLineModification)
		{
			m_oResourceSchedulingDataAccess.SaveLineItemInstallLineModification(oLineItemInstallLineModification);
		}
		public override List<ResourceSchedulingClassLibrary.AppointmentObject> GetAppointmentsForQuote(Guid gQuoteID)
		{
			return m_oResourceSchedulingDataAccess.GetAppointmentsForQuote(gQuoteID);
		}
		public override List<LineItemInstallLineModification> GetLineItemInstallLineModification(Guid gLineItemID)
		{
			return m_oResourceSchedulingDataAccess.GetLineItemInstallLineModification(gLineItemID);
		}
		public override DataTable GetSchedulableHeldItemsForQuote(Guid gQuoteID)
		{
			return m_oResourceSchedulingDataAccess.GetSchedulableHeldItemsForQuote(gQuoteID);
		}
		public override void UpdateSchedulableHeldItemsForQuote(DataTable oData)
		{
			m_oResourceSchedulingDataAccess.UpdateSchedulableHeldItemsForQuote(oData);
		}
		public override void CompleteAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext)
		{
			m_oResourceSchedulingDataAccess.CompleteAppointment(oAppointment, UserContext);
		}
		public override void CancelAppointment(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext)
		{
			m_oResourceSchedulingDataAccess.CancelAppointment(oAppointment, UserContext);
		}
		public override void UpdateConfirmedByForAppointments(string appointmentIDs, Guid userID)
		{
			m_oResourceSchedulingDataAccess.UpdateConfirmedByForAppointments(appointmentIDs, userID);
		}
		public override DataTable GetQuoteTaskSearchResults(ResourceSchedulingClassLibrary.AppointmentSearchFilter SearchParameters)
		{
			return m_oResourceSchedulingDataAccess.GetQuoteTaskSearchResults(SearchParameters);
		}
		public override DataTable GetClientsForScheduledQuoteTasks()
		{
			return m_oResourceSchedulingDataAccess.GetClientsForScheduledQuoteTasks();
		}
		public override ResourceSchedulingClassLibrary.ServiceInformation GetScheduledTaskQuoteDetails(int quoteWFTaskID, int userContext)
		{
			return m_oResourceSchedulingDataAccess.GetScheduledTaskQuoteDetails(quoteWFTaskID, userContext);
		}
		/// <summary>
		/// The history table is passed by ref, so the callee may fill or replace the caller's
		/// table.
		/// </summary>
		public override void GetScheduledQuoteTaskHistory(int quoteTaskID, ref DataTable historicalInfo)
		{
			m_oResourceSchedulingDataAccess.GetScheduledQuoteTaskHistory(quoteTaskID, ref historicalInfo);
		}
		public override DataTable GetResourceSchedulingSearchResultInfoForQuote(Guid quoteID)
		{
			return m_oResourceSchedulingDataAccess.GetResourceSchedulingSearchResultInfoForQuote(quoteID);
		}

		/// <summary>
		/// Calls UpdatePriceProtectionAndDevFundStatuses with the first flag true and the second
		/// false.
		/// </summary>
		public bool UpdatePriceProtectionStatus(clsQuotation quote)
		{
			return UpdatePriceProtectionAndDevFundStatuses(quote, true, false);
		}

		#endregion
	}
}
