/*
 * Reads and writes custom client groupings in SQL Server: the groupings themselves, their
 * parent-child links to other groupings, their client memberships and the version records kept for
 * changes. Each public override wraps its SQL in a delegate handed to m_oRetry.ExecuteWithRetry,
 * which supplies the SqlConnection, plus a SqlTransaction for the writing calls. Private overloads
 * that take conn and trans hold the SQL so it runs inside the transaction supplied by the caller.
 * The versioned add methods take a version ID such as the one AddNewClientGroupVersion returns,
 * and adding grouping links runs the FlattenClientGrouping stored procedure after each link
 * insert. Deleting a grouping only sets its Deleted flag, and the read queries that check that
 * flag treat null as not deleted.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data.SqlClient;
using System.Data;


using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary;


using System.Runtime.CompilerServices;


namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region ARemoteDataAccess implementation
        /// <summary>
        /// Touches every user linked to a client in the grouping and stamps those same clients, by
        /// running the private overload inside the transaction that m_oRetry supplies.
        /// </summary>
        public override void UpdateUserLastUpdatedForClientGrouping(Guid clientGroupingID)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                UpdateUserLastUpdatedForClientGrouping(clientGroupingID, conn, trans);
            });
        }
        private void UpdateUserLastUpdatedForClientGrouping(Guid clientGroupingID, SqlConnection conn, SqlTransaction trans)
        {
            // The batch holds two statements that share @GroupID. The first reaches users through
            // UsersToClients for each client in the grouping, and the second stamps the clients
            // directly. GetDate() is the database server's clock. If the grouping has no clients,
            // both updates affect zero rows and nothing fails.
            string sCommand = 
                "update Users set LastUpdated = GetDate() where UserID in (select UsersToClients.UserID from UsersToClients where UsersToClients.ClientID in (select ctcg.ClientID from ClientsToClientGroupings ctcg where ctcg.ClientGroupingID = @GroupID));" +
                " update Clients set FENMEROExternalClientSearchUpdate = GetDate() where ClientID in (select ctcg.ClientID from ClientsToClientGroupings ctcg where ctcg.ClientGroupingID = @GroupID)";

            using (SqlCommand comm = new SqlCommand(sCommand, conn, trans))
            {
                comm.Parameters.Add("@GroupID", System.Data.SqlDbType.UniqueIdentifier).Value = clientGroupingID;
                comm.Parameters[0].Value = clientGroupingID;
                comm.ExecuteNonQuery();
            }
        }
       
        /// <summary>
        /// Returns the undeleted groupings that have no HierarchyID, keyed by ClientGroupingID,
        /// each with a value built as name, type and export flag joined by colons. Example:
        /// GroupBackendName "North", GroupType "Retail" and ExcludeFromVendorExport true give
        /// "North:Retail:1".
        /// </summary>
        public override Dictionary<Guid, string> GetCustomClientGroups()
        {
            return m_oRetry.ExecuteWithRetry<Dictionary<Guid, string>>(delegate(SqlConnection conn)
            {
                Dictionary<Guid, string> oDictionary = new Dictionary<Guid, string>();
                // A Deleted value of NULL counts as not deleted, which matches the soft delete
                // that DeleteCustomClientGroup writes.
                SqlCommand oSqlCommand = new SqlCommand(
                    "SELECT ClientGroupingID, GroupBackendName, GroupType, ExcludeFromVendorExport " +
                    "FROM ClientGroupings " +
                    "WHERE HierarchyID IS NULL AND ([Deleted] IS NULL or [Deleted] = 0)",
                    conn);
                using (SqlDataReader oSqlDataReader = oSqlCommand.ExecuteReader())
                {
                    while (oSqlDataReader.Read())
                    {
                        // Rows whose GroupType is NULL are left out of the result entirely, so the
                        // dictionary can hold fewer entries than the query returns.
                        if(!(oSqlDataReader["GroupType"] is DBNull))
                        {
                            // Dictionary.Add throws if the same ClientGroupingID comes back twice.
                            // The direct string casts throw if GroupBackendName or GroupType is
                            // DBNull, and this check guards only GroupType.
                            oDictionary.Add(oSqlDataReader.GetGuid(0), (string)oSqlDataReader["GroupBackendName"] + ":" + (string)oSqlDataReader["GroupType"]);
                            // Column 3 is ExcludeFromVendorExport. Both NULL and false append ":0"
                            // and only true appends ":1", so every kept entry ends with exactly
                            // one flag.
                            if (oSqlDataReader[3] is DBNull || !((bool)oSqlDataReader[3]))
                            {
                                oDictionary[oSqlDataReader.GetGuid(0)] += ":0";
                            }
                            else
                            {
                                oDictionary[oSqlDataReader.GetGuid(0)] += ":1";
                            }
                        }
                    }
                }
                return oDictionary;
            });
        }
        /// <summary>
        /// Builds a parent grouping to child groupings map from every link row. Example: the rows
        /// (A,B), (A,C) and (D,B) give {A: [B, C], D: [B]}. A grouping with no children has no key,
        /// and duplicate link rows would show up twice in a list.
        /// </summary>
        public override Dictionary<Guid, List<Guid>> GetClientGroupingsToClientGroupings()
        {
            return m_oRetry.ExecuteWithRetry<Dictionary<Guid, List<Guid>>>(delegate(SqlConnection conn)
            {
                Dictionary<Guid, List<Guid>> oRetDict = new Dictionary<Guid, List<Guid>>();
                SqlCommand oSqlCommand = new SqlCommand("Select ParentID, ChildID From ClientGroupingsToClientGroupings ", conn);
                using (SqlDataReader oSqlDataReader = oSqlCommand.ExecuteReader())
                {
                    while (oSqlDataReader.Read())
                    {
                        Guid parentID = oSqlDataReader.GetGuid(0);
                        Guid ChildID = oSqlDataReader.GetGuid(1);
                        // The first row for a parent creates its list and later rows append to it,
                        // so the order of children follows the reader's row order.
                        if (oRetDict.ContainsKey(parentID))
                        {
                            oRetDict[parentID].Add(ChildID);
                        }
                        else
                        {
                            oRetDict.Add(parentID, new List<Guid>() { ChildID });
                        }
                    }
                }
                return oRetDict;
            });
        }
        /// <summary>
        /// Builds a grouping to clients map. The variable named parentID holds the ClientGroupingID
        /// from column 1, and the clients are the values in each list.
        /// </summary>
        public override Dictionary<Guid, List<Guid>> GetClientsToClientGroupings()
        {
            return m_oRetry.ExecuteWithRetry<Dictionary<Guid, List<Guid>>>(delegate(SqlConnection conn)
            {
                Dictionary<Guid, List<Guid>> oRetDict = new Dictionary<Guid, List<Guid>>();
                // Rows that have CreatedByFlattening set to a true value are excluded. Only
                // memberships stored with that flag NULL or 0 are returned, and that is how the
                // AddClientToCustomGroup overloads write them.
                SqlCommand oSqlCommand = new SqlCommand("Select ClientID, ClientGroupingID From ClientsToClientGroupings Where (CreatedByFlattening is Null Or CreatedByFlattening = 0)", conn);
                using (SqlDataReader oSqlDataReader = oSqlCommand.ExecuteReader())
                {
                    while (oSqlDataReader.Read())
                    {
                        Guid clientID = oSqlDataReader.GetGuid(0);
                        Guid parentID = oSqlDataReader.GetGuid(1);
                        if (oRetDict.ContainsKey(parentID))
                        {
                            oRetDict[parentID].Add(clientID);
                        }
                        else
                        {
                            oRetDict.Add(parentID, new List<Guid>() { clientID });
                        }
                    }
                }
                return oRetDict;
            });
        }
        #region ClientGrouping Version Management

        /// <summary>
        /// Adds a new ClientGroup Version for a given ClientGrouping
        /// </summary>
        /// <param name="GroupID">The ID of the ClientGrouping to Version</param>
        /// <returns>The ID of the new version that was created.</returns>
        public override Int32 AddNewClientGroupVersion(Guid GroupID)
        {
            // Runs the private overload inside the supplied transaction and returns the identity
            // of the inserted version row.
            return m_oRetry.ExecuteWithRetry<Int32>(delegate(SqlConnection conn, SqlTransaction trans)
            {
                return AddNewClientGroupVersion(GroupID, conn, trans);
            });
        }

        private Int32 AddNewClientGroupVersion(Guid groupID, SqlConnection conn, SqlTransaction trans)
        {
            Int32 newVersionID = -1;
            // An INSERT...SELECT that uses an aggregate without GROUP BY always yields one row, so
            // a version row is inserted even for a grouping that has no versions yet. The next
            // number is the current maximum plus one. Example: existing numbers 1, 2 and 3 give 4,
            // and no rows make Max NULL, which IsNull turns into 0 and the CASE turns into 1.
            // Values map to the insert column list by position, so the alias on the first select
            // item has no effect. SCOPE_IDENTITY() then returns the new row's identity value, not
            // the version number.
            string commandString =
                "Insert Into [ClientGroupVersions] ([ClientGroupVersionNumber],[ClientGroupVersionDate],[ClientGroupVersionInfo],[ClientGroupingID])\r\n" +
                "                            Select [ClientGroupVersions] = CASE IsNull(Max([ClientGroupVersionNumber]),0) When 0 Then 1 else Max([ClientGroupVersionNumber])+1 END,\r\n" +
                "                                    [ClientGroupVersionDate] = @ClientGroupVersionDate,\r\n" +
                "                                    [ClientGroupVersionInfo] = @ClientGroupVersionInfo,\r\n" +
                "                                    [ClientGroupingID] = @ClientGroupingID\r\n" +
                "                            From [ClientGroupVersions] Where [ClientGroupingID] = @ClientGroupingID;Select SCOPE_IDENTITY()";


            using (SqlCommand oSqlCommand = new SqlCommand(commandString, conn, trans))
            {
                // Only the local calendar date is stored, with the time set to midnight.
                oSqlCommand.Parameters.AddWithValue("@ClientGroupVersionDate", DateTime.Now.Date);
                oSqlCommand.Parameters.AddWithValue("@ClientGroupVersionInfo", "Version created due to changes made in Centerpoint client group management.");
                oSqlCommand.Parameters.AddWithValue("@ClientGroupingID", groupID);

                // The SCOPE_IDENTITY result is converted to Int32 through its string form. An
                // identity above Int32.MaxValue would make Parse throw an OverflowException.
                newVersionID = Int32.Parse(oSqlCommand.ExecuteScalar().ToString());
            }

            return newVersionID;
        }
        #endregion

        /// <summary>
        /// For each child ID, inserts the parent-child link if it is missing and then runs
        /// FlattenClientGrouping for the parent, all in one transaction. With N children the
        /// procedure runs N times, and an empty list runs nothing.
        /// </summary>
        public override void AddClientGroupingToCustomGroup(List<Guid> ChildIDs, Guid ParentID)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                foreach (Guid _ChildID in ChildIDs)
                {
                    // The If Not Exists guard makes adding an existing pair a no-op for the link
                    // table, but the flattening procedure below still runs for that child.
                    using (SqlCommand oSqlCommand = new SqlCommand("If Not Exists (Select 1 From ClientGroupingsToClientGroupings Where ChildID = @ChildID And ParentID = @ParentID) Insert Into ClientGroupingsToClientGroupings(ParentID,ChildID) Values (@ParentID,@ChildID)", conn, trans))
                    {
                        using (SqlCommand oSqlCommand2 = new SqlCommand("FlattenClientGrouping", conn, trans))
                        {
                            oSqlCommand.Parameters.AddWithValue("@ParentID", ParentID);
                            oSqlCommand.Parameters.AddWithValue("@ChildID", _ChildID);
                            oSqlCommand2.Parameters.AddWithValue("@ClientGroupingID", ParentID);
                            oSqlCommand2.CommandType = CommandType.StoredProcedure;
                            // The link is inserted before the procedure runs, so
                            // FlattenClientGrouping sees the new link in the same transaction.
                            oSqlCommand.ExecuteNonQuery();
                            oSqlCommand2.ExecuteNonQuery();
                        }
                    }
                }
            });
        }
    
        /// <summary>
        /// Adds a ClientGrouping to a ClientGrouping
        /// </summary>
        /// <param name="ChildIDs">the IDs of the Records in the ClientGroupingsToClientGroupings Table to be added</param>
        /// <param name="ParentID">The ClientGroupingID of the Parent to add the children to</param>
        /// <param name="VersionID">Version number to add the Records to</param>
        public override void AddClientGroupingToCustomGroup(List<Guid> ChildIDs, Guid ParentID, Int32 VersionID)
        {
            // Does the same link insert and flattening as the unversioned overload, and also
            // records each child in ClientGroupVersionGroups under VersionID.
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                foreach (Guid _ChildID in ChildIDs)
                {
                    using (SqlCommand oSqlCommand = new SqlCommand("If Not Exists (Select 1 From ClientGroupingsToClientGroupings Where ChildID = @ChildID And ParentID = @ParentID) Insert Into ClientGroupingsToClientGroupings(ParentID,ChildID) Values (@ParentID,@ChildID)", conn, trans))
                    {
                        using (SqlCommand oSqlCommand2 = new SqlCommand("FlattenClientGrouping", conn, trans))
                        {
                            oSqlCommand.Parameters.AddWithValue("@ParentID", ParentID);
                            oSqlCommand.Parameters.AddWithValue("@ChildID", _ChildID);
                            oSqlCommand2.Parameters.AddWithValue("@ClientGroupingID", ParentID);
                            oSqlCommand2.CommandType = CommandType.StoredProcedure;
                            oSqlCommand.ExecuteNonQuery();
                            oSqlCommand2.ExecuteNonQuery();
                        }
                    }
                    // The version row is inserted for every child in the list, including a child
                    // whose link already existed and was skipped above.
                    using (SqlCommand oSqlCommand = new SqlCommand("Insert Into [ClientGroupVersionGroups](ClientGroupingID, ClientGroupVersionID) Values (@ChildID, @VersionID)", conn, trans))
                    {
                        oSqlCommand.Parameters.AddWithValue("@VersionID", VersionID);
                        oSqlCommand.Parameters.AddWithValue("@ChildID", _ChildID);
                        oSqlCommand.ExecuteNonQuery();
                    }
                }
            });
        }
        /// <summary>
        /// Removes every link in which this grouping is the parent. Links in which it is a child
        /// stay in place, and no flattening procedure is run here.
        /// </summary>
        public override void DeleteClientGroupingToCustomGroup(Guid ParentID)
        {

            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                using (SqlCommand oSqlCommand = new SqlCommand("Delete From ClientGroupingsToClientGroupings Where ParentID = @ParentID", conn, trans))
                {
                    oSqlCommand.Parameters.AddWithValue("@ParentID", ParentID);
                    oSqlCommand.ExecuteNonQuery();
                }
            });
        }
        /// <summary>
        /// Deletes every membership row for the grouping, whatever its CreatedByFlattening value,
        /// so flattened rows are removed as well.
        /// </summary>
        public override void DeleteClientToCustomGroup(Guid GroupID)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                using (SqlCommand oSqlCommand = new SqlCommand("Delete From ClientsToClientGroupings Where ClientGroupingID = @GroupID", conn, trans))
                {
                    oSqlCommand.Parameters.AddWithValue("@GroupID", GroupID);
                    oSqlCommand.ExecuteNonQuery();
                }
            });
        }
        /// <summary>
        /// The branch depends on list size. With more than 50 IDs, the membership is replaced:
        /// existing rows are deleted and the list is bulk copied, so members absent from the list
        /// are dropped. With 50 or fewer IDs, only missing members are added and existing rows are
        /// kept. Duplicate IDs in the list are inserted twice by the bulk path but only once by the
        /// row path.
        /// </summary>
        public override void AddClientToCustomGroup(List<Guid> ClientIDs, Guid GroupID)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                //Do a bulk insert if we're adding enough values.
                if (ClientIDs.Count > 50)
                {
                    // This delete is what makes the bulk path a full replacement. It also removes
                    // rows that have CreatedByFlattening set.
                    using (SqlCommand oSqlCommand = new SqlCommand("Delete From ClientsToClientGroupings Where ClientGroupingID = @GroupID", conn, trans))
                    {
                        oSqlCommand.Parameters.AddWithValue("@GroupID", GroupID);
                        oSqlCommand.ExecuteNonQuery();
                    }
                    // With no ColumnMappings set, SqlBulkCopy matches columns by position, so
                    // these three columns must stay in the destination table's column order.
                    using (DataTable table = new DataTable("ClientsToClientGroupings"))
                    {
                        table.Columns.Add("ClientID", typeof(System.Guid));
                        table.Columns.Add("ClientGroupingID", typeof(System.Guid));
                        table.Columns.Add("CreatedByFlattening", typeof(bool));
                        foreach (Guid _Id in ClientIDs)
                        {
                            DataRow row = table.NewRow();
                            row["ClientID"] = _Id;
                            row["ClientGroupingID"] = GroupID;
                            // DBNull matches the NULL flag that the row-by-row path inserts, so
                            // both paths produce rows that GetClientsToClientGroupings returns.
                            row["CreatedByFlattening"] = DBNull.Value;
                            table.Rows.Add(row);
                        }
                        // The copy is enlisted in the same transaction as the delete, so the
                        // delete and the inserted rows take effect or roll back together.
                        SqlBulkCopy copy = new SqlBulkCopy(conn, SqlBulkCopyOptions.Default, trans);
                        copy.DestinationTableName = table.TableName;
                        copy.WriteToServer(table);
                    }
                }
                else
                {
                    foreach (Guid _ID in ClientIDs)
                    {
                        using (SqlCommand oSqlCommand = new SqlCommand("If Not Exists (Select 1 From ClientsToClientGroupings Where ClientID = @ClientID And ClientGroupingID = @GroupID) Insert Into ClientsToClientGroupings(ClientID,ClientGroupingID,CreatedByFlattening) Values (@ClientID,@GroupID,Null)", conn, trans))
                        {
                            oSqlCommand.Parameters.AddWithValue("@GroupID", GroupID);
                            oSqlCommand.Parameters.AddWithValue("@ClientID", _ID);
                            oSqlCommand.ExecuteNonQuery();
                        }
                    }
                }
            });
        }
        /// <summary>
        /// Runs the versioned client add inside the transaction that m_oRetry supplies.
        /// </summary>
        public override void AddClientToCustomGroup(List<Guid> ClientIDs, Guid GroupID, Int32 VersionID)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
              AddClientToCustomGroup(ClientIDs, GroupID, VersionID, conn, trans);
            });
        }

        /// <summary>
        /// Follows the same 50-ID threshold and the same replace-versus-add behavior as the
        /// unversioned overload. It also writes one ClientGroupVersionClients row per ID under
        /// versionID.
        /// </summary>
        private void AddClientToCustomGroup(List<Guid> clientIDs, Guid groupID, Int32 versionID, SqlConnection conn, SqlTransaction trans)
        {
//Do a bulk insert if we're adding enough values.
            if (clientIDs.Count > 50)
            {
                //Remove all clientgroups, we're adding a full list so this is OK.
                using (SqlCommand oSqlCommand = new SqlCommand("Delete From ClientsToClientGroupings Where ClientGroupingID = @GroupID", conn, trans))
                {
                    oSqlCommand.Parameters.AddWithValue("@GroupID", groupID);
                    oSqlCommand.ExecuteNonQuery();
                }
                using (DataTable table = new DataTable("ClientsToClientGroupings"))
                {
                    table.Columns.Add("ClientID", typeof(System.Guid));
                    table.Columns.Add("ClientGroupingID", typeof(System.Guid));
                    table.Columns.Add("CreatedByFlattening", typeof(bool));
                    // The first column is never filled and is DBNull in every row. It exists so
                    // that ClientID and ClientGroupVersionID keep the ordinal positions that the
                    // position-based bulk copy expects.
                    using (DataTable table2 = new DataTable("ClientGroupVersionClients"))
                    {
                        table2.Columns.Add("ClientGroupVersionClientID");
                        table2.Columns.Add("ClientID", typeof(System.Guid));
                        table2.Columns.Add("ClientGroupVersionID", typeof(Int32));
                        foreach (Guid _Id in clientIDs)
                        {
                            DataRow row = table.NewRow();
                            row["ClientID"] = _Id;
                            row["ClientGroupingID"] = groupID;
                            row["CreatedByFlattening"] = DBNull.Value;
                            table.Rows.Add(row);
                            row = table2.NewRow();
                            row["ClientID"] = _Id;
                            row["ClientGroupVersionID"] = versionID;
                            table2.Rows.Add(row);
                        }
                        SqlBulkCopy copy = new SqlBulkCopy(conn, SqlBulkCopyOptions.Default, trans);
                        copy.DestinationTableName = table.TableName;
                        copy.WriteToServer(table);
                        // A second SqlBulkCopy on the same connection and transaction writes the
                        // version rows, so both tables commit together with the delete.
                        copy = new SqlBulkCopy(conn, SqlBulkCopyOptions.Default, trans);
                        copy.DestinationTableName = table2.TableName;
                        copy.WriteToServer(table2);
                    }
                }
            }
            else
            {
                //we're doing this one by one.
                foreach (Guid _ID in clientIDs)
                {
                    using (SqlCommand oSqlCommand = new SqlCommand("If Not Exists (Select 1 From ClientsToClientGroupings Where ClientID = @ClientID And ClientGroupingID = @GroupID) Insert Into ClientsToClientGroupings(ClientID,ClientGroupingID,CreatedByFlattening) Values (@ClientID,@GroupID,Null)", conn, trans))
                    {
                        oSqlCommand.Parameters.AddWithValue("@GroupID", groupID);
                        oSqlCommand.Parameters.AddWithValue("@ClientID", _ID);
                        oSqlCommand.ExecuteNonQuery();
                    }
                    // The version row is written for every ID in the list, even when the
                    // membership insert above was skipped because the client was already in the
                    // grouping.
                    using (SqlCommand oSqlCommand2 = new SqlCommand("Insert Into [ClientGroupVersionClients](ClientID, ClientGroupVersionID) values (@ClientID, @VersionID)", conn, trans))
                    {
                        oSqlCommand2.Parameters.AddWithValue("@VersionID", versionID);
                        oSqlCommand2.Parameters.AddWithValue("@ClientID", _ID);
                        oSqlCommand2.ExecuteNonQuery();
                    }
                }
            }
        }
        /// <summary>
        /// Returns true only when a new grouping row was inserted. If the ID already exists, the
        /// guarded INSERT does not run, nothing is output, ExecuteScalar returns null and the
        /// result is false.
        /// </summary>
        public override bool AddCustomGroupToClientGroupings(Guid GroupID, string GroupBackendName, string GroupType, bool ExcludeFromVendorExport, int GroupHierarchyID, string IntegrationID, string IntegrationID2)
        {
            return m_oRetry.ExecuteWithRetry<bool>(delegate(SqlConnection conn, SqlTransaction trans)
            {
                bool bRet = false;
                using (SqlCommand oSqlCommand = new SqlCommand("If Not Exists (Select 1 From ClientGroupings Where ClientGroupingID = @GroupID) Insert Into ClientGroupings (ClientGroupingID,GroupBackendName,GroupType,ExcludeFromVendorExport,GroupHierarchyID,IntegrationID,IntegrationID2) Output inserted.ClientGroupingID Values (@GroupID,@BackendName,@GroupType,@ExcludeFromVendor,@GroupHierarchyID,@IntegrationID,@IntegrationID2)", conn, trans))
                {
                    // The boolean is sent as the integer 1 or 0.
                    int nExcludeFromVendorExport = ExcludeFromVendorExport ? 1 : 0;
                    oSqlCommand.Parameters.AddWithValue("@GroupID", GroupID);
                    oSqlCommand.Parameters.AddWithValue("@BackendName", GroupBackendName);
                    oSqlCommand.Parameters.AddWithValue("@GroupType", GroupType);
                    oSqlCommand.Parameters.AddWithValue("@ExcludeFromVendor", nExcludeFromVendorExport);
                    oSqlCommand.Parameters.AddWithValue("@IntegrationID", IntegrationID);
                    oSqlCommand.Parameters.AddWithValue("@IntegrationID2", IntegrationID2);
                    // A GroupHierarchyID of zero or less is stored as NULL. Example: 0 becomes
                    // NULL and 7 stays 7.
                    if (GroupHierarchyID > 0)
                    {
                        oSqlCommand.Parameters.AddWithValue("@GroupHierarchyID", GroupHierarchyID);
                    }
                    else
                    {
                        oSqlCommand.Parameters.AddWithValue("@GroupHierarchyID", DBNull.Value);
                    }
                    Object oRet = oSqlCommand.ExecuteScalar();
                    if (oRet != null && oRet != System.DBNull.Value)
                    {
                        bRet = true;
                    }
                }
                return bRet;
            });
        }
        /// <summary>
        /// Overwrites every editable column of the grouping with the given values. If no row has
        /// this ID, nothing changes and no error is raised.
        /// </summary>
        public override void UpdateClientGroupValues(Guid GroupID, string GroupBackendName, string GroupType, bool ExcludeFromVendorExport, int GroupHierarchyID, string IntegrationID, string IntegrationID2)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                // The parameter is spelled @BackenName in both the SQL and the Add call, and those
                // two spellings must stay identical.
                using (SqlCommand oSqlCommand = new SqlCommand("Update ClientGroupings Set GroupBackendName = @BackenName, GroupType = @GroupType, ExcludeFromVendorExport = @ExcludeFromVendor, GroupHierarchyID = @GroupHierarchyID, IntegrationID = @IntegrationID, IntegrationID2 = @IntegrationID2 Where ClientGroupingID = @GroupID", conn, trans))
                {
                    int nExcludeFromVendorExport = ExcludeFromVendorExport ? 1 : 0;
                    oSqlCommand.Parameters.AddWithValue("@GroupID", GroupID);
                    oSqlCommand.Parameters.AddWithValue("@BackenName", GroupBackendName);
                    oSqlCommand.Parameters.AddWithValue("@GroupType", GroupType);
                    oSqlCommand.Parameters.AddWithValue("@ExcludeFromVendor", nExcludeFromVendorExport);
                    oSqlCommand.Parameters.AddWithValue("@IntegrationID", IntegrationID);
                    oSqlCommand.Parameters.AddWithValue("@IntegrationID2", IntegrationID2);
                    // A value of zero or less clears GroupHierarchyID to NULL, the same rule that
                    // the insert path uses.
                    if (GroupHierarchyID > 0)
                    {
                        oSqlCommand.Parameters.AddWithValue("@GroupHierarchyID", GroupHierarchyID);
                    }
                    else
                    {
                        oSqlCommand.Parameters.AddWithValue("@GroupHierarchyID", DBNull.Value);
                    }
                    oSqlCommand.ExecuteNonQuery();
                }
            });
        }
        /// <summary>
        /// Sets the Deleted flag instead of removing the row. Link and membership rows for the
        /// grouping are not touched.
        /// </summary>
        public override void DeleteCustomClientGroup(Guid GroupID)
        {
            m_oRetry.ExecuteWithRetry(delegate(SqlConnection conn, SqlTransaction trans)
            {
                using (SqlCommand oSqlCommand = new SqlCommand("Update ClientGroupings Set Deleted = 1 Where ClientGroupingID = @GroupID", conn, trans))
                {
                    oSqlCommand.Parameters.AddWithValue("@GroupID", GroupID);
                    oSqlCommand.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Returns true as soon as any grouping has Deleted NULL or 0. TOP 1 lets the query stop at
        /// the first match, and ExecuteScalar returns null when no row qualifies.
        /// </summary>
        public override Boolean HasActiveClientGroupings()
        {
            return m_oRetry.ExecuteWithRetry<Boolean>(delegate(SqlConnection conn)
            {
                using (SqlCommand _comm = new SqlCommand("select top 1 1 from ClientGroupings where [Deleted] is null or [Deleted] = 0", conn))
                {
                    Object retval = _comm.ExecuteScalar();
                    if (retval == null || retval == DBNull.Value)
                    {
                        return false;
                    }
                    return true;
                }
            });
        }


        /// <summary>
        /// Returns the largest LockPricesForXDaysFromQuoteCreation across all groupings the client
        /// belongs to. Example: values 5, 10 and NULL give 10.
        /// </summary>
        public override Nullable<Int32> GetLockPricesForXDaysFromQuoteCreation(System.Guid ClientID, Nullable<Int32> DefaultValue)
        {
            return m_oRetry.ExecuteWithRetry<Nullable<Int32>>(delegate(SqlConnection conn)
            {
                using (SqlCommand comm = new SqlCommand("SELECT MAX(cg.LockPricesForXDaysFromQuoteCreation) FROM ClientsToClientGroupings c2cg INNER JOIN ClientGroupings cg ON cg.ClientGroupingID = c2cg.ClientGroupingID WHERE c2cg.ClientID = @ClientID", conn))
                {
                    comm.Parameters.AddWithValue("@ClientID", ClientID);
                    Object retval = comm.ExecuteScalar();
                    // MAX without GROUP BY always returns one row, so having no groupings or only
                    // NULL values gives DBNull, and the caller's DefaultValue is returned instead.
                    return retval == DBNull.Value ? DefaultValue : Convert.ToInt32(retval);
                }
            });
        }

        /// <summary>
        /// Returns the latest PriceLockClearDate among the client's groupings, or DefaultValue when
        /// the client has no groupings or all of the dates are NULL.
        /// </summary>
        public override DateTime GetPriceLockClearDate(System.Guid ClientID, DateTime DefaultValue)
        {
            return m_oRetry.ExecuteWithRetry<DateTime>(delegate(SqlConnection conn)
            {
                using (SqlCommand comm = new SqlCommand("SELECT MAX(cg.PriceLockClearDate) FROM ClientsToClientGroupings c2cg INNER JOIN ClientGroupings cg ON cg.ClientGroupingID = c2cg.ClientGroupingID WHERE c2cg.ClientID = @ClientID", conn))
                {
                    comm.Parameters.AddWithValue("@ClientID", ClientID);
                    Object retval = comm.ExecuteScalar();
                    return retval == DBNull.Value ? DefaultValue : Convert.ToDateTime(retval);
                }
            });
        }

        /// <summary>
        /// Runs the stored procedure with the class-wide CommandTimeOut and reads every row it
        /// returns. The last non-null first column wins. Example: rows "a", NULL and "b" give "b",
        /// and no rows give an empty string.
        /// </summary>
        public override string GetQuoteErrorMessage(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry<string>(delegate(SqlConnection conn)
            {
                string _retVal = "";
                using (SqlCommand command = new SqlCommand("dbo.GetQuoteErrorMessage", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@QuoteID", QuoteID);
                    command.CommandTimeout = CommandTimeOut;

                    using (SqlDataReader dr = command.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // read the message
                            if (dr[0] != DBNull.Value)
                                _retVal = dr.GetString(0);
                        }
                    }
                }
                return _retVal;
            });
        }
        #endregion
    }
}
