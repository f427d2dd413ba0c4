/*
 * Reads configurator versions, client disclaimers, client lists and ship-to addresses from the
 * database. Most methods take m_oLockObject, get a connection from GetDBConnection and build a SQL
 * string in which Guid values are formatted by SQLHelper.GetGuidSyntax for m_eCenterpointDBType.
 * They run it through a command from DBFactory and release the connection before returning. Lists
 * come back as a DataSet filled into a named table; single values are read through a DbDataReader.
 * The GetAllClients overloads differ in joins and filters: manufacturer calls read the whole
 * Clients table, while other calls are limited to clients linked to the current UserID through
 * UsersToClients.
 */
using System;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using System.Data;
using System.Data.Common;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using System.Xml;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.User;
using System.Text.RegularExpressions;
using WeltaRia.Common;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using Ionic.Zip;

namespace ZALDETIA.LocalDataAccess
{
	/// <summary>
	/// The main object used to access the database
	/// </summary>
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
	{
		#region Public Methods

		/// <summary>
		/// Returns the CurrentVersion of the configurator row, or Guid.Empty when no row matches or
		/// the column is null. The id goes into the SQL as a quoted Guid.ToString value rather than
		/// through SQLHelper.GetGuidSyntax.
		/// </summary>
		public Guid GetCurrentVersionID(Guid ConfiguratorID)
		{
			lock (m_oLockObject)
			{
				Guid ret = Guid.Empty;

				DbConnection oConnection = GetDBConnection();

				string strsql = "SELECT CurrentVersion from configurators where ConfiguratorID = '" + ConfiguratorID.ToString() + "'";

				DbDataReader oReader = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection).ExecuteReader();

				if (oReader.Read() && !oReader.IsDBNull(0))
				{
					ret = (Guid)oReader.GetGuid(0);
				}

				oReader.Close();
				CloseDBConnection(oConnection);
				return ret;
			}
		}

