/*
 * Reads client, user, quote-link and configurator-version rows from the local database, and writes
 * the configurator-version rows. Nearly every public method locks m_oLockObject and gets a
 * connection from GetDBConnection. It then runs SQL text with GUIDs written into it, reads the
 * result through a DbDataReader or a DataSet filled by a DBFactory adapter, and releases the
 * connection with CloseDBConnection or a using block. Client lists come back as NameGUIDList
 * entries whose ID is ClientID and whose Name is either display text or an IntegrationID,
 * depending on the method. A manufacturer or internal flag widens the queries from the user's
 * UsersToClients links to the whole Clients table. GetClientIntegrationID reads m_oDataAccessCache
 * first and adds to it under m_oCacheLockObject.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Collections.Generic;
using System.Collections;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Security;
using ConfiguratorStruct = ZALDETIA.CommonLibrary.ConfiguratorStruct;

namespace ZALDETIA.LocalDataAccess
{
	#region clsDataAccess

	/// <summary>
	/// clsDataAccess
	/// </summary>
	public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
	{
    //###########################################################################
    //###########################################################################
    //METHODS
    //###########################################################################
    //###########################################################################
				
        /// <summary>
        /// Gets all clients for a user
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="bManufacturer"></param>
        /// <returns></returns>
        public NameGUIDList GetAllClientsForUser(Guid UserID, bool bManufacturer )
        {
            // The lock serializes this method with every other call on this instance that locks
            // m_oLockObject. It is held for the whole query, including the reader loop and the
            // connection release.
            lock( m_oLockObject )
            {
                DbDataReader objReader;
                DbConnection objConn = null;
                string strSQL = "";
                NameGUIDList objNameValueList = new NameGUIDList();

                // The connection from GetDBConnection is handed back through CloseDBConnection
                // after the reader is closed, rather than through a using block.
                objConn = this.GetDBConnection();

                // Without the manufacturer flag, the result is only the clients linked to UserID
                // through UsersToClients, sorted by ClientName, and the inner join to Users also
                // needs the user row to exist. With the flag, UserID is ignored and every client
                // is returned with no ORDER BY, so the provider decides the row order.
                if( !bManufacturer )
                    strSQL = "SELECT Clients.* FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE (((Users.UserID)=" + SQLHelper.GetGuidSyntax( this.m_eCenterpointDBType, UserID ) + ")) order by ClientName";
                else 
                    strSQL = "SELECT * from clients";

                // DBFactory builds the command type that matches m_eCenterpointDBType and binds it
                // to objConn.
                DbCommand objCommand = DBFactory.GetCommand( this.m_eCenterpointDBType, strSQL, objConn );

                objCommand.CommandType = CommandType.Text;

                // Create the DataReader
                objReader = objCommand.ExecuteReader();

                // Load the List with all values
                while ( objReader.Read() ) 
                {
                    NameGUID objValue = new NameGUID();
			 
                    // The cast needs ClientID to come back from the provider as a System.Guid.
                    objValue.ID = (System.Guid) objReader["ClientID"];
					
                    // Only ClientName is trimmed. For example, ClientName "Acme  " with BillCity
                    // "Boston" gives "Acme - Boston", and a null BillCity gives "Acme". A null
                    // ClientName would make the string cast throw, because DBNull cannot be cast
                    // to string.
                    if( objReader["BillCity"] != DBNull.Value )
                        objValue.Name = ((string)objReader["ClientName"]).Trim() + " - " + (string)objReader["BillCity"];
                    else
                        objValue.Name = ((string)objReader["ClientName"]).Trim();
					
                    objNameValueList.Add( objValue );
                }
			
                // Close the DataReader
                objReader.Close();
			
                // Close the Connection
                this.CloseDBConnection( objConn );
			
                // A user with no linked clients gets an empty list, not null.
                return objNameValueList;
            }
        }


        /// <summary>
        /// Gets all clients for a user
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="bManufacturer"></param>
        /// <returns></returns>
        public NameGUIDList GetAllClientsForUser2(Guid UserID, bool bManufacturer)
        {
            // This follows the same lock, query and close sequence as GetAllClientsForUser. It
            // selects only ClientID and IntegrationID, so each entry pairs a client with its
            // integration code instead of a display name.
            lock (m_oLockObject)
            {
                DbDataReader objReader;
                DbConnection objConn = null;
                string strSQL = "";
                NameGUIDList objNameValueList = new NameGUIDList();

                objConn = this.GetDBConnection();

                // The ORDER BY uses ClientName even though that column is not selected. Rows for a
                // normal user are therefore sorted by name, while the manufacturer query has no
                // ordering.
                if (!bManufacturer)
                    strSQL = "SELECT Clients.ClientID, Clients.IntegrationID FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE (((Users.UserID)=" + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, UserID) + ")) order by ClientName";
                else
                    strSQL = "SELECT Clients.ClientID, Clients.IntegrationID from clients";

                DbCommand objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, objConn);

                objCommand.CommandType = CommandType.Text;

                // Create the DataReader
                objReader = objCommand.ExecuteReader();

                // Load the List with all values
                while (objReader.Read())
                {
                    NameGUID objValue = new NameGUID();

                    // As in the other list methods, ClientID must come back as a Guid for this
                    // cast.
                    objValue.ID = (System.Guid)objReader["ClientID"];

                    // The Name field holds the trimmed IntegrationID, not the client name. A null
                    // IntegrationID gives an empty name.
                    objValue.Name = objReader["IntegrationID"] != DBNull.Value ? ((string)objReader["IntegrationID"]).Trim() : string.Empty;

                    objNameValueList.Add(objValue);
                }

                // Close the DataReader
                objReader.Close();

                // Close the Connection
                this.CloseDBConnection(objConn);

                return objNameValueList;
            }
        }

        /// <summary>
        /// Gets the client count for a user and the details of the user's first client
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="IsInternalUser"></param>
        /// <param name="LoadClientsOnDemand"></param>
        /// <returns></returns>
        public void GetClientInformationForUserInfoFile(Guid UserID, bool IsInternalUser, bool LoadClientsOnDemand, out int ClientCount, out string ClientName,out string BillCity, out string BillState, out string BillPhone)
        {
			// The four strings are set before anything else. Every path that reads no detail row
			// therefore returns empty strings, while ClientCount is always assigned inside the
			// lock.
			ClientName = string.Empty;
			BillCity = string.Empty;
			BillState = string.Empty;
			BillPhone = string.Empty;
			
            lock( m_oLockObject )
            {
	            
                // This using block disposes the connection instead of calling CloseDBConnection.
                // The private count overload and the detail query share this one connection.
                using (DbConnection objConn = this.GetDBConnection())
                {
                    // IsInternalUser is passed as the bManufacturer argument. An internal user
                    // therefore gets the count of all clients, and any other user gets the number
                    // of UsersToClients rows.
                    ClientCount = this.GetClientsForUserCount(UserID, IsInternalUser, objConn);
					
					// The detail query runs only for a non-internal user with at least one client
					// when LoadClientsOnDemand is false. In every other case only ClientCount
					// carries information.
					if(ClientCount > 0 && LoadClientsOnDemand == false && IsInternalUser == false)
					{					
						// The command is created without text and attached to the open connection
						// by hand, because its text depends on the provider type.
						using(DbCommand objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType))
						{
							objCommand.Connection = objConn;
							
							// CommandText is set for Access, SqlServer and SQLite. Any other provider
							// type reaches ExecuteReader with no command text.
							switch(this.m_eCenterpointDBType)
							{
								case DataProviderType.OleDb:
									// The three provider cases differ only in how they limit the
									// subquery to one row: TOP 1 for OleDb, TOP (1) for SqlServer
									// and LIMIT 1 for SQLite. The subquery has no ORDER BY, so the
									// provider chooses which linked client counts as the first.
									objCommand.CommandText = "SELECT C.ClientName, C.BillCity, C.BillState, C.BillPhone FROM Clients C INNER JOIN (SELECT TOP 1 ClientID FROM UsersToClients WHERE UserID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, UserID) + ") UserClient ON UserClient.ClientID = C.ClientID";
									break;
								case DataProviderType.SqlServer:
									objCommand.CommandText = "SELECT C.ClientName, C.BillCity, C.BillState, C.BillPhone FROM Clients C INNER JOIN (SELECT TOP (1) ClientID FROM UsersToClients WHERE UserID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, UserID) + ") UserClient ON UserClient.ClientID = C.ClientID";
									break;
								case DataProviderType.SQLite:
									objCommand.CommandText = "SELECT C.ClientName, C.BillCity, C.BillState, C.BillPhone FROM Clients C INNER JOIN (SELECT ClientID FROM UsersToClients WHERE UserID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, UserID) + " LIMIT 1) UserClient ON UserClient.ClientID = C.ClientID";
									break;
							}

							// The reader is disposed at the end of this block, before the
							// connection's using block ends.
							using(DbDataReader objReader = objCommand.ExecuteReader())
							{
								// Only one row is read. The columns are taken by ordinal 0 to 3,
								// in the same order as the SELECT list, so reordering that list
								// would swap the outputs.
								if(objReader.Read())
								{
									// ToString converts whatever type the provider returns. A
									// DBNull column leaves the matching output as its empty
									// default.
									object oTemp = objReader[0];
									 if(oTemp != DBNull.Value)
										 ClientName = oTemp.ToString();
									 oTemp = objReader[1];
									 if(oTemp != DBNull.Value)
										 BillCity = oTemp.ToString();
									 oTemp = objReader[2];
									 if(oTemp != DBNull.Value)
										 BillState = oTemp.ToString();
									 oTemp = objReader[3];
									 if(oTemp != DBNull.Value)
										 BillPhone = oTemp.ToString();
								}
							}
						}
					}
                }
            }
        }
		
        /// <summary>
        /// This private overload neither locks nor releases the connection it is given. Callers
        /// must already hold m_oLockObject and own pplusConn, as the public overload and
        /// GetClientInformationForUserInfoFile do.
        /// </summary>
        private int GetClientsForUserCount(Guid UserID, bool bManufacturer, DbConnection pplusConn)
        {
            int i = 0;

            string strSQL = "";

            // The user count reads UsersToClients directly, without the Users and Clients joins
            // that the list methods use. The manufacturer count covers the whole Clients table.
            if( !bManufacturer )
                strSQL = "SELECT count(*) FROM UsersToClients WHERE UserID = " + SQLHelper.GetGuidSyntax( this.m_eCenterpointDBType, UserID );
            else 
                strSQL = "SELECT count(*) from clients";

            DbCommand objCommand = DBFactory.GetCommand( this.m_eCenterpointDBType, strSQL, pplusConn );

            objCommand.CommandType = CommandType.Text;


            // ExecuteScalar returns the first column of the first row. Convert.ToInt32 accepts
            // whichever numeric type the provider returns for count(*), such as Int64.
            object oCount = objCommand.ExecuteScalar();

            // A null or DBNull result leaves the count at 0.
            if( ( oCount != null ) && ( oCount != DBNull.Value ) )
            {
                i = Convert.ToInt32( oCount );
            }
            
            return i;
        }

        /// <summary>
        /// Gets the clients for user count.
        /// </summary>
        /// <param name="UserID">The user ID.</param>
        /// <param name="bManufacturer">if set to <c>true</c> [b manufacturer].</param>
        /// <returns></returns>
        public int GetClientsForUserCount(Guid UserID, bool bManufacturer)
        {
            // This overload takes the lock and opens its own connection, then delegates to the
            // private overload. The using block disposes the connection after the count returns.
            lock (m_oLockObject)
            {
                using (DbConnection pplusConn = this.GetDBConnection())
                {
                    return GetClientsForUserCount(UserID, bManufacturer, pplusConn);
                }
            }
        }

        /// <summary>
        /// Gets all clients for a user
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="bManufacturer"></param>
        /// <param name="DisplayIntegrationID"></param>
        /// <returns></returns>
        public NameGUIDList GetClientsForUser(Guid UserID, bool bManufacturer, bool DisplayIntegrationID )
        {
            // ShowAll matches no case in the filter switch, so this overload adds no status
            // condition and returns the clients regardless of Status.
            return this.GetClientsForUser(UserID, bManufacturer, DisplayIntegrationID, ClientFilter.ShowAll);
        }

        /// <summary>
        /// Gets all clients for a user
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="bManufacturer"></param>
        /// <param name="DisplayIntegrationID"></param>
        /// <param name="filter"></param>
        /// <returns></returns>
        public NameGUIDList GetClientsForUser(Guid UserID, bool bManufacturer, bool DisplayIntegrationID, ClientFilter filter )
        {
            lock( m_oLockObject )
            {
                NameGUIDList objNameValueList = new NameGUIDList();
                NameGUID objValue;

                // The SQL is assembled in pieces because the filter clause has to follow the base
                // query, and the base query either already ends in a WHERE clause or has none.
                StringBuilder strSQL = new StringBuilder();

                // The user query ends with a WHERE on UserID, so a filter joins it with AND. The
                // manufacturer query has no WHERE, so a filter starts one.
                if( !bManufacturer )
                {
                    strSQL.AppendLine("SELECT Clients.ClientID, Clients.ClientName, Clients.IntegrationID ");
                    strSQL.AppendLine("FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID ");
                    strSQL.AppendLine("WHERE (((Users.UserID)=" + SQLHelper.GetGuidSyntax( this.m_eCenterpointDBType, UserID ) + ")) ");
                }
                else
                {
                    strSQL.AppendLine("SELECT Clients.ClientID, Clients.ClientName, Clients.IntegrationID from clients");
                }

                //build the string based on the specified client filter...
                switch (filter)
                {
                    // ShowActive treats a NULL Status as active, so clients whose status was never
                    // set are still listed. The enum value is written into the SQL as its integer
                    // form.
                    case ClientFilter.ShowActive:
                        if (!bManufacturer)
                            strSQL.Append(" AND ");
                        else
                            strSQL.Append(" WHERE ");
                        strSQL.Append(" (Clients.Status IS NULL OR Clients.Status = " + Convert.ToInt32(StatusTypes.Active).ToString() + ") ");
                        break;
                    // Prospective clients must have Status equal to the Prospect value. Rows with
                    // a NULL Status are excluded here, unlike ShowActive.
                    case ClientFilter.ProspectiveClients:
                        if (!bManufacturer)
                            strSQL.Append(" AND ");
                        else
                            strSQL.Append(" WHERE ");
                        strSQL.Append(" Clients.Status = " + Convert.ToInt32(StatusTypes.Prospect).ToString() + " ");
                        break;
                    // This case accepts Active or Prospect. It does not include the NULL-status
                    // rows that ShowActive accepts.
                    case ClientFilter.ActiveAndProspectiveClients:
                        if (!bManufacturer)
                            strSQL.Append(" AND ");
                        else
                            strSQL.Append(" WHERE ");
                        strSQL.Append(" (Clients.Status = " + Convert.ToInt32(StatusTypes.Active).ToString() + " or Clients.Status = " + Convert.ToInt32(StatusTypes.Prospect).ToString() + ") ");
                        break;
                }

                // The filter fragments are added with Append and padded with spaces, so ORDER BY
                // ClientName follows them on the same line without running into them.
                strSQL.AppendLine(" order by ClientName");

                // The nested using blocks dispose the reader, then the command, then the
                // connection, even when reading throws.
                using (DbConnection objConn = this.GetDBConnection())
                {
                    using (DbCommand objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL.ToString(), objConn))
                    {
                        objCommand.CommandType = CommandType.Text;

                        // Create the DataReader
                        using (DbDataReader objReader = objCommand.ExecuteReader())
                        {

                            // Load the List with all values
                            while (objReader.Read())
                            {

                                objValue = new NameGUID();

                                objValue.ID = (System.Guid)objReader["ClientID"];
                                //If we should include the multi-plant IntegrationID in the client name then
                                //set the client name to the concatenation of the client name and the 
                                //multi-plant IntegrationID, otherwise just set it to the client name.
                                objValue.Name = (string)objReader["ClientName"];
                                // The integration code is added only when DisplayIntegrationID is
                                // true and IntegrationID is neither NULL nor empty. Neither value
                                // is trimmed.
                                if ((DisplayIntegrationID == true) &&
                                    (objReader["IntegrationID"] != DBNull.Value) &&
                                    (((string)objReader["IntegrationID"]).Length > 0))
                                {
                                    string strIntegrationID = (string)objReader["IntegrationID"];
                                    // For example, ClientName "Acme" with IntegrationID "A12"
                                    // gives "A12 - Acme" when PrependClientIDToClientNameInSearch
                                    // is true. When it is false, or m_oAppConfig is null, the
                                    // result is "Acme - A12".
                                    if (m_oAppConfig != null && m_oAppConfig.PrependClientIDToClientNameInSearch)
                                    {
                                        objValue.Name = strIntegrationID + " - " + objValue.Name;
                                    }
                                    else
                                    {
                                        objValue.Name = objValue.Name + " - " + strIntegrationID;
                                    }
                                }

                                objNameValueList.Add(objValue);
                            }
                        }
                    }
                }

                return objNameValueList;
            }
        }

        /// <summary>
        /// Determines whether [is current user manufacturer] [the specified user ID].
        /// </summary>
        /// <param name="userID">The user ID.</param>
        /// <returns>
        ///   <c>true</c> if [is current user manufacturer] [the specified user ID]; otherwise, <c>false</c>.
        /// </returns>
        public bool UserIsManufacturer(Guid userID)
        {
            // This method follows the same lock and CloseDBConnection pattern as the older list
            // methods.
            lock (m_oLockObject)
            {                
                string strSQL = "";
                bool isManufacturer = false;

                DbConnection objConn = this.GetDBConnection();

                // The manufacturer = 1 condition is part of the query, so any returned row already
                // means yes.
                strSQL = "select manufacturer from users where userid = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, userID) + " and manufacturer = 1";
                
                DbCommand objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, objConn);

                objCommand.CommandType = CommandType.Text;
                DbDataReader objReader = objCommand.ExecuteReader();

                // The selected value is never examined; only the existence of a row matters. An
                // unknown user, or a flag other than 1, gives false.
                if (objReader.Read())
                {
                    isManufacturer = true;
                }

                objReader.Close();

                this.CloseDBConnection(objConn);
                return isManufacturer;
            }
        }


        /// <summary>
        /// Gets all clients ID for a user
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="bManufacturer"></param>
        /// <returns></returns>
        public NameGUIDList GetClientsIntegrationIDForUser(Guid UserID, bool bManufacturer)
        {
            // The SQL and the loop match GetAllClientsForUser2. Callers that compare integration
            // codes should expect this method to keep surrounding spaces.
            lock (m_oLockObject)
            {
                DbDataReader objReader;
                DbConnection objConn = null;
                string strSQL = "";

                objConn = this.GetDBConnection();

                NameGUIDList objNameValueList = new NameGUIDList();

                // When bManufacturer is true, every client is returned.
                if (!bManufacturer)
                    strSQL = "SELECT Clients.ClientID, Clients.IntegrationID FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE (((Users.UserID)=" + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, UserID) + ")) order by ClientName";
                else
                    strSQL = "SELECT Clients.ClientID, Clients.IntegrationID from clients";

                // DBFactory binds the command to the connection opened above; both the reader and
                // the connection are closed before the list is returned.
                DbCommand objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, objConn);

                objCommand.CommandType = CommandType.Text;

                // Create the DataReader
                objReader = objCommand.ExecuteReader();

                // Load the List with all values
                while (objReader.Read())
                {

                    NameGUID objValue = new NameGUID();

                    objValue.ID = (System.Guid)objReader["ClientID"];
                    // This is not trimmed, unlike GetAllClientsForUser2. A null gives an empty name.
                    objValue.Name = objReader["IntegrationID"] != DBNull.Value ? (string)objReader["IntegrationID"] : string.Empty;

                    objNameValueList.Add(objValue);
                }

                // Close the DataReader
                objReader.Close();

                // Close the Connection
                this.CloseDBConnection(objConn);

                return objNameValueList;
            }
        }

        /// <summary>
        /// Retrieves a arraylist of all parent quote IDs for given QuoteID from the QuotesToQuotes Table
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <returns></returns>
        public ArrayList GetQuoteParentIDS(Guid QuoteID)
        {
            // Each QuotesToQuotes row whose childquoteid equals QuoteID adds one parent ID. Only
            // the direct parents are read, not their parents in turn.
            lock (m_oLockObject)
            {

                DbDataReader objReader;
                DbConnection objConn = null;
                string strSQL = "";
                // The ArrayList holds boxed Guid values, so callers must cast each element back to
                // Guid.
                ArrayList strIDs = new ArrayList();

                objConn = this.GetDBConnection();

                strSQL = "select parentquoteid from quotestoquotes where childquoteid = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);

                DbCommand objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, objConn);
                objCommand.CommandType = CommandType.Text;

                // Create the DataReader
                objReader = objCommand.ExecuteReader();

                while (objReader.Read())
                {
                    // GetGuid(0) requires parentquoteid to be a non-null Guid column. Duplicate
                    // link rows give duplicate IDs.
                    strIDs.Add(objReader.GetGuid(0));
                }

                // Close the DataReader
                objReader.Close();

                // Close the Connection
                this.CloseDBConnection(objConn);

                return strIDs;
            }

        }

        /// <summary>
        /// Retrieves a arraylist of all child quote IDs for given QuoteID from the QuotesToQuotes Table
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <returns></returns>
        public List<Guid> GetQuoteChildIDS(Guid QuoteID)
        {
            // This mirrors GetQuoteParentIDS in the other direction, matching on parentquoteid,
            // and returns a typed List<Guid>.
            lock (m_oLockObject)
            {
                DbDataReader objReader;
                DbConnection objConn = null;
                string strSQL = "";
                List<Guid> strIDs = new List<Guid>();

                objConn = this.GetDBConnection();

                strSQL = "select childquoteid from quotestoquotes where parentquoteid = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID);

                DbCommand objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, objConn);
                objCommand.CommandType = CommandType.Text;

                // Create the DataReader
                objReader = objCommand.ExecuteReader();

                while (objReader.Read())
                {
                    // Each matching link row adds its childquoteid once, so the list can be empty
                    // or contain repeats, as in the parent lookup.
                    strIDs.Add(objReader.GetGuid(0));
                }

                // Close the DataReader
                objReader.Close();

                // Close the Connection
                this.CloseDBConnection(objConn);

                return strIDs;
            }
        }

        /// <summary>
        /// Retreives a list of users with security level below or same as the the logged in person's security level 
        /// </summary>
        /// <param name="userID"></param>
        /// <param name="isManufacturer"></param>
        /// <returns></returns>
        public UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer)
        {

            // One command object is reused for three queries in a row by replacing CommandText:
            // the caller's group, that group's security level, and the matching users. Each reader
            // is closed before the next ExecuteReader on the same connection.
            lock (m_oLockObject)
            {
                // object to be returned
                UserDataMgtList objUserDataMgtList = new UserDataMgtList();

                DbDataReader objReader;
                DbConnection objConn = null;
                string strSQL = "";

                objConn = this.GetDBConnection();

                Guid pGroupID = Guid.Empty;

                // Unlike the list methods, the GUID is written here as a quoted ToString value
                // instead of through SQLHelper.GetGuidSyntax.
                strSQL = "SELECT GroupID FROM Users WHERE Users.userID = '" + userID.ToString() + "'";

                DbCommand objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strSQL, objConn);
                objCommand.CommandType = CommandType.Text;

                // Create the DataReader
                objReader = objCommand.ExecuteReader();

                // get group ID
                if (objReader.Read())
                {
                    // If the user row is missing, pGroupID keeps its initial value, and the group
                    // lookup below then reads no row.
                    pGroupID = objReader.GetGuid(0);
                }
                // Close the DataReader
                objReader.Close();

                // get security level for that groupId
                int pSecurityLevel = 0;


                // The group ID is written into the SQL the same way as the user ID above.
                strSQL = "SELECT GroupSecurityLevel FROM Groups Where groupID = '" + pGroupID.ToString() + "'";

                objCommand.CommandText = strSQL;
                objCommand.CommandType = CommandType.Text;

                // Create the DataReader
                objReader = objCommand.ExecuteReader();

                // get security level
                if (objReader.Read())
                {
                    // GetInt32 needs GroupSecurityLevel to be a 32-bit integer. If no group row
                    // matches, pSecurityLevel stays 0, so only users whose group level is 0 or
                    // below are listed.
                    pSecurityLevel = objReader.GetInt32(0);
                }
                // Close the DataReader
                objReader.Close();

                // A manufacturer gets the same users, those whose group security level is not
                // above the caller's. The encrypted-name query has no ORDER BY, so the order of
                // rows is not fixed. The plain-name query sorts by UserName.
                if (m_bHaveNewUserNameFormat)
                {
                    // For example, a caller whose group level is 5 gets every user in groups with
                    // level 5, 3 or 0, but not those in a level 7 group.
                    strSQL = "SELECT Users.userid, Users.UserNameEnc, Users.FullName, Users.TwoStep, Groups.groupSecurityLevel FROM Users INNER JOIN Groups ON Users.GroupId = Groups.groupId WHERE Groups.groupSecurityLevel <= " + pSecurityLevel.ToString();
                }
                else
                {
                    strSQL = "SELECT Users.userid, Users.UserName, Users.FullName, Users.TwoStep, Groups.groupSecurityLevel FROM Users INNER JOIN Groups ON Users.GroupId = Groups.groupId WHERE Groups.groupSecurityLevel <= " + pSecurityLevel.ToString() + " ORDER BY Users.UserName";
                }

                objCommand.CommandText = strSQL;
                objCommand.CommandType = CommandType.Text;

                // Create the DataReader
                objReader = objCommand.ExecuteReader();

                // Load the List with all values
                while (objReader.Read())
                {
                    // Each row becomes a new UserDataMgt. Columns are read by ordinal, so their
                    // order must stay in step with both SELECT variants.
                    UserDataMgt objValue = new UserDataMgt();

                    // A NULL column leaves the matching property at its default instead of
                    // throwing.
                    if (!(objReader.IsDBNull(0)))
                    {
                        objValue.UserID = objReader.GetGuid(0);
                    }

                    if (!(objReader.IsDBNull(1)))
                    {
                        if (m_bHaveNewUserNameFormat)
                        {
                            // The encrypted format stores the name encrypted, so each row is
                            // decrypted with a new Encryption instance before it is stored.
                            Encryption encryption = new Encryption();
                            objValue.UserName = encryption.DecryptFromString(objReader.GetString(1));
                        }
                        else
                        {
                            objValue.UserName = objReader.GetString(1);
                        }
                    }

                    if (!(objReader.IsDBNull(2)))
                    {
                        // The FullName column, ordinal 2, is stored in the FirstName property.
                        objValue.FirstName = objReader.GetString(2);
                    }

                    objUserDataMgtList.Add(objValue);
                }

                // Close the DataReader
                objReader.Close();

                // Close the Connection
                this.CloseDBConnection(objConn);

                return objUserDataMgtList;
            }
        }

        /// <summary>
        /// This overload inserts or updates the Versions row keyed by Config.Version, writing the
        /// core version fields and, when possible, LocalDataAccessType.
        /// </summary>
        public void AddConfiguratorVersion(ConfiguratorStruct Config, string ConnectionString)
        {
            lock (m_oLockObject)
            {
                string strConn;
                DbCommand objCommand;
                DataSet objDataSet;
                DataRow objDataRow;
                bool bUpdate = false;
                DbConnection objConn = null;

                objConn = this.GetDBConnection();

                // Selecting by versionid returns the existing row when there is one. Otherwise it
                // returns an empty table that still carries the column schema.
                strConn = "Select * from versions where versionid = '" + Config.Version.ToString() + "'";

                objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strConn, objConn);
                objCommand.CommandType = CommandType.Text;

                // Create the DataAdater
                using (DbDataAdapter objAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, objCommand))
                {
                    objDataSet = new DataSet();
                    DBFactory.BuildCommand(this.m_eCenterpointDBType, objAdapter);
                    // AddWithKey loads the primary key with the schema. The filled row can then be
                    // written back as an update, and a new row built from the empty table has
                    // every column.
                    objAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    objAdapter.Fill(objDataSet, "Configurators");
                    // Exactly one match means an update in place. Zero matches, or more than one,
                    // build a new row to insert instead.
                    if (objDataSet.Tables[0].Rows.Count == 1)
                    {
                        bUpdate = true;
                        objDataRow = objDataSet.Tables[0].Rows[0];
                    }
                    else
                    {
                        bUpdate = false;
                        objDataRow = objDataSet.Tables[0].NewRow();
                    }

                    objDataRow["VersionID"] = Config.Version;
                    objDataRow["ConfiguratorID"] = Config.ConfiguratorID;
                    objDataRow["Version"] = Config.VersionNumber;
                    objDataRow["WorkingPath"] = Config.WorkingPath;
                    objDataRow["PKVersion"] = Config.PKVersion;
                    try
                    {
                        // Any exception from setting LocalDataAccessType is swallowed, for example
                        // when the table has no such column. The other fields are still saved.
                        objDataRow["LocalDataAccessType"] = Config.LocalDataAccessType;
                    }
                    catch {}

                    // A new row is attached only after all its fields are set, so Update sees it
                    // as one complete insert.
                    if (!bUpdate)
                    {
                        objDataSet.Tables[0].Rows.Add(objDataRow);
                    }

                    // "Configurators" is only the DataSet table name given to Fill; the rows
                    // belong to the versions table selected above.
                    objAdapter.Update(objDataSet, "Configurators");
                }

                this.CloseDBConnection(objConn);
            }

        }

        /// <summary>
        /// This overload matches the one above but also writes IncrementalPKType and
        /// CompiledPKDLLType. Those two assignments sit outside the try block, so the table must
        /// have those columns.
        /// </summary>
        public void AddConfiguratorVersion(ConfiguratorStruct Config)
        {
            lock (m_oLockObject)
            {
                string strConn;
                DbCommand objCommand;
                DataSet objDataSet;
                DataRow objDataRow;
                bool bUpdate = false;
                DbConnection objConn = null;

                objConn = this.GetDBConnection();

                // The version GUID is written as a quoted ToString value here as well.
                strConn = "Select * from versions where versionid = '" + Config.Version.ToString() + "'";

                objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strConn, objConn);
                objCommand.CommandType = CommandType.Text;

                // Create the DataAdater
                using (DbDataAdapter objAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, objCommand))
                {
                    objDataSet = new DataSet();
                    DBFactory.BuildCommand(this.m_eCenterpointDBType, objAdapter);
                    objAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    objAdapter.Fill(objDataSet, "Configurators");
                    if (objDataSet.Tables[0].Rows.Count == 1)
                    {
                        bUpdate = true;
                        objDataRow = objDataSet.Tables[0].Rows[0];
                    }
                    else
                    {
                        bUpdate = false;
                        objDataRow = objDataSet.Tables[0].NewRow();
                    }

                    objDataRow["VersionID"] = Config.Version;
                    objDataRow["ConfiguratorID"] = Config.ConfiguratorID;
                    objDataRow["Version"] = Config.VersionNumber;
                    objDataRow["WorkingPath"] = Config.WorkingPath;
                    objDataRow["PKVersion"] = Config.PKVersion;
                    // An assignment to a missing column throws from the DataRow indexer, so these
                    // two columns must exist for the save to go through.
                    objDataRow["IncrementalPKType"] = Config.IncrementalPKType;
                    objDataRow["CompiledPKDLLType"] = Config.CompiledPKDLLType;
                    try
                    {
                        objDataRow["LocalDataAccessType"] = Config.LocalDataAccessType;
                    }
                    catch {}

                    if (!bUpdate)
                    {
                        objDataSet.Tables[0].Rows.Add(objDataRow);
                    }

                    objAdapter.Update(objDataSet, "Configurators");
                }

                this.CloseDBConnection(objConn);
            }

        }

        /// <summary>
        /// The configurator's CurrentVersion is set only when exactly one configurator row matches.
        /// With no match, nothing is written and no error is raised.
        /// </summary>
        public void SetCurrentVersion(Guid ConfiguratorID, Guid VersionID)
        {
            lock (m_oLockObject)
            {
                string strConn;
                DbCommand objCommand;
                DataSet objDataSet;
                DbConnection objConn = null;

                objConn = this.GetDBConnection();

                strConn = "Select ConfiguratorID, CurrentVersion from configurators where configuratorid = '" + ConfiguratorID.ToString() + "'";

                objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strConn, objConn);
                objCommand.CommandType = CommandType.Text;

                // Create the DataAdater
                using (DbDataAdapter objAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, objCommand))
                {
                    objDataSet = new DataSet();
                    DBFactory.BuildCommand(this.m_eCenterpointDBType, objAdapter);
                    objAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    // Only ConfiguratorID and CurrentVersion are loaded, so the update changes
                    // just the CurrentVersion column of that row.
                    objAdapter.Fill(objDataSet, "Configurators");
                    if (objDataSet.Tables[0].Rows.Count == 1)
                    {
                        objDataSet.Tables[0].Rows[0]["CurrentVersion"] = VersionID;
                        objAdapter.Update(objDataSet, "Configurators");
                    }
                }

                this.CloseDBConnection(objConn);
            }
        }

        public string GetIntegrationID(Guid clientID)
        {
            lock (m_oLockObject)
            {
                // This method returns "0", not an empty string, when the client is not found or
                // its IntegrationID is NULL. GetClientIntegrationID returns an empty string in the
                // same cases.
                string strIntegrationID = "0";
                string strConn;
                DbCommand objCommand;
                DbConnection objConn = null;
                DbDataReader objReader;

                objConn = this.GetDBConnection();

                strConn = "Select IntegrationID from Clients where ClientID = '" + clientID.ToString() + "'";

                objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strConn, objConn);
                objCommand.CommandType = CommandType.Text;

                // Create the DataReader
                objReader = objCommand.ExecuteReader();

                if (objReader.Read())
                {
                    if (!(objReader.IsDBNull(0)))
                    {
                        // GetString requires IntegrationID to be stored as a string type.
                        strIntegrationID = objReader.GetString(0);
                    }
                }

                // Close the DataReader
                objReader.Close();

                // Close the Connection
                this.CloseDBConnection(objConn);

                return strIntegrationID;
            }
        }

        /// <summary>
        /// Gets the Client 2 integration Id
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public string GetClientIntegrationID2(Guid ClientID)
        {
            // The adapter fills a DataSet instead of streaming through a reader. The adapter is
            // disposed before the rows are read, which works because the data already sits in the
            // DataSet.
            lock (m_oLockObject)
            {
                //Get the database connection
                DataSet objDataSet;
                DataRow objDataRow;
                string strConn;
                DbCommand objCommand;
                DbDataAdapter objAdapter;
                DbConnection objConn = null;
                string strIntegrationID2 = "";

                objConn = this.GetDBConnection();

                strConn = "select IntegrationID2 from Clients where ClientID = '" + ClientID.ToString() + "'";

                objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strConn, objConn);
                objCommand.CommandType = CommandType.Text;

                using (objAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, objCommand))
                {
                    objDataSet = new DataSet();
                    objAdapter.Fill(objDataSet, "Clients");
                }

                // No matching client, or a NULL IntegrationID2, returns an empty string.
                if (objDataSet.Tables[0].Rows.Count > 0)
                {
                    objDataRow = objDataSet.Tables[0].Rows[0];

                    if (objDataRow.IsNull(0) == false)
                    {
                        strIntegrationID2 = (string)objDataRow[0];
                    }
                }

                //Close db connection
                this.CloseDBConnection(objConn);
                return strIntegrationID2;
            }

        }

        /// <summary>
        /// Gets the Client 3 integration Id
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public string GetClientIntegrationID3(Guid ClientID)
        {
            // This is the same DataSet lookup as GetClientIntegrationID2, reading the
            // IntegrationID3 column.
            lock (m_oLockObject)
            {
                //Get the database connection
                DataSet objDataSet;
                DataRow objDataRow;
                string strConn;
                DbCommand objCommand;
                DbDataAdapter objAdapter;
                DbConnection objConn = null;
                string strIntegrationID3 = "";

                objConn = this.GetDBConnection();

                strConn = "select IntegrationID3 from Clients where ClientID = '" + ClientID.ToString() + "'";

                objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strConn, objConn);
                objCommand.CommandType = CommandType.Text;

                using (objAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, objCommand))
                {
                    objDataSet = new DataSet();
                    objAdapter.Fill(objDataSet, "Clients");
                }

                // The first row's column 0 is used; no row, or a NULL value, leaves the empty
                // string.
                if (objDataSet.Tables[0].Rows.Count > 0)
                {
                    objDataRow = objDataSet.Tables[0].Rows[0];

                    if (objDataRow.IsNull(0) == false)
                    {
                        strIntegrationID3 = (string)objDataRow[0];
                    }
                }

                //Close db connection
                this.CloseDBConnection(objConn);
                return strIntegrationID3;
            }

        }



        /// <summary>
        /// Gets the Client 1 integration Id
        /// </summary>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public string GetClientIntegrationID(Guid ClientID)
        {
            //get client integ id for this client id from cache
            string strClientIntegId = string.Empty;
            // The first cache check runs without any lock. A cached ClientID is answered without
            // touching the database or m_oLockObject.
            if (m_oDataAccessCache != null && m_oDataAccessCache.ClientIntegrationID.ContainsKey(ClientID))
            {
                //get the client integ id and return it
                strClientIntegId = m_oDataAccessCache.ClientIntegrationID[ClientID];
            }
            else
            {
                // m_oLockObject is taken only in VendorMode, so in other modes the database read
                // below runs outside that lock.
                if (VendorMode)
                    Monitor.Enter(m_oLockObject);
                try
                {
                    // The cache is checked again after the lock is taken. A value stored by
                    // another caller in the meantime is then used instead of a second query.
                    if (m_oDataAccessCache != null && m_oDataAccessCache.ClientIntegrationID.ContainsKey(ClientID))
                    {
                        //get the client integ id and return it
                        strClientIntegId = m_oDataAccessCache.ClientIntegrationID[ClientID];
                    }
                    else
                    {
                        //Get the database connection
                        DataSet objDataSet;
                        DataRow objDataRow;
                        string strConn;
                        DbCommand objCommand;
                        DbDataAdapter objAdapter;
                        DbConnection objConn = null;

                        objConn = this.GetDBConnection();

                        strConn = "select IntegrationID from Clients where ClientID = '" + ClientID.ToString() + "'";

                        objCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, strConn, objConn);
                        objCommand.CommandType = CommandType.Text;

                        using (objAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, objCommand))
                        {
                            objDataSet = new DataSet();
                            objAdapter.Fill(objDataSet, "Clients");
                        }

                        // No matching client, or a NULL IntegrationID, leaves strClientIntegId
                        // empty.
                        if (objDataSet.Tables[0].Rows.Count > 0)
                        {
                            objDataRow = objDataSet.Tables[0].Rows[0];

                            if (objDataRow.IsNull(0) == false)
                            {
                                strClientIntegId = (string)objDataRow[0];
                            }
                        }

                        //Close db connection
                        this.CloseDBConnection(objConn);

                        // Cache writes are serialized on m_oCacheLockObject. The ContainsKey check
                        // skips Add when another caller has already stored this ClientID, which
                        // keeps the first stored value.
                        lock (m_oCacheLockObject)
                        {
                            //cache the client integ id
                            if (m_oDataAccessCache != null && !m_oDataAccessCache.ClientIntegrationID.ContainsKey(ClientID))
                            {
                                // An empty result is cached too, so later calls for that ClientID
                                // return the empty string from the cache without querying.
                                m_oDataAccessCache.ClientIntegrationID.Add(ClientID, strClientIntegId);
                            }
                        }
                    }
                }
                finally 
                {
                    // The release mirrors the conditional Enter. VendorMode must read the same
                    // here as it did before the Enter, so that Exit runs only when the lock was
                    // actually taken.
                    if (VendorMode)
                        Monitor.Exit(m_oLockObject);
                }
            }

            // The value comes from the cache or the query and is empty when the client has no
            // IntegrationID.
            return strClientIntegId;
        }
	}

	#endregion
	

}
