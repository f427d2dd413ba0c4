/*
 * Reads and writes contact and user-to-client data for the local store, building provider-specific
 * SQL text for SQL Server, SQL Server CE or SQLite according to m_eCenterpointDBType. The sync and
 * search queries share one visibility rule: two permissions read from the current user's security
 * document choose the FROM clause and whether rows are filtered on Contacts.UserID or
 * UsersToClients.UserID. Unsynced contacts are cached in m_oDataAccessCache behind m_oLockObject
 * and m_oCacheLockObject. The search runs a count query first, then a data query whose nested TOP
 * or LIMIT wrappers cut out one page. User-to-client links are reconciled through a keyed
 * DataTable and a data adapter.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : IDataAccess.IDataAccess
	{
		#region Contacts
		/// <summary>
		/// Returns the contacts that still need uploading, from the cache when it is filled,
		/// otherwise by querying distinct contact IDs and loading each one in full.
		/// </summary>
		public ClientsStructList GetAllContactsForServerSync()
		{
			ClientsStructList clientsStructList = new ClientsStructList();

			// This first check runs without a lock, so calls that find a filled cache never wait
			// on m_oLockObject.
			if (m_oDataAccessCache != null && m_oDataAccessCache.Contacts != null)
			{
				clientsStructList = m_oDataAccessCache.Contacts;
			}
			else
			{
				lock (m_oLockObject)
				{
					// The check is repeated inside the lock: a thread that waited while another
					// filled the cache uses that result instead of querying again.
					if (m_oDataAccessCache != null && m_oDataAccessCache.Contacts != null)
					{
						clientsStructList = m_oDataAccessCache.Contacts;
					}
					else
					{

						using (DbConnection Connection = GetDBConnection())
						{
							XmlDocument User = GetUserSecurityXmlDocument(Connection);
							// The two flags give three cases. With SeeAllContacts, every contact
							// is read from the plain Contacts table. With only the
							// associated-clients right, the query joins through ContactsToClients
							// and UsersToClients and filters on UsersToClients.UserID. With
							// neither, only contacts whose Contacts.UserID is the current user are
							// read.
							bool SecurityOnClientsAssociatedToUser = UserSecurityParser.ValidateSecurity(User, "SeeAllContactsForAssociatedClients", true);
							bool SeeAllContactsAllowed = UserSecurityParser.ValidateSecurity(User, "SeeAllContacts", true);

							// download contacts for associated clients and contacts created by the user
							string selectString = "select distinct contacts.clientid ";
							selectString += " FROM ";
							if (SecurityOnClientsAssociatedToUser && !SeeAllContactsAllowed)
							{
								selectString += " (Contacts INNER JOIN ContactsToClients ON Contacts.[ClientID] = ContactsToClients.[ContactID]) INNER JOIN UsersToClients ON ContactsToClients.[ClientID] = UsersToClients.[ClientID] ";
							}
							else
							{
								selectString += " contacts ";
							}
							selectString += " where ";
							// Tracks whether the text still ends right after WHERE, so the next
							// condition is written without AND; it starts true because WHERE is
							// always appended.
							bool where = true;

							if (!SecurityOnClientsAssociatedToUser && !SeeAllContactsAllowed)
							{
								if (where)
								{
									selectString = selectString + " Contacts.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
									where = false;
								}
								else
									selectString = selectString + " AND Contacts.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
							}
							else if (SecurityOnClientsAssociatedToUser && !SeeAllContactsAllowed)
							{
								if (where)
								{
									selectString = selectString + " UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
									where = false;
								}
								else
									selectString = selectString + " AND UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
							}

							// filter out only those contacts that has not been marked as uploaded
							if (where)
							{
								// With SeeAllContacts the sync condition is the only one, so it
								// follows WHERE directly.
								selectString += " (Synced = 0 or Synced is null) ";
							}
							else
							{
								selectString += " AND (Synced = 0 or Synced is null) ";
							}


							DbCommand Command = DBFactory.GetCommand(m_eCenterpointDBType, selectString, Connection);
							Command.CommandType = CommandType.Text;

							using (DbDataReader myreader = Command.ExecuteReader())
							{
								while (myreader.Read())
								{
									ClientsStruct client = new ClientsStruct();
									client.ClientID = myreader.GetGuid(0);
									// Only the ID comes from this query; GetClientInfo fills the
									// rest of the struct from that ID.
									GetClientInfo(ref client);
									clientsStructList.Add(client);
								}
							}
						}
						// The cache is written under its own lock and only when a cache object
						// exists; the list stored is the same instance returned to this caller.
						lock (m_oCacheLockObject)
						{
							if (m_oDataAccessCache != null)
							{
								m_oDataAccessCache.Contacts = clientsStructList;
							}
						}
					}
				}
			}
			return clientsStructList;
		}

		/// <summary>
		/// Mark the given contact as synced
		/// </summary>
		/// <param name="contactID">the contact to be set as synced</param>
		public void SetContactAsSycned(Guid contactID)
		{
			// Opens a connection for this one update and disposes it when MarkAsSynced returns.
			using (DbConnection connection = GetDBConnection())
			{
				MarkAsSynced(contactID, connection);
			}
		}
		#endregion


		#region Search

		/// <summary>
		/// Page 0 and size 0 turn paging off, so every match is returned sorted by ShipLastName
		/// ascending and maxPage stays 1.
		/// </summary>
		public ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList)
		{
			int maxPage = 1;
			return PerformContactSearch(searchList, 0, 0, null, true, ref maxPage);
		}

		/// <summary>
		/// Runs two queries on one connection: a count of distinct matching contacts that sets
		/// maxPage, then the data query for the requested page, order and direction.
		/// </summary>
		public ClientsStructSearchResultList PerformContactSearch(SqlSearchList searchList, int currentPage, int contactsPerPage, string orderBy, bool ascending, ref int maxPage)
		{
			ClientsStructSearchResultList c = new ClientsStructSearchResultList();
			using (DbConnection Connection = GetDBConnection())
			{
				XmlDocument User = GetUserSecurityXmlDocument(Connection);
				bool SecurityOnClientsAssociatedToUser = UserSecurityParser.ValidateSecurity(User, "SeeAllContactsForAssociatedClients", true);
				bool SeeAllContactsAllowed = UserSecurityParser.ValidateSecurity(User, "SeeAllContacts", true);
				// Paging needs both values above zero; otherwise all matching rows are returned in
				// one set.
				bool Paging = (currentPage > 0 && contactsPerPage > 0);
				bool FirstPageForPaging = Paging && currentPage == 1;

				//Step 1: get the row count to know the limits when using paging
				StringBuilder sqlDto = new StringBuilder();
				StringBuilder sqlWc = new StringBuilder();

				bool firstSqlParamter = true;

				// Each search entry becomes one condition and the conditions are joined with AND.
				// Integer values go in unquoted, string values go in single quotes, and any other
				// field type throws.
				if (searchList.Count > 0)
				{
					sqlWc.Append(" WHERE ");
					foreach (ZALDETIA.CommonLibrary.NameValue.SqlSearch wc in searchList)
					{
						if (!firstSqlParamter)
						{
							sqlWc.Append(" AND ");
						}
						else
						{
							firstSqlParamter = false;
						}

						// The helper converts the search text first; NeedsLikeClause then picks
						// LIKE or = from that converted text.
						string search = ZALDETIA.CommonLibrary.SQLHelper.MakeSQLStatementForWCSearchWithSQLWCSupport(wc.Search);

						if (ZALDETIA.CommonLibrary.SQLHelper.NeedsLikeClause(search))
						{
							sqlWc.Append(wc.FieldName + " LIKE ");
						}
						else
						{
							sqlWc.Append(wc.FieldName + " = ");
						}
						if (wc.FieldType == typeof(int))
						{
							sqlWc.Append(search);
						}
						else if (wc.FieldType == typeof(String))
						{
							sqlWc.Append("'" + search + "'");
						}
						else
						{
							throw new Exception("Unhandled search type of " + wc.FieldType.ToString() + " found.");
						}

					}
				}

				// Same visibility rule as the sync query; AND is used only when a search condition
				// was written before it.
				if (!SecurityOnClientsAssociatedToUser && !SeeAllContactsAllowed)
				{
					if (firstSqlParamter)
						sqlWc.Append(" Contacts.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID));
					else
						sqlWc.Append(" AND Contacts.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID));
				}
				else if (SecurityOnClientsAssociatedToUser && !SeeAllContactsAllowed)
				{
					if (firstSqlParamter)
						sqlWc.Append(" UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID));
					else
						sqlWc.Append(" AND UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID));
				}

				// Stays -1 if the count query returns no row.
				int maxRows = -1;
				sqlDto = new StringBuilder();
				// Counting over a DISTINCT subquery makes a contact reached through several joined
				// client rows count once.
				sqlDto.Append("SELECT COUNT(*) as MaxContacts FROM ( SELECT DISTINCT Contacts.[ClientID] FROM ");
				if (SecurityOnClientsAssociatedToUser && !SeeAllContactsAllowed)
				{
					sqlDto.Append(" (Contacts INNER JOIN ContactsToClients ON Contacts.[ClientID] = ContactsToClients.[ContactID]) INNER JOIN UsersToClients ON ContactsToClients.[ClientID] = UsersToClients.[ClientID] ");
				}
				else
				{
					sqlDto.Append(" Contacts ");
				}
				sqlDto.Append(sqlWc);
				sqlDto.Append(" ) countquery");

				DbCommand TierCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlDto.ToString(), Connection);
				TierCommand.CommandType = CommandType.Text;
				using (DbDataReader reader = TierCommand.ExecuteReader())
				{
					while (reader.Read())
					{
						// A DBNull count is taken as 1.
						maxRows = (reader["MaxContacts"] != System.DBNull.Value ? Convert.ToInt32(reader["MaxContacts"]) : 1);
						if (Paging)
						{
							// Ceiling division: 45 rows at 20 per page gives (45 + 19) / 20 = 3
							// pages.
							maxPage = (maxRows + contactsPerPage - 1) / contactsPerPage;
						}
					}
				}

				sqlDto = new StringBuilder();


				//Step 2:  SQL Server CE needs the TOP count in parentheses; SQLite takes LIMIT at the end of each SELECT
				string innerLimit = string.Empty, middleLimit = string.Empty;
				// The first page needs no nesting: a single TOP, or a LIMIT for SQLite, takes the
				// first contactsPerPage rows in the requested order.
				if (FirstPageForPaging)
				{
                    switch (m_eCenterpointDBType)
                    {
                        case DataProviderType.SqlServer:
                            sqlDto.Append("SELECT DISTINCT TOP " + contactsPerPage.ToString());
							break;
						case DataProviderType.SQLCE:
							sqlDto.Append("SELECT DISTINCT TOP (" + contactsPerPage.ToString() + ")");
							break;
						// SQLite has no TOP, so the limits are kept here and appended after the
						// matching ORDER BY clauses further down.
						case DataProviderType.SQLite:
							sqlDto.Append("SELECT DISTINCT");
							innerLimit = " LIMIT " + contactsPerPage.ToString();
							break;
					}
				}
				else
				{
					if (Paging)
					{
						// Later pages nest three queries. The inner one takes the first
						// currentPage * contactsPerPage rows in the requested order, the middle
						// one reverses the order and takes the last page's worth, and the outer
						// one restores the order. Example for the last page: page 3 at 20 per page
						// with 45 rows gives 60 > 45, so lastPageSize = 45 - (1 * 20 + 20) = 5,
						// and the middle query keeps rows 41 to 45.
						if (((currentPage - 1) * contactsPerPage) + contactsPerPage > maxRows)
						{
							int lastPageSize = maxRows - (((currentPage - 2) * contactsPerPage) + contactsPerPage);
                            switch (m_eCenterpointDBType)
                            {
                                case DataProviderType.SqlServer:
                                    sqlDto.Append("SELECT * FROM ( SELECT TOP " + lastPageSize.ToString() + " * FROM ( SELECT DISTINCT TOP " + (((currentPage - 1) * contactsPerPage) + contactsPerPage).ToString());
									break;
								case DataProviderType.SQLCE:
									sqlDto.Append("SELECT * FROM ( SELECT TOP (" + lastPageSize.ToString() + ") * FROM ( SELECT DISTINCT TOP (" + (((currentPage - 1) * contactsPerPage) + contactsPerPage).ToString() + ")");
									break;
								case DataProviderType.SQLite:
									sqlDto.Append("SELECT * FROM ( SELECT * FROM ( SELECT DISTINCT");
									innerLimit = " LIMIT " + (((currentPage - 1) * contactsPerPage) + contactsPerPage).ToString();
									middleLimit = " LIMIT " + lastPageSize.ToString();
									break;
							}
						}
						else
						{
                            // Full page example: page 2 at 20 per page with 45 rows gives 40 <=
                            // 45, so the inner query takes the top 40 and the middle one keeps the
                            // last 20 of them, which are rows 21 to 40.
                            switch (m_eCenterpointDBType)
                            {
                                case DataProviderType.SqlServer:
                                    sqlDto.Append("SELECT * FROM ( SELECT TOP " + contactsPerPage.ToString() + " * FROM ( SELECT DISTINCT TOP " + (((currentPage - 1) * contactsPerPage) + contactsPerPage).ToString());
									break;
								case DataProviderType.SQLCE:
									sqlDto.Append("SELECT * FROM ( SELECT TOP (" + contactsPerPage.ToString() + ") * FROM ( SELECT DISTINCT TOP (" + (((currentPage - 1) * contactsPerPage) + contactsPerPage).ToString() + ")");
									break;
								case DataProviderType.SQLite:
									sqlDto.Append("SELECT * FROM ( SELECT * FROM ( SELECT DISTINCT");
									innerLimit = " LIMIT " + (((currentPage - 1) * contactsPerPage) + contactsPerPage).ToString();
									middleLimit = " LIMIT " + contactsPerPage.ToString();
									break;
							}
						}
					}
					else
					{
						// Without paging a plain DISTINCT select returns every match.
						sqlDto.Append("SELECT DISTINCT");
					}
				}
				sqlDto.Append(" contacts.ClientID, contacts.ShipName, contacts.ShipFirstName, contacts.ShipLastName, contacts.ShipAddr1, contacts.ShipAddr2, ");
				sqlDto.Append(" contacts.ShipCity, contacts.ShipState, contacts.ShipZip, contacts.ShipPhone, contacts.ShipFax, ");
				sqlDto.Append(" contacts.BillName, contacts.BillAddr1, contacts.BillAddr2, contacts.BillCity, contacts.BillZip, contacts.BillState, contacts.BillPhone, contacts.BillFax ");
				sqlDto.Append(" FROM ");
				if (SecurityOnClientsAssociatedToUser && !SeeAllContactsAllowed)
				{
					sqlDto.Append(" (Contacts INNER JOIN ContactsToClients ON Contacts.[ClientID] = ContactsToClients.[ContactID]) INNER JOIN UsersToClients ON ContactsToClients.[ClientID] = UsersToClients.[ClientID] ");
				}
				else
				{
					sqlDto.Append(" Contacts ");
				}
				sqlDto.Append(sqlWc);
				// With no order column given, results sort by ShipLastName.
				string effectiveOrderBy = string.IsNullOrEmpty(orderBy) ? "ShipLastName" : orderBy;
				sqlDto.Append(" ORDER BY " + effectiveOrderBy);
				sqlDto.Append(ascending ? " ASC" : " DESC");
				// Empty except for SQLite, where it limits the innermost select.
				sqlDto.Append(innerLimit);
				if (Paging && !FirstPageForPaging)
				{

					// Closes the wrappers opened above. The middle level sorts in the opposite
					// direction so its TOP or LIMIT takes rows from the end of the inner set, and
					// the outer level sorts them back.
					sqlDto.Append(" ) subquery ORDER BY " + effectiveOrderBy);
					sqlDto.Append(ascending ? " DESC" : " ASC");
					sqlDto.Append(middleLimit);
					sqlDto.Append(" ) subquery2 ORDER BY " + effectiveOrderBy);
					sqlDto.Append(ascending ? " ASC" : " DESC");
				}

				DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, sqlDto.ToString(), Connection);
				command.CommandType = CommandType.Text;

				using (DbDataReader reader = command.ExecuteReader())
				{
					while (reader.Read())
					{
						ClientsStructSearchResult client = new ClientsStructSearchResult();
						// ClientID is cast directly to Guid; every text column maps DBNull to
						// null.
						client.ContactID = (Guid)reader["ClientID"];
						client.ShipName = (reader["ShipName"] != System.DBNull.Value ? (string)reader["ShipName"] : null);
						client.ShipFirstName = (reader["ShipFirstName"] != System.DBNull.Value ? (string)reader["ShipFirstName"] : null);
						client.ShipLastName = (reader["ShipLastName"] != System.DBNull.Value ? (string)reader["ShipLastName"] : null);
						client.ShipAddress1 = (reader["ShipAddr1"] != System.DBNull.Value ? (string)reader["ShipAddr1"] : null);
						client.ShipAddress2 = (reader["ShipAddr2"] != System.DBNull.Value ? (string)reader["ShipAddr2"] : null);
						client.ShipCity = (reader["ShipCity"] != System.DBNull.Value ? (string)reader["ShipCity"] : null);
						client.ShipState = (reader["ShipState"] != System.DBNull.Value ? (string)reader["ShipState"] : null);
						client.ShipPotalCode = (reader["ShipZip"] != System.DBNull.Value ? (string)reader["ShipZip"] : null);
						client.ShipPhone = (reader["ShipPhone"] != System.DBNull.Value ? (string)reader["ShipPhone"] : null);
						client.ShipFax = (reader["ShipFax"] != System.DBNull.Value ? (string)reader["ShipFax"] : null);

						client.BillName = (reader["BillName"] != System.DBNull.Value ? (string)reader["BillName"] : null);
						client.BillAddress1 = (reader["BillAddr1"] != System.DBNull.Value ? (string)reader["BillAddr1"] : null);
						client.BillAddress2 = (reader["BillAddr2"] != System.DBNull.Value ? (string)reader["BillAddr2"] : null);
						client.BillCity = (reader["BillCity"] != System.DBNull.Value ? (string)reader["BillCity"] : null);
						client.BillState = (reader["BillState"] != System.DBNull.Value ? (string)reader["BillState"] : null);
						client.BillPotalCode = (reader["BillZip"] != System.DBNull.Value ? (string)reader["BillZip"] : null);
						client.BillPhone = (reader["BillPhone"] != System.DBNull.Value ? (string)reader["BillPhone"] : null);

						client.BillFax = (reader["BillFax"] != System.DBNull.Value ? (string)reader["BillFax"] : null);
						c.Add(client);
					}
					// Returning inside the using blocks still disposes the reader and the
					// connection.
					return c;
				}
			}
		}
		#endregion


		#region User Management
		/// <summary>
		/// Add the given user clients
		/// </summary>
		/// <param name="alClients">The list of clients</param>
		/// <param name="UserID">The user id to add clients</param>
		/// <param name="Connection">The connection to database</param>
		/// <returns></returns>
		public bool AddUserClients(List<Guid> alClients, Guid UserID, DbConnection Connection)
		{
			HashSet<Guid> set = new HashSet<Guid>();
			if (alClients != null)
				foreach (Guid id in alClients)
					set.Add(id);
			DataTable t = new DataTable("UsersToClients");
			DataColumn uidc = t.Columns.Add("UserID", typeof(Guid));
			DataColumn cidc = t.Columns.Add("ClientID", typeof(Guid));
			// The key on both columns matches the table's one row per user and client pair.
			t.PrimaryKey = new DataColumn[] { uidc, cidc };
			DbCommand GetCommand = Connection.CreateCommand();
			GetCommand.CommandText = "SELECT UserID,ClientID FROM UsersToClients WHERE UserID = ?";
			DbParameter GetParameter = DBFactory.GetParameter(m_eCenterpointDBType);
			GetParameter.DbType = DbType.Guid;
			GetParameter.Value = UserID;
			GetCommand.Parameters.Add(GetParameter);
			// Filling through the adapter loads the existing rows unchanged, so only later edits
			// are sent by Update.
			DbDataAdapter adapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, GetCommand);
			adapter.Fill(t);

			// Builds the insert command on the first pass and the delete command on the second.
			// SourceColumn binds each parameter to the row's column value; no update command is
			// set because rows are only ever added or deleted.
			for (int I = 0; I <= 1; I++)
			{
				DbCommand ManageCommand = Connection.CreateCommand();
				ManageCommand.CommandText = (I == 0) ? "INSERT INTO UsersToClients (UserID,ClientID) VALUES (?,?)"
					: "DELETE FROM UsersToClients WHERE UserID = ? AND ClientID = ?";
				DbParameter UserIDParameter = DBFactory.GetParameter(m_eCenterpointDBType);
				UserIDParameter.DbType = DbType.Guid;
				UserIDParameter.Value = UserID;  // this will always be the same thus no "update" as its part of the PK.
				UserIDParameter.SourceColumn = "UserID";
				ManageCommand.Parameters.Add(UserIDParameter);
				DbParameter ClientIDParameter = DBFactory.GetParameter(m_eCenterpointDBType);
				ClientIDParameter.DbType = DbType.Guid;
				ClientIDParameter.SourceColumn = "ClientID";
				ManageCommand.Parameters.Add(ClientIDParameter);
				// and because it is the PK, we don't need to update it.
				if (I == 0)
					adapter.InsertCommand = ManageCommand;
				else
					adapter.DeleteCommand = ManageCommand;
			}

			// Example: stored {A, B} and list {B, C}. A is marked deleted, B is dropped from the
			// set as already present, and C is left in the set to be inserted.
			foreach (DataRow r in t.Rows)
			{
				Guid ClientID = (Guid)r[1];
				if (set.Contains(ClientID))
				{  // if we have it (and its already in the database thanks to filling it above) remove it from the list we want to add!
					set.Remove(ClientID);
				}
				else
				{	// if we don't have it, remove it thus deleting it from the database
					r.Delete(); // the orginal value is kept so the adapter can figure out what to delete
				}
			}

			foreach (Guid ID in set)
			{
				DataRow r = t.NewRow();
				r[0] = UserID;
				r[1] = ID;
				t.Rows.Add(r);
			}
			// Update sends the marked deletes and the new rows as inserts through the commands
			// built above. The method returns true whenever it returns, and database errors
			// surface as exceptions.
			adapter.Update(t);
			return true;
		}

		/// <summary>
		/// Runs the reconciliation on a connection it opens itself, under m_oLockObject, and closes
		/// it with CloseDBConnection.
		/// </summary>
		public bool AddUserClients(List<Guid> alClients, Guid UserID)
		{
			lock (m_oLockObject)
			{
				DbConnection Connection = GetDBConnection();

				bool ret = AddUserClients(alClients, UserID, Connection);

				CloseDBConnection(Connection);

				return ret;
			}
		}
		#endregion User Management
	}
}
