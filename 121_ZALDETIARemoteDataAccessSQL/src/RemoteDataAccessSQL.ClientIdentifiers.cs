/*
 * Reads and maintains client data in a SQL Server database for RemoteDataAccessSQL: integration
 * IDs, single client fields, initials, parent/child client links, quote owners and shipping
 * addresses. Most public members pass a delegate to m_oRetry.ExecuteWithRetry. That call supplies
 * the SqlConnection, plus a SqlTransaction on the new-integration-ID path, and returns whatever
 * the delegate returns. The client lookups up to GetChildClients also hold m_oLockObject around
 * that call, so they run one at a time with any other code locking that object; the quote and
 * shipping lookups do not. The two private helpers change ClientsToClients links on a connection
 * and transaction handed in by their caller.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using System.Data.SqlClient;
using System.Data;
using System.Data.Common;
using FENMERO.ParadigmSqlRetry.SqlServer;
using WeltaRia;
using System.Web;
using System.Text;
using System.Text.RegularExpressions;

using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Returns the next client integration ID as text from the getNextClientIntegrationID
        /// stored procedure, run on the connection and transaction that ExecuteWithRetry supplies.
        /// When the procedure yields no usable value, it seeds ClientIntegrationID with
        /// LastIntegrationID 1 and returns "1".
        /// </summary>
        public override string GetNewClientIntegrationID()
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
                {
                    // Stays empty when the procedure returns no rows, which is what sends control
                    // into the seeding branch below.
                    string NextValue = "";
                    using (
                        SqlCommand cmd = new SqlCommand("getNextClientIntegrationID", conn, trans))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandTimeout = CommandTimeOut;
                        // Every row is read and each one overwrites NextValue, so with several
                        // rows the first column of the last row wins.
                        using (SqlDataReader myReader = cmd.ExecuteReader())
                            while (myReader.Read())
                            {
                                // A NULL column arrives as DBNull, whose ToString gives an empty
                                // string, so a NULL result also triggers the seeding insert.
                                NextValue = myReader.GetValue(0).ToString();
                            }
                    }
                    if (NextValue == "" || NextValue == null)
                    {
                        // Uses the same conn and trans as the procedure call, so the read and the
                        // seed row belong to one transaction. Example: an empty table makes the
                        // procedure return nothing, this insert stores 1, and the caller gets "1".
                        SqlCommand cmd2 = new SqlCommand("INSERT INTO ClientIntegrationID (LastIntegrationID) VALUES (1)", conn, trans);
                        using (cmd2)
                        {
                            cmd2.CommandType = CommandType.Text;
                            cmd2.ExecuteNonQuery();
                        }
                        NextValue = "1";
                    }
                    return NextValue;
                });
            }
        }
        /// <summary>
        /// Reads Clients.IntegrationID for one client through a typed UniqueIdentifier parameter.
        /// Guid.Empty returns an empty string without touching the database. An unknown client or a
        /// NULL column also gives an empty string.
        /// </summary>
        public override string GetClientIntegrationID(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
                {
                    if (ClientID != Guid.Empty)
                    {
                        DataSet myResult;
                        string strIntegrationID = "";
                        SqlCommand myCommand = new SqlCommand("select IntegrationID from Clients where ClientID = @ClientID",
                            conn);

                        using (myCommand)
                        {
                            var param = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                            param.Value = ClientID;
                            myCommand.Parameters.Add(param);
                            myCommand.CommandType = CommandType.Text;
                            SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                            myResult = new DataSet();
                            // The fresh DataSet holds only this one table, so Tables[0] below is
                            // this result whatever name Fill gives it.
                            myAdapter.Fill(myResult, "Clients");
                            if (myResult.Tables[0].Rows.Count > 0)
                            {
                                // The value is cast, not converted, so IntegrationID must come
                                // back as a string type or the cast throws InvalidCastException.
                                if (myResult.Tables[0].Rows[0][0] != DBNull.Value)
                                    strIntegrationID = (string)myResult.Tables[0].Rows[0][0];
                            }
                        }
                        return strIntegrationID;
                    }
                    else
                    {
                        return string.Empty;
                    }
                });
            }
        }

        /// <summary>
        /// Same lookup as GetClientIntegrationID but for the IntegrationID2 column, with the ID
        /// written into the SQL text through Guid.ToString. There is no Guid.Empty check here, so
        /// every call queries the database. No row or a NULL column gives an empty string.
        /// </summary>
        public override string GetClientIntegrationID2(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
                {
                    DataSet myResult;
                    string strIntegrationID = "";
                    SqlCommand myCommand = new SqlCommand("select IntegrationID2 from Clients where ClientID = '" +
                      ClientID.ToString() + "'", conn);
                    using (myCommand)
                    {
                        myCommand.CommandType = CommandType.Text;
                        SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                        myResult = new DataSet();
                        myAdapter.Fill(myResult, "Clients");
                        if (myResult.Tables[0].Rows.Count > 0)
                        {
                            if (myResult.Tables[0].Rows[0][0] != DBNull.Value)
                                strIntegrationID = (string)myResult.Tables[0].Rows[0][0];
                        }
                    }
                    return strIntegrationID;
                });
            }
        }

        /// <summary>
        /// Same pattern for the IntegrationID3 column: the ID is embedded in the text, no row or
        /// NULL gives an empty string, and the cast needs a string-typed column.
        /// </summary>
        public override string GetClientIntegrationID3(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
                {
                    DataSet myResult;
                    string strIntegrationID = "";
                    SqlCommand myCommand = new SqlCommand("select IntegrationID3 from Clients where ClientID = '" +
                      ClientID.ToString() + "'", conn);
                    using (myCommand)
                    {
                        myCommand.CommandType = CommandType.Text;
                        SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                        myResult = new DataSet();
                        myAdapter.Fill(myResult, "Clients");
                        if (myResult.Tables[0].Rows.Count > 0)
                        {
                            if (myResult.Tables[0].Rows[0][0] != DBNull.Value)
                                strIntegrationID = (string)myResult.Tables[0].Rows[0][0];
                        }
                    }
                    return strIntegrationID;
                });
            }
        }

        /// <summary>
        /// Returns any single Clients column for one client as text. ToString is used on the value,
        /// so numeric or date columns work too. The column name is spliced into the SELECT because
        /// SQL parameters carry values, not identifiers; the ClientID goes in as a parameter.
        /// </summary>
        public override string GetClientFieldAsString(Guid ClientID, string Field)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
                {
                    DataSet myResult;
                    string strExtraField = "";
                    // Field must be a letter or underscore followed by letters, digits or
                    // underscores; null is tested as an empty string and fails. Example:
                    // "ExtraField2" passes, while "Client Name" or "2nd" returns an empty string
                    // with no query sent.
                    if (!Regex.IsMatch(Field ?? string.Empty, @"^[A-Za-z_][A-Za-z0-9_]*$"))
                    {
                        return strExtraField;
                    }
                    SqlCommand myCommand = new SqlCommand("SELECT TOP 1 " + Field.ToString() +
                        " FROM Clients WHERE ClientID = @ClientID", conn);
                    using (myCommand)
                    {
                        var param = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                        param.Value = ClientID;
                        myCommand.Parameters.Add(param);
                        myCommand.CommandType = CommandType.Text;
                        SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                        myResult = new DataSet();
                        myAdapter.Fill(myResult, "Clients");
                        if (myResult.Tables[0].Rows.Count > 0)
                        {
                            if (myResult.Tables[0].Rows[0][0] != DBNull.Value)
                                strExtraField = myResult.Tables[0].Rows[0][0].ToString();
                        }
                    }
                    return strExtraField;
                });
            }
        }

        /// <summary>
        /// Reads one of the numbered ExtraField columns for a client as text. The number is clamped
        /// before it goes into the column name, so only ExtraField1 up to ExtraField followed by
        /// NumberOfExtraFields can be named.
        /// </summary>
        public override string GetClientExtraField(Guid ClientID, int Field)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
                {
                    DataSet myResult;
                    string strExtraField = "";
                    // Anything outside 2..NumberOfExtraFields falls back to 1, including 0,
                    // negatives and values above the limit. Example with NumberOfExtraFields at 5:
                    // Field 3 reads ExtraField3, Field 7 reads ExtraField1, and Field 1 reads
                    // ExtraField1.
                    int fieldNumber = 1;
                    if (Field > 1 && Field <= NumberOfExtraFields)
                    {
                        fieldNumber = Field;
                    }
                    SqlCommand myCommand = new SqlCommand("SELECT TOP 1 ExtraField" + fieldNumber.ToString() +
                        " FROM Clients WHERE ClientID = '" + ClientID.ToString() + "'", conn);
                    using (myCommand)
                    {
                        myCommand.CommandType = CommandType.Text;
                        SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                        myResult = new DataSet();
                        myAdapter.Fill(myResult, "Clients");
                        if (myResult.Tables[0].Rows.Count > 0)
                        {
                            if (myResult.Tables[0].Rows[0][0] != DBNull.Value)
                                strExtraField = myResult.Tables[0].Rows[0][0].ToString();
                        }
                    }
                    return strExtraField;
                });
            }
        }

        /// <summary>
        /// Returns every non-NULL Initial stored for a client in ClientsInitials, in the order the
        /// reader yields them. Each is upper-cased with the current culture's ToUpper. Duplicates
        /// are kept, and no rows gives an empty list.
        /// </summary>
        public override List<string> GetClientInitials(Guid ClientID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
               {
                   List<string> clientInitials = new List<string>();
                   string query = "SELECT Initial FROM ClientsInitials WHERE ClientID = '" + ClientID.ToString() + "'";
                   using (SqlCommand myCommand = new SqlCommand(query, conn))
                   {
                       myCommand.CommandTimeout = CommandTimeOut;
                       myCommand.CommandType = CommandType.Text;
                       using (SqlDataReader myReader = myCommand.ExecuteReader())
                       {
                           while (myReader.Read())
                           {
                               if (!myReader.IsDBNull(0))
                               {
                                   // GetString requires the Initial column to be a string type;
                                   // any other type throws.
                                   clientInitials.Add(myReader.GetString(0).ToUpper());
                               }
                           }
                       }
                   }
                   return clientInitials;
               });
            }
        }

        /// <summary>
        /// Lists the child client IDs linked to a parent in ClientsToClients. Links whose Deleted
        /// value is anything other than NULL or 0 are left out, and NULL child IDs are skipped.
        /// </summary>
        public override List<Guid> GetChildClientIDs(Guid ParentClientID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
               {
                   List<Guid> clientIDList = new List<Guid>();
                   string query = "SELECT ChildClientID FROM ClientsToClients WHERE (Deleted IS NULL OR Deleted = 0) AND ClientID = '" + ParentClientID.ToString() + "'";
                   using (SqlCommand myCommand = new SqlCommand(query, conn))
                   {
                       myCommand.CommandTimeout = CommandTimeOut;
                       myCommand.CommandType = CommandType.Text;
                       using (SqlDataReader myReader = myCommand.ExecuteReader())
                       {
                           while (myReader.Read())
                           {
                               if (!myReader.IsDBNull(0))
                               {
                                   clientIDList.Add(myReader.GetGuid(0));
                               }
                           }
                       }
                   }
                   return clientIDList;
               });
            }
        }

        /// <summary>
        /// Lists parent clients, taken from the ClientID side of ClientsToClients, with their names
        /// from Clients, keeping only links not marked deleted. DISTINCT collapses a parent with
        /// several children into one entry.
        /// </summary>
        public override NameGUIDList GetParentClients(bool IsManufacturer)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
               {
                   string cmdText;
                   NameGUIDList clients = new NameGUIDList();

                   cmdText = "SELECT DISTINCT ClientsToClients.ClientID, Clients.ClientName FROM " +
                       "ClientsToClients INNER JOIN Clients ON ClientsToClients.ClientID = Clients.ClientID ";

                   // A non-manufacturer only sees parents linked to the current UserID through
                   // UsersToClients; a manufacturer sees all parents. Both branches add the same
                   // Deleted filter. The base text ends in a space, so the appended JOIN stays a
                   // separate token.
                   if (!IsManufacturer)
                   {
                       cmdText = cmdText + "INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID WHERE " +
                           "UsersToClients.UserID = '" + UserID.ToString() + "' AND (ClientsToClients.Deleted IS NULL OR " +
                           "ClientsToClients.Deleted = 0)";
                   }
                   else
                   {
                       cmdText = cmdText + " WHERE (ClientsToClients.Deleted IS NULL OR " +
                           "ClientsToClients.Deleted = 0)";
                   }

                   using (SqlCommand myCommand = new SqlCommand(cmdText, conn))
                   {
                       myCommand.CommandTimeout = CommandTimeOut;
                       myCommand.CommandType = CommandType.Text;
                       using (SqlDataReader myReader = myCommand.ExecuteReader())
                       {
                           while (myReader.Read())
                           {
                               // Rows missing either the ID or the name are skipped. GetString
                               // needs ClientName to be a string type.
                               if (!myReader.IsDBNull(0) && !myReader.IsDBNull(1))
                               {
                                   NameGUID NameItem = new NameGUID();
                                   NameItem.ID = myReader.GetGuid(0);
                                   NameItem.Name = myReader.GetString(1);
                                   clients.Add(NameItem);
                               }
                           }
                       }
                   }

                   return clients;
               });
            }
        }

        /// <summary>
        /// Mirror of GetParentClients for the ChildClientID side: the join to Clients is on the
        /// child, so the names are child names. For non-manufacturers the UsersToClients join is on
        /// Clients.ClientID, so the current user must be linked to the child client itself, not to
        /// its parent.
        /// </summary>
        public override NameGUIDList GetChildClients(bool IsManufacturer)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
               {
                   string cmdText;
                   NameGUIDList clients = new NameGUIDList();

                   cmdText = "SELECT DISTINCT ClientsToClients.ChildClientID, Clients.ClientName FROM " +
                       "ClientsToClients INNER JOIN Clients ON ClientsToClients.ChildClientID = Clients.ClientID ";

                   if (!IsManufacturer)
                   {
                       cmdText = cmdText + "INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID WHERE " +
                           "UsersToClients.UserID = '" + UserID.ToString() + "' AND (ClientsToClients.Deleted IS NULL OR " +
                           "ClientsToClients.Deleted = 0)";
                   }
                   else
                   {
                       cmdText = cmdText + " WHERE (ClientsToClients.Deleted IS NULL OR " +
                           "ClientsToClients.Deleted = 0)";
                   }
                   using (SqlCommand myCommand = new SqlCommand(cmdText, conn))
                   {
                       myCommand.CommandTimeout = CommandTimeOut;
                       myCommand.CommandType = CommandType.Text;
                       using (SqlDataReader myReader = myCommand.ExecuteReader())
                       {
                           while (myReader.Read())
                           {
                               // As in GetParentClients, rows with a NULL ID or name are skipped.
                               // DISTINCT lists a child under several parents once per distinct ID
                               // and name pair.
                               if (!myReader.IsDBNull(0) && !myReader.IsDBNull(1))
                               {
                                   NameGUID NameItem = new NameGUID();
                                   NameItem.ID = myReader.GetGuid(0);
                                   NameItem.Name = myReader.GetString(1);
                                   clients.Add(NameItem);
                               }
                           }
                       }
                   }

                   return clients;
               });
            }
        }

        /// <summary>
        /// Runs the DeleteClientsToClients stored procedure on the caller's open connection and
        /// transaction. A null argument is left out of the parameter list entirely. The procedure
        /// then uses its own default for that parameter, or SQL Server raises an error if it
        /// declares none.
        /// </summary>
        private void DeleteClientsToClients(Nullable<Guid> gClientID, Nullable<Guid> gChildClientID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand myCommand;

            myCommand = new SqlCommand("DeleteClientsToClients", pplusConn, trans);
            myCommand.CommandType = CommandType.StoredProcedure;
            if (gClientID.HasValue)
            {
                myCommand.Parameters.AddWithValue("@ClientID", gClientID);
            }
            if (gChildClientID.HasValue)
            {
                myCommand.Parameters.AddWithValue("@ChildClientID", gChildClientID);
            }
            myCommand.ExecuteNonQuery();
        }

        /// <summary>
        /// Re-points a child client to a single parent. It counts the child's ClientsToClients rows
        /// and only acts when there are 0 or 1; with 2 or more links nothing changes. Every
        /// statement here uses the caller's connection and transaction.
        /// </summary>
        private void UpdateParentClient(Guid gClientID, Guid gChildClientID, SqlConnection sqlConn, SqlTransaction trans)
        {
            SqlCommand myCommand;
            bool blnExists = false;

            myCommand = new SqlCommand("SELECT COUNT(*) FROM ClientsToClients WHERE " +
                "ChildClientID = @ChildClientID", sqlConn, trans);
            myCommand.CommandTimeout = CommandTimeOut;
            myCommand.CommandType = CommandType.Text;
            myCommand.Parameters.AddWithValue("@ChildClientID", gChildClientID);
            using (SqlDataReader myReader = myCommand.ExecuteReader())
            {
                while (myReader.Read())
                {
                    if (!myReader.IsDBNull(0))
                    {
                        // COUNT(*) comes back as int. Example: 1 existing link gives false, so
                        // that link is replaced; 3 links give true, and the method returns without
                        // changes.
                        blnExists = myReader.GetInt32(0) > 1;
                    }
                }
            }
            if (!blnExists)
            {
                // Removes every link for this child before re-adding one; ClientID is passed as
                // null, so it is omitted from the call. This keeps the child at one parent.
                DeleteClientsToClients(null, gChildClientID, sqlConn, trans);
                // If either ID is Guid.Empty, the old link is still deleted but none is added, so
                // passing an empty parent detaches the child.
                if (gClientID != Guid.Empty && gChildClientID != Guid.Empty)
                {
                    myCommand = new SqlCommand("AddClientsToClients", sqlConn, trans);
                    myCommand.CommandType = CommandType.StoredProcedure;
                    myCommand.Parameters.AddWithValue("@ClientID", gClientID);
                    myCommand.Parameters.AddWithValue("@ChildClientID", gChildClientID);
                    myCommand.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Returns the UserID of a quote, or Guid.Empty when no quote matches. Unlike the client
        /// lookups above, it takes no lock. The Fill table name is only a label, since Tables[0] is
        /// what gets read.
        /// </summary>
        public override Guid GetUserID(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                DataSet myResult;
                Guid userID = Guid.Empty;
                SqlCommand myCommand = new SqlCommand("select UserID from quotes where quoteid = '" + QuoteID.ToString() +
                    "'", conn);
                using (myCommand)
                {
                    myCommand.CommandTimeout = CommandTimeOut;
                    myCommand.CommandType = CommandType.Text;
                    SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                    myResult = new DataSet();
                    myAdapter.Fill(myResult, "ClientsShipAddresses");
                    if (myResult.Tables[0].Rows.Count > 0)
                    {
                        // This is a direct cast: a NULL UserID arrives as DBNull and throws
                        // InvalidCastException instead of returning Guid.Empty.
                        userID = (Guid)myResult.Tables[0].Rows[0][0];
                    }
                }
                return userID;
            });
        }

        /// <summary>
        /// Returns the ClientID of a quote through a typed UniqueIdentifier parameter. No matching
        /// quote gives Guid.Empty, and a NULL ClientID throws on the cast below.
        /// </summary>
        public override Guid GetClientID(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                DataSet myResult;
                Guid clientID = Guid.Empty;

                SqlCommand myCommand = new SqlCommand("select ClientID from quotes where quoteid = @QuoteID", conn);
                using (myCommand)
                {
                    var param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                    param.Value = QuoteID;
                    myCommand.Parameters.Add(param);
                    myCommand.CommandTimeout = CommandTimeOut;
                    myCommand.CommandType = CommandType.Text;
                    SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                    myResult = new DataSet();
                    myAdapter.Fill(myResult, "ClientsShipAddresses");
                    if (myResult.Tables[0].Rows.Count > 0)
                    {
                        clientID = (Guid)myResult.Tables[0].Rows[0][0];
                    }
                }
                return clientID;
            });
        }

        /// <summary>
        /// Finds client IDs whose name matches SearchText regardless of case, by upper-casing both
        /// the column and the search text. SQLHelper.NeedsLikeClause picks either a LIKE pattern
        /// built by MakeSQLStatementForWildCardSearch or an exact equality. Both paths first pass
        /// the text through MakeSQLStatementSafeQuotesAllowed, then apply ToUpper and Trim before
        /// placing it between quotes.
        /// </summary>
        public override List<Guid> GetClientIDsByClientName(string SearchText)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
           {
               List<Guid> clientIDs = new List<Guid>();

               string cmdText = "SELECT ClientID FROM Clients WHERE ";
               // Whatever GetStringLiteralPrefix returns for this connection string is written
               // directly before the opening quote of the literal.
               string strPrefix = DetermineI18NStatus.GetStringLiteralPrefix(ConnectionString);
               if (SQLHelper.NeedsLikeClause(SearchText))
               {
                   cmdText = cmdText + "UPPER(Clients.ClientName) LIKE " + strPrefix + "'" +
                       SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(SearchText)).ToUpper().Trim() +
                       "'";
               }
               else
               {
                   cmdText = cmdText + "UPPER(Clients.ClientName) = " + strPrefix + "'" +
                       SQLHelper.MakeSQLStatementSafeQuotesAllowed(SearchText).ToUpper().Trim() +
                       "'";
               }

               using (SqlCommand myCommand = new SqlCommand(cmdText, conn))
               {
                   myCommand.CommandTimeout = CommandTimeOut;
                   myCommand.CommandType = CommandType.Text;
                   using (SqlDataReader myReader = myCommand.ExecuteReader())
                   {
                       // There is no NULL check here: ClientID is read with GetGuid on every row,
                       // and an empty result gives an empty list.
                       while (myReader.Read())
                       {
                           clientIDs.Add(myReader.GetGuid(0));
                       }
                   }
               }

               return clientIDs;
           });
        }

        /// <summary>
        /// Same search as GetClientIDsByClientName but on Clients.IntegrationID. The literal here
        /// always carries the N prefix, which makes it an nvarchar literal in T-SQL, instead of a
        /// prefix chosen per connection.
        /// </summary>
        public override List<Guid> GetClientIDsByIntegrationID(string IntegrationID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
           {
               List<Guid> clientIDs = new List<Guid>();

               string cmdText = "SELECT ClientID FROM Clients WHERE ";
               if (SQLHelper.NeedsLikeClause(IntegrationID))
               {
                   cmdText = cmdText + "UPPER(Clients.IntegrationID) LIKE N'" +
                       SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(IntegrationID)).ToUpper().Trim() +
                       "'";
               }
               else
               {
                   cmdText = cmdText + "UPPER(Clients.IntegrationID) = N'" +
                       SQLHelper.MakeSQLStatementSafeQuotesAllowed(IntegrationID).ToUpper().Trim() +
                       "'";
               }

               using (SqlCommand myCommand = new SqlCommand(cmdText, conn))
               {
                   myCommand.CommandTimeout = CommandTimeOut;
                   myCommand.CommandType = CommandType.Text;
                   using (SqlDataReader myReader = myCommand.ExecuteReader())
                   {
                       while (myReader.Read())
                       {
                           clientIDs.Add(myReader.GetGuid(0));
                       }
                   }
               }

               return clientIDs;
           });
        }

        public override List<Guid> GetClientIDsByClientName(string SearchText, bool SubClients)
        {
            return null;
        }

        /// <summary>
        /// Looks up ClientsShipAddresses by IntegrationID and returns the ClientID column of the first
        /// matching row, or Guid.Empty when none matches.
        /// </summary>
        public override Guid GetClientID(string IntegrationID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                DataSet myResult;
                Guid gClientID = Guid.Empty;

                // The IntegrationID parameter takes its SqlDbType from
                // DetermineI18NStatus.GetVarCharType and a size of 50, and a null IntegrationID is
                // sent as an empty string. This reads ClientsShipAddresses, not Clients, and a
                // NULL ClientID in the first row throws on the cast.
                SqlCommand myCommand = new SqlCommand("select ClientID from ClientsShipAddresses where IntegrationID = @IntegrationID", conn);
                using (myCommand)
                {
                    myCommand.CommandTimeout = CommandTimeOut;
                    myCommand.CommandType = CommandType.Text;
                    myCommand.Parameters.Add(new SqlParameter("@IntegrationID",
                        WeltaRia.DetermineI18NStatus.GetVarCharType(ConnectionString), 50
                        )).Value = IntegrationID ?? string.Empty;

                    SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                    myResult = new DataSet();
                    myAdapter.Fill(myResult, "ClientsShipAddresses");
                    if (myResult.Tables[0].Rows.Count > 0)
                    {
                        gClientID = (Guid)myResult.Tables[0].Rows[0][0];
                    }
                }

                return gClientID;
            });
        }

        /// <summary>
        /// Returns the ID of one of a client's shipping addresses, or Guid.Empty when the client
        /// has none. Sorting DefaultShipAddress descending puts the highest value first, so a
        /// flagged default wins. If none is flagged, top 1 still returns some other address of that
        /// client.
        /// </summary>
        public override Guid GetIDForDefaultShippingAddress(Guid clientID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                Guid addressId = Guid.Empty;
                using (SqlCommand myCommand = new SqlCommand("select top 1 ClientsShipAddresses.ID from ClientsShipAddresses where clientID = '" + clientID.ToString() +
                    "'  order by DefaultShipAddress desc", conn))
                {
                    myCommand.CommandTimeout = CommandTimeOut;
                    myCommand.CommandType = CommandType.Text;
                    using (SqlDataReader myReader = myCommand.ExecuteReader())
                    {
                        if (myReader.Read())
                        {
                            addressId = myReader.GetGuid(0);
                        }
                    }
                }

                return addressId;
            });
        }

        /// <summary>
        /// Returns the DataSet produced by the dbo.GetClientShipAddr stored procedure for a client.
        /// The first result set is named ClientsShipAddresses. Any further result sets get the
        /// adapter's numbered names, such as ClientsShipAddresses1.
        /// </summary>
        public override DataSet GetClientShipping(Guid ClientID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
             {
                 SqlCommand myCommand = new SqlCommand("dbo.GetClientShipAddr", conn);
                 using (myCommand)
                 {
                     myCommand.CommandType = CommandType.StoredProcedure;
                     myCommand.Parameters.AddWithValue("@ClientID", ClientID);
                     myCommand.CommandTimeout = CommandTimeOut;
                     SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                     DataSet myResult = new DataSet();
                     myAdapter.Fill(myResult, "ClientsShipAddresses");
                     return myResult;
                 }
             });
        }

        /// <summary>
        /// Returns every address of a client with the given IntegrationID, highest
        /// DefaultShipAddress first. IntegrationID is typed and sized as in GetClientID(string),
        /// with null sent as an empty string. No match gives a DataSet with one empty table.
        /// </summary>
        public override DataSet GetClientShipping(Guid ClientID, string IntegrationID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
            {
                SqlCommand myCommand = new SqlCommand("select ClientsShipAddresses.* from ClientsShipAddresses where clientID = @ClientID AND IntegrationID = @IntegrationID order by DefaultShipAddress desc", conn);
                using (myCommand)
                {
                    myCommand.Parameters.AddWithValue("@ClientID", ClientID);
                    myCommand.Parameters.Add("@IntegrationID",
                        WeltaRia.DetermineI18NStatus.GetVarCharType(ConnectionString), 50).Value = IntegrationID ?? string.Empty;
                    myCommand.CommandTimeout = CommandTimeOut;
                    myCommand.CommandType = CommandType.Text;
                    SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                    DataSet myResult = new DataSet();
                    myAdapter.Fill(myResult, "ClientsShipAddresses");
                    return myResult;
                }
            });
        }

        /// <summary>
        /// Returns the single shipping address row with the given address ID, not a client ID. No
        /// match gives one empty ClientsShipAddresses table.
        /// </summary>
        public override DataSet GetClientShipping2(Guid ID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
           {
               SqlCommand myCommand = new SqlCommand("select ClientsShipAddresses.* from ClientsShipAddresses where ID = '" + ID.ToString() + "'", conn);

               using (myCommand)
               {
                   myCommand.CommandTimeout = CommandTimeOut;
                   myCommand.CommandType = CommandType.Text;
                   SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
                   DataSet myResult = new DataSet();
                   myAdapter.Fill(myResult, "ClientsShipAddresses");
                   return myResult;
               }
           });
        }

        /// <summary>
        /// Returns the BookDate of a quote, or DateTime.MinValue both when no quote matches and
        /// when BookDate is NULL, so callers get the same value in either case. CommandTimeout is
        /// not set, so the command keeps the SqlCommand default timeout.
        /// </summary>
        public override DateTime GetQuoteBookDate(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn)
               {
                   DateTime datBookDate = System.DateTime.MinValue;  //if this date is used return to caller to allow them to default the quote book date to the Quote date instead.

                   SqlCommand myCommand = new SqlCommand("Select BookDate from Quotes where QuoteID = @QuoteID", conn);

                   using (myCommand)
                   {
                       var param = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                       param.Value = QuoteID;
                       myCommand.Parameters.Add(param);
                       myCommand.CommandType = CommandType.Text;
                       using (SqlDataReader myReader = myCommand.ExecuteReader())
                       {
                           if (myReader.Read())
                           {
                               if (!myReader.IsDBNull(0))
                               {
                                   datBookDate = myReader.GetDateTime(0);
                               }
                           }
                       }
                   }

                   return datBookDate;
               });
        }
    }
}