		/// <summary>
		/// Counts the Versions rows of the configurator; 0 stays when the reader yields no row or a
		/// null count.
		/// </summary>
		public int ConfiguratorVersionCount(Guid ConfiguratorID)
		{
			lock (m_oLockObject)
			{
				int ret = 0;

				DbConnection oConnection = GetDBConnection();

				string strsql = "SELECT count(*) from Versions where ConfiguratorID = '" + ConfiguratorID.ToString() + "'";

				DbDataReader oReader = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection).ExecuteReader();

				if (oReader.Read() && !oReader.IsDBNull(0))
				{
					ret = oReader.GetInt32(0);
				}

				oReader.Close();
				CloseDBConnection(oConnection);
				return ret;
			}
		}

		/// <summary>
		/// Returns the configurator's versions, highest PKVersion first, in a table named Versions.
		/// Rows are filtered by package type according to the caller's flags and the user's
		/// security rights. Unless SkipDependencyValidation is set, they are then pruned to those
		/// CheckForPKVersion accepts.
		/// </summary>
		public DataSet GetConfiguratorVersions(Guid ConfiguratorID, bool AllowTestPK, bool SkipDependencyValidation, bool RespectUserBrandAccess)
		{
			lock (m_oLockObject)
			{
				string strsql;

				DbConnection oConnection = GetDBConnection();

				// The security rights are read over the same connection that later runs the
				// versions query and the dependency checks.
				XmlDocument oXmlst = GetUserSecurityXmlDocument(oConnection);

				bool bInternalTestPK = UserSecurityParser.ValidateSecurity(oXmlst, "InternalTestPK", true);
				bool bInternalPK = UserSecurityParser.ValidateSecurity(oXmlst, "InternalPK", true);

				string strOrderBy = " order by pkversion desc";
				// Types 0, 3 and null are always listed. Type 1 needs AllowTestPK and the
				// InternalTestPK right, and type 2 needs the InternalPK right. For example,
				// AllowTestPK false with both rights reaches the third branch and lists 0, 3, null
				// and 2, so InternalTestPK has no effect unless AllowTestPK is true.
				if (AllowTestPK && bInternalTestPK && bInternalPK)
				{
					strsql = "SELECT * from Versions where ConfiguratorID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ConfiguratorID) +
						" and (pktype = 0 or pktype = 3 or pktype is null or pktype = 1 or pktype = 2) ";
					strsql += strOrderBy;
				}
				else if (AllowTestPK && bInternalTestPK)
				{
					strsql = "SELECT * from Versions where ConfiguratorID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ConfiguratorID) + " and (pktype = 0 or pktype = 3 or pktype is null or pktype = 1) ";
					strsql += strOrderBy;
				}
				else if (bInternalPK)
				{
					strsql = "SELECT * from Versions where ConfiguratorID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ConfiguratorID) + " and (pktype = 0 or pktype = 3 or pktype is null or pktype = 2) ";
					strsql += strOrderBy;
				}
				else
				{
					strsql = "SELECT * from Versions where ConfiguratorID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ConfiguratorID) + " and (pktype = 0 or pktype = 3 or pktype is null) ";
					strsql += strOrderBy;
				}
				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection);

				oCommand.CommandType = CommandType.Text;

				DataSet oData;
				using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
				{
					oData = new DataSet();
					// Being the only table filled, Versions is Tables[0], which the pruning loop
					// indexes.
					oAdapter.Fill(oData, "Versions");
				}

				if (!SkipDependencyValidation)
				{
					// Rows are walked from last to first so RemoveAt never shifts a row not yet
					// visited; with three rows, removing index 2 and then index 0 leaves the
					// original middle row at index 0.
					for (int i = oData.Tables[0].Rows.Count - 1; i >= 0; i--)
					{
						CPBrandList brands;
						// Only the pass/fail result decides whether the row stays; the brand list
						// from the out parameter is discarded, and the open connection is handed
						// in so the check reuses it.
						if (CheckForPKVersion(ConfiguratorID, Convert.ToInt32(oData.Tables[0].Rows[i]["PKVersion"]), false, RespectUserBrandAccess, (List<int>)null, false, out brands, oConnection) == false)
						{
							oData.Tables[0].Rows.RemoveAt(i);
						}

					}
				}

				CloseDBConnection(oConnection);

				return oData;
			}
		}

		/// <summary>
		/// Returns true when a ClientDisclaimers row with this ID belongs to the given client;
		/// SELECT 1 only tests existence, so one matching row is enough and the values are never
		/// read.
		/// </summary>
		public bool ValidClientDisclaimerForClient(int id, Guid clientID)
		{
			lock (m_oLockObject)
			{
				string strSql;

				DbConnection oConnection;
				bool ret = false;

				// close connection after function leave scope.
				oConnection = GetDBConnection();

				strSql = "SELECT 1  FROM ClientDisclaimers  where ClientDisclaimers.clientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID) + " and ClientDisclaimers.ID = " + id.ToString();

				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSql, oConnection);

				oCommand.CommandType = System.Data.CommandType.Text;

				DbDataReader oReader = oCommand.ExecuteReader();

				if (oReader.Read())
				{
					ret = true;
				}

				oReader.Close();
				CloseDBConnection(oConnection);
				return ret;
			}
		}

		/// <summary>
		/// Collects the disclaimers of every client linked to the user, ordered by client name and
		/// then title.
		/// </summary>
		public ClientDisclaimerList GetDisclaimersForUser(Guid userID)
		{
			lock (m_oLockObject)
			{
				ClientDisclaimerList ret = new ClientDisclaimerList();
				string strSql;
				DbDataReader oReader;

				// The client count is taken before this method opens its connection. When the user
				// belongs to more than one client, each title gets the client name as a prefix, so
				// a title Terms of client North becomes "North : Terms"; with one client, titles
				// stay as stored.
				bool sort = GetClientsForUserCount(userID, false) > 1;
				DbConnection oConnection = GetDBConnection();

				strSql = "SELECT clients.clientname, ClientDisclaimers.*  FROM (ClientDisclaimers  INNER JOIN Clients ON ClientDisclaimers.ClientID = Clients.ClientID)  INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID  where userstoclients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID) + " order by clients.clientname, ClientDisclaimers.Title ";

				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSql, oConnection);

				oCommand.CommandType = System.Data.CommandType.Text;

				oReader = oCommand.ExecuteReader();

				while (oReader.Read())
				{
					string client;

					// A null client name gives an empty prefix, so a prefixed title then reads " :
					// Terms".
					if (!oReader.IsDBNull(0))
					{
						client = oReader.GetString(0);
					}
					else
					{
						client = string.Empty;
					}

					ClientDisclaimer item = new ClientDisclaimer();

					// Each column is copied only when it is not DBNull, so a missing value leaves
					// that property as a new ClientDisclaimer holds it.
					if (oReader["ID"] != DBNull.Value) item.ID = Convert.ToInt32(oReader["ID"]);
					if (oReader["IsDefault"] != DBNull.Value) item.IsDefault = Convert.ToBoolean(oReader["IsDefault"]);
					if (oReader["Title"] != DBNull.Value) item.Title = (string)oReader["Title"];
					if (oReader["ClientID"] != DBNull.Value) item.ClientID = (Guid)oReader["ClientID"];
					// The prefix is added after Title is read; if Title was null, concatenation
					// yields the client name followed by " : ".
					if (sort == true)
					{
						item.Title = client + " : " + item.Title;
					}
					if (oReader["Disclaimer"] != DBNull.Value) item.Disclaimer = (string)oReader["Disclaimer"];
					ret.Add(item);
				}

				oReader.Close();

				CloseDBConnection(oConnection);
				return ret;
			}
		}

		/// <summary>
		/// Takes only the name from the client info returned by GetConfiguratorClientInfo; this
		/// method takes no lock itself.
		/// </summary>
		public string GetClientName(Guid ClientID)
		{
			return GetConfiguratorClientInfo(ClientID).ClientName;
		}

		/// <summary>
		/// Lists clients with a status filter plus the conditions in searchFields, ordered by
		/// IntegrationID. Manufacturers see all clients; other users see only those linked to
		/// UserID.
		/// </summary>
		public DataSet GetAllClients(bool IsManufacturer, ClientFilter filer, SqlSearchList searchFields)
		{
			lock (m_oLockObject)
			{
				string strsql = null;
				DbConnection oConnection;

				// close connection after function leave scope.
				oConnection = GetDBConnection();

				bool bFirstArgAdded = false; //used to determine if an "AND" predicate is added
				if (IsManufacturer == true)
				{
					switch (filer)
					{
						// Only this case writes no WHERE clause, so bFirstArgAdded stays false
						// when it reaches GetWhereCondition.
						case ClientFilter.ShowAll:
							strsql = "SELECT Clients.* FROM Clients";
							bFirstArgAdded = false;
							break;
						case ClientFilter.ShowActive:
							strsql = "SELECT Clients.* FROM Clients where (clients.status = " + Convert.ToInt32(StatusTypes.Active).ToString() + " or clients.status is null)";
							bFirstArgAdded = true;
							break;
						case ClientFilter.ShowInactive:
							strsql = "SELECT Clients.* FROM Clients where clients.status = " + Convert.ToInt32(StatusTypes.Inactive).ToString();
							bFirstArgAdded = true;
							break;
					}
				}
				else
				{
					switch (filer)
					{
						case ClientFilter.ShowAll:
							strsql = "SELECT Clients.* FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE Users.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID);
							bFirstArgAdded = true;
							break;
						case ClientFilter.ShowActive:
							strsql = "SELECT Clients.* FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE Users.UserID = "
								+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND clients.status = " + Convert.ToInt32(StatusTypes.Active).ToString();
							bFirstArgAdded = true;
							break;
						case ClientFilter.ShowInactive:
							strsql = "SELECT Clients.* FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE Users.UserID = "
								+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND clients.status = " + Convert.ToInt32(StatusTypes.Inactive).ToString();
							bFirstArgAdded = true;
							break;
					}
				}

				// strsql and bFirstArgAdded are passed by reference so GetWhereCondition can
				// extend the query and update the flag. The fourth argument is false here, while
				// the five-argument overload passes SearchShipAddresses in that position.
				CommonLibrary.Clients.GetWhereCondition(ref strsql, searchFields, ref bFirstArgAdded, false, m_eCenterpointDBType);
				// ORDER BY must follow every condition, so it is appended only after the search
				// conditions.
				strsql += " ORDER BY Clients.IntegrationID";

				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection);
				//Set the command type...but don't need any parameters
				oCommand.CommandType = System.Data.CommandType.Text;

				//Create the Adapter and dataset objects...then execute
				using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
				{
					DataSet ret = new DataSet();
					oAdapter.Fill(ret, "Clients");

					CloseDBConnection(oConnection);

					return ret;
				}
			}
		}

		/// <summary>
		/// Lists clients as the three-filter overload does. It can also return each client's parent
		/// as ParentClientID, read from a left join to ClientsToClients and null for clients with
		/// no row there as a child. It can also left-join the client's default ship address.
		/// </summary>
		public DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses)
		{
			lock (m_oLockObject)
			{
				bool bFirstArgAdded = false; //used to determine if an "AND" predicate is added
				string strsql = null;
				DbConnection oConnection;

				// Searching ship addresses also turns on the sub-account join and the
				// ParentClientID column.
				if (SearchShipAddresses) CheckForSubAccounts = true;

				// close connection after function leave scope.
				oConnection = GetDBConnection();
				strsql = "SELECT Clients.*";
				if (CheckForSubAccounts)
				{
					strsql += ", ClientsToClients.ClientID AS ParentClientID ";
				}

				if (IsManufacturer == true)
				{
					// One "(" is opened for each requested join, and each join appended below
					// closes one. With both flags set, this gives FROM ((Clients LEFT OUTER JOIN
					// ClientsToClients ON ...) LEFT OUTER JOIN ClientsShipAddresses ON ...).
					strsql += " FROM " + (CheckForSubAccounts ? "(" : "") + (SearchShipAddresses ? "(" : "") + "Clients ";
				}
				else
				{
					strsql += " FROM " + (CheckForSubAccounts ? "(" : "") + (SearchShipAddresses ? "(" : "") + "(Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ";
				}

				if (CheckForSubAccounts)
				{
					strsql += "LEFT OUTER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.ChildClientID) ";
				}

				if (SearchShipAddresses)
				{
					strsql += "LEFT OUTER JOIN ClientsShipAddresses ON Clients.DefaultShipAddressID = ClientsShipAddresses.ID) ";
				}

				// For manufacturers, ShowAll adds no WHERE and leaves bFirstArgAdded false; the
				// other two filters open a WHERE and set it.
				if (IsManufacturer == true)
				{
					switch (Filter)
					{
						case ClientFilter.ShowActive:
							strsql += " WHERE (Clients.Status IS NULL OR Clients.Status = " + Convert.ToInt32(StatusTypes.Active).ToString() + ") ";
							bFirstArgAdded = true;
							break;
						case ClientFilter.ShowInactive:
							strsql += " WHERE Clients.Status = " + Convert.ToInt32(StatusTypes.Inactive).ToString();
							bFirstArgAdded = true;
							break;
					}
				}
				else
				{
					// For other users, a WHERE on UsersToClients.UserID is written for every
					// filter, with the status test added for ShowActive and ShowInactive, so the
					// flag is set after the switch whatever the filter.
					switch (Filter)
					{
						case ClientFilter.ShowActive:
							strsql += " WHERE UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND (Clients.Status IS NULL OR Clients.Status = " + Convert.ToInt32(StatusTypes.Active).ToString() + ") ";
							break;
						case ClientFilter.ShowInactive:
							strsql += " WHERE UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND Clients.Status = " + Convert.ToInt32(StatusTypes.Inactive).ToString();
							break;
						default:
							strsql += " WHERE UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID);
							break;
					}
					bFirstArgAdded = true;
				}

				// Unlike the three-filter overload, SearchShipAddresses is passed on to
				// GetWhereCondition here.
				CommonLibrary.Clients.GetWhereCondition(ref strsql, searchFields, ref bFirstArgAdded, SearchShipAddresses, m_eCenterpointDBType);

				strsql += " ORDER BY Clients.IntegrationID";

				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection);

				//Set the command type...but don't need any parameters
				oCommand.CommandType = System.Data.CommandType.Text;

				//Create the Adapter and dataset objects...then execute
				using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
				{
					DataSet ret = new DataSet();
					oAdapter.Fill(ret, "Clients");

					CloseDBConnection(oConnection);

					return ret;
				}
			}
		}

		/// <summary>
		/// Same as the five-argument overload with ship-address search turned off.
		/// </summary>
		public DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts)
		{
			return GetAllClients(IsManufacturer, Filter, searchFields, CheckForSubAccounts, false);
		}

		/// <summary>
		/// Same as the four-argument parent overload with the parent row included.
		/// </summary>
		public DataSet GetAllClients(bool IsManufacturer, ClientFilter filter, Guid ParentClientID)
		{
			return GetAllClients(IsManufacturer, filter, ParentClientID, false);
		}

		/// <summary>
		/// Lists clients linked to UserID, filtered by status and ordered by IntegrationID. A
		/// client is kept when ClientsToClients names ParentClientID as its parent, or, unless
		/// ExcludeParent is set, when its own ClientID is ParentClientID.
		/// </summary>
		public DataSet GetAllClients(bool IsManufacturer, ClientFilter filter, Guid ParentClientID, bool ExcludeParent)
		{
			// An empty ParentClientID falls back to the two-argument overload while this lock is
			// held, which works because Monitor lets the same thread enter again. ExcludeParent
			// then has no effect and no sub-account join is made.
			lock (m_oLockObject)
			{
				//just return every one if empty guid is passed in.
				if (ParentClientID == Guid.Empty) return GetAllClients(IsManufacturer, filter);

				string strsql = null;
				DbConnection oConnection;

				DataSet oDs = new DataSet();

				// close connection after function leave scope.
				oConnection = GetDBConnection();

				//will always return sub accounts since this where explicitly specifying the parent client ID
				switch (filter)
				{
					// All three queries inner-join ClientsToClients on ChildClientID, so only
					// clients that have a row there as a child can be returned.
					case ClientFilter.ShowAll:
						strsql = "SELECT clients.* FROM (Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID) INNER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.ChildClientID WHERE Users.UserID = "
							+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " ";
						break;
					case ClientFilter.ShowActive:
						strsql = "SELECT clients.* FROM (Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID) INNER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.ChildClientID WHERE Users.UserID = "
							+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND (clients.status is null OR clients.status = " + Convert.ToInt32(StatusTypes.Active).ToString() + ") ";
						break;
					case ClientFilter.ShowInactive:
						strsql = "SELECT clients.* FROM (Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID) INNER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.ChildClientID WHERE Users.UserID = "
							+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND clients.status = " + Convert.ToInt32(StatusTypes.Inactive).ToString();
						break;
				}

				// The rows are further limited to the sub-accounts of ParentClientID, plus the
				// parent itself unless ExcludeParent is set. The predicate starts with AND, so every
				// branch of the switch must leave a WHERE clause open.
				strsql += " AND (ClientsToClients.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ParentClientID);
				// With ExcludeParent false and P the formatted ParentClientID, the tail reads AND
				// (ClientsToClients.ClientID = P OR Clients.ClientID = P ).
				if (!ExcludeParent) strsql += " OR Clients.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ParentClientID);
				strsql += " )";


				strsql += " ORDER BY Clients.IntegrationID";

				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection);
				//Set the command type...but don't need any parameters
				oCommand.CommandType = System.Data.CommandType.Text;

				//Create the Adapter and dataset objects...then execute
				using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
				{
					oAdapter.Fill(oDs, "Clients");

					CloseDBConnection(oConnection);

					return oDs;
				}
			}
		}

		/// <summary>
		/// Lists clients with the status filter and the optional ParentClientID column but without
		/// search conditions. The sub-account join is appended without the extra parentheses the
		/// five-argument overload opens.
		/// </summary>
		public DataSet GetAllClients(bool IsManufacturer, ClientFilter Filter, bool CheckForSubAccounts)
		{
			lock (m_oLockObject)
			{
				string strsql = null;
				DbConnection oConnection;

				// close connection after function leave scope.
				oConnection = GetDBConnection();


				strsql = "SELECT CLients.*";
				if (CheckForSubAccounts)
				{
					strsql += ", ClientsToClients.ClientID AS ParentClientID ";
				}

				if (IsManufacturer == true)
				{
					strsql += " FROM Clients ";
				}
				else
				{
					strsql += " FROM (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ";
				}

				if (CheckForSubAccounts)
				{
					strsql += "LEFT OUTER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.ChildClientID ";
				}

				// For manufacturers, ShowAll appends no WHERE, so the query returns every client.
				if (IsManufacturer == true)
				{
					switch (Filter)
					{
						case ClientFilter.ShowActive:
							strsql += " WHERE (Clients.Status IS NULL OR Clients.Status = " + Convert.ToInt32(StatusTypes.Active).ToString() + ") ";
							break;
						case ClientFilter.ShowInactive:
							strsql += " WHERE Clients.Status = " + Convert.ToInt32(StatusTypes.Inactive).ToString();
							break;
					}
				}
				else
				{
					// For other users, the UserID condition is written for every filter, with
					// ShowAll handled by the default branch.
					switch (Filter)
					{
						case ClientFilter.ShowActive:
							strsql += " WHERE UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND (Clients.Status IS NULL OR Clients.Status = " + Convert.ToInt32(StatusTypes.Active).ToString() + ") ";
							break;
						case ClientFilter.ShowInactive:
							strsql += " WHERE UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND Clients.Status = " + Convert.ToInt32(StatusTypes.Inactive).ToString();
							break;
						default:
							strsql += " WHERE UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID);
							break;
					}
				}

				strsql += " ORDER BY Clients.IntegrationID";

				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection);
				//Set the command type...but don't need any parameters
				oCommand.CommandType = System.Data.CommandType.Text;

				//Create the Adapter and dataset objects...then execute
				using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
				{
					DataSet ret = new DataSet();
					oAdapter.Fill(ret, "Clients");

					CloseDBConnection(oConnection);

					return ret;
				}
			}
		}

		/// <summary>
		///Get a list of all client on the Admin Client tree control
		/// </summary>
		/// <param name="IsManufacturer">Is a manufacturer user</param>
		/// <param name="filer">Filter to apply (show active/inactive etc)</param>
		/// <returns> A <see cref="System.Data.DataSet"/></returns>
		public DataSet GetAllClients(bool IsManufacturer, ClientFilter filer)
		{
			lock (m_oLockObject)
			{
				string strsql = null;
				DbConnection oConnection;

				// close connection after function leave scope.
				oConnection = GetDBConnection();

				if (IsManufacturer == true)
				{
					switch (filer)
					{
						case ClientFilter.ShowAll:
							// Each query in this overload carries its own ORDER BY, because
							// nothing is appended after the switch.
							strsql = "SELECT Clients.* FROM Clients ORDER BY Clients.IntegrationID";
							break;
						case ClientFilter.ShowActive:
							strsql = "SELECT Clients.* FROM Clients where (clients.status is null OR clients.status = " + Convert.ToInt32(StatusTypes.Active).ToString() + ") ORDER BY Clients.IntegrationID";
							break;
						case ClientFilter.ShowInactive:
							// With internal user-client associations enabled, ShowInactive sends
							// an IF NOT EXISTS ... ELSE batch that the database evaluates. A user
							// not flagged as a manufacturer with restricted clients gets every
							// inactive client; otherwise only inactive clients linked through
							// UsersToClients are returned. ORDER BY is repeated because each
							// SELECT stands alone.
							if (m_oAppConfig.AllowInternalUserClientAssociations)
							{
								strsql = "IF NOT EXISTS (SELECT UserID FROM Users WHERE UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID)
									+ " AND Manufacturer = 1 AND ManufacturerRestrictedClients = 1) "
									+ "SELECT Clients.* FROM Clients where clients.status = " + Convert.ToInt32(StatusTypes.Inactive).ToString()
									+ " ORDER BY Clients.IntegrationID"
									+ " ELSE SELECT Clients.* FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE Users.UserID = "
									+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND clients.status = " + Convert.ToInt32(StatusTypes.Inactive).ToString() + " ORDER BY Clients.IntegrationID";
							}
							else
							{
								strsql = "SELECT Clients.* FROM Clients where clients.status = " + Convert.ToInt32(StatusTypes.Inactive).ToString() + " ORDER BY Clients.IntegrationID";
							}
							break;
					}
				}
				else
				{
					switch (filer)
					{
						case ClientFilter.ShowAll:
							strsql = "SELECT Clients.* FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE Users.UserID = "
								+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " ORDER BY Clients.IntegrationID";
							break;
						case ClientFilter.ShowActive:
							strsql = "SELECT Clients.* FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE Users.UserID = "
								+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND (clients.status is null OR clients.status = " + Convert.ToInt32(StatusTypes.Active).ToString() + ") ORDER BY Clients.IntegrationID";
							break;
						case ClientFilter.ShowInactive:
							strsql = "SELECT Clients.* FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE Users.UserID = "
								+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " AND clients.status = " + Convert.ToInt32(StatusTypes.Inactive).ToString() + " ORDER BY Clients.IntegrationID";
							break;
					}
				}


				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection);
				//Set the command type...but don't need any parameters
				oCommand.CommandType = System.Data.CommandType.Text;

				//Create the Adapter and dataset objects...then execute
				using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
				{
					DataSet ret = new DataSet();
					oAdapter.Fill(ret, "Clients");

					CloseDBConnection(oConnection);

					return ret;
				}
			}
		}

		/// <summary>
		/// Lists every client for manufacturers, otherwise the clients linked to UserID, with no
		/// status filter and ordered by IntegrationID.
		/// </summary>
		public DataSet GetAllClients(bool IsManufacturer)
		{
			lock (m_oLockObject)
			{
				string strsql;
				DbConnection oConnection;

				// close connection after function leave scope.
				oConnection = GetDBConnection();

				if (IsManufacturer == true)
				{
					strsql = "SELECT Clients.* FROM Clients ORDER BY Clients.IntegrationID";
				}
				else
				{
					strsql = "SELECT Clients.* FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE Users.UserID = "
						+ SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " ORDER BY Clients.IntegrationID";
				}


				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection);
				//Set the command type...but don't need any parameters
				oCommand.CommandType = System.Data.CommandType.Text;

				//Create the Adapter and dataset objects...then execute
				using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
				{
					DataSet oData = new DataSet();
					oAdapter.Fill(oData, "Clients");

					CloseDBConnection(oConnection);

					return oData;
				}
			}
		}

		/// <summary>
		/// Sorts by the Name column.
		/// </summary>
		public DataSet GetClientShippingForUser(Guid UserID)
		{
			return GetClientShippingForUser(UserID, "Name");
		}

		/// <summary>
		/// Returns the ship-to addresses of every client linked to the given user, ordered by
		/// SortField, in a table named ClientsShipAddresses. The UserID parameter hides the
		/// instance's UserID inside this method.
		/// </summary>
		public DataSet GetClientShippingForUser(Guid UserID, string SortField)
		{
			lock (m_oLockObject)
			{
				string strsql;

				DbConnection oConnection;

				// close connection after function leave scope.
				oConnection = GetDBConnection();

				// SortField is joined into ORDER BY as text, so only a plain identifier is kept.
				// For example, City passes, while null, "Name desc" or "2City" are replaced by
				// Name.
				if (SortField == null || !Regex.IsMatch(SortField, @"^[A-Za-z_][A-Za-z0-9_]*$"))
				{
					SortField = "Name";
				}

				strsql = "SELECT ClientsShipAddresses.* FROM Users INNER JOIN (ClientsShipAddresses INNER JOIN UsersToClients ON ClientsShipAddresses.ClientID = UsersToClients.ClientID) " +
					"ON Users.UserID = UsersToClients.UserID WHERE Users.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " ORDER BY ClientsShipAddresses." + SortField;

				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection);
				//Set the command type...but don't need any parameters
				oCommand.CommandType = System.Data.CommandType.Text;

				//Create the Adapter and dataset objects...then execute
				using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
				{
					DataSet ret = new DataSet();
					oAdapter.Fill(ret, "ClientsShipAddresses");

					CloseDBConnection(oConnection);

					return ret;
				}
			}
		}

		/// <summary>
		/// Retrieve the default ship to address for a cleint by ID
		/// </summary>
		/// <param name="ClientID">ID of the client</param>
		/// <returns>
		/// A DataSet
		/// </returns>
		public DataSet GetClientShippingDefault(Guid ClientID)
		{
			lock (m_oLockObject)
			{
				string strsql;

				DbConnection oConnection;

				// close connection after function leave scope.
				oConnection = GetDBConnection();


				// The inner join returns no row when the client's DefaultShipAddressID matches no
				// address, so the table can be empty.
				strsql = "SELECT ClientsShipAddresses.* FROM Clients INNER JOIN ClientsShipAddresses ON Clients.DefaultShipAddressID = ClientsShipAddresses.ID WHERE Clients.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);

				DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strsql, oConnection);
				//Set the command type...but don't need any parameters
				oCommand.CommandType = System.Data.CommandType.Text;

				//Create the Adapter and dataset objects...then execute
				using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
				{
					DataSet ret = new DataSet();
					oAdapter.Fill(ret, "ClientsShipAddresses");

					CloseDBConnection(oConnection);

					return ret;
				}
			}
		}



		/// <summary>
		/// Returns the client's id and trimmed name. When no client matches, the new NameGUID is
		/// returned without ID or Name being set. Here using blocks release the reader and
		/// connection instead of CloseDBConnection.
		/// </summary>
		public NameGUID GetLimitedClientInfo(Guid clientID)
		{
			lock (m_oLockObject)
			{
				string strSql = "";

				NameGUID ret = new NameGUID();

				using (DbConnection oConnection = GetDBConnection())
				{
					strSql = "SELECT Clients.ClientName from clients where clientid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID);
					DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, strSql, oConnection);
					oCommand.CommandType = System.Data.CommandType.Text;
					using (DbDataReader oReader = oCommand.ExecuteReader())
					{

						if (oReader.Read())
						{
							ret.ID = clientID;
							ret.Name = ((string)oReader["ClientName"]).Trim();
						}
						// Returning inside both using blocks still disposes the reader and then
						// the connection before the lock is released.
						return ret;
					}
				}
			}
		}

		#endregion



	}

}
