/*
 * Reads and writes unit configuration data for line item masters in SQL Server, with every
 * database call handed to a SqlServerRetry wrapper that supplies the connection. The configured
 * connection string is kept in two forms. One is used as given. The other has Enlist turned off,
 * so its connections stay out of an ambient System.Transactions transaction. SaveUnitConfigHash
 * and the public UnitHashExists and UnitHashAttributeXmlExists wrappers use the first form, and
 * every other call uses the second. A configuration lives either on the line item master row, as
 * compressed bytes or XML, or in a separate hash store keyed by hash code and check digit.
 * ObtainUnitConfiguration reaches the hash store when the row holds only the hash. New hash rows
 * are inserted only after UnitHashExists finds none for that code and check digit.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Linq;
using ZALDETIA.CommonLibrary.Hashing;
using System.Threading.Tasks;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace FENMERO.UnitConfigurationDataAccess
{
	internal class DataAccessSql
	{
		/// <summary>
		/// Command timeout in seconds (1800 s = 30 minutes), used by every command here except when
		/// a caller passes its own value to the UnitHashExists overload that takes commandTimeOut.
		/// </summary>
		private const Int32 DefaultTimeout = 1800;
		private readonly String _connectionString;
		/// <summary>
		/// Configured connection string re-emitted with Enlist=false; it is built once in the
		/// constructor and also tested for emptiness before the unit configuration query runs.
		/// </summary>
		private readonly String _connectionStringNoEnlist;
		/// <summary>
		/// Wrapper over the string as configured, so its connections may enlist in an ambient
		/// transaction.
		/// </summary>
		private readonly SqlServerRetry m_oRetry;
		/// <summary>
		/// Wrapper over the non-enlisting string, used for all reads except the two existence
		/// checks, and for AddUnitConfigHash and UpdateUnitConfigHashDate.
		/// </summary>
		private readonly SqlServerRetry m_oRetryNoEnlist;

		/// <summary>
		/// The connection string to the SQL database.
		/// </summary>
		public String ConnectionString { get { return this._connectionString; } }

		public DataAccessSql ( Configuration.SqlConfiguration configuration )
		{
			// Load the database connection from the configuration source.
			_connectionString = configuration.SqlConnectionString;
#pragma warning disable CA2100 // Review SQL queries for security vulnerabilities
			// SqlConnectionStringBuilder parses the configured string and writes it back with
			// Enlist=false, so a malformed string throws here at construction rather than on first
			// use.
			_connectionStringNoEnlist = new SqlConnectionStringBuilder(_connectionString) { Enlist = false }.ConnectionString;
#pragma warning restore CA2100 // Review SQL queries for security vulnerabilities
			m_oRetry = new SqlServerRetry(_connectionString);
			m_oRetryNoEnlist = new SqlServerRetry(_connectionStringNoEnlist);
		}      

		/// <summary>
		/// Returns null when no row matches; for a matching row, a NULL hash column becomes an
		/// empty string and a NULL check digit becomes -1.
		/// </summary>
		internal async Task<UnitConfigurationHashCode> GetHashCodeForLineItemMasterAsync(Guid lineItemMasterId)
		{
			return await m_oRetryNoEnlist.ExecuteWithRetryAsync(async conn =>
			{
				const String query = "select UnitConfigHashCode, UnitConfigHashCodeCheckDigit from lineitemmaster where lineitemmasterid = @lineitemmasterid";
				using ( var command = new SqlCommand(query, conn) )
				{
					command.CommandTimeout = DefaultTimeout;
					command.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterId);

					using ( var reader = await command.ExecuteReaderAsync().ConfigureAwait(false) )
					{
						// Only the first row is read, even if the query returns more.
						if ( await reader.ReadAsync().ConfigureAwait(false) )
						{
							var hashCode = String.Empty;
							Int32 checkDigit = -1;
							if ( reader.IsDBNull(0) == false )
								hashCode = reader.GetString(0);
							if ( reader.IsDBNull(1) == false )
								checkDigit = reader.GetInt32(1);
							return new UnitConfigurationHashCode(hashCode, checkDigit);
						}
						else
							return null; // meaning hashcode not found as expected or need to be resolved.
					}
				}
			});  
		}

		/// <summary>
		/// Synchronous twin of GetHashCodeForLineItemMasterAsync, with the same null, empty-string
		/// and -1 results.
		/// </summary>
		internal UnitConfigurationHashCode GetHashCodeForLineItemMaster(Guid lineItemMasterId)
		{
			return m_oRetryNoEnlist.ExecuteWithRetry(conn =>
			{
#pragma warning disable CA2100 // Review SQL queries for security vulnerabilities
				using ( var command = new SqlCommand("select UnitConfigHashCode, UnitConfigHashCodeCheckDigit from lineitemmaster where lineitemmasterid = @lineitemmasterid", conn) )
#pragma warning restore CA2100 // Review SQL queries for security vulnerabilities
				{
					command.CommandTimeout = DefaultTimeout;
					command.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterId);

					using ( var reader = command.ExecuteReader() )
					{
						if ( reader.Read() )
						{
							var hashCode = String.Empty;
							Int32 checkDigit = -1;
							if ( reader.IsDBNull(0) == false )
								hashCode = reader.GetString(0);
							if ( reader.IsDBNull(1) == false )
								checkDigit = reader.GetInt32(1);
							return new UnitConfigurationHashCode(hashCode, checkDigit);
						}
						else
							return null; // meaning hashcode not found as expected or need to be resolved.
					}
				}
			});
		}

		/// <summary>
		/// Obtains the unit configuration for a lineitemmaster.
		/// </summary>
		/// <param name="lineItemMasterId">The lineitemmasterid in question.</param>
		/// <param name="loadFromSecondaryStorage">Delegate which provides access to secondary storage when enabled.</param>
		/// <returns>An awaitable task with the unit configuration details found in the database for the given lineitemmaster.</returns>
		public async Task<UnitConfigurationResult> ObtainUnitConfigurationAsync(Guid lineItemMasterId,
																				Func<String, Int32, byte[]> loadFromSecondaryStorage = null)
		{
			// Runs LoadLineItemMasterUnitConfiguration on a non-enlisted connection and picks one
			// source in this order: hash store bytes, then the row's compressed column, then its
			// XML column.
			return await m_oRetryNoEnlist.ExecuteWithRetryAsync(async conn =>
			{
				String sUnitConfigurationXml = String.Empty;
				byte[] btUnitConfigurationNative = null;
				Byte[] btUnitConfigurationFromServer = null;
				String sUnitConfigurationHashCode = "";
				// -1 marks a missing or unparseable check digit and is passed unchanged to the
				// secondary storage delegate and to LoadUnitConfigHash.
				Int32 iUnitConfigHashCodeCheckDigit = -1;
				const String queryNameLoadLineItemMasterUnitConfiguration = "LoadLineItemMasterUnitConfiguration";

				// Check for actual db connection string before trying to load
				if ( !String.IsNullOrEmpty(_connectionStringNoEnlist) )
				{
#pragma warning disable CA2100 // Review SQL queries for security vulnerabilities
					using ( var oCommand = new SqlCommand(queryNameLoadLineItemMasterUnitConfiguration, conn) )
#pragma warning restore CA2100 // Review SQL queries for security vulnerabilities
					{
						oCommand.CommandTimeout = DefaultTimeout;
						oCommand.CommandType = CommandType.StoredProcedure;
						oCommand.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterId);

						var loadHash = false;
						using ( var oReader = await oCommand.ExecuteReaderAsync().ConfigureAwait(false) )
						{
							if ( await oReader.ReadAsync().ConfigureAwait(false) )
							{
								if ( oReader["UnitConfigHashCode"] != DBNull.Value )
									sUnitConfigurationHashCode = (String)oReader["UnitConfigHashCode"];
								// The value is parsed through ToString so it works whether the
								// column comes back as a number or text; TryParse sets 0 on
								// failure, so the -1 sentinel is restored explicitly.
								if ( oReader["UnitConfigHashCodeCheckDigit"] != DBNull.Value )
									if ( !Int32.TryParse(oReader["UnitConfigHashCodeCheckDigit"].ToString(), out iUnitConfigHashCodeCheckDigit) )
										iUnitConfigHashCodeCheckDigit = -1;

								// The hash path is taken only when both inline columns are NULL
								// and a hash code was read. If the compressed column holds data it
								// wins over the XML column, and a row with neither column and no
								// hash leaves every source empty.
								if ( oReader["UnitConfigurationComp"] == DBNull.Value && oReader["UnitConfiguration"] == DBNull.Value
									&& !String.IsNullOrEmpty(sUnitConfigurationHashCode) )
									loadHash = true;
								else if ( oReader["UnitConfigurationComp"] != DBNull.Value )
									btUnitConfigurationNative = (byte[])oReader["UnitConfigurationComp"];
								else if ( oReader["UnitConfiguration"] != DBNull.Value )
									sUnitConfigurationXml = (String)oReader["UnitConfiguration"];
							}
						}

						// Runs after the reader is disposed, so the same connection is free for
						// the command in LoadUnitConfigHash.
						if ( loadHash )
						{
							// The caller's delegate is tried first; a null return, or no delegate
							// at all, falls back to the LoadUnitConfigHash procedure on this
							// connection.
							if ( loadFromSecondaryStorage != null )
								btUnitConfigurationFromServer = loadFromSecondaryStorage(sUnitConfigurationHashCode, iUnitConfigHashCodeCheckDigit);

							if ( btUnitConfigurationFromServer == null )
								btUnitConfigurationFromServer = LoadUnitConfigHash(conn, sUnitConfigurationHashCode, iUnitConfigHashCodeCheckDigit);
						}
					}
				}

				// The flag passed with the bytes is true for data reached through the hash and
				// false for the row's own compressed column. When no row was read, the XML is
				// still String.Empty and that empty string goes into the result.
				if ( btUnitConfigurationFromServer != null )
					return new UnitConfigurationResult(btUnitConfigurationFromServer, true);
				else if ( btUnitConfigurationNative != null )
					return new UnitConfigurationResult(btUnitConfigurationNative, false);
				else if ( sUnitConfigurationXml != null )
					return new UnitConfigurationResult(sUnitConfigurationXml);
				else
					return new UnitConfigurationResult();
			});
		}

		/// <summary>
		/// Obtains the unit configuration for a lineitemmaster.
		/// </summary>
		/// <param name="lineItemMasterId">The lineitemmasterid in question.</param>
		/// <returns>The unit configuration details found in the database for the given lineitemmaster.</returns>
		public UnitConfigurationResult ObtainUnitConfiguration(Guid lineItemMasterId, Func<String, Int32, byte[]> loadFromSecondaryStorage = null)
		{
			// Synchronous twin of ObtainUnitConfigurationAsync, with the same procedure, the same
			// hash-path test and the same fallback from the delegate to LoadUnitConfigHash.
			return m_oRetryNoEnlist.ExecuteWithRetry(conn =>
			{
				String SqlCommand = "LoadLineItemMasterUnitConfiguration";
				String unitConfigurationXml = String.Empty;
				byte[] unitConfigurationNative = null;
				Byte[] unitConfigurationFromServer = null;
				String sUnitConfigurationHashCode = "";
				Int32 iUnitConfigHashCodeCheckDigit = -1;


				// Check for actual db connection string before trying to load
				if ( !String.IsNullOrEmpty(_connectionStringNoEnlist) )
				{

#pragma warning disable CA2100 // Review SQL queries for security vulnerabilities
					using ( var oCommand = new SqlCommand(SqlCommand, conn) )
#pragma warning restore CA2100 // Review SQL queries for security vulnerabilities
					{
						oCommand.CommandTimeout = DefaultTimeout;
						oCommand.CommandType = CommandType.StoredProcedure;
						oCommand.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterId);

						var loadHash = false;
						using ( var oReader = oCommand.ExecuteReader() )
						{
							if ( oReader.Read() )
							{
								if ( oReader["UnitConfigHashCode"] != DBNull.Value )
									sUnitConfigurationHashCode = (String)oReader["UnitConfigHashCode"];
								if ( oReader["UnitConfigHashCodeCheckDigit"] != DBNull.Value )
									if ( !Int32.TryParse(oReader["UnitConfigHashCodeCheckDigit"].ToString(), out iUnitConfigHashCodeCheckDigit) )
										iUnitConfigHashCodeCheckDigit = -1;

								if ( oReader["UnitConfigurationComp"] == DBNull.Value && oReader["UnitConfiguration"] == DBNull.Value
									&& !String.IsNullOrEmpty(sUnitConfigurationHashCode) )
									loadHash = true;
								else if ( oReader["UnitConfigurationComp"] != DBNull.Value )
									unitConfigurationNative = (byte[])oReader["UnitConfigurationComp"];
								else if ( oReader["UnitConfiguration"] != DBNull.Value )
									unitConfigurationXml = (String)oReader["UnitConfiguration"];
							}
						}
						if ( loadHash )
						{
							if ( loadFromSecondaryStorage != null )
								unitConfigurationFromServer = loadFromSecondaryStorage(sUnitConfigurationHashCode, iUnitConfigHashCodeCheckDigit);

							if ( unitConfigurationFromServer == null )
								unitConfigurationFromServer = LoadUnitConfigHash(conn, sUnitConfigurationHashCode, iUnitConfigHashCodeCheckDigit);
						}
					}
				}

				// Same precedence as the async version: hash bytes, then compressed bytes, then
				// the XML string, which is String.Empty when no row was read.
				if ( unitConfigurationFromServer != null )
					return new UnitConfigurationResult(unitConfigurationFromServer, true);
				else if ( unitConfigurationNative != null )
					return new UnitConfigurationResult(unitConfigurationNative, false);
				else if ( unitConfigurationXml == null )
					return new UnitConfigurationResult();
				else
					return new UnitConfigurationResult(unitConfigurationXml);
			});
		}

		/// <summary>
		/// Builds a parent-to-children map from the rows of
		/// AcquireLineItemIDTableForLineItemMaster. Each parent appears once, its children keep row
		/// order without duplicates, and an empty dictionary is returned when there are no rows.
		/// </summary>
		public Dictionary<Guid, List<Guid>> AcquireLineItemIDsForLineItemMaster(Guid lineItemMasterId)
		{
			return m_oRetryNoEnlist.ExecuteWithRetry(conn =>
			{
				const String queryName = "AcquireLineItemIDTableForLineItemMaster";
				var relatedIDs = new Dictionary<Guid, List<Guid>>();
				using ( var command = new SqlCommand(queryName, conn) )
				{
					command.CommandTimeout = DefaultTimeout;
					command.CommandType = CommandType.StoredProcedure;
					command.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterId);

					using ( SqlDataReader reader = command.ExecuteReader() )
					{
						while ( reader.Read() )
						{
							// IDs are parsed from each column's string form, so a NULL column
							// (DBNull.ToString gives an empty string) makes the Guid constructor
							// throw FormatException.
							var parentId = new Guid(reader["ParentID"].ToString());
							var childId = new Guid(reader["ChildID"].ToString());

							// Create a new list for this parent (or reuse an existing one if the parent already exists)
							List<Guid> children;
							// An existing parent's list is taken out and added back below with the
							// new child; for example, rows (P,A), (P,B), (P,A) leave P mapped to
							// [A, B].
							if ( relatedIDs.ContainsKey(parentId) )
							{
								children = relatedIDs[parentId];
								relatedIDs.Remove(parentId);
							}
							else
								children = new List<Guid>();

							// Add the child ID to the list.
							if ( !children.Contains(childId) )
								children.Add(childId);

							// Assign the child list (new or updated) to the parent ID
							relatedIDs.Add(parentId, children);
						}
					}
				}
				return relatedIDs;
			});
		}

		/// <summary>
		/// Runs the connection-taking overload through the enlisting wrapper, passing on the
		/// connection and transaction that the wrapper supplies.
		/// </summary>
		public void SaveUnitConfigHash(Boolean isUnitConfigurationLoaded, String hashCode,
									   Int32 checkSum, String oldHashCode, Int32 oldCheckSum, 
									   byte[] unitConfigurationNative, Func<byte[]> historyData, Object syncLocker)
		{
			m_oRetry.ExecuteWithRetry((conn, trans) => SaveUnitConfigHash(isUnitConfigurationLoaded, hashCode, checkSum, conn, oldHashCode, oldCheckSum, 
																		  unitConfigurationNative, historyData, syncLocker, trans));
		}


		/// <summary>
		/// An empty hash code returns before locking. Otherwise, if the configuration isn't loaded
		/// or the hash already exists, the hash date is refreshed. If the hash is new, a row is
		/// inserted with the native bytes, the history and the old hash values. For an existing
		/// hash, attribute history is also added when some is given and none is stored yet.
		/// </summary>
		public void SaveUnitConfigHash(Boolean isUnitConfigurationLoaded, String hashCode, Int32 checkSum, SqlConnection conn, 
									   String oldHashCode, Int32 oldCheckSum, byte[] unitConfigurationNative, 
									   Func<byte[]> historyData, Object syncLocker, SqlTransaction trans)
		{
			if ( String.IsNullOrEmpty(hashCode) )
				return;

			// lock throws ArgumentNullException for a null syncLocker; holding it across the
			// existence check and the insert serializes callers that share the same object.
			lock ( syncLocker )
			{
				// If we haven't loaded the unit configuration, only update the unitconfighashdate.
				if ( isUnitConfigurationLoaded == false )
				{
					DataAccessInternalSql.UpdateUnitConfigHashDate(hashCode, checkSum, conn, DefaultTimeout, trans);
					return;
				}

				if ( UnitHashExists(hashCode, checkSum, false, conn, DefaultTimeout, trans) == false )
				{
					// historyData is invoked only once the configuration is known to be loaded, so
					// the history bytes are never built for a date-only update.
					byte[] historyDataSet = historyData();
					DataAccessInternalSql.AddUnitConfigHash(hashCode, checkSum, unitConfigurationNative,
															historyDataSet, 
															conn, DefaultTimeout, oldHashCode, oldCheckSum, trans);
				}
				else
				{
					DataAccessInternalSql.UpdateUnitConfigHashDate(hashCode, checkSum, conn, DefaultTimeout, trans);
					// Do we need to save the attribute history?
					// Get the attribute history data from the object model
					byte[] historyDataSet = historyData();
					// The && order means UnitHashAttributeXmlExists runs only when there is
					// non-empty history to add.
					if ( historyDataSet != null && historyDataSet.Length > 0 && UnitHashAttributeXmlExists(hashCode, checkSum, conn, trans) == false )
						DataAccessInternalSql.AddAttributeHistoryXmlToUnitConfigHash(hashCode, checkSum, historyDataSet, conn, trans);
				}
			}
		}

		/// <summary>
		/// Returns the stored configuration bytes for a hash code and check digit, or null when no
		/// row is found or its first column is NULL.
		/// </summary>
		public async Task<byte[]> LoadUnitConfigHashAsync(String hashCode, Int32 checkDigit)
		{
			return await m_oRetryNoEnlist.ExecuteWithRetryAsync(async conn =>
			{
				return await LoadUnitConfigHashAsync(conn, hashCode, checkDigit).ConfigureAwait(false);
			});
		}

		private async Task<Byte[]> LoadUnitConfigHashAsync(SqlConnection conn, String hashCode, Int32 checkDigit)
		{
			const String queryName = "LoadUnitConfigHash";
			Byte[] unitConfigHash = null;
			using ( var oCommand = new SqlCommand(queryName, conn) )
			{
				oCommand.CommandTimeout = DefaultTimeout;
				oCommand.CommandType = CommandType.StoredProcedure;
				oCommand.Parameters.AddWithValue("@CheckDigit", checkDigit);
				// @HashCode is sent as SQL char rather than the nvarchar that AddWithValue would
				// infer for a string.
				oCommand.Parameters.Add(new SqlParameter("@HashCode", hashCode) { SqlDbType = SqlDbType.Char });

				using ( var oReader = await oCommand.ExecuteReaderAsync().ConfigureAwait(false) )
				{
					// IsDBNullAsync is evaluated only after ReadAsync has returned a row.
					if ( await oReader.ReadAsync().ConfigureAwait(false) &&
						 await oReader.IsDBNullAsync(0).ConfigureAwait(false) == false )
						unitConfigHash = (byte[])oReader[0];
				} 
			}
			return unitConfigHash;
		}

		/// <summary>
		/// Synchronous twin of LoadUnitConfigHashAsync on a non-enlisted connection, with the same
		/// null results.
		/// </summary>
		public Byte[] LoadUnitConfigHash(String hashCode, Int32 checkDigit)
		{
			return m_oRetryNoEnlist.ExecuteWithRetry(conn =>
			{
				return LoadUnitConfigHash(conn, hashCode, checkDigit);
			});
		}

		private Byte[] LoadUnitConfigHash(SqlConnection conn, String hashCode, Int32 checkDigit)
		{
			const String queryName = "LoadUnitConfigHash";
			Byte[] unitConfigHash = null;
			using ( var oCommand = new SqlCommand(queryName, conn) )
			{
				oCommand.CommandTimeout = DefaultTimeout;
				oCommand.CommandType = CommandType.StoredProcedure;
				oCommand.Parameters.AddWithValue("@CheckDigit", checkDigit);
				oCommand.Parameters.Add(new SqlParameter("@HashCode", hashCode) { SqlDbType = SqlDbType.Char });

				using ( var oReader = oCommand.ExecuteReader() )
				{
					if ( oReader.Read() && oReader.IsDBNull(0) == false )
						unitConfigHash = (byte[])oReader[0];
				}
			}
			return unitConfigHash;
		}

		public Boolean UnitHashAttributeXmlExists(String hashCode, Int32 checkDigit)
		{
			// The wrapper's second delegate argument is the transaction, passed to the command
			// despite its name.
			return m_oRetry.ExecuteWithRetry((conn, retry) => UnitHashAttributeXmlExists(hashCode, checkDigit, conn, retry));
		}

		public Boolean UnitHashAttributeXmlExists(String hashCode, Int32 checkDigit, SqlConnection pplusConn, SqlTransaction trans)
		{
			const String queryName = "UnitHashAttributeXMLExists";

			using ( var comm = new SqlCommand(queryName, pplusConn, trans) )
			{
				comm.CommandTimeout = DefaultTimeout;
				comm.CommandType = CommandType.StoredProcedure;
				comm.Parameters.AddWithValue("@CheckSum", checkDigit);
				comm.Parameters.Add(new SqlParameter("@HashCode", hashCode) { SqlDbType = SqlDbType.Char });
				using ( var reader = comm.ExecuteReader() )
				{
					return reader.Read();
				}
			}
		}

		public Boolean UnitHashExists(String hashCode, Int32 checkDigit, Boolean checkAttributeXml)
		{
			return m_oRetry.ExecuteWithRetry((conn, trans) => UnitHashExists(hashCode, checkDigit, checkAttributeXml, conn, DefaultTimeout, trans));
		}

		public Boolean UnitHashExists(String hashCode, Int32 checkDigit, Boolean checkAttributeXml, SqlConnection pplusConn, Int32 commandTimeOut, SqlTransaction trans)
		{
			const String queryName = "UnitHashExists";

			using ( var comm = new SqlCommand(queryName, pplusConn, trans) )
			{
				comm.CommandTimeout = commandTimeOut;
				comm.CommandType = CommandType.StoredProcedure;
				comm.Parameters.AddWithValue("@CheckSum", checkDigit);
				comm.Parameters.Add(new SqlParameter("@HashCode", hashCode) { SqlDbType = SqlDbType.Char });
				comm.Parameters.AddWithValue("@CheckAttributeXML", Convert.ToInt32(checkAttributeXml));
				return comm.ExecuteScalar() != null;
			}
		}

		/// <summary>
		/// Inserts a hash row with no configuration bytes or history, linked to the old hash code
		/// and check sum, only when UnitHashExists finds none. It runs on the non-enlisted
		/// wrapper's connection and transaction.
		/// </summary>
		public void AddUnitConfigHash(String hashCode, Int32 checkDigit, String oldHashCode, Int32 oldCheckSum)
		{
			m_oRetryNoEnlist.ExecuteWithRetry((conn, trans) =>
			{
				if ( UnitHashExists(hashCode, checkDigit, false, conn, DefaultTimeout, trans) == false )
				{
					DataAccessInternalSql.AddUnitConfigHash(hashCode, checkDigit, null, null, conn, DefaultTimeout, oldHashCode, oldCheckSum, trans);
				}
			});
		}

		public void UpdateUnitConfigHashDate(String hashCode, Int32 checkDigit)
		{
			// Update datetime for unitconfighash table only
			m_oRetryNoEnlist.ExecuteWithRetry((conn, trans) =>
			{
				DataAccessInternalSql.UpdateUnitConfigHashDate(hashCode, checkDigit, conn, DefaultTimeout, trans);
			});
		}
	}
}
