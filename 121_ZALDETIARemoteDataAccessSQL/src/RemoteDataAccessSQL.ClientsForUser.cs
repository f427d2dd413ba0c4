/*
 * Reads client, quote, user and margin data from SQL Server for the RemoteDataAccessSQL partial
 * class. Most public methods pass a delegate to m_oRetry.ExecuteWithRetry, which supplies the
 * SqlConnection; the delegate builds a parameterized command, reads rows into NameGUID,
 * NameGUIDList or UserDataMgt objects, and its return value is handed back to the caller. A
 * bManufacturer/isManufacturer flag switches many queries from clients linked to the user through
 * UsersToClients to every row in Clients. GetCorrespondingToQuery builds the SQL shared by the two
 * user-correspondence lookups. GetMarginAmtRange combines system, user, two-step company and
 * client margin limits into one min/max pair, using 0/0 for "no range" and
 * double.MinValue/MaxValue for "unbounded".
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;
using FENMERO.ParadigmSqlRetry.SqlServer;
using FENMERO.ParadigmSqlRetry;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {

        public override NameGUIDList GetAllQuotesForClient(Guid ClientID)
        {
            // Lists every quote of one client as NameGUID pairs: ID is QuoteID and Name is
            // QuoteNumber.
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                NameGUIDList quotes = new NameGUIDList();
                NameGUID oE;

                // The "quotenumber is not null" filter matters below: GetString(1) throws on a
                // DBNull value, so rows without a number must not reach the reader.
                using (SqlCommand command = new SqlCommand("select QuoteID, QuoteNumber from quotes where quotenumber is not null and quotes.Clientid = @ClientID", conn))
                {
                    command.Parameters.Add("@ClientID", SqlDbType.UniqueIdentifier).Value = ClientID;
                    command.CommandType = CommandType.Text;
                    command.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oSqlDR = command.ExecuteReader())
                    {
                        while (oSqlDR.Read())
                        {
                            oE = new NameGUID();
                            oE.ID = oSqlDR.GetGuid(0);
                            oE.Name = oSqlDR.GetString(1);
                            quotes.Add(oE);
                        }

                        // Sorting happens in memory after all rows are read, because the SQL has
                        // no ORDER BY; the order is set entirely by NameGUIDComparerByQuoteNumber.
                        quotes.Sort(new NameGUIDComparerByQuoteNumber());
                    }
                }

                return quotes;
            });
        }


        /// <summary>
        /// Fills the user-info summary: the number of clients the user can see and, only for a
        /// non-internal user who does not load clients on demand, the name, city, state and phone
        /// of one linked client. Every other case returns empty strings for the four text values.
        /// </summary>
        public override void GetClientInformationForUserInfoFile(Guid UserID,
                                     bool IsInternalUser,
                                     bool LoadClientsOnDemand,
                                     out int ClientCount,
                                     out string ClientName,
                                     out string BillCity,
                                     out string BillState,
                                     out string BillPhone)
        {
            //Initilize out parameters to their default values
            ClientCount = 0;
            ClientName = string.Empty;
            BillCity = string.Empty;
            BillState = string.Empty;
            BillPhone = string.Empty;

            // These locals exist because C# does not let a lambda capture out parameters; the
            // delegate writes to the locals and they are copied to the out parameters after
            // ExecuteWithRetry returns.
            int ClientCounttemp = 0;
            string ClientNametemp = string.Empty;
            string BillCitytemp = string.Empty;
            string BillStatetemp = string.Empty;
            string BillPhonetemp = string.Empty;


            // The count query and the detail query run on the same connection within one delegate
            // call, so both see the connection that m_oRetry supplied.
            m_oRetry.ExecuteWithRetry( conn =>
            {
                //Call GetClientsForUserCount to initialize the ClientCount out param
                ClientCounttemp = GetClientsForUserCount(UserID, IsInternalUser, conn);
                // A count of 0 skips the detail query, so the text values stay empty and
                // ClientCount is 0.
                if(ClientCounttemp > 0)
                {
                    //if LoadClientsOnDemand is true
                    //skip this step, it is fine for the ClienName, BillCity, BillState, BillPhone all being empty string
                    if (!LoadClientsOnDemand && !IsInternalUser)
                    {

                        //Only update out param when the conditions(clientcount > 0 && LoadClientsOnDemand == false && IsInternalUser = false) are satisfied

                        SqlCommand oSqlCmd = new SqlCommand
                        {
                            Connection = conn,
                            CommandText = "SELECT C.ClientName, C.BillCity, C.BillState, C.BillPhone FROM Clients C INNER JOIN (SELECT TOP 1 ClientID FROM UsersToClients WHERE UserID = @UserID) UserClient ON UserClient.ClientID = C.ClientID"
                        };

                        // Add the UserID parameter
                        SqlParameter parmUserID = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                        parmUserID.Value = UserID;
                        oSqlCmd.Parameters.Add(parmUserID);
                        // The inner SELECT TOP 1 has no ORDER BY, so when the user is linked to
                        // several clients SQL Server picks which one's details are returned.
                        using (SqlDataReader oSqlDR = oSqlCmd.ExecuteReader())
                        {
                            // Only one row can come back, so a single Read is enough; if the
                            // user's link points to no Clients row, nothing is read and the text
                            // values stay empty.
                            if (oSqlDR.Read())
                            {
                                var value = oSqlDR[0];
                                // Each column is checked against DBNull on its own, so a NULL
                                // BillState leaves only BillState empty while the other values are
                                // still filled.
                                if (value != DBNull.Value)
                                {
                                    ClientNametemp = value.ToString();
                                }
                                value = oSqlDR[1];
                                if (value != DBNull.Value)
                                {
                                    BillCitytemp = value.ToString();
                                }
                                value = oSqlDR[2];
                                if (value != DBNull.Value)
                                {
                                    BillStatetemp = value.ToString();
                                }
                                value = oSqlDR[3];
                                if (value != DBNull.Value)
                                {
                                    BillPhonetemp = value.ToString();
                                }
                            }
                        }
                    }
                }
                
            });
            // The copies happen after the delegate has finished, so callers see either the values
            // from the last delegate run or the empty defaults.
            ClientCount = ClientCounttemp;
            ClientName = ClientNametemp;
            BillCity = BillCitytemp;
            BillState = BillStatetemp;
            BillPhone = BillPhonetemp;
        }

        /// <summary>
        /// Counts clients on a connection the caller already has open, so
        /// GetClientInformationForUserInfoFile can reuse it inside its own delegate. When
        /// bManufacturer is true it counts every row in Clients; otherwise only the clients joined
        /// to this user through UsersToClients.
        /// </summary>
        private int GetClientsForUserCount(Guid UserID, bool bManufacturer, SqlConnection pplusConn)
        {
            int nCount = 0;
            string sqlString;


            if (!bManufacturer)
            {
                sqlString = "SELECT count(*) FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE (((Users.UserID)=@UserID))";
            }
            else
            {
                sqlString = "SELECT count(*) FROM Clients";
            }

            SqlCommand oSqlCommand = new SqlCommand(sqlString, pplusConn);

            // @UserID is added in both cases; in the all-clients query the text has no @UserID
            // placeholder, so the value is not used there.
            oSqlCommand.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = UserID;
            oSqlCommand.CommandType = CommandType.Text;
            oSqlCommand.CommandTimeout = CommandTimeOut;
            // COUNT(*) always returns one row, but the null/DBNull test keeps nCount at 0 if the
            // scalar comes back empty.
            object oRes = oSqlCommand.ExecuteScalar();

            if (oRes != null && oRes != DBNull.Value)
            {
                nCount = Convert.ToInt32(oRes);
            }

            return nCount;
        }

        /// <summary>
        /// Public form of the count: it gets a connection through m_oRetry and delegates to the
        /// private overload above.
        /// </summary>
        public override int GetClientsForUserCount(Guid UserID, bool bManufacturer)
        {
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                return GetClientsForUserCount(UserID, bManufacturer, conn);
            });
        }

        /// <summary>
        /// Looks up one client's ID and name. If no row matches, the returned NameGUID is a fresh
        /// object whose ID was never set from the query.
        /// </summary>
        public override NameGUID GetLimitedClientInfo(Guid clientID)
        {
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                NameGUID oClient = new NameGUID();
                SqlCommand oSqlCommand = new SqlCommand("SELECT Clients.ClientID, Clients.ClientName FROM Clients where clientid = @ClientID", conn);
                SqlParameter sqlParmClientID = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                sqlParmClientID.Value = clientID;
                oSqlCommand.Parameters.Add(sqlParmClientID);
                oSqlCommand.CommandType = CommandType.Text;
                oSqlCommand.CommandTimeout = CommandTimeOut;

                using (SqlDataReader oSqlDR = oSqlCommand.ExecuteReader())
                {
                    // A match on ClientID yields at most the rows with that ID; the loop
                    // overwrites the fields on each row, so the last row read wins.
                    while (oSqlDR.Read())
                    {
                        // ID is taken from the argument, not from the reader, so it equals the
                        // requested clientID whenever a row is found.
                        oClient.ID = clientID;
                        if (oSqlDR["ClientName"] != DBNull.Value)
                        {
                            oClient.Name = (string)oSqlDR["ClientName"];
                        }
                        else
                        {
                            // A NULL ClientName becomes the literal "No Name", matching the
                            // placeholder used by GetClientsForUser.
                            oClient.Name = "No Name";
                        }
                    }
                }

                return oClient;
            });
        }

        /// <summary>
        /// Same as the four-argument overload with ClientFilter.None, which adds no status
        /// condition.
        /// </summary>
        public override NameGUIDList GetClientsForUser(Guid UserID, bool bManufacturer, bool DisplayIntegrationID)
        {
            return GetClientsForUser(UserID, bManufacturer, DisplayIntegrationID, ClientFilter.None);
        }

        /// <summary>
        /// Returns clients as ID/name pairs sorted by ClientName. The rows are the user's linked
        /// clients, or all clients when bManufacturer is true, narrowed by a status filter, with
        /// names optionally decorated with the IntegrationID.
        /// </summary>
        public override NameGUIDList GetClientsForUser(Guid UserID, bool bManufacturer, bool DisplayIntegrationID, ClientFilter filter)
        {
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                NameGUIDList colClients = new NameGUIDList();
                NameGUID oE;
                StringBuilder sb = new StringBuilder();

                // The non-manufacturer text already ends in a WHERE clause, which is why each
                // filter case below appends " AND " for it but " WHERE " for the manufacturer
                // text.
                if (!bManufacturer)
                {
                    sb.AppendLine("SELECT Clients.ClientID, Clients.ClientName, Clients.IntegrationID ");
                    sb.AppendLine("FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID ");
                    sb.AppendLine("WHERE (((Users.UserID)=@UserID)) ");
                }
                else
                {
                    sb.AppendLine("SELECT Clients.ClientID, Clients.ClientName, Clients.IntegrationID FROM Clients ");
                }

                // ClientFilter.None matches no case, so no status condition is added and rows of
                // every status are returned.
                switch (filter)
                {
                    case ClientFilter.ShowActive:
                        if (!bManufacturer)
                        {
                            sb.Append(" AND ");
                        }
                        else
                        {
                            sb.Append(" WHERE ");
                        }
                        // ShowActive also treats a NULL Status as active, so clients with no
                        // status set are listed.
                        sb.Append(" (Clients.Status IS NULL OR Clients.Status = " + Convert.ToInt32(StatusTypes.Active) + ") ");
                       
                        break;
                    case ClientFilter.ShowInactive:
                        if (!bManufacturer)
                        {
                            sb.Append(" AND ");
                        }
                        else
                        {
                            sb.Append(" WHERE ");
                        }
                        sb.Append(" Clients.Status = " + Convert.ToInt32(StatusTypes.Inactive) + " ");
                        break;
                    case ClientFilter.ShowAll:
                        if (!bManufacturer)
                        {
                            sb.Append(" AND ");
                        }
                        else
                        {
                            sb.Append(" WHERE ");
                        }
                        // ShowAll covers only the Active and Inactive values, so unlike ShowActive
                        // it leaves out rows whose Status is NULL.
                        sb.Append(" (Clients.Status = " + Convert.ToInt32(StatusTypes.Active) + " or Clients.Status = " + Convert.ToInt32(StatusTypes.Inactive) + ") ");
                        break;
                }
                // The ORDER BY must come after any filter text, which is why it is appended last.
                sb.AppendLine(" order by ClientName");

                using (SqlCommand oSqlCommand = new SqlCommand(sb.ToString(), conn))
                {
                    // @UserID is always bound; only the non-manufacturer text refers to it.
                    oSqlCommand.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = UserID;
                    oSqlCommand.CommandType = CommandType.Text;
                    oSqlCommand.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oSqlDR = oSqlCommand.ExecuteReader())
                    {
                        while (oSqlDR.Read())
                        {
                            oE = new NameGUID();
                            oE.ID = (Guid) oSqlDR["ClientID"];
                            if (oSqlDR["ClientName"] != DBNull.Value)
                            {
                                oE.Name = (String) oSqlDR["ClientName"];
                            }
                            else
                            {
                                oE.Name = "No Name";
                            }

                            // The IntegrationID is added only when the caller asks for it and the
                            // column is neither NULL nor an empty string; otherwise the name stays
                            // as read, or "No Name".
                            if (DisplayIntegrationID && oSqlDR["IntegrationID"] != DBNull.Value &&
                                (string) oSqlDR["IntegrationID"] != "")
                            {
                                string sTemp = (String) oSqlDR["IntegrationID"];
                                // With a client named "Harbor Supply" and IntegrationID "C-100",
                                // PrependClientIDToClientNameInSearch gives "C-100 - Harbor
                                // Supply", while a null AppConfig or a false flag gives "Harbor
                                // Supply - C-100".
                                if (AppConfig != null && AppConfig.PrependClientIDToClientNameInSearch)
                                {
                                    oE.Name = sTemp + " - " + oE.Name;
                                }
                                else
                                {
                                    // Default to the original build which appends the ClientID to the end of the name.
                                    oE.Name = oE.Name + " - " + sTemp;
                                }
                            } //End if checking to see if we need to add the integration id
                            // Rows are added in the order SQL Server returns them, so the list
                            // stays in ClientName order.
                            colClients.Add(oE);
                        }
                    }
                }

                return colClients;
            });
        }

        /// <summary>
        /// Returns the ID of one client linked to the user, or Guid.Empty when the user has no
        /// UsersToClients row.
        /// </summary>
        public override Guid GetClientForUser(Guid UserID)
        {
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                Guid gClientID = Guid.Empty;
                // TOP 1 without ORDER BY leaves the choice among several linked clients to SQL
                // Server, the same rule as in GetClientInformationForUserInfoFile.
                string sqlString = "select top 1 clientid from UsersToClients where userid = @UserID";
                using (SqlCommand oSqlCommand = new SqlCommand(sqlString, conn))
                {
                    oSqlCommand.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = UserID;

                    oSqlCommand.CommandType = CommandType.Text;
                    oSqlCommand.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oSqlDR = oSqlCommand.ExecuteReader())
                    {
                        if (oSqlDR.Read())
                        {
                            gClientID = (Guid) oSqlDR["ClientID"];
                        }
                    }
                }

                return gClientID;
            });
        }

        /// <summary>
        /// Returns client IDs paired with their IntegrationID in Name, ordered by ClientName even
        /// though the name itself is not returned.
        /// </summary>
        public override NameGUIDList GetClientsIntegrationIDForUser(Guid UserID, bool bManufacturer)
        {
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                string sqlString;
                NameGUIDList colClients = new NameGUIDList();

                if (!bManufacturer)
                {
                    sqlString = "SELECT Clients.ClientID, Clients.IntegrationID FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE (((Users.UserID)=@UserID)) order by ClientName";
                }
                else
                {
                    sqlString = "SELECT Clients.ClientID, Clients.IntegrationID FROM Clients ORDER BY ClientName";
                }

                using (SqlCommand oSqlCommand = new SqlCommand(sqlString, conn))
                {
                    oSqlCommand.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = UserID;
                    oSqlCommand.CommandType = CommandType.Text;
                    oSqlCommand.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oSqlDR = oSqlCommand.ExecuteReader())
                    {
                        while (oSqlDR.Read())
                        {
                            NameGUID oE = new NameGUID();
                            oE.ID = (Guid) oSqlDR["ClientID"];
                            if (oSqlDR["IntegrationID"] != DBNull.Value)
                            {
                                // Convert.ToString lets a non-string IntegrationID column still
                                // become text.
                                oE.Name = Convert.ToString(oSqlDR["IntegrationID"]);
                            }
                            else
                            {
                                // A NULL IntegrationID is shown as the literal "None", unlike
                                // GetAllClientsForUser2, which yields an empty string.
                                oE.Name = "None";
                            }
                            colClients.Add(oE);
                        }
                    }
                }

                return colClients;
            });
        }


        /// <summary>
        /// True when the users table has a row for this ID with Manufacturer = 1; an unknown ID
        /// gives false.
        /// </summary>
        public override bool UserIsManufacturer(Guid UserID)
        {
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                string sqlString;
                bool isManufacturer = false;

                sqlString = "SELECT userid from users where userid = @UserID and Manufacturer = 1";
                // When AllowInternalUserClientAssociations is on, a manufacturer whose
                // ManufacturerRestrictedClients flag is set is treated as not a manufacturer, so
                // callers route it through the per-client queries.
                if(AppConfig != null && AppConfig.AllowInternalUserClientAssociations)
                {
                    sqlString += " and ManufacturerRestrictedClients = 0";
                }
                using (SqlCommand oSqlCommand = new SqlCommand(sqlString, conn))
                {
                    SqlParameter parmUserID = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                    parmUserID.Value = UserID;
                    oSqlCommand.Parameters.Add(parmUserID);
                
                    oSqlCommand.CommandType = CommandType.Text;
                    oSqlCommand.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oSqlDR = oSqlCommand.ExecuteReader())
                    {
                        // Only whether a row exists counts; the returned userid value is never
                        // read.
                        if (oSqlDR.Read())
                        {
                            isManufacturer = true;
                        }
                    }
                }

                return isManufacturer;

            });
        }

        //Multiple ClientID
        public override NameGUIDList GetAllClientsForUser2(Guid UserID, bool bManufacturer)
        {
            // Same query as GetClientsIntegrationIDForUser, but the name mapping below differs.
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                string sqlString;
                NameGUIDList colClients = new NameGUIDList();

                if (!bManufacturer)
                {
                    sqlString = "SELECT Clients.ClientID, Clients.IntegrationID FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE (((Users.UserID)=@UserID)) order by ClientName";
                }
                else
                {
                    sqlString = "SELECT Clients.ClientID, Clients.IntegrationID FROM Clients ORDER BY ClientName";
                }

                using (SqlCommand oSqlCommand = new SqlCommand(sqlString, conn))
                {
                    oSqlCommand.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = UserID;
                    oSqlCommand.CommandType = CommandType.Text;
                    oSqlCommand.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oSqlDR = oSqlCommand.ExecuteReader())
                    {
                        while (oSqlDR.Read())
                        {
                            NameGUID oE = new NameGUID();
                            oE.ID = (Guid) oSqlDR["ClientID"];
                            // Convert.ToString turns DBNull into an empty string, so a client
                            // without an IntegrationID gets Name "" here, and padded IDs are
                            // trimmed.
                            oE.Name = Convert.ToString(oSqlDR["IntegrationID"]).Trim();
                            colClients.Add(oE);
                        }
                    }
                }

                return colClients;
            });
        }


        /// <summary>
        /// Defaults iSortBy to 1, which orders by client name.
        /// </summary>
        public override NameGUIDList GetAllClientsForUser(Guid UserID, bool bManufacturer)
        {
            return GetAllClientsForUser(UserID, bManufacturer, 1);
        }

        //iSortBy parameter is used to decide whether to sort by Client Name or by the integration Id
        //0 for client id and 1 for client name
        //Default 1
        public override NameGUIDList GetAllClientsForUser(Guid UserID, bool bManufacturer, int iSortBy)
        {
            // Returns clients with a display name built from IntegrationID, ClientName and
            // BillCity; iSortBy picks both the ORDER BY and the order of the parts in the name.
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                string sqlString;
                NameGUIDList colClients = new NameGUIDList();


                if (!bManufacturer)
                {
                    sqlString = "SELECT Clients.IntegrationID, Clients.ClientID, Clients.ClientName, Clients.BillCity FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE (((Users.UserID)=@UserID)) ";
                }
                else
                {
                    sqlString = "SELECT Clients.IntegrationID, Clients.ClientID, Clients.ClientName, Clients.BillCity FROM Clients ";
                }

                //Sort By Integration Id
                if (iSortBy == 0)
                {
                    sqlString += " ORDER BY Clients.IntegrationID ";
                }
                //Sort by Client name default
                else
                {
                    sqlString += " ORDER BY Clients.ClientName";
                }

                using (SqlCommand oSqlCommand = new SqlCommand(sqlString, conn))
                {
                    oSqlCommand.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = UserID;
                    oSqlCommand.CommandType = CommandType.Text;
                    oSqlCommand.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oSqlDR = oSqlCommand.ExecuteReader())
                    {
                        while (oSqlDR.Read())
                        {
                            NameGUID oE = new NameGUID();
                            oE.ID = (Guid) oSqlDR["ClientID"];

                            //Sort By Integration Id
                            if (iSortBy == 0)
                            {
                                if (oSqlDR["ClientName"] != DBNull.Value && oSqlDR["BillCity"] != DBNull.Value &&
                                    oSqlDR["IntegrationID"] != DBNull.Value)
                                {
                                    // Example: IntegrationID " A12", ClientName "North Depot " and
                                    // BillCity "Reno" give "A12 - North Depot - Reno", since each
                                    // part is trimmed before joining.
                                    oE.Name = Convert.ToString(oSqlDR["IntegrationID"]).Trim() + " - " +
                                              ((string) oSqlDR["ClientName"]).Trim() + " - " +
                                              ((string) oSqlDR["BillCity"]).Trim();
                                }
                                else if (oSqlDR["ClientName"] != DBNull.Value && oSqlDR["IntegrationID"] != DBNull.Value)
                                {
                                    // BillCity is NULL here, so it is left out: "A12 - North
                                    // Depot".
                                    oE.Name = Convert.ToString(oSqlDR["IntegrationID"]).Trim() + " - " +
                                              ((string) oSqlDR["ClientName"]).Trim();
                                }
                                else
                                {
                                    // Convert.ToString turns a DBNull ClientName into an empty string.
                                    oE.Name = Convert.ToString(oSqlDR["ClientName"]).Trim();
                                }
                            }
                            else
                            // sort by client name which was the original build
                            {
                                // In name order the parts are reversed: the same row gives "North
                                // Depot - Reno - A12".
                                if (oSqlDR["ClientName"] != DBNull.Value && oSqlDR["BillCity"] != DBNull.Value &&
                                    oSqlDR["IntegrationID"] != DBNull.Value)
                                {
                                    oE.Name = ((string) oSqlDR["ClientName"]).Trim() + " - " +
                                              ((string) oSqlDR["BillCity"]).Trim() + " - " +
                                              Convert.ToString(oSqlDR["IntegrationID"]).Trim();
                                }
                                else if (oSqlDR["ClientName"] != DBNull.Value && oSqlDR["IntegrationID"] != DBNull.Value)
                                {
                                    // A NULL BillCity drops the city, giving "North Depot - A12".
                                    oE.Name = ((string) oSqlDR["ClientName"]).Trim() + " - " +
                                              Convert.ToString(oSqlDR["IntegrationID"]).Trim();
                                }
                                else if (oSqlDR["ClientName"] != DBNull.Value)
                                {
                                    // Only the trimmed name remains when IntegrationID is NULL,
                                    // even if BillCity has a value, because the branches above
                                    // need IntegrationID.
                                    oE.Name = ((string) oSqlDR["ClientName"]).Trim();
                                }
                            }

                            // When ClientName is NULL in this branch, none of the conditions match
                            // and the entry is added with Name never assigned.
                            colClients.Add(oE);
                        }
                    }
                }

                return colClients;
            });
        }


        /// <summary>
        /// Forwards with no user filter, so all corresponding users are returned.
        /// </summary>
        public override UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer)
        {
            return GetUsersCorrespondingTo(userID, isManufacturer, null);
        }
        
        /// <summary>
        /// Lists users whose group security level is at or below the caller's. For a manufacturer
        /// that means every such user; otherwise only users who share at least one client with the
        /// caller. Optionally the list is narrowed to one user ID.
        /// </summary>
        public override UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer, Guid? filterByUserId)
        {
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                UserDataMgtList users = new UserDataMgtList();
                // A null filter and a Guid.Empty filter both mean no filter, so @FilterByUserID is
                // neither placed in the SQL nor bound.
                bool filterByUser = filterByUserId.HasValue && filterByUserId != Guid.Empty; 

                // The query is built with checkRelationshipExists false, so it returns the six
                // user columns ordered by user name rather than a 0/1 flag.
                using (SqlCommand oSqlCommand = new SqlCommand(GetCorrespondingToQuery(isManufacturer, filterByUser, false), conn))
                {
                    // Add the UserID parameter
                    SqlParameter parmUserID = new SqlParameter("@UserID", SqlDbType.UniqueIdentifier);
                    parmUserID.Value = userID;
                    oSqlCommand.Parameters.Add(parmUserID);
                    if (filterByUser)
                    {
                        oSqlCommand.Parameters.AddWithValue("@FilterByUserID", filterByUserId);
                    }
                
                    oSqlCommand.CommandType = CommandType.Text;
                    oSqlCommand.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader oDataReader = oSqlCommand.ExecuteReader())
                    {
                        while (oDataReader.Read())
                        {
                            UserDataMgt user = new UserDataMgt();

                            // Each column is NULL-checked on its own, so a NULL column leaves only
                            // that property at its default.
                            if (!oDataReader.IsDBNull(0))
                            {
                                user.UserID = oDataReader.GetGuid(0);
                            }
                            if (!oDataReader.IsDBNull(1))
                            {
                                user.UserName = oDataReader.GetString(1);
                            }
                            if (!oDataReader.IsDBNull(2))
                            {
                                user.FirstName = oDataReader.GetString(2);
                            }
                            if (!oDataReader.IsDBNull(3))
                            {
                                user.LastName = oDataReader.GetString(3);
                            }

                            // Column 4, groupSecurityLevel, is selected for the level filter but
                            // is not copied to UserDataMgt.
                            if (!oDataReader.IsDBNull(5))
                            {
                                // TwoStep is read by name but guarded by ordinal 5, which matches
                                // only because it is the sixth column in both select lists in
                                // GetCorrespondingToQuery.
                                user.TwoStep = Convert.ToBoolean(oDataReader["TwoStep"]);
                            }

                            users.Add(user);
                        }
                    }
                }

                return users;
            });
        }

        /// <summary>
        /// Asks whether lookForUserId is one of the users GetUsersCorrespondingTo would return for
        /// userID, without fetching rows.
        /// </summary>
        public override bool DoesUserCorrespondTo(Guid userID, bool isManufacturer, Guid lookForUserId)
        {
            return m_oRetry.ExecuteWithRetry( conn =>
            {
                // Both flags are true: the SQL is filtered by @FilterByUserID and wrapped in CASE
                // WHEN EXISTS, so it returns one integer, 1 or 0.
                string sql = GetCorrespondingToQuery(isManufacturer, true, true);

                using (SqlCommand cmd = conn.CreateCommand())
                {
                    cmd.CommandText = sql;
                    cmd.Parameters.Add("@UserID", System.Data.SqlDbType.UniqueIdentifier).Value = userID;
                    cmd.Parameters.Add("@FilterByUserID", SqlDbType.UniqueIdentifier).Value = lookForUserId;

                    // Convert.ToBoolean maps the 1 or 0 from the CASE expression to true or false.
                    return Convert.ToBoolean(cmd.ExecuteScalar());
                }
            });
        }

        private static string GetCorrespondingToQuery(bool isManufacturer, bool filterByUser, bool checkRelationshipExists)
        {
            StringBuilder sb = new StringBuilder();

            // The EXISTS wrapper opens here and is closed at the end of the method, so the two
            // checkRelationshipExists blocks must stay paired.
            if (checkRelationshipExists)
            {
                sb.Append("SELECT CASE WHEN EXISTS (");
            }

            sb.Append("SELECT ");

            if (checkRelationshipExists)
            {
                // An existence test needs no real columns, so a constant is selected.
                sb.Append("1");
            }
            else if(isManufacturer)
            {
                sb.Append("Users.userid,Users.UserName,Users.userFirstName,Users.userLastName,Groups.groupSecurityLevel,Users.TwoStep");
            }
            else
            {
                // DISTINCT is needed because UTC has one row per user per client; a user who
                // shares two clients with the caller would otherwise appear twice.
                sb.Append("DISTINCT UTC.userid,UTC.UserName,UTC.userFirstName,UTC.userLastName,UTC.groupSecurityLevel,UTC.TwoStep");
            }

            // manufacturer query
            if (isManufacturer)
            {
                //Added inner join to excldue internal users with manufacturer access flag(CMP-55)
                sb.Append(@" FROM Users 
                             INNER JOIN Groups ON Users.GroupId = Groups.groupId 
                             WHERE Groups.groupSecurityLevel <= (
                               SELECT Groups.groupSecurityLevel FROM Groups WHERE Groups.groupId = (
                                 SELECT GroupId FROM Users WHERE Users.userid = @UserID
                               )
                             )");

                if (filterByUser)
                {
                    sb.Append(" AND Users.UserID = @FilterByUserID ");
                }
                // ORDER BY is skipped in the EXISTS form because SQL Server does not allow ORDER
                // BY in a subquery without TOP, and order has no meaning for an existence test.
                if (!checkRelationshipExists)
                {
                    sb.Append(" ORDER BY Users.UserName");
                }
            }
            else // non manufacturer query
            {
                //Added inner join to exclude internal users with manufacturer access flag(CMP-55)
                sb.Append(@" FROM (
                                        SELECT UG.*, UsersToClients.ClientID 
                                        FROM (
                                            SELECT Users.*, Groups.groupSecurityLevel 
                                            FROM Users 
                                            INNER JOIN Groups ON Users.GroupId = Groups.groupId
                                        ) AS UG
                                        INNER JOIN UsersToClients ON UG.userid = UsersToClients.userid
                                    ) AS UTC 
                                    INNER JOIN (
                                        SELECT Clients.ClientID, UsersToClients.userid, Clients.ClientName 
                                        FROM Clients 
                                        INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID 
                                        WHERE userid = @UserID
                                    ) AS UTC2 ON UTC.ClientID = UTC2.ClientID 
                                    WHERE UTC.groupSecurityLevel <= (
                                        SELECT Groups.groupSecurityLevel 
                                        FROM Groups 
                                        WHERE Groups.groupId = (
                                            SELECT GroupId 
                                            FROM Users 
                                            WHERE Users.userid = @UserID
                                        )
                                    )");

                if (filterByUser)
                {
                    sb.Append(" AND UTC.UserID = @FilterByUserID ");
                }
                if (!checkRelationshipExists)
                {
                    // The unqualified UserName resolves to UTC.UserName because UTC2 has no column
                    // of that name.
                    sb.Append("  ORDER BY UserName");
                }
            }

            if (checkRelationshipExists)
            {
                sb.Append(") THEN 1 ELSE 0 END");
            }

            return sb.ToString();
        }

        /// <summary>
        /// Works out the allowed margin range in stages: system limits against the user range, then
        /// the optional two-step company markup, then the client's range. At each stage 0/0 counts
        /// as "not set yet" and the new source replaces it; otherwise ranges are intersected.
        /// double.MinValue or double.MaxValue mean "no bound".
        /// </summary>
        public override void GetMarginAmtRange(Guid ClientID, Guid twoStepCompanyID, out double dMinAmt, out double dMaxAmt)
        {
            // Commonlibrary's calculations
            double dSysMarginSetting = 0.0;
            double dSysMarginLimitValue = 0.0;
            double dSysMarginLimitMin = 0.0;
            double dSysMarginLimitMax = 0.0;
            // GetSystemMarginSettings fills four values, but only the limit min and max take part
            // below.
            GetSystemMarginSettings(out dSysMarginSetting, out dSysMarginLimitValue, out dSysMarginLimitMin, out dSysMarginLimitMax);


            double dUserMarginAmtMin = 0.0;
            double dUserMarginAmtMax = 0.0;
            GetUserMarginAmtRange(out dUserMarginAmtMin, out dUserMarginAmtMax);

            // Initial Value
            if (dSysMarginLimitMin == 0.0 && dSysMarginLimitMax == 0.0)
            {
                dMinAmt = dUserMarginAmtMin;
                dMaxAmt = dUserMarginAmtMax;
            }
            else
            {
                // When both system limits and a user range exist, the result is their
                // intersection: system 10..MaxValue with user 5..20 gives min Max(10,5)=10, and
                // since the system max is unbounded the user max 20 is kept, so 10..20.
                if (dUserMarginAmtMin != 0 || dUserMarginAmtMax != 0)
                {
                    if (dSysMarginLimitMin == double.MinValue)
                    {
                        dMinAmt = dUserMarginAmtMin;
                    }
                    else
                    {
                        dMinAmt = Math.Max(dSysMarginLimitMin, dUserMarginAmtMin);
                    }

                    if (dSysMarginLimitMax == double.MaxValue)
                    {
                        dMaxAmt = dUserMarginAmtMax;
                    }
                    else
                    {
                        dMaxAmt = Math.Min(dSysMarginLimitMax, dUserMarginAmtMax);
                    }
                }
                else // if no user pricing specified, dissalow editing of Margin or Accuracy fields
                {
                    // With system limits but no user range, the system limits pass through
                    // unchanged, sentinels included; they are turned into 0/0 at the end if still
                    // unbounded.
                    dMinAmt = dSysMarginLimitMin;
                    dMaxAmt = dSysMarginLimitMax;
                }  
            }

            // Two Step Company Calculations (optional config)
            if (AppConfig != null && AppConfig.EnableTwoStepCompanyPricingFields)
            {
                if (twoStepCompanyID != Guid.Empty)
                {
                    TwoStepCompanyData company = GetCompany(twoStepCompanyID);
                    if (company != null && company.MarkupType != TwoStepCompanyMarkupTypes.NoMarkUp)
                    {
                        double dTwoStepMinMarkup = Convert.ToDouble(company.MinMarkupAmount);
                        double dTwoStepMaxMarkup = Convert.ToDouble(company.MaxMarkupAmount);

                        // Initial Value
                        if ((dMinAmt == 0.0 && dMaxAmt == 0.0) || (dMinAmt == double.MinValue && dMaxAmt == double.MaxValue))
                        {
                            dMinAmt = dTwoStepMinMarkup;
                            dMaxAmt = dTwoStepMaxMarkup;
                        }
                        else
                        {
                            // A company range of 0/0 adds no limits, so the current range is kept.
                            if (dTwoStepMinMarkup != 0.0 || dTwoStepMaxMarkup != 0.0)
                            {
                                // A side that is 0 or at its sentinel takes the company value;
                                // otherwise the ranges intersect: current 10..20 with company
                                // 12..25 gives 12..20.
                                if (dMinAmt == 0.0 || dMinAmt == double.MinValue)
                                {
                                    dMinAmt = dTwoStepMinMarkup;
                                }
                                else
                                {
                                    dMinAmt = Math.Max(dMinAmt, dTwoStepMinMarkup);
                                }

                                if (dMaxAmt == 0.0 || dMaxAmt == double.MinValue)
                                {
                                    dMaxAmt = dTwoStepMaxMarkup;
                                }
                                else
                                {
                                    dMaxAmt = Math.Min(dMaxAmt, dTwoStepMaxMarkup);
                                }
                            }
                        }
                    }
                }
            }

            // Client check
            if (ClientID != Guid.Empty)
            {
                double dClientMarginPercentageMin = 0.0;
                double dClientMarginPercentageMax = 0.0;
                GetClientMarginAmtRange(ClientID, out dClientMarginPercentageMin, out dClientMarginPercentageMax);

                // Initial Value
                if (dMinAmt == 0.0 && dMaxAmt == 0.0)
                {
                    dMinAmt = dClientMarginPercentageMin;
                    dMaxAmt = dClientMarginPercentageMax;
                }
                else
                {
                    // if client has set %
                    if (dClientMarginPercentageMin != 0 || dClientMarginPercentageMax != 0)
                    {
                        if (dMinAmt == double.MinValue)
                        {
                            dMinAmt = dClientMarginPercentageMin;
                        }
                        else
                        {
                            dMinAmt = Math.Max(dMinAmt, dClientMarginPercentageMin);
                        }

                        if (dMaxAmt == double.MaxValue)
                        {
                            dMaxAmt = dClientMarginPercentageMax;
                        }
                        else
                        {
                            dMaxAmt = Math.Min(dMaxAmt, dClientMarginPercentageMax);
                        }
                    }
                }
            }

            // If either side is still unbounded after all stages, both sides are reset to 0, so
            // callers never receive a sentinel and read 0/0 as "no range".
            if (dMinAmt == double.MinValue || dMaxAmt == double.MaxValue)
            {
                dMinAmt = 0;
                dMaxAmt = 0;
            } 
        }
    }


}
