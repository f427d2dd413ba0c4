/*
 * Reads and writes history records for quotes, line item masters and line items in SQL Server,
 * mostly through stored procedures and a few inline statements. Public methods either run on a
 * connection and transaction the caller passes in, so several writes can share one transaction, or
 * hand a delegate to the shared retry wrapper built in the constructor, which supplies the
 * connection (plus a transaction for writes). Every save goes through a Create…Command builder.
 * When the entry has no detail key yet, the builder first inserts the compressed detail list as
 * its own row and then passes that new key to the main insert. Loads map each reader row onto a
 * HistoryEntry or HistoryEntryLineItem and decompress any detail data with Zip.
 * DeleteHistoryItemFromSQL routes clean-up requests to private delete helpers by data type.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Threading.Tasks;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.History;

using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;

using WeltaRia.WebCommon;

namespace ZALDETIA.History
{
	/// <summary>
	/// Holds one retry wrapper and one configuration for its whole lifetime. Any number of calls on
	/// an instance share them.
	/// </summary>
	class HistorySQLDataAccess
	{
		#region Member Variables

		/// <summary>
		/// Supplies the connection string for the retry wrapper and for the methods that open their
		/// own connection, and the AppConfig handed to each HistoryXMLCreation.
		/// </summary>
		private HistoryServiceConfiguration _config;
		/// <summary>
		/// Timeout in seconds applied to every command created here. It replaces the SqlCommand
		/// default of 30 seconds.
		/// </summary>
		private const int COMMAND_TIMEOUT = 90;
		/// <summary>
		/// Built once in the constructor from the configured connection string. Every retried read,
		/// write and delete in this class goes through this one instance.
		/// </summary>
		private SqlServerRetry _sqlRetry;
		/// <summary>
		/// Optional sink for retry errors. It may be null, and RetryLogging then drops the message.
		/// </summary>
		protected Action<IDataAccess.DataAccessLoggingMessage> LoggingAction;
		#endregion
		#region Public Methods
		/// <summary>
		/// Order matters: _config must be set before CreateSqlServerRetry reads its
		/// ConnectionString. LoggingAction can be set afterwards because RetryLogging reads the
		/// field each time it is called, not when the wrapper is built.
		/// </summary>
		public HistorySQLDataAccess(HistoryServiceConfiguration historyConfig
			, Action<IDataAccess.DataAccessLoggingMessage> loggingAction = null)
		{
			_config = historyConfig;
			_sqlRetry = CreateSqlServerRetry(_config.ConnectionString);
			LoggingAction = loggingAction;
		}

		/// <summary>
		/// Passes RetryLogging as the wrapper's error callback, so retry notifications reach
		/// LoggingAction.
		/// </summary>
		private SqlServerRetry CreateSqlServerRetry(string connectionString)
		{
			return new SqlServerRetry(connectionString,RetryLogging);
		}

		/// <summary>
		/// Reports each retried error at Error level. The text gives the wait before the next
		/// attempt, then the error itself on a new line.
		/// </summary>
		private void RetryLogging(RetryError message)
		{
			LoggingAction?.Invoke(new IDataAccess.DataAccessLoggingMessage(IDataAccess.DataAccessLoggingLevel.Error,
				$"An error has occurred that will be retried in {message.CurrentSleepDuration}{Environment.NewLine}{message.Error}"));
		}

		#region History Operations

		/// <summary>
		/// Runs only on the caller's connection and transaction, with no retry. The XML string is
		/// compressed with Zip.ZipData before UpdateQuoteHistoryXMLComp stores it under the quote
		/// ID.
		/// </summary>
		public void SaveQuoteHistoryXML(Guid quoteID, String quoteHistoryXML, SqlConnection conn, SqlTransaction trans)
		{
			using (SqlCommand sqlCommand = new SqlCommand("UpdateQuoteHistoryXMLComp", conn, trans))
			{
				sqlCommand.CommandTimeout = COMMAND_TIMEOUT;
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.Parameters.AddWithValue("@ID", quoteID);
				sqlCommand.Parameters.AddWithValue("@HistoryXMLComp", Zip.ZipData(quoteHistoryXML));
				sqlCommand.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Reuses the same procedure as SaveQuoteHistoryXML but sends SqlBinary.Null, which clears
		/// the stored compressed history instead of removing a row. It is reached only through
		/// DeleteHistoryItemFromSQL.
		/// </summary>
		private void DeleteQuoteHistoryXML(Guid quoteID)
		{
			_sqlRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand pplusCommand = new SqlCommand("UpdateQuoteHistoryXMLComp", conn, trans))
				{
					pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
					pplusCommand.CommandType = CommandType.StoredProcedure;
					pplusCommand.Parameters.AddWithValue("@ID", quoteID);
					pplusCommand.Parameters.AddWithValue("@HistoryXMLComp", SqlBinary.Null);
					pplusCommand.ExecuteNonQuery();
				}
			});
		}
		/// <summary>
		/// CreateCommand
		/// </summary>
		/// <param name="command">string</param>
		/// <param name="cmdType">CommandType</param>
		/// <param name="trans">SqlTransaction</param>
		/// <returns>SqlCommand</returns>
		private SqlCommand CreateCommand(SqlConnection conn, string command, CommandType cmdType, SqlTransaction trans = null)
		{
			// Shared by all insert and detail builders, which set their parameters on the result.
			// The caller owns the returned command and must dispose it.
			SqlCommand cmd = new SqlCommand();

			// Set the command Timeout since some commands can run longer
			cmd.CommandTimeout = COMMAND_TIMEOUT;

			// Create the Command String
			if (!string.IsNullOrEmpty(command))
			{
				cmd.CommandText = command;
			}

			// Set CommandType
			cmd.CommandType = cmdType;

			// Create the SqlConnection
			cmd.Connection = conn;
			// With no transaction given, the command is not enlisted. That is how the read methods
			// and the standalone save use it.
			if (trans != null)
			{
				cmd.Transaction = trans;
			}
			return cmd;
		}

		/// <summary>
		/// Save a quote history entry in the database
		/// </summary>
		/// <remarks>
		/// This method will look up the user name and then call an overload to do the actual database save.
		/// </remarks>
		public Guid SaveQuoteHistory(HistoryEntry he, Guid userId, Guid machineId, DateTime quoteLastModified)
		{
			// The wrapper supplies the connection and transaction, and the overload below does the
			// user name lookup and the insert(s) inside that single transaction.
			return _sqlRetry.ExecuteWithRetry((conn, trans) =>
				SaveQuoteHistory(he, userId, machineId, quoteLastModified, conn, trans));
		}

		public Guid SaveQuoteHistory(HistoryEntry he, Guid userId, Guid machineId, DateTime quoteLastModified
			, SqlConnection sqlConnection, SqlTransaction sqlTransaction)
		{
			// Guid.Empty skips the lookup and keeps whatever UserName the entry already had. If
			// that is empty too, the builder stores NULL.
			if (userId != Guid.Empty)
			{
				he.UserName = SharedSQLDataAccess.GetUserName(userId, sqlConnection, sqlTransaction);
			}
			// MachineID is always overwritten from the argument, even when it is Guid.Empty.
			he.MachineID = machineId;

			// Hands the same connection and transaction to the private core, so the lookup, any
			// detail insert and the history insert all run in one unit.
			return SaveQuoteHistory(he, sqlConnection, quoteLastModified, sqlTransaction);
		}

		/// <summary>
		/// Opens its own connection without the retry wrapper or a transaction. Any detail row and
		/// the history row are therefore written as separate statements. The using block returns
		/// the connection to the pool.
		/// </summary>
		public Guid SaveQuoteHistory(HistoryEntry he, DateTime quoteLastModified)
		{
			using (SqlConnection conn = new SqlConnection(_config.ConnectionString))
			{
				// Get a connection from the _connectionPool.
				conn.Open();
				return SaveQuoteHistory(he, conn, quoteLastModified, null);
			}
		}

		/// <summary>
		/// Only the history insert is awaited. Opening the connection, and any detail insert that
		/// CreateSaveQuoteSQLCommand performs while building the command, run synchronously first.
		/// </summary>
		public async Task<Guid> SaveQuoteHistoryAsync(HistoryEntry he, DateTime quoteLastModified)
		{
			using (SqlConnection conn = new SqlConnection(_config.ConnectionString))
			{
				// Get a connection from the _connectionPool.
				conn.Open();
				using (SqlCommand mySqlCommand = CreateSaveQuoteSQLCommand(he, conn, quoteLastModified, null))
				{
					await mySqlCommand.ExecuteNonQueryAsync();
				}
				// Returns the ID the caller put on the entry, not a value read back from the
				// database.
				return he.ID;
			}
		}
		/// <summary>
		/// Core of the quote save. It builds the insert (possibly writing a detail row along the
		/// way), executes it and returns the entry's own ID.
		/// </summary>
		private Guid SaveQuoteHistory(HistoryEntry he, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
		{
			using (SqlCommand pplusCommand = CreateSaveQuoteSQLCommand(he, pplusConn, quoteLastModified, trans))
			{
				pplusCommand.ExecuteNonQuery();
			}

			return he.ID;
		}

		/// <summary>
		/// Returns an undisposed command that the caller must dispose. Building it can already
		/// write to the database, because a new detail row is inserted here when needed.
		/// </summary>
		private SqlCommand CreateSaveQuoteSQLCommand(HistoryEntry he, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
		{
			SqlCommand pplusCommand = CreateCommand(pplusConn, "InsertQuoteHistory", CommandType.StoredProcedure, trans);
			pplusCommand.Parameters.AddWithValue("@ID", he.ID);
			pplusCommand.Parameters.AddWithValue("@QuoteID", he.QuoteID);

			// The enum is stored as its integer value, and FillQuoteHistory casts it back the same
			// way.
			pplusCommand.Parameters.AddWithValue("@HistoryAction", Convert.ToInt32(he.HistoryAction));
			// Null or empty user names become NULL, so a later load leaves UserName unset.
			if (!string.IsNullOrEmpty(he.UserName))
			{
				pplusCommand.Parameters.AddWithValue("@UserName", he.UserName);
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@UserName", DBNull.Value);
			}
			pplusCommand.Parameters.AddWithValue("@MachineID", he.MachineID);
			pplusCommand.Parameters.AddWithValue("@Sequence", he.Sequence);
			pplusCommand.Parameters.AddWithValue("@QuoteStatus", Convert.ToInt32(he.Status));
			// An empty note is stored as NULL, not as an empty string.
			if (he.Note != null && he.Note.Length > 0)
			{
				pplusCommand.Parameters.AddWithValue("@Note", he.Note);
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@Note", DBNull.Value);
			}
			if (he.AdditionalDetail != null && he.AdditionalDetail.Length > 0)
			{
				pplusCommand.Parameters.AddWithValue("@AdditionalDetail", he.AdditionalDetail);
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@AdditionalDetail", DBNull.Value);
			}
			// Three cases pick the detail key. First, a preset DetailFK reuses an existing detail
			// row. Second, an empty key with, say, three detail headers serialises them,
			// compresses them, inserts them as a new detail row and uses its fresh key. Third, an
			// empty key with no headers stores NULL.
			if (he.DetailFK != Guid.Empty)
			{
				pplusCommand.Parameters.AddWithValue("@DetailFK", he.DetailFK);
			}
			else if (he.HistoryEntryDetailHeaderList.Count > 0)
			{
				// The detail row is written before the history row that refers to it, on the same
				// connection and within the same transaction when one is passed.
				pplusCommand.Parameters.AddWithValue("@DetailFK", AddQuoteHistoryDetail(pplusConn, Zip.ZipData(he.HistoryEntryDetailHeaderList.GetSerialization()), quoteLastModified, trans));
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@DetailFK", DBNull.Value);
			}
			// DateTime.MinValue means "not supplied". The parameter is then left out entirely
			// rather than sent as NULL.
			if (quoteLastModified != DateTime.MinValue)
			{
				pplusCommand.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
			}

			return pplusCommand;
		}

		private Guid AddQuoteHistoryDetail(SqlConnection pplusConn, byte[] data, DateTime quoteLastModified, SqlTransaction trans)
		{
			Guid detailFK = Guid.NewGuid();

			// Uses the caller's connection and transaction, so the detail insert commits or rolls
			// back together with the history insert that follows.
			using (SqlCommand pplusCommand = CreateCommand(pplusConn, "InsertQuoteHistoryDetail", CommandType.StoredProcedure, trans))
			{
				pplusCommand.Parameters.AddWithValue("@ID", detailFK);
				pplusCommand.Parameters.AddWithValue("@Data", data);
				// The same MinValue rule as the history insert applies, so both rows carry the
				// quote timestamp or neither does.
				if (quoteLastModified != DateTime.MinValue)
				{
					pplusCommand.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
				}
				pplusCommand.ExecuteNonQuery();
			}

			return detailFK;
		}

		/// <summary>
		/// The join on QuoteHistory.DetailFK means a detail ID is returned only when a history row
		/// of the given quote refers to it. Otherwise the result is an empty string, whereas the
		/// line item counterparts return null.
		/// </summary>
		public async Task<string> GetQuoteHistoryDetailAsync(Guid quoteId, Guid historyDetailId)
		{
			return await _sqlRetry.ExecuteWithRetryAsync(async conn =>
			{
				string detailsXML = string.Empty;
				string commandText = "SELECT qhd.Data FROM QuoteHistoryDetail qhd "
					+ "INNER JOIN QuoteHistory qh ON qh.DetailFK = qhd.ID "
					+ "WHERE qhd.ID = @HistoryDetailId AND qh.QuoteID = @QuoteId;";
				using (SqlCommand mySqlCommand = CreateCommand(conn, commandText, CommandType.Text))
				{
					mySqlCommand.Parameters.AddWithValue("@HistoryDetailId", historyDetailId);
					mySqlCommand.Parameters.AddWithValue("@QuoteId", quoteId);

					SqlDataReader myReader = await mySqlCommand.ExecuteReaderAsync();

					// Only the first matching row is read. Its compressed Data is turned back into
					// the XML string.
					if (myReader.Read())
					{
						detailsXML = Zip.UnZipData((byte[])myReader["Data"]);
					}
				}
				return detailsXML;
			});
		}

		/// <summary>
		/// Runs on the caller's connection and transaction. It returns null when the quote row is
		/// missing (ExecuteScalar gives null) or its column is NULL. The bytes stay compressed.
		/// </summary>
		public byte[] GetQuoteHistoryXMLComp(Guid quoteId, SqlConnection conn, SqlTransaction trans)
		{
			byte[] historyXmlComp = null;
			using (SqlCommand pplusCommand = new SqlCommand("SELECT HistoryXMLComp FROM Quotes WHERE QuoteID = @QuoteID", conn, trans))
			{
				pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
				pplusCommand.CommandType = CommandType.Text;
				pplusCommand.Parameters.AddWithValue("@QuoteID", quoteId);

				Object rv = pplusCommand.ExecuteScalar();
				if (rv != null && rv != DBNull.Value)
				{
					historyXmlComp = (byte[])rv;
				}
			}
			return historyXmlComp;
		}

		/// <summary>
		/// An empty quote ID returns an empty list without touching the database. Otherwise the
		/// wrapper supplies only a connection, because this is a read.
		/// </summary>
		public HistoryEntryList LoadQuoteHistory(Guid QuoteID)
		{
			if (QuoteID == Guid.Empty)
			{
				return new HistoryEntryList();
			}
			return _sqlRetry.ExecuteWithRetry(conn =>
			{
				HistoryEntryList list = new HistoryEntryList();

				using (SqlCommand pplusCommand = new SqlCommand("LoadQuoteHistory", conn))
				{
					pplusCommand.CommandTimeout = COMMAND_TIMEOUT;

					// Parameters
					pplusCommand.CommandType = CommandType.StoredProcedure;
					pplusCommand.Parameters.AddWithValue("@ID", QuoteID);

					// Rows are added in the order the procedure returns them, and each row is
					// mapped by FillQuoteHistory.
					using (SqlDataReader myReader = pplusCommand.ExecuteReader())
					{
						while (myReader.Read())
						{
							list.Add(FillQuoteHistory(myReader));
						}
					}
				}

				return list;
			});
		}

		/// <summary>
		/// Same query and mapping as LoadQuoteHistory. Only opening the reader is awaited, and each
		/// Read call is synchronous.
		/// </summary>
		public async Task<HistoryEntryList> LoadQuoteHistoryAsync(Guid QuoteID)
		{
			if (QuoteID == Guid.Empty)
			{
				return new HistoryEntryList();
			}
			return await _sqlRetry.ExecuteWithRetryAsync(async conn =>
			{
				HistoryEntryList list = new HistoryEntryList();
				string sqlCommand = "LoadQuoteHistory";

				using (SqlCommand mySqlCommand = new SqlCommand(sqlCommand, conn))
				{
					mySqlCommand.CommandTimeout = COMMAND_TIMEOUT;
					// Parameters
					mySqlCommand.CommandType = CommandType.StoredProcedure;
					mySqlCommand.Parameters.AddWithValue("@ID", QuoteID);

					using (SqlDataReader myReader = await mySqlCommand.ExecuteReaderAsync())
					{
						while (myReader.Read())
						{
							list.Add(FillQuoteHistory(myReader));
						}
					}
				}

				return list;
			});
		}

		/// <summary>
		/// Shared by both quote history loads. The reader's current row must contain every named
		/// column. EntryDate, HistoryAction, ID, MachineID and QuoteID are cast directly and fail
		/// on NULL, while the remaining columns are optional and skipped when NULL.
		/// </summary>
		private HistoryEntry FillQuoteHistory(SqlDataReader myReader)
		{
			HistoryEntry he = new HistoryEntry();
			he.EntryDate = (DateTime)myReader["EntryDate"];
			// The column is unboxed as int first and then converted to the enum, mirroring the
			// Convert.ToInt32 used on save.
			he.HistoryAction = (HistoryAction)((int)myReader["HistoryAction"]);
			he.ID = (Guid)myReader["ID"];
			he.MachineID = (Guid)myReader["MachineID"];
			he.QuoteID = (Guid)myReader["QuoteID"];
			if (myReader["UserName"] != DBNull.Value)
			{
				he.UserName = (string)myReader["UserName"];
			}
			if (myReader["Sequence"] != DBNull.Value)
			{
				he.Sequence = (int)myReader["Sequence"];
			}
			if (myReader["Note"] != DBNull.Value)
			{
				he.Note = (string)myReader["Note"];
			}
			if (myReader["AdditionalDetail"] != DBNull.Value)
			{
				he.AdditionalDetail = (string)myReader["AdditionalDetail"];
			}
			if (myReader["QuoteStatus"] != DBNull.Value)
			{
				he.Status = (QuoteStatus)myReader["QuoteStatus"];
			}
			// The detail list arrives with the row, so it is decompressed and loaded here and
			// needs no separate detail query.
			if (myReader["Data"] != DBNull.Value)
			{
				he.HistoryEntryDetailHeaderList.LoadSerialization(Zip.UnZipData((byte[])myReader["Data"]));
			}
			if (myReader["QuoteLastModified"] != DBNull.Value)
			{
				he.QuoteLastModified = Convert.ToDateTime(myReader["QuoteLastModified"]);
			}
			if (myReader["DetailFK"] != DBNull.Value)
			{
				// Parsed through the string form, so this works whether the provider returns a
				// Guid or text.
				he.DetailFK = new Guid(myReader["DetailFK"].ToString());
			}
			return he;
		}

		/// <summary>
		/// An empty quote ID short-circuits to an empty list. Every row becomes a
		/// LineItemMaster-typed entry, mapped inline rather than by
		/// FillLineItemMasterHistoryFromDB.
		/// </summary>
		public HistoryEntryList LoadLineItemMasterHistory(Guid quoteID, int majorNumber)
		{
			if (quoteID == Guid.Empty)
			{
				return new HistoryEntryList();
			}
			return _sqlRetry.ExecuteWithRetry(conn =>
			{
				HistoryEntryList list = new HistoryEntryList();

				using (SqlCommand pplusCommand = new SqlCommand("GetLineItemMasterHistoryRecords", conn))
				{
					pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
					// Parameters
					pplusCommand.CommandType = CommandType.StoredProcedure;
					pplusCommand.Parameters.AddWithValue("@QuoteID", quoteID);
					pplusCommand.Parameters.AddWithValue("@MajorNumber", majorNumber);

					using (SqlDataReader myReader = pplusCommand.ExecuteReader())
					{
						while (myReader.Read())
						{
							HistoryEntryLineItem he = new HistoryEntryLineItem(LineItemHistoryTypes.LineItemMaster);
							he.EntryDate = (DateTime)myReader["EntryDate"];
							he.HistoryAction = (HistoryAction)((int)myReader["HistoryAction"]);
							he.ID = (Guid)myReader["ID"];
							he.MachineID = (Guid)myReader["MachineID"];
							he.QuoteID = (Guid)myReader["QuoteID"];
							if (myReader["UserName"] != DBNull.Value)
							{
								he.UserName = (string)myReader["UserName"];
							}
							// LineItemID, both master numbers and QuoteHistoryID are required, and
							// a NULL in any of them fails the cast.
							he.LineItemID = (Guid)myReader["LineItemID"];
							he.OldMasterNumber = (int)myReader["OldMasterNumber"];
							he.NewMasterNumber = (int)myReader["NewMasterNumber"];
							he.QuoteHistoryID = (Guid)myReader["QuoteHistoryID"];
							if (myReader["Sequence"] != DBNull.Value)
							{
								he.Sequence = (int)myReader["Sequence"];
							}
							if (myReader["Data"] != DBNull.Value)
							{
								he.HistoryEntryDetailHeaderList.LoadSerialization(Zip.UnZipData((byte[])myReader["Data"]));
							}
							if (myReader["Note"] != DBNull.Value)
							{
								// Note is read with ToString here, while the other loaders cast it
								// to string.
								he.Note = myReader["Note"].ToString();
							}
							if (myReader["DetailFK"] != DBNull.Value)
							{
								he.DetailFK = (Guid)myReader["DetailFK"];
							}
							list.Add(he);
						}
					}
				}

				return list;
			});
		}

		/// <summary>
		/// Same pattern as GetQuoteHistoryXMLComp, but against the line item master row. It returns
		/// null for a missing row or a NULL column and leaves the bytes compressed.
		/// </summary>
		public byte[] GetLineItemMasterHistoryXMLComp(Guid lineItemMasterID, SqlConnection conn, SqlTransaction trans)
		{
			byte[] lineItemMasterHistoryXmlComp = null;
			using (SqlCommand pplusCommand = new SqlCommand("SELECT HistoryXMLComp FROM LineItemMaster WHERE LineItemMasterID = @LineItemMasterID", conn, trans))
			{
				pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
				pplusCommand.CommandType = CommandType.Text;
				pplusCommand.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterID);

				Object rv = pplusCommand.ExecuteScalar();
				if (rv != null && rv != DBNull.Value)
				{
					lineItemMasterHistoryXmlComp = (byte[])rv;
				}
			}
			return lineItemMasterHistoryXmlComp;
		}

		/// <summary>
		/// Runs in the caller's transaction without retry, and compresses the XML before
		/// UpdateLineItemMasterXMLComp stores it.
		/// </summary>
		public void SaveLineItemMasterHistoryXML(Guid lineItemMasterID, String lineItemMasterHistoryXML, SqlConnection conn, SqlTransaction trans)
		{
			using (SqlCommand pplusCommand = new SqlCommand("UpdateLineItemMasterXMLComp", conn, trans))
			{
				pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
				pplusCommand.CommandType = CommandType.StoredProcedure;
				pplusCommand.Parameters.AddWithValue("@ID", lineItemMasterID);
				pplusCommand.Parameters.AddWithValue("@HistoryXMLComp", Zip.ZipData(lineItemMasterHistoryXML));
				pplusCommand.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Clears the compressed line item master history by sending SqlBinary.Null through the
		/// update procedure. It is called only from DeleteHistoryItemFromSQL.
		/// </summary>
		private void DeleteLineItemMasterHistoryXML(Guid lineItemMasterID)
		{
			_sqlRetry.ExecuteWithRetry((conn, trans) =>
			{
				using (SqlCommand pplusCommand = new SqlCommand("UpdateLineItemMasterXMLComp", conn, trans))
				{
					pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
					pplusCommand.CommandType = CommandType.StoredProcedure;
					pplusCommand.Parameters.AddWithValue("@ID", lineItemMasterID);
					pplusCommand.Parameters.AddWithValue("@HistoryXMLComp", SqlBinary.Null);
					pplusCommand.ExecuteNonQuery();
				}
			});
		}

		/// <summary>
		/// Always looks up the user name, even for Guid.Empty, and overwrites any name already on
		/// the entry. SaveLineItemHistory, by contrast, looks it up only when the entry's name is
		/// empty.
		/// </summary>
		public int SaveLineItemMasterHistory(HistoryEntryLineItem he, Guid userId, DateTime quoteLastModified, SqlConnection conn, SqlTransaction trans)
		{
			he.UserName = SharedSQLDataAccess.GetUserName(userId, conn, trans);
			return SaveLineItemMasterHistory(he, conn, quoteLastModified, trans);
		}

		/// <summary>
		/// No user name lookup happens here. The returned value is the count ExecuteNonQueryAsync
		/// reports for the insert procedure.
		/// </summary>
		public async Task<int> SaveLineItemMasterHistoryAsync(HistoryEntryLineItem he, DateTime quoteLastModified)
		{
			return await _sqlRetry.ExecuteWithRetryAsync(async (conn, trans) =>
			{
				using (SqlCommand mySqlCommand = CreateSaveLineItemMasterHistoryCommand(he, conn, quoteLastModified, trans))
				{
					return await mySqlCommand.ExecuteNonQueryAsync();
				}
			});
		}

		/// <summary>
		/// Synchronous core used with a caller's connection and transaction. It returns the count
		/// ExecuteNonQuery reports.
		/// </summary>
		private int SaveLineItemMasterHistory(HistoryEntryLineItem he, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
		{
			using (SqlCommand pplusCommand = CreateSaveLineItemMasterHistoryCommand(he, pplusConn, quoteLastModified, trans))
			{
				return pplusCommand.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Mirrors the quote builder for line item master rows: it adds the line item, master
		/// numbers and parent QuoteHistoryID, and applies the same rules for detail key, NULL text
		/// and omitted timestamp.
		/// </summary>
		private SqlCommand CreateSaveLineItemMasterHistoryCommand(HistoryEntryLineItem he, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
		{
			SqlCommand pplusCommand = CreateCommand(pplusConn, "InsertLineItemMasterHistory", CommandType.StoredProcedure, trans);
			pplusCommand.Parameters.AddWithValue("@ID", he.ID);
			pplusCommand.Parameters.AddWithValue("@LineItemID", he.LineItemID);
			pplusCommand.Parameters.AddWithValue("@QuoteID", he.QuoteID);
			if (he.UserName != null && he.UserName.Length > 0)
			{
				pplusCommand.Parameters.AddWithValue("@UserName", he.UserName);
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@UserName", DBNull.Value);
			}
			pplusCommand.Parameters.AddWithValue("@MachineID", he.MachineID);
			pplusCommand.Parameters.AddWithValue("@Sequence", he.Sequence);
			pplusCommand.Parameters.AddWithValue("@HistoryAction", Convert.ToInt32(he.HistoryAction));
			pplusCommand.Parameters.AddWithValue("@OldMasterNumber", he.OldMasterNumber);
			pplusCommand.Parameters.AddWithValue("@NewMasterNumber", he.NewMasterNumber);
			pplusCommand.Parameters.AddWithValue("@QuoteHistoryID", he.QuoteHistoryID);
			if (he.DetailFK != Guid.Empty)
			{
				pplusCommand.Parameters.AddWithValue("@DetailFK", he.DetailFK);
			}
			else if (he.HistoryEntryDetailHeaderList.Count > 0)
			{
				// Inserts a new line item master detail row in the same transaction and passes its
				// fresh key as @DetailFK.
				pplusCommand.Parameters.AddWithValue("@DetailFK", AddLineItemMasterHistoryDetail(pplusConn, Zip.ZipData(he.HistoryEntryDetailHeaderList.GetSerialization()), quoteLastModified, trans));
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@DetailFK", DBNull.Value);
			}
			if (!String.IsNullOrEmpty(he.Note))
			{
				pplusCommand.Parameters.AddWithValue("@Note", he.Note);
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@Note", DBNull.Value);
			}
			if (quoteLastModified != DateTime.MinValue)
			{
				pplusCommand.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
			}

			return pplusCommand;
		}


		/// <summary>
		/// Same as AddQuoteHistoryDetail but targets the line item master detail procedure. The key
		/// is generated on the client and returned.
		/// </summary>
		private Guid AddLineItemMasterHistoryDetail(SqlConnection pplusConn, byte[] data, DateTime quoteLastModified, SqlTransaction trans)
		{
			Guid detailFK = Guid.NewGuid();

			using (SqlCommand pplusCommand = CreateCommand(pplusConn, "InsertLineItemMasterHistoryDetail", CommandType.StoredProcedure, trans))
			{
				pplusCommand.Parameters.AddWithValue("@ID", detailFK);
				pplusCommand.Parameters.AddWithValue("@Data", data);
				if (quoteLastModified != DateTime.MinValue)
				{
					pplusCommand.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
				}
				pplusCommand.ExecuteNonQuery();
			}

			return detailFK;
		}

		/// <summary>
		/// An empty quote ID short-circuits. Rows for the given major and minor numbers become
		/// LineItem-typed entries that carry both the old and new master and minor numbers.
		/// </summary>
		public HistoryEntryList LoadLineItemHistory(Guid QuoteID, int majorNumber, int minorNumber)
		{
			if (QuoteID == Guid.Empty)
			{
				return new HistoryEntryList();
			}
			return _sqlRetry.ExecuteWithRetry(conn =>
			{
				HistoryEntryList list = new HistoryEntryList();

				using (SqlCommand pplusCommand = new SqlCommand("GetLineItemHistoryRecords", conn))
				{
					pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
					// Parameters
					pplusCommand.CommandType = CommandType.StoredProcedure;
					pplusCommand.Parameters.AddWithValue("@QuoteID", QuoteID);
					pplusCommand.Parameters.AddWithValue("@MajorNumber", majorNumber);
					pplusCommand.Parameters.AddWithValue("@MinorNumber", minorNumber);

					using (SqlDataReader myReader = pplusCommand.ExecuteReader())
					{
						while (myReader.Read())
						{
							HistoryEntryLineItem he = new HistoryEntryLineItem(LineItemHistoryTypes.LineItem);
							he.EntryDate = (DateTime)myReader["EntryDate"];
							he.HistoryAction = (HistoryAction)((int)myReader["HistoryAction"]);
							he.ID = (Guid)myReader["ID"];
							he.MachineID = (Guid)myReader["MachineID"];
							he.QuoteID = (Guid)myReader["QuoteID"];
							if (myReader["UserName"] != DBNull.Value)
							{
								he.UserName = (string)myReader["UserName"];
							}
							// These identity and numbering columns are required, and a NULL fails
							// the cast.
							he.LineItemID = (Guid)myReader["LineItemID"];
							he.OldMasterNumber = (int)myReader["OldMasterNumber"];
							he.OldMinorNumber = (int)myReader["OldMinorNumber"];
							he.NewMasterNumber = (int)myReader["NewMasterNumber"];
							he.NewMinorNumber = (int)myReader["NewMinorNumber"];

							he.QuoteHistoryID = (Guid)myReader["QuoteHistoryID"];
							if (myReader["Sequence"] != DBNull.Value)
							{
								he.Sequence = (int)myReader["Sequence"];
							}
							if (myReader["Data"] != DBNull.Value)
							{
								he.HistoryEntryDetailHeaderList.LoadSerialization(Zip.UnZipData((byte[])myReader["Data"]));
							}
							if (myReader["Note"] != DBNull.Value)
							{
								he.Note = (string)myReader["Note"];
							}
							if (myReader["DetailFK"] != DBNull.Value)
							{
								he.DetailFK = (Guid)myReader["DetailFK"];
							}

							list.Add(he);
						}
					}
				}

				return list;
			});
		}

		/// <summary>
		/// Filters LineItemMasterHistory by its LineItemID column using the master ID and orders by
		/// EntryDate, then Sequence. QuoteID, MachineID and detail Data are not selected, so those
		/// fields stay unset on the results.
		/// </summary>
		public async Task<HistoryEntryList> GetLineItemMasterHistoryAsync(Guid lineItemMasterId)
		{
			return await _sqlRetry.ExecuteWithRetryAsync(async conn =>
			{
				HistoryEntryList rc = new HistoryEntryList();

				string commandText = "SELECT lh.ID, lh.EntryDate, lh.HistoryAction, lh.UserName, lh.Note, lh.DetailFK, lh.QuoteHistoryID, lh.OldMasterNumber, lh.NewMasterNumber, lh.QuoteLastModified "
								   + "FROM LineItemMasterHistory lh "
								   + "WHERE lh.LineItemID = @LineItemMasterId ORDER BY lh.EntryDate, lh.Sequence ASC;";
				using (SqlCommand mySqlCommand = new SqlCommand(commandText, conn))
				{
					mySqlCommand.CommandTimeout = COMMAND_TIMEOUT;

					// Parameters
					mySqlCommand.Parameters.AddWithValue("@LineItemMasterId", lineItemMasterId);

					// Create SqlDataReader and execute
					using (SqlDataReader myReader = await mySqlCommand.ExecuteReaderAsync())
					{
						while (myReader.Read())
						{
							// Mapping depends on the selected column list, and
							// FillLineItemMasterHistoryFromDB reads QuoteLastModified, so that
							// column must stay in the SELECT.
							rc.Add(FillLineItemMasterHistoryFromDB(myReader));
						}
					}
				}
				return rc;
			});
		}

		/// <summary>
		/// The join ensures the detail row belongs to a history entry of this line item master.
		/// When nothing matches, the result is null.
		/// </summary>
		public async Task<string> GetLineItemMasterHistoryDetailAsync(Guid lineItemMasterId, Guid historyDetailId)
		{
			return await _sqlRetry.ExecuteWithRetryAsync(async conn =>
			{
				string data = null;

				string commandText = "SELECT lhd.Data FROM LineItemMasterHistoryDetail lhd "
								   + "INNER JOIN LineItemMasterHistory lh ON lh.DetailFK = lhd.ID "
								   + "WHERE lhd.ID = @HistoryDetailId AND lh.LineItemID = @LineId;";
				using (SqlCommand mySqlCommand = new SqlCommand(commandText, conn))
				{
					mySqlCommand.CommandTimeout = COMMAND_TIMEOUT;
					mySqlCommand.Parameters.AddWithValue("@LineId", lineItemMasterId);
					mySqlCommand.Parameters.AddWithValue("@HistoryDetailId", historyDetailId);

					// Create SqlDataReader and execute
					using (SqlDataReader myReader = await mySqlCommand.ExecuteReaderAsync())
					{
						if (myReader.Read())
						{
							// Only the first matching row is used. Its compressed Data is
							// decompressed into the returned string.
							data = Zip.UnZipData((byte[])myReader["Data"]);
						}
					}
				}
				return data;
			});
		}


		/// <summary>
		/// Like GetLineItemMasterHistoryAsync but against LineItemHistory, and it also selects the
		/// old and new minor numbers.
		/// </summary>
		public async Task<HistoryEntryList> GetLineItemHistoryAsync(Guid lineItemId)
		{
			return await _sqlRetry.ExecuteWithRetryAsync(async conn =>
			{
				HistoryEntryList rc = new HistoryEntryList();

				string commandText = "SELECT lh.ID, lh.EntryDate, lh.HistoryAction, lh.UserName, lh.Note, lh.DetailFK, lh.QuoteHistoryID, lh.OldMasterNumber, "
								   + "lh.NewMasterNumber, lh.OldMinorNumber, lh.NewMinorNumber, lh.QuoteLastModified "
								   + "FROM LineItemHistory lh WHERE lh.LineItemID = @LineItemId ORDER BY lh.EntryDate, lh.Sequence ASC;";
				using (SqlCommand mySqlCommand = new SqlCommand(commandText, conn))
				{
					mySqlCommand.CommandTimeout = COMMAND_TIMEOUT;

					// Parameters
					mySqlCommand.Parameters.AddWithValue("@LineItemId", lineItemId);

					// Create SqlDataReader and execute
					using (SqlDataReader myReader = await mySqlCommand.ExecuteReaderAsync())
					{
						while (myReader.Read())
						{
							rc.Add(FillLineItemHistoryFromDB(myReader));
						}
					}
				}
				return rc;
			});
		}

		/// <summary>
		/// Maps the reduced column set of GetLineItemMasterHistoryAsync. ID, EntryDate,
		/// HistoryAction, QuoteHistoryID, both master numbers and QuoteLastModified are cast
		/// directly and fail on NULL.
		/// </summary>
		private HistoryEntryLineItem FillLineItemMasterHistoryFromDB(SqlDataReader myReader)
		{
			HistoryEntryLineItem he = new HistoryEntryLineItem(LineItemHistoryTypes.LineItemMaster);
			he.ID = (Guid)myReader["ID"];
			he.EntryDate = (DateTime)myReader["EntryDate"];
			he.HistoryAction = (HistoryAction)((int)myReader["HistoryAction"]);
			if (myReader["UserName"] != DBNull.Value)
			{
				he.UserName = (string)myReader["UserName"];
			}
			if (myReader["DetailFK"] != DBNull.Value)
			{
				he.DetailFK = (Guid)myReader["DetailFK"];
			}
			he.QuoteHistoryID = (Guid)myReader["QuoteHistoryID"];
			he.OldMasterNumber = (int)myReader["OldMasterNumber"];
			he.NewMasterNumber = (int)myReader["NewMasterNumber"];
			he.QuoteLastModified = (DateTime)myReader["QuoteLastModified"];

			if (myReader["Note"] != DBNull.Value)
			{
				he.Note = (string)myReader["Note"];
			}
			return he;
		}

		/// <summary>
		/// Same as FillLineItemMasterHistoryFromDB plus the minor numbers, and it tags entries as
		/// LineItem. It is used by GetLineItemHistoryAsync.
		/// </summary>
		private HistoryEntryLineItem FillLineItemHistoryFromDB(SqlDataReader myReader)
		{
			HistoryEntryLineItem he = new HistoryEntryLineItem(LineItemHistoryTypes.LineItem);
			he.ID = (Guid)myReader["ID"];
			he.EntryDate = (DateTime)myReader["EntryDate"];
			he.HistoryAction = (HistoryAction)((int)myReader["HistoryAction"]);
			if (myReader["UserName"] != DBNull.Value)
			{
				he.UserName = (string)myReader["UserName"];
			}
			if (myReader["DetailFK"] != DBNull.Value)
			{
				he.DetailFK = (Guid)myReader["DetailFK"];
			}
			he.QuoteHistoryID = (Guid)myReader["QuoteHistoryID"];
			he.OldMasterNumber = (int)myReader["OldMasterNumber"];
			he.OldMinorNumber = (int)myReader["OldMinorNumber"];
			he.NewMasterNumber = (int)myReader["NewMasterNumber"];
			he.NewMinorNumber = (int)myReader["NewMinorNumber"];
			he.QuoteLastModified = (DateTime)myReader["QuoteLastModified"];

			if (myReader["Note"] != DBNull.Value)
			{
				he.Note = (string)myReader["Note"];
			}
			return he;
		}

		/// <summary>
		/// The join requires a LineItemHistory row of this line item to reference the detail. When
		/// nothing matches, the result is null.
		/// </summary>
		public async Task<string> GetLineItemHistoryDetailAsync(Guid lineItemId, Guid historyDetailId)
		{
			return await _sqlRetry.ExecuteWithRetryAsync(async conn =>
			{
				string data = null;

				string commandText = "SELECT lhd.Data FROM LineItemHistoryDetail lhd "
								   + "INNER JOIN LineItemHistory lh ON lh.DetailFK = lhd.ID "
								   + "WHERE lhd.ID = @HistoryDetailId AND lh.LineItemID = @LineItemId;";
				using (SqlCommand mySqlCommand = new SqlCommand(commandText, conn))
				{
					mySqlCommand.CommandTimeout = COMMAND_TIMEOUT;
					mySqlCommand.Parameters.AddWithValue("@LineItemId", lineItemId);
					mySqlCommand.Parameters.AddWithValue("@HistoryDetailId", historyDetailId);

					// Create SqlDataReader and execute
					using (SqlDataReader myReader = await mySqlCommand.ExecuteReaderAsync())
					{
						if (myReader.Read())
						{
							data = Zip.UnZipData((byte[])myReader["Data"]);
						}
					}
				}
				return data;
			});
		}
		/// <summary>
		/// SaveLineItemHistory
		/// </summary>
		/// <param name="he">HistoryEntryLineItem</param>
		/// <returns>int</returns>
		public int SaveLineItemHistory(HistoryEntryLineItem he, Guid userId, DateTime quoteLastModified)
		{
			// The wrapper supplies a connection and transaction, so the user name lookup, any
			// detail insert and the history insert share one unit.
			return _sqlRetry.ExecuteWithRetry((conn, trans) =>
				SaveLineItemHistory(he, userId, quoteLastModified, conn, trans));
		}

		/// <summary>
		/// Runs in the caller's transaction. A user name already on the entry is kept, and the
		/// lookup runs only when it is null or empty.
		/// </summary>
		public int SaveLineItemHistory(HistoryEntryLineItem he, Guid userId, DateTime quoteLastModified
			, SqlConnection conn, SqlTransaction trans)
		{
			//Don't use the db connection if the username has been passed in via the HistoryEntryLineItem
			if (String.IsNullOrEmpty(he.UserName))
			{
				he.UserName = SharedSQLDataAccess.GetUserName(userId, conn, trans);
			}
			return SaveLineItemHistory(he, conn, quoteLastModified, trans);
		}

		/// <summary>
		/// Skips the user name lookup entirely. It builds and executes the insert inside the
		/// wrapper's transaction and returns the affected-row count.
		/// </summary>
		public int SaveLineItemHistory(HistoryEntryLineItem he, DateTime quoteLastModified)
		{
			var rowsAffected =
				_sqlRetry.ExecuteWithRetry((conn, trans) =>
					CreateSaveLineItemHistoryCommand(he, conn, quoteLastModified, trans).ExecuteNonQuery());
			return rowsAffected;
		}
		/// <summary>
		/// Async form of the overload above, with the same behaviour and no user name lookup.
		/// </summary>
		public async Task<int> SaveLineItemHistoryAsync(HistoryEntryLineItem he, DateTime quoteLastModified)
		{
			return await _sqlRetry.ExecuteWithRetryAsync(async (conn, trans) =>
				await CreateSaveLineItemHistoryCommand(he, conn, quoteLastModified, trans).ExecuteNonQueryAsync());
		}
		/// <summary>
		/// Synchronous core used with a caller's connection and transaction after the user name has
		/// been settled.
		/// </summary>
		private int SaveLineItemHistory(HistoryEntryLineItem he, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
		{
			return CreateSaveLineItemHistoryCommand(he, pplusConn, quoteLastModified, trans).ExecuteNonQuery();
		}

		/// <summary>
		/// Like the line item master builder, plus the old and new minor numbers, and it calls
		/// InsertLineItemHistory. A detail row may be inserted while the command is being built.
		/// </summary>
		private SqlCommand CreateSaveLineItemHistoryCommand(HistoryEntryLineItem he, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
		{
			SqlCommand pplusCommand = CreateCommand(pplusConn, "InsertLineItemHistory", CommandType.StoredProcedure, trans);
			pplusCommand.Parameters.AddWithValue("@ID", he.ID);
			pplusCommand.Parameters.AddWithValue("@LineItemID", he.LineItemID);
			pplusCommand.Parameters.AddWithValue("@QuoteID", he.QuoteID);
			if (he.UserName != null && he.UserName.Length > 0)
			{
				pplusCommand.Parameters.AddWithValue("@UserName", he.UserName);
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@UserName", DBNull.Value);
			}
			pplusCommand.Parameters.AddWithValue("@MachineID", he.MachineID);
			pplusCommand.Parameters.AddWithValue("@Sequence", he.Sequence);
			pplusCommand.Parameters.AddWithValue("@HistoryAction", Convert.ToInt32(he.HistoryAction));
			pplusCommand.Parameters.AddWithValue("@OldMasterNumber", he.OldMasterNumber);
			pplusCommand.Parameters.AddWithValue("@OldMinorNumber", he.OldMinorNumber);
			pplusCommand.Parameters.AddWithValue("@NewMasterNumber", he.NewMasterNumber);
			pplusCommand.Parameters.AddWithValue("@NewMinorNumber", he.NewMinorNumber);
			pplusCommand.Parameters.AddWithValue("@QuoteHistoryID", he.QuoteHistoryID);
			if (he.DetailFK != Guid.Empty)
			{
				pplusCommand.Parameters.AddWithValue("@DetailFK", he.DetailFK);
			}
			else if (he.HistoryEntryDetailHeaderList.Count > 0)
			{
				// The line item detail row is written first, in the same transaction, and its new
				// key becomes @DetailFK.
				pplusCommand.Parameters.AddWithValue("@DetailFK", AddLineItemHistoryDetail(pplusConn, Zip.ZipData(he.HistoryEntryDetailHeaderList.GetSerialization()), quoteLastModified, trans));
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@DetailFK", DBNull.Value);
			}
			if (!String.IsNullOrEmpty(he.Note))
			{
				pplusCommand.Parameters.AddWithValue("@Note", he.Note);
			}
			else
			{
				pplusCommand.Parameters.AddWithValue("@Note", DBNull.Value);
			}
			if (quoteLastModified != DateTime.MinValue)
			{
				pplusCommand.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
			}

			return pplusCommand;
		}


		private Guid AddLineItemHistoryDetail(SqlConnection pplusConn, byte[] data, DateTime quoteLastModified, SqlTransaction trans)
		{
			Guid detailFK = Guid.NewGuid();

			using (SqlCommand pplusCommand = CreateCommand(pplusConn, "InsertLineItemHistoryDetail", CommandType.StoredProcedure, trans))
			{
				pplusCommand.Parameters.AddWithValue("@ID", detailFK);
				pplusCommand.Parameters.AddWithValue("@Data", data);
				if (quoteLastModified != DateTime.MinValue)
				{
					pplusCommand.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
				}
				pplusCommand.ExecuteNonQuery();
			}

			return detailFK;
		}

		/// <summary>
		/// Deletes a quote detail row by its ID inside the wrapper's transaction. History rows that
		/// refer to it through DetailFK are not changed here.
		/// </summary>
		private void DeleteQuoteHistoryDetail(Guid detailId)
		{
			_sqlRetry.ExecuteWithRetry((conn, trans) =>
				{
					string commandText = "DELETE FROM QuoteHistoryDetail WHERE ID = @ID";

					using (SqlCommand pplusCommand = CreateCommand(conn, commandText, CommandType.Text, trans))
					{
						pplusCommand.Parameters.AddWithValue("@ID", detailId);
						pplusCommand.ExecuteNonQuery();
					}
				}
			);
		}

		/// <summary>
		/// Deletes a line item master detail row by ID, with the same retry and transaction
		/// handling as the quote detail delete.
		/// </summary>
		private void DeleteLineItemMasterHistoryDetail(Guid detailId)
		{
			_sqlRetry.ExecuteWithRetry((conn, trans) =>
				{
					string commandText = "DELETE FROM LineItemMasterHistoryDetail WHERE ID = @ID";

					using (SqlCommand pplusCommand = CreateCommand(conn, commandText, CommandType.Text, trans))
					{
						pplusCommand.Parameters.AddWithValue("@ID", detailId);
						pplusCommand.ExecuteNonQuery();
					}
				}
			);
		}

		/// <summary>
		/// Deletes a line item detail row by ID, the third detail table handled this way.
		/// </summary>
		private void DeleteLineItemHistoryDetail(Guid detailId)
		{
			_sqlRetry.ExecuteWithRetry((conn, trans) =>
				{
					string commandText = "DELETE FROM LineItemHistoryDetail WHERE ID = @ID";

					using (SqlCommand pplusCommand = CreateCommand(conn, commandText, CommandType.Text, trans))
					{
						pplusCommand.Parameters.AddWithValue("@ID", detailId);
						pplusCommand.ExecuteNonQuery();
					}
				}
			);
		}
		/// <summary>
		/// GetLineItemHistoryLineNumbers
		/// </summary>
		/// <param name="quoteID">Guid</param>
		/// <returns>LineItemMasterLineNumbers</returns>
		public LineItemMasterLineNumbers GetLineItemHistoryLineNumbers(Guid QuoteID)
		{
			// An empty quote ID returns an empty container without querying. Otherwise each row of
			// the procedure adds one pair of numbers.
			if (QuoteID == Guid.Empty)
			{
				return new LineItemMasterLineNumbers();
			}
			return _sqlRetry.ExecuteWithRetry(conn =>
			{
				LineItemMasterLineNumbers rsn = new LineItemMasterLineNumbers();

				using (SqlCommand pplusCommand = new SqlCommand("GetLineItemHistoryLinenumbersForQuote", conn))
				{
					pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
					// Parameters
					pplusCommand.CommandType = CommandType.StoredProcedure;
					pplusCommand.Parameters.AddWithValue("@QuoteID", QuoteID);

					using (SqlDataReader myReader = pplusCommand.ExecuteReader())
					{
						while (myReader.Read())
						{
							// Columns are read by position, so the procedure must return the two
							// integer columns first and in the order AddItem expects. A NULL in
							// either one makes GetInt32 throw.
							rsn.AddItem(myReader.GetInt32(0), myReader.GetInt32(1));
						}
					}
				}
				return rsn;
			});
		}

		/// <summary>
		/// All checks run inside the delegate. For the "in processing" status, an empty user or an
		/// empty quote, the wrapper still runs but no statement executes. The batch then inserts at
		/// most one history row.
		/// </summary>
		public void SaveQuoteHistoryOnStatusUpdate(Guid QuoteID, QuoteStatus qs, Guid userId, Guid machineId, string note)
		{
			_sqlRetry.ExecuteWithRetry((conn, trans) =>
			{
				//only save quote history if the status is not 'in progress'
				if (qs != QuoteStatus.InProcessing && userId != Guid.Empty && QuoteID != Guid.Empty)
				{
					string commandText = " declare @uname varchar(50)";
					commandText = commandText + " set @uname = (select username from users where userid = '" + userId.ToString() + "')";
					// The insert is guarded by the user name lookup. A user ID that matches no
					// user leaves @uname NULL, and nothing is written without any error.
					commandText = commandText + " if @uname is not null";
					commandText = commandText + " begin";
					commandText = commandText + " INSERT INTO QuoteHistory (ID, QuoteID, MachineID, EntryDate, HistoryAction, UserName, Sequence, QuoteStatus, Note)";
					commandText = commandText + " Values ('" + Guid.NewGuid().ToString()
						+ "', '" + QuoteID.ToString() + "', '" + machineId.ToString() + "', ";
					// The history action is the status value plus 6, while the QuoteStatus column
					// keeps the raw value. For example, status 3 is stored with action 9 and
					// status 3, always with Sequence 1.
					commandText = commandText + "getdate(), " + (Convert.ToInt32(qs) + 6).ToString()
						+ ", @uname, 1, " + Convert.ToInt32(qs).ToString();
					commandText = commandText + ", @Note)";
					commandText = commandText + " end";
					using (SqlCommand pplusCommand =
						new SqlCommand(commandText, conn, trans))
					{
						pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
						// The note is the only bound parameter. A null note is stored as an empty
						// string, not NULL.
						pplusCommand.Parameters.AddWithValue("@Note", note ?? string.Empty);
						pplusCommand.ExecuteNonQuery();
					}
				}
			});
		}

		/// <summary>
		/// Writes one QuoteHistory row with the fixed action value 99 and Sequence 1. The user name
		/// is looked up in the same batch from the user ID, and there is no check here on the IDs.
		/// </summary>
		public void PostEngineeringFinishedMessageHistory(Guid quoteId, Guid userId, Guid machineId)
		{

			_sqlRetry.ExecuteWithRetry((conn, trans) =>
			{
				string commandText = "declare @uname varchar(50)";
				commandText += "set @uname = (select username from users where userid = '" + userId.ToString() + "')";
				commandText += "INSERT INTO QuoteHistory (ID, QuoteID, MachineID, EntryDate, HistoryAction, UserName, Sequence)";
				commandText += "Values ('" + Guid.NewGuid().ToString()
					+ "', '" + quoteId.ToString() + "', '" + machineId.ToString() + "', ";
				commandText += "getdate(), 99, @uname, 1)";

				using (SqlCommand pplusCommand = new SqlCommand(commandText, conn, trans))
				{
					pplusCommand.CommandType = CommandType.Text;
					pplusCommand.CommandTimeout = COMMAND_TIMEOUT;
					pplusCommand.ExecuteNonQuery();
				}
			});
		}

		// For external system support
		public void SaveQuoteHistory(clsQuotation quote, HistoryEntry historyEntry)
		{
			// The INSERT has no column list, so the twelve values must stay in the table's column
			// order. Action 0, user name 'External', Sequence 0 and an empty MachineID are fixed,
			// and EntryDate and QuoteLastModified both use local DateTime.Now.
			_sqlRetry.ExecuteWithRetry((conn, trans) =>
				{
					// The command runs inside the transaction supplied by the retry wrapper.
					using (SqlCommand pplusCommand =
						new SqlCommand("INSERT INTO QuoteHistory VALUES(@HistoryID, @QuoteID, @MachineID, @Date, 0, 'External', 0, @Note, null, @QuoteStatus, @LastModified, null)", conn, trans))
					{
						pplusCommand.Parameters.AddWithValue("@HistoryID", historyEntry.ID);
						pplusCommand.Parameters.AddWithValue("@QuoteID", quote.QuotationID);
						pplusCommand.Parameters.AddWithValue("@MachineID", Guid.Empty);
						pplusCommand.Parameters.AddWithValue("@Date", DateTime.Now);
						// The status is passed as the enum value itself, where other inserts here
						// convert it with Convert.ToInt32 first.
						pplusCommand.Parameters.AddWithValue("@QuoteStatus", quote.Status);
						pplusCommand.Parameters.AddWithValue("@LastModified", DateTime.Now);
						// A null Note is stored as NULL.
						pplusCommand.Parameters.AddWithValue("@Note", (object)historyEntry.Note ?? DBNull.Value);
						pplusCommand.ExecuteNonQuery();
					}
				}
			);
		}
		/// <summary>
		/// Reads the quote's QuoteLastModified, then writes two QuoteHistory rows in one statement.
		/// Both steps share the wrapper's transaction, so the read and the inserts see the same
		/// state.
		/// </summary>
		public void InsertQuoteHistoriesAfterFinishedProcessing(Guid quoteID, QuoteStatus quoteStatus, DateTime lastServerUpdate)
		{
			_sqlRetry.ExecuteWithRetry((conn, trans) =>
				{
					// Fallback when the quote is missing or its QuoteLastModified is NULL: today's
					// date at midnight becomes the timestamp on the update row.
					DateTime quoteLastModified = DateTime.Today;

					using (SqlCommand selectCmd = new SqlCommand("SELECT QuoteLastModified FROM Quotes WHERE QuoteID = @QuoteID", conn, trans))
					{
						selectCmd.CommandTimeout = COMMAND_TIMEOUT;
						selectCmd.Parameters.AddWithValue("@QuoteID", quoteID);

						Object rv = selectCmd.ExecuteScalar();

						if (null != rv && DBNull.Value != rv)
						{
							// Converted through its string form with DateTime.Parse, not cast
							// directly.
							quoteLastModified = DateTime.Parse(rv.ToString());
						}
					}

					// The first row records the status change with Sequence 1 and no note. The
					// second records the server update with Sequence 0, the formatted note, the
					// quote timestamp and a fixed AdditionalDetail marker. Both use user name
					// SchedulerServerProcessing and an empty MachineID.
					using (SqlCommand insertCmd =
								new SqlCommand((
					 @"
                 INSERT INTO QuoteHistory (ID, EntryDate, QuoteID, HistoryAction, MachineID, UserName, Sequence, QuoteStatus, Note, QuoteLastModified, AdditionalDetail)
                 VALUES (NEWID(), GETDATE(), @QuoteID, @HistoryActionForStatus, @MachineID, @UserName, 1, @QuoteStatus, NULL, NULL, NULL) /*for quote status update*/
         	         , (NEWID(), GETDATE(), @QuoteID, @HistoryActionForUpdate, @MachineID, @UserName, 0, @QuoteStatus, @Note, @QuoteLastModified, @AdditionalDetail)"
							), conn, trans)) //for last server update
					{
						insertCmd.CommandTimeout = COMMAND_TIMEOUT;
						insertCmd.Parameters.AddWithValue("@QuoteID", quoteID);
						// Same status-to-action rule as SaveQuoteHistoryOnStatusUpdate. For
						// example, status 2 gives action 8 on the first row.
						insertCmd.Parameters.AddWithValue("@HistoryActionForStatus", (int)quoteStatus + 6);
						insertCmd.Parameters.AddWithValue("@HistoryActionForUpdate", (int)HistoryAction.QuoteUpdated);
						insertCmd.Parameters.AddWithValue("@MachineID", Guid.Empty);
						insertCmd.Parameters.AddWithValue("@UserName", "SchedulerServerProcessing");
						insertCmd.Parameters.AddWithValue("@QuoteStatus", (int)quoteStatus);
						// The time is formatted to the millisecond in a fixed year-month-day
						// pattern, so the note text does not depend on the current culture.
						insertCmd.Parameters.AddWithValue("@Note", string.Format("Update LastServerUpdate: {0}", lastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss.fff")));
						insertCmd.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);
						insertCmd.Parameters.AddWithValue("@AdditionalDetail", "SchedulerUpdateQuoteStatus");
						insertCmd.ExecuteNonQuery();
					}
				});
		}

		/// <summary>
		/// Creates a new HistoryXMLCreation per call from the configured AppConfig and runs it on
		/// the caller's connection and transaction, without retry.
		/// </summary>
		public QuoteHistory CreateQuoteHistoryXML(clsQuotation quote, SqlConnection conn, SqlTransaction trans)
		{
			HistoryXMLCreation hxc = new HistoryXMLCreation(_config.AppConfig);
			return hxc.CreateQuoteHistoryXML(quote, conn, trans);
		}

		/// <summary>
		/// Passes all inputs through to a new HistoryXMLCreation on the caller's transaction. A
		/// null overrideHistoryAction is passed on unchanged.
		/// </summary>
		public HistoryEntry GenerateQuoteHistory(clsQuotation newQuote, QuoteHistory newQuoteHistory, string oldQuoteHistoryXML, HistoryAction? overrideHistoryAction, SqlConnection conn, SqlTransaction trans)
		{
			HistoryXMLCreation hxc = new HistoryXMLCreation(_config.AppConfig);
			return hxc.GenerateQuoteHistory(newQuote, newQuoteHistory, oldQuoteHistoryXML, overrideHistoryAction, conn, trans);
		}

		/// <summary>
		/// This overload takes the old line item master history as a string and runs in the
		/// caller's transaction.
		/// </summary>
		public HistoryEntryList GenerateLineItemMasterHistory(Guid quoteID, Guid parentID, clsLineItemMaster lim, LineItemMasterHistory newLIMHistory, string oldLIMHistory, LineItemMasterHashCode hc
			, string oldAttributeXML, string newAttributeXML, HistoryAction? overrideHistoryAction, SqlConnection conn, SqlTransaction trans)
		{
			HistoryXMLCreation hxc = new HistoryXMLCreation(_config.AppConfig);
			return hxc.GenerateLineItemMasterHistory(quoteID, parentID, lim, newLIMHistory, oldLIMHistory, hc, oldAttributeXML, newAttributeXML, overrideHistoryAction, conn, trans);
		}
		/// <summary>
		/// This overload takes the old history as a LineItemMasterHistory object. Instead of taking
		/// a connection, it runs the generation inside the retry wrapper's connection and
		/// transaction.
		/// </summary>
		public HistoryEntryList GenerateLineItemMasterHistory(Guid quoteID, Guid parentID
		, clsLineItemMaster lim, LineItemMasterHistory newLIMHistory, LineItemMasterHistory oldLIMHistory, LineItemMasterHashCode hc
		, string oldAttributeXML, string newAttributeXML, HistoryAction? overrideHistoryAction)
		{

			return _sqlRetry.ExecuteWithRetry((conn, trans) =>
			{
				HistoryXMLCreation hxc = new HistoryXMLCreation(_config.AppConfig);
				return hxc.GenerateLineItemMasterHistory(quoteID, parentID, lim, newLIMHistory, oldLIMHistory, hc, oldAttributeXML, newAttributeXML, overrideHistoryAction, conn, trans);
			}
			);
		}

		/// <summary>
		/// Runs the deleted-line-item-master generation for the given quote and parent history ID
		/// inside the retry wrapper's transaction.
		/// </summary>
		public HistoryEntryList GenerateDeletedLineItemMasterHistory(clsQuotation newQuote, Guid quoteHistoryID)
		{

			return _sqlRetry.ExecuteWithRetry((conn, trans) =>
			{
				HistoryXMLCreation hxc = new HistoryXMLCreation(_config.AppConfig);
				return hxc.GenerateDeletedLineItemMasterHistory(newQuote, quoteHistoryID, conn, trans);
			});
		}
		/// <summary>
		/// Builds the line item master history XML with a new HistoryXMLCreation on the caller's
		/// connection and transaction.
		/// </summary>
		public LineItemMasterHistory CreateLineItemMasterHistoryXML(clsLineItemMaster lineItemMaster, SqlConnection conn, SqlTransaction trans)
		{
			HistoryXMLCreation hxc = new HistoryXMLCreation(_config.AppConfig);
			return hxc.CreateLineItemMasterHistoryXML(lineItemMaster, conn, trans);
		}



		#endregion

		#region Attribute History Operations

		/// <summary>
		/// LoadAttributeHistoryXml
		/// </summary>
		/// <param name="hashCode">string</param>
		/// <returns>byte[]</returns>
		public byte[] LoadAttributeHistoryXml(Guid lineitemMasterId, string hashCode, int checkDigit, SqlConnection conn, SqlTransaction trans)
		{
			// Skips the database and returns null only when both the hash code and the line item
			// master ID are empty. If just one is missing, the query still runs, and a null hash
			// is sent as an empty string.
			string commandText = "GetAttributeHistoryXML";
			if (string.IsNullOrEmpty(hashCode) && lineitemMasterId == Guid.Empty)
			{
				return null;
			}
			using (SqlCommand mySqlCommand = new SqlCommand(commandText, conn, trans))
			{
				mySqlCommand.CommandTimeout = COMMAND_TIMEOUT;
				mySqlCommand.CommandType = CommandType.StoredProcedure;
				mySqlCommand.Parameters.AddWithValue("@LineitemMasterID", lineitemMasterId);
				mySqlCommand.Parameters.AddWithValue("@CheckDigit", checkDigit);
				mySqlCommand.Parameters.AddWithValue("@HashCode", hashCode ?? String.Empty);

				using (SqlDataReader myReader = mySqlCommand.ExecuteReader())
				{
					// Returns the first column of the first row as raw bytes. No row, or a NULL
					// value, falls through to the final null.
					if (myReader.Read() && !myReader.IsDBNull(0))
					{
						return (byte[])myReader[0];
					}
				}
			}
			return null;
		}

		#endregion

		#endregion
		#region Delete
		/// <summary>
		/// Routes the request to one private delete helper by data type, and each helper runs
		/// inside the retry wrapper. Types without a case are ignored. True is returned every time,
		/// and there is no try/catch here, so anything a helper throws reaches the caller.
		/// </summary>
		public bool DeleteHistoryItemFromSQL(HistoryDataItem historyData)
		{
			switch (historyData.DataType)
			{
				// Clears the compressed quote history XML through the update procedure. The Id is
				// used as the quote ID.
				case HistoryDataType.QuoteHistoryXMLComp:
					DeleteQuoteHistoryXML(historyData.Id);
					break;
				// Deletes the quote detail row whose key is Id.
				case HistoryDataType.QuoteDetail:
					DeleteQuoteHistoryDetail(historyData.Id);
					break;
				// Clears the compressed line item master history XML. The Id is used as the line
				// item master ID.
				case HistoryDataType.LineItemMasterHistoryXMLComp:
					DeleteLineItemMasterHistoryXML(historyData.Id);
					break;
				// Deletes the line item master detail row whose key is Id.
				case HistoryDataType.LineItemMasterDetail:
					DeleteLineItemMasterHistoryDetail(historyData.Id);
					break;
				// Deletes the line item detail row whose key is Id.
				case HistoryDataType.LineItemDetail:
					DeleteLineItemHistoryDetail(historyData.Id);
					break;
			}
			return true;
		}

		#endregion
	}
}
