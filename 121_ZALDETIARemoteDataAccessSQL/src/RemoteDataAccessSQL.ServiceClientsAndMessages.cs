/*
 * Reads from and writes to a SQL Server database for one part of a partial data-access class, and
 * each public method opens its own SqlConnection from m_ConnectionString. The listing methods
 * either build a SQL string or call a stored procedure, then turn the rows into display strings, a
 * DataSet, a quote summary or overlay objects. The copy and delete methods run all their per-table
 * steps on one connection inside one transaction. They await each step in turn and commit only
 * after the last step, the users' timestamp update, has finished.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO.Compression;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Threading.Tasks;
using Newtonsoft.Json.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Compressed Messages

        /// <summary>
        /// Lists stored compressed messages as "user name - created - table id" strings, newest
        /// first. Only rows with ChunkSequence 1 are read, so a message stored over several chunks
        /// appears once. Passing Guid.Empty lists the messages of every user instead of one.
        /// </summary>
        public List<string> GetCompressedMessageList(Guid userID)
        {
            List<string> ret = new List<string>();
            string cmdString = "";

            if (userID != Guid.Empty)
            {
                cmdString = "SELECT UserID, TableID, Created FROM CompressedMessagesNQuotes2 WHERE TableType = '3' AND ChunkSequence = '1' AND UserID = @UserID";
            }
            else
            {
                cmdString = "SELECT UserID, TableID, Created FROM CompressedMessagesNQuotes2 WHERE TableType = '3' AND ChunkSequence = '1'";
            }

            // Both query variants share this ordering, so the newest message comes first in the
            // returned list.
            cmdString += " ORDER BY Created DESC";

            string strConn = this.m_ConnectionString;

            using (SqlConnection conn = new SqlConnection(strConn))
            {
                conn.Open();

                using (SqlCommand cmd = new SqlCommand(cmdString, conn))
                {
                    // The parameter is added in both branches; the unfiltered query simply does
                    // not reference it.
                    cmd.Parameters.AddWithValue("@UserID", userID);

                    using (System.Data.SqlClient.SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            // The Guid constructor throws a FormatException if the column text is
                            // not a valid GUID, and that exception ends the whole listing.
                            Guid tableUserID = new Guid(reader["UserID"].ToString());
                            Guid tableID = new Guid(reader["TableID"].ToString());
                            DateTime created = Convert.ToDateTime(reader["Created"]);

                            // Each entry joins the user name, created.ToString() in the current
                            // culture and the table id with " - ".
                            ret.Add(this.GetUserName(tableUserID) + " - " + created.ToString() + " - " + tableID.ToString());
                        }
                    }
                }
            }

            return ret;
        }

        #endregion


        #region client/user association object methods

		#region Manufacturer and Supplier only methods
        public DataSet GetClients(bool doBilling, Guid parentClientID, ClientFilter filter, NameValue.SqlSearchList searchFields, bool excludeParent, bool searchShipAddresses, bool checkForSubAccounts, bool isManufacturer)
        {
            string strConn = this.m_ConnectionString;
            string sSql = null;
            // The command is created up front so parameters can be attached while the SQL text is
            // still being built; its text and connection are set only at the end.
            SqlCommand cmd = new SqlCommand();

            if (doBilling && searchShipAddresses)
            {
                // We need Parent Client ID to determine if the searched client is a sub-account
                checkForSubAccounts = true;
            }

            // Add to join to fields
            if (doBilling)
            {
                sSql = "SELECT Clients.ClientID, Clients.IntegrationID, Clients.ClientName, Clients.BillAddress1, Clients.BillAddress2, " +
                        "Clients.BillAddress3, Clients.BillCity, Clients.BillState, Clients.BillZip, Clients.BillPhone, " +
                        "Clients.BillFax, Clients.BillName, Clients.Comment, Clients.BillCountry, Clients.Status, " +
                        "Clients.BillCounty, Clients.ExtraField1, Clients.ExtraField2, Clients.ExtraField3, " +
                        "Clients.ExtraField4, Clients.BillTo, Clients.CreditBalance, Clients.IntegrationID2, Clients.OrderIntegrationAssembly, " +
                        "Clients.OrderIntegrationClass, Clients.OrderIntegrationCaption ";
                // The ParentClientID column relies on the ClientsToClients join that is added
                // below under the same flag.
                if (checkForSubAccounts)
                {
                    sSql += ", ClientsToClients.ClientID AS ParentClientID ";
                }
            }
            else
            {
                // Without billing every Clients column is returned and no ParentClientID column is
                // added, even when checkForSubAccounts is true.
                sSql = "SELECT Clients.* ";
            }

            // Add join
            if (doBilling)
            {
                sSql += "FROM Clients ";

                // Non-manufacturers see only clients linked to a user through UsersToClients,
                // which the WHERE clause below filters on.
                if (!isManufacturer)
                {
                    sSql += "INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID ";
                }

                if (checkForSubAccounts)
                {
                    // The LEFT OUTER join keeps clients that have no parent; their ParentClientID
                    // comes back as DBNull.
                    sSql += "LEFT OUTER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.ChildClientID ";
                }

                if (searchShipAddresses)
                {
                    // This join is also outer, so clients without a default ship address still
                    // appear; searchShipAddresses is passed on to Clients.GetWhereCondition below
                    // as well.
                    sSql += "LEFT OUTER JOIN ClientsShipAddresses ON Clients.DefaultShipAddressID = ClientsShipAddresses.ID ";
                }
            }
            else if (parentClientID != Guid.Empty)
            {
                if (isManufacturer)
                {
                    // With a parent and no billing, the INNER JOIN on ClientsToClients keeps only
                    // clients that are some client's child.
                    sSql += "FROM Clients INNER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.ChildClientID ";
                }
                else
                {
                    sSql += "FROM Clients INNER JOIN ClientsToClients ON Clients.ClientID = ClientsToClients.ChildClientID INNER JOIN UsersToClients ON UsersToClients.ClientID = Clients.ClientID ";
                }
            }
            else
            {
                if (isManufacturer)
                {
                    sSql += "FROM Clients ";
                }
                else
                {
                    // The parenthesised join ties Users to their clients through UsersToClients;
                    // no Users columns are returned because the column list is Clients.*.
                    sSql += "FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID ";
                }
            }

            // Get Clients for this User - filter active and inactive as requested
            if (isManufacturer)
            {
                // Manufacturers are not filtered by user at this point; only the status filter
                // applies.
                switch (filter)
                {
                    case ClientFilter.ShowActive:
                        cmd.Parameters.AddWithValue("@Status", Convert.ToInt32(StatusTypes.IsActive));
                        // A NULL status counts as active here, but not in the ShowAll case,
                        // which matches only the two explicit values.
                        sSql += "WHERE (Clients.Status IS NULL OR Clients.Status = @Status) ";
                        break;
                    case ClientFilter.ShowInactive:
                        cmd.Parameters.AddWithValue("@Status", Convert.ToInt32(StatusTypes.IsInactive));
                        sSql += "WHERE Clients.Status = @Status ";
                        break;
                    case ClientFilter.ShowAll:
                        cmd.Parameters.AddWithValue("@StatusActive", Convert.ToInt32(StatusTypes.IsActive));
                        cmd.Parameters.AddWithValue("@StatusInactive", Convert.ToInt32(StatusTypes.IsInactive));
                        // ShowAll matches only an explicit active or inactive status, so rows
                        // whose Status is NULL or any other value are left out.
                        sSql += "WHERE Clients.Status = @StatusActive or Clients.Status = @StatusInactive ";
                        break;
                    default:
                        // "WHERE 1=1" keeps a WHERE clause in place so that later fragments
                        // starting with AND, such as the parent-client condition, still parse.
                        sSql += "WHERE 1=1 ";
                        break;
                }
            }
            else
            {
                // The current instance's UserID is sent as a string and compared with
                // UsersToClients.UserID.
                cmd.Parameters.AddWithValue("@UserID", this.UserID.ToString());
            
                switch (filter)
                {
                    case ClientFilter.ShowActive:
                        cmd.Parameters.AddWithValue("@Status", Convert.ToInt32(StatusTypes.IsActive));
                        sSql += "WHERE UsersToClients.UserID = @UserID AND (Clients.Status IS NULL OR Clients.Status = @Status) ";
                        break;
                    case ClientFilter.ShowInactive:
                        cmd.Parameters.AddWithValue("@Status", Convert.ToInt32(StatusTypes.IsInactive));
                        sSql += "WHERE UsersToClients.UserID = @UserID AND Clients.Status = @Status ";
                        break;
                    // For non-manufacturers the default branch, which includes ShowAll, applies no
                    // status condition at all, unlike the manufacturer ShowAll case.
                    default:
                        sSql += "WHERE UsersToClients.UserID = @UserID ";
                        break;
                }
            }

            // added filter for client type searching
            if(searchFields != null)
            {
                bool firstWhere = true;
                // Clients.GetWhereCondition edits sSql in place through ref. It runs after the
                // status WHERE clause and before the parent-client condition and ORDER BY.
                Clients.GetWhereCondition(ref sSql, searchFields, ref firstWhere, searchShipAddresses, DataProviderType.SqlServer);
            }

            if (parentClientID != Guid.Empty)
            {
                cmd.Parameters.AddWithValue("@ParentClientID", parentClientID);
                // EXISTS keeps only clients currently linked as children of the given parent, and
                // it treats a NULL Deleted flag the same as 0.
                sSql += "AND EXISTS (SELECT ChildClientID FROM ClientsToClients WHERE (ClientsToClients.Deleted IS NULL OR ClientsToClients.Deleted = 0) AND ClientsToClients.ClientID = @ParentClientID AND Clients.ClientID = ClientsToClients.ChildClientID) ";

                // Add Parent Client if requested
                if (!excludeParent)
                {
                    cmd.Parameters.AddWithValue("@ClientID", parentClientID);
                    sSql += "AND Clients.ClientID = @ClientID ";
                }

                // Manufacturers must filter by user id!
                cmd.Parameters.AddWithValue("@UserID", UserID);
                sSql += "AND UsersToClients.UserID = @UserID ";
            }

            // Order by IntegrationID ASC
            sSql += "ORDER BY Clients.IntegrationID";

            // Create the command object
            cmd.CommandText = sSql;
            cmd.CommandType = CommandType.Text;

            // Create the data adapter
            System.Data.SqlClient.SqlDataAdapter da = new SqlDataAdapter(cmd);

            // fill the dataset
            DataSet ds = new DataSet();

            // The connection is not opened here because SqlDataAdapter.Fill opens a closed
            // connection itself and closes it again after filling; the using block then disposes
            // it.
            using (SqlConnection conn = new SqlConnection(strConn))
            {
                cmd.Connection = conn;
                // The rows land in a table named "Clients" inside the DataSet, so callers read
                // ds.Tables["Clients"].
                da.Fill(ds, "Clients");
            }

            return ds;
        }
        #endregion

        #endregion

        /// <summary>
        /// Copies a client's data into a new client inside one transaction. It copies the Clients
        /// row first, then each table in _clientAssociationTables in order, then adds an optional
        /// user-to-client link and updates the users' last-server-update stamp. If any step throws,
        /// the transaction is disposed without Commit, so SQL Server rolls back all of it. In that
        /// case the exception propagates instead of false being returned; true is returned only
        /// after Commit.
        /// </summary>
        public async Task<bool> CopyClientTableDataAsync(Guid copyClientID, Guid newClientID, CopyClientOptions copyOptions)
        {
            bool ret = false;

            using (SqlConnection conn = new SqlConnection(m_ConnectionString))
            {
                conn.Open();

                // Every helper receives both conn and trans, because SqlClient rejects a command
                // on this connection that lacks the pending transaction.
                using (SqlTransaction trans = conn.BeginTransaction())
                {
                    // Insert into clients table first
                    await CopyClientsTableAsync(conn, trans, copyOptions);

                    // Insert into all other tables
                    foreach (var tablename in _clientAssociationTables)
                    {
                        // One connection and transaction cannot safely run commands
                        // concurrently, so each copy is awaited before the next starts, with or
                        // without MARS.
                        await GetCopyClientTableTaskAsync(conn, trans, copyClientID, newClientID, tablename);
                    }

                    // Create mapping from selected user to new client, if needed
                    if (UserID != Guid.Empty)
                    {
                        // The link uses the instance's current UserID, not a parameter, and it is
                        // skipped when that ID is Guid.Empty.
                        InsertUsersToClientsRecordP(UserID, newClientID, conn, trans);
                    }

                    // Update lastServerUpdate on users
                    UpdateUsersLastServerUpdate(conn, false, trans);

                    // Commit comes after every insert and update, so a failure part way through
                    // leaves neither the new client nor any copied rows behind.
                    trans.Commit();

                    ret = true;
                }
            }

            return ret;
        }

        /// <summary>
        /// Deletes a client's rows from each table named in options.TablesToDelete, collecting one
        /// result per table, then deletes the Clients row and updates the users' timestamp, all in
        /// one transaction. The dependent tables go first so foreign keys that reference the client
        /// no longer block deleting its Clients row. syncEnabled reaches every per-table delete as
        /// true. If any step throws, nothing is committed and the exception propagates, so no
        /// partial result list is returned.
        /// </summary>
        public async Task<List<DeleteClientTableResult>> DeleteClientAsync(DeleteClientOptions options)
        {
            Guid clientId = options.ClientID;

            var ret = new List<DeleteClientTableResult>();
            var allDeletionTables = options.TablesToDelete;

            bool syncEnabled = false;

            syncEnabled = true;

            using (SqlConnection conn = new SqlConnection(m_ConnectionString))
            {
                conn.Open();

                using (SqlTransaction trans = conn.BeginTransaction())
                {
                    List<DeleteClientTableResult> results = new List<DeleteClientTableResult>();

                    // Delete data from tables except Clients before Clients to avoid Sql FK Constraint errors
                    foreach (var tablename in allDeletionTables)
                    {
                        // As in the copy, each delete is awaited before the next starts, because
                        // the shared connection and transaction cannot run commands concurrently,
                        // so the results come in the order of TablesToDelete.
                        results.Add(await GetDeleteClientTableTaskAsync(conn, trans, clientId, tablename, syncEnabled));
                    }

                    // Finally delete the Client itself (that way we don't get FK Constraint errors)
                    await DeleteClientDataFromTableAsync(conn, trans, clientId, "Clients", "ClientID");

                    // Update lastServerUpdate on users
                    UpdateUsersLastServerUpdate(conn, false, trans);

                    trans.Commit();

                    // The results are handed back only after Commit. An empty TablesToDelete
                    // yields an empty list, but the Clients row is still deleted.
                    ret = results;
                }
            }

            return ret;
        }
        #region Quote Methods
        /// <summary>
        /// Returns a summary of the top of a quote tree. FindParentQuoteID maps QuoteID to its
        /// parent on the same open connection, and dbo.GetQuoteTreeInfo then runs for that parent
        /// ID. Only the first row is read; if the procedure returns no row, null comes back.
        /// Nullable columns are copied only when they are not DBNull, so those properties otherwise
        /// keep their default values.
        /// </summary>
        public QuoteLimitedInfo FindParentAndChildQuotes(Guid QuoteID, bool loadChildren)
        {
            QuoteLimitedInfo ret = null;

            // Create a connection
            using (SqlConnection conn = new SqlConnection(this.m_ConnectionString))
            {
                conn.Open();

                // Find if we have any parent quote, then get the limited info for the parent quote, then any children if the parent quote has them
                Guid parentQuoteID = this.FindParentQuoteID(QuoteID, conn);

                // Create the command object
                using (SqlCommand cmd = new SqlCommand("dbo.GetQuoteTreeInfo", conn))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.StoredProcedure;
                    // The parent ID, not the QuoteID argument, goes to the procedure, so the
                    // summary describes the parent even when a child quote was asked for.
                    cmd.Parameters.AddWithValue("@QuoteID", parentQuoteID);

                    // Create the data reader
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            // Create the quote info
                            ret = new QuoteLimitedInfo();
                            // Status is first set to None, but the Status column overwrites it
                            // unconditionally further down.
                            ret.Status = (ZALDETIA.CommonLibrary.Quotation.QuoteStatus)((int)ZALDETIA.CommonLibrary.Quotation.QuoteStatus.None);
                            // This unboxing cast, and the Status and QuoteLocation casts below,
                            // throw InvalidCastException on DBNull, so these columns must always
                            // hold values of the matching type.
                            ret.QuoteID = (Guid)dr["QuoteID"];

                            if (dr["QuoteName"] != DBNull.Value)
                            {
                                ret.QuoteName = (string)dr["QuoteName"];
                            }

                            if (dr["ProjectName"] != DBNull.Value)
                            {
                                ret.ProjectName = (string)dr["ProjectName"];
                            }

                            if (dr["QuoteNumber"] != DBNull.Value)
                            {
                                ret.QuoteNumber = (string)dr["QuoteNumber"];
                            }

                            if (dr["ErrorStatus"] != DBNull.Value)
                            {
                                ret.QuoteError = (ZALDETIA.CommonLibrary.Quotation.QuoteErrors)Convert.ToInt16(dr["ErrorStatus"]);
                            }

                            if (dr["FlagStatus"] != DBNull.Value)
                            {
                                ret.QuoteFlag = (ZALDETIA.CommonLibrary.Quotation.QuoteFlags)Convert.ToInt32(dr["FlagStatus"]);
                            }

                            // Add the HasNoManufacturerLines property
                            if (dr["HasNoManufacturerLines"] != DBNull.Value)
                            {
                                ret.HasNoManufacturerLines = Convert.ToBoolean(dr["HasNoManufacturerLines"]);
                            }

                            // Add the EarliestLRD property
                            if (dr["EarliestLRD"] != DBNull.Value)
                            {
                                ret.EarliestLRD = Convert.ToDateTime(dr["EarliestLRD"]);
                            }

                            // Add the ReadOnly property
                            if (dr["ReadOnly"] != DBNull.Value)
                            {
                                // ReadOnly is unboxed as int before the conversion, so the column
                                // must have an int type. The other flags go straight through
                                // Convert.ToBoolean, which accepts either a bit or a numeric
                                // value.
                                ret.ReadOnly = Convert.ToBoolean((int)dr["ReadOnly"]);
                            }

                            // Add child type
                            if (dr["ChildType"] != DBNull.Value)
                            {
                                ret.ChildType = (ZALDETIA.CommonLibrary.Quotation.ChildQuoteTypes)Convert.ToInt32(dr["ChildType"]);
                            }

                            // Add is invoiced
                            if (dr["IsInvoiced"] != DBNull.Value)
                            {
                                ret.Invoiced = Convert.ToBoolean(dr["IsInvoiced"]);
                            }

                            if (dr["HasChildQuotes"] != DBNull.Value)
                            {
                                ret.HasChildQuotes = Convert.ToBoolean(dr["HasChildQuotes"]);
                            }

                            // An unboxing cast straight to an enum requires the boxed value to be
                            // of the enum's underlying type; any other numeric type throws.
                            ret.Status = (ZALDETIA.CommonLibrary.Quotation.QuoteStatus)dr["Status"];
                            ret.Location = (ZALDETIA.CommonLibrary.Quotation.QuoteLocations)dr["QuoteLocation"];

                            if (dr["ManufacturingStatus"] != DBNull.Value)
                            {
                                ret.ManufacturingStatus = (ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus)Convert.ToInt32(dr["ManufacturingStatus"]);
                            }

                            // prices may not exist if quote is new
                            // column values are set to null if they do not exist because quote has not been saved yet
                            if (dr["TotalDealerPrice"] != DBNull.Value)
                            {
                                ret.TotalDealerPrice = Convert.ToDouble(dr["TotalDealerPrice"]);
                            }

                            if (dr["TotalTwoStepPrice"] != DBNull.Value)
                            {
                                ret.TotalTwoStepPrice = Convert.ToDouble(dr["TotalTwoStepPrice"]);
                            }

                            if (dr["TotalCustomerPrice"] != DBNull.Value)
                            {
                                ret.TotalCustomerPrice = Convert.ToDouble(dr["TotalCustomerPrice"]);
                            }

                            // add creation date
                            if (dr["CreationDate"] != DBNull.Value)
                            {
                                ret.CreationDate = Convert.ToDateTime(dr["CreationDate"]);
                            }

                            // add PO Number
                            if (dr["PONumber"] != DBNull.Value)
                            {
                                ret.PONumber = (string)dr["PONumber"];
                            }

                            // Add quote type
                            if (dr["QuoteType"] != DBNull.Value)
                            {
                                ret.QuoteType = (ZALDETIA.CommonLibrary.Quotation.QuoteTypes)Convert.ToInt32(dr["QuoteType"]);
                            }

                            // Now fill in children if requested and we have some for this parent
                            if (loadChildren)
                            {
                                // Children are loaded only when requested and the row's
                                // HasChildQuotes flag is true; otherwise Children is left
                                // untouched.
                                if (ret.HasChildQuotes)
                                {
                                    // GetQuoteChildren receives the parent ID and is called while
                                    // this reader is still open.
                                    ret.Children = this.GetQuoteChildren(ret.QuoteID);
                                }
                            }
                        }
                    }
                }
            }

            return ret;
        }
        #endregion

        /// <summary>
        /// This method will return customer or manufacturing product tree icon overlays.
        /// </summary>
        /// <returns>List of ProdNodeImageOverlay</returns>
        public List<ProdNodeImageOverlay> GetProductTreeImageOverlays(bool manufacturing)
        {
            // The manufacturing flag only chooses which filter builder runs. Both filters feed the
            // same query builder, so the row parsing below is shared.
            string queryFilter = (manufacturing) ? BuildMfgProductTreeImageOverlayFilter() : BuildProductTreeImageOverlayFilter();

            using (SqlConnection conn = new SqlConnection(this.m_ConnectionString))
            {
                conn.Open();

                using (SqlCommand cmd = new SqlCommand(this.BuildGetProductTreeImageOverlayQuery(queryFilter), conn))
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    var tempOverlayList = new List<ProdNodeImageOverlay>();

                    while (rdr.Read())
                    {
                        int nodeID, brandID;
                        var rowData = rdr;

                        // A row is skipped unless TreeNodeID, TreeNodeType, BrandID and
                        // ImageLocation are all non-null and the three IDs parse. TreeNodeType
                        // must fit in a byte (0 to 255), so a value of 300 drops the row.
                        if (rowData["TreeNodeID"] != DBNull.Value
                            && rowData["TreeNodeType"] != DBNull.Value
                            && rowData["BrandID"] != DBNull.Value
                            && rowData["ImageLocation"] != DBNull.Value
                            && int.TryParse(rowData["TreeNodeID"].ToString(), out nodeID)
                            && byte.TryParse(rowData["TreeNodeType"].ToString(), out var treeNodeType)
                            && int.TryParse(rowData["BrandID"].ToString(), out brandID))
                        {
                            DateTime startDate;
                            DateTime endDate;

                            // A NULL date turns into an empty string through DBNull.ToString(),
                            // which TryParse rejects, so the date falls back to DateTime.MinValue.
                            // TryParse already leaves default on failure, and the assignment
                            // states that explicitly.
                            if (!DateTime.TryParse(rowData["StartDate"].ToString(), out startDate))
                            {
                                startDate = default(DateTime);
                            }

                            if (!DateTime.TryParse(rowData["EndDate"].ToString(), out endDate))
                            {
                                endDate = default(DateTime);
                            }

                            var imageLocation = rowData["ImageLocation"].ToString();

                            // An empty ImageLocation text also drops the row, since the check
                            // above only excluded nulls.
                            if (!string.IsNullOrEmpty(imageLocation))
                            {
                                // Each row yields its own overlay object holding a single
                                // ImageOverlay, so rows for the same brand and node are not
                                // merged. The byte is widened to int before the enum cast, so a
                                // TreeNodeType of 3 becomes (InTreeTypes)3.
                                tempOverlayList.Add(new ProdNodeImageOverlay(brandID, nodeID, (InTreeTypes)(int)treeNodeType, new List<IImageOverlay>
                                {
                                    new ImageOverlay(imageLocation, startDate, endDate)
                                }));
                            }
                        }
                    }

                    // Returning inside the using blocks still disposes the reader, command and
                    // connection. An empty result set gives an empty list, never null.
                    return tempOverlayList;
                }
            }
        }
    }
}
