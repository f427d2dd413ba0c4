/*
 * Imports client groupings inside one retried transaction and returns the database ID for each
 * input record. It works in three passes. The first pass runs the ImportClientGrouping procedure
 * for each record and starts a change log from the old values the procedure returns. The second
 * pass, for records selected for export, compares each grouping's stored children and clients with
 * the incoming ones, then rewrites those links and flattens the grouping when it has children. The
 * third pass saves each changed log, either directly or once under each parent custom grouping
 * found by FindParentCustomGroups; a last pair of methods touches user and client timestamps.
 */
using System;
using System.Text;
using System.Collections.Generic;
using System.Data;
using System.Data.Sql;
using System.Data.SqlClient;
using System.Web;
using System.Linq;
using System.Runtime.Caching;
using System.Data.SqlTypes;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Net.Security;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Remote Data Base Access Operations
        /// <summary>
        /// Returns an array parallel to recordsToImport, where index i holds the ID the procedure
        /// returned for record i, or Guid.Empty when it returned NULL. It mutates the input records
        /// by truncating GroupBackendName and GroupType. A distributorID of zero or less is sent as
        /// NULL; a negative value also makes the logs save directly.
        /// </summary>
        override public Guid[] ImportClientGroupings(CommonLibrary.ClientGroupingForAdminList recordsToImport, int distributorID, bool updateTimestamps, ZALDETIA.CommonLibrary.ClientGroupingChangeUserDetails oClientGroupingChangeUserDetails)
        {
            // Every list and dictionary is created inside the lambda, so each call of the lambda
            // starts with empty state and does not depend on an earlier run.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Holds one log per record that got a non-null ID back in the first pass; the
                // second pass enriches these and the third pass saves them.
                List<ClientGroupingChangeLog> lstClientGroupingChangeLog = new List<ClientGroupingChangeLog>();
                // Scratch set of parent custom groupings for the third pass, cleared before each
                // log and keyed by grouping ID so a group reached twice is saved once.
                Dictionary<Guid, string> dDeletedCustomGroups = new Dictionary<Guid, string>();

                Guid[] aryClientGroupingIDs = new Guid[recordsToImport.Count];
                // Maps the ClientGroupingID the caller supplied to the ID the procedure returned,
                // so child references in ChildGroupingIDs can be translated to the stored IDs when
                // links are rewritten.
                Dictionary<Guid, Guid> hmCGIDs = new Dictionary<Guid, Guid>(recordsToImport.Count);
                using (SqlCommand cmd =
                    new SqlCommand("ImportClientGrouping", conn, trans))
                {
                    // The order of the Add calls fixes the indexes used below: 0
                    // SuggestedGroupingID through 8 ExcludeFromVendorExport, 9 DistributorID, 10
                    // SearchOnly, 11 GroupHierarchyID.
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.Add("@SuggestedGroupingID", SqlDbType.UniqueIdentifier);
                    cmd.Parameters.Add("@IntegrationID", SqlDbType.NVarChar);
                    cmd.Parameters.Add("@IntegrationID2", SqlDbType.NVarChar);
                    cmd.Parameters.Add("@GroupBackendName", SqlDbType.NVarChar);
                    cmd.Parameters.Add("@GroupType", SqlDbType.NVarChar);
                    cmd.Parameters.Add("@Deleted", SqlDbType.Bit);
                    cmd.Parameters.Add("@HierarchyID", SqlDbType.Int);
                    cmd.Parameters.Add("@HierarchyLevel", SqlDbType.TinyInt);
                    cmd.Parameters.Add("@ExcludeFromVendorExport", SqlDbType.Bit);
                    cmd.Parameters.Add("@DistributorID", SqlDbType.Int);
                    cmd.Parameters.Add("@SearchOnly", SqlDbType.Bit);
                    cmd.Parameters.Add("@GroupHierarchyID", SqlDbType.Int);

                    // DistributorID (index 9) is the same for every record, so it is set once here
                    // and never touched in the loop.
                    if (distributorID > 0)
                    {
                        cmd.Parameters["@DistributorID"].Value = distributorID;
                    }
                    else
                    {
                        cmd.Parameters["@DistributorID"].Value = DBNull.Value;
                    }

                    for (int i = 0; i < recordsToImport.Count; ++i)
                    {
                        ClientGroupingForAdmin oCurrRec = recordsToImport[i];
                        // Truncation writes back into the caller's record, so the trimmed name is
                        // what later appears in logs and comparisons; e.g. a 120-character name is
                        // stored and compared as its first 100 characters.
                        if (oCurrRec.GroupBackendName != null && oCurrRec.GroupBackendName.Length > 100)
                            oCurrRec.GroupBackendName = oCurrRec.GroupBackendName.Substring(0, 100);

                        if (oCurrRec.GroupType != null && oCurrRec.GroupType.Length > 50)
                            oCurrRec.GroupType = oCurrRec.GroupType.Substring(0, 50);

                        // An empty Guid is sent as NULL.
                        if (oCurrRec.ClientGroupingID != Guid.Empty)
                            cmd.Parameters[0].Value = oCurrRec.ClientGroupingID;
                        else
                            cmd.Parameters[0].Value = DBNull.Value;

                        if (!string.IsNullOrEmpty(oCurrRec.IntegrationID))
                            cmd.Parameters[1].Value = oCurrRec.IntegrationID;
                        else
                            cmd.Parameters[1].Value = DBNull.Value;

                        if (!string.IsNullOrEmpty(oCurrRec.IntegrationID2))
                            cmd.Parameters[2].Value = oCurrRec.IntegrationID2;
                        else
                            cmd.Parameters[2].Value = DBNull.Value;

                        if (!string.IsNullOrEmpty(oCurrRec.GroupBackendName))
                            cmd.Parameters[3].Value = oCurrRec.GroupBackendName;
                        else
                            cmd.Parameters[3].Value = DBNull.Value;

                        if (!string.IsNullOrEmpty(oCurrRec.GroupType))
                            cmd.Parameters[4].Value = oCurrRec.GroupType;
                        else
                            cmd.Parameters[4].Value = DBNull.Value;

                        // A false Deleted flag is sent as NULL, not as 0, so the procedure only
                        // ever receives NULL or true here.
                        if (oCurrRec.Deleted)
                            cmd.Parameters[5].Value = oCurrRec.Deleted;
                        else
                            cmd.Parameters[5].Value = DBNull.Value;

                        // Zero is sent as NULL.
                        if (oCurrRec.HierarchyID != 0)
                            cmd.Parameters[6].Value = oCurrRec.HierarchyID;
                        else
                            cmd.Parameters[6].Value = DBNull.Value;

                        // HierarchyLevel is gated on HierarchyID, not on its own value, so a level
                        // is only passed when a hierarchy is given.
                        if (oCurrRec.HierarchyID != 0)
                            cmd.Parameters[7].Value = oCurrRec.HierarchyLevel;
                        else
                            cmd.Parameters[7].Value = DBNull.Value;

                        // Like Deleted, false is sent as NULL.
                        if (oCurrRec.ExcludeFromVendorExport)
                            cmd.Parameters[8].Value = oCurrRec.ExcludeFromVendorExport;
                        else
                            cmd.Parameters[8].Value = DBNull.Value;

                        // SearchOnly is the inverse of SelectedForExport; records not selected for
                        // export are imported as search-only and are skipped by the second pass.
                        cmd.Parameters[10].Value = !oCurrRec.SelectedForExport;

                        // Zero is sent as NULL.
                        if (oCurrRec.GroupHierarchyID != 0)
                            cmd.Parameters[11].Value = oCurrRec.GroupHierarchyID;
                        else
                            cmd.Parameters[11].Value = DBNull.Value;

                        // The first row's columns are read by position: 0 is the resulting ID, 2
                        // the old name, 3 the old type, 4 the old exclude flag and 5 the old
                        // deleted flag.
                        using (SqlDataReader dr = cmd.ExecuteReader())
                        {
                            dr.Read();
                            // A NULL ID leaves Guid.Empty in the result, adds no hmCGIDs entry and
                            // no change log, and makes the second pass skip this record.
                            if (dr.IsDBNull(0))
                            {
                                aryClientGroupingIDs[i] = Guid.Empty;
                                continue;
                            }
                            aryClientGroupingIDs[i] = dr.GetGuid(0);
                            hmCGIDs[oCurrRec.ClientGroupingID] = aryClientGroupingIDs[i];

                            #region CG Change Log
                            ClientGroupingChangeLog oCGChangeLog = new ClientGroupingChangeLog();
                            oCGChangeLog.GroupID = aryClientGroupingIDs[i];
                            oCGChangeLog.GroupName = oCurrRec.GroupBackendName;

                            // GroupList acts as an "unchanged" marker. The first detected change
                            // replaces it with its own flag, and each later change is ORed in. A
                            // log that still carries GroupList at the end is not saved.
                            oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.GroupList;
                            oCGChangeLog.User = oClientGroupingChangeUserDetails;
                            // Logs a rename only when the stored name is non-empty and differs.
                            // For example, stored "North" and incoming "North East" gives
                            // PreviousGroupName holding both names and sets Edited.
                            if (!string.IsNullOrEmpty(dr[2].ToString()) && !dr[2].ToString().Equals(oCurrRec.GroupBackendName))
                            {
                                // The message holds the new name first, then the old name, on two
                                // lines.
                                oCGChangeLog.PreviousGroupName = string.Format("New Group Name: {0}" + Environment.NewLine + "Old Group Name: {1}", oCGChangeLog.GroupName, dr[2].ToString());
                                if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                    oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.Edited;
                                else
                                    oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.Edited;
                            }
                            // Same rule for the type: a non-empty stored type that differs sets
                            // NewType, OldType and TypeChanged.
                            if (!string.IsNullOrEmpty(dr[3].ToString()) && !dr[3].ToString().Equals(oCurrRec.GroupType))
                            {
                                oCGChangeLog.NewType = oCurrRec.GroupType;
                                oCGChangeLog.OldType = dr[3].ToString();
                                if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                    oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.TypeChanged;
                                else
                                    oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.TypeChanged;
                            }
                            bool bOldValue = false;
                            // The old flag arrives as text, such as "True" or "False". A NULL
                            // column becomes an empty string, which fails TryParse, so the change
                            // type is set to None and nothing is flagged.
                            if (bool.TryParse(dr[4].ToString(), out bOldValue))
                            {
                                // Only a real transition is logged: false to true or true to
                                // false. An unchanged flag leaves
                                // ExcludeFromVendorExportChangedType at its default.
                                if (oCurrRec.ExcludeFromVendorExport && !bOldValue)
                                {
                                    oCGChangeLog.ExcludeFromVendorExportChangedType = ExcludeFromVendorExportChangedType.From_False_To_True;
                                    if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                        oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.ExcludedFromExport;
                                    else
                                        oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.ExcludedFromExport;
                                }
                                else if (!oCurrRec.ExcludeFromVendorExport && bOldValue)
                                {
                                    oCGChangeLog.ExcludeFromVendorExportChangedType = ExcludeFromVendorExportChangedType.From_True_To_False;
                                    if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                        oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.ExcludedFromExport;
                                    else
                                        oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.ExcludedFromExport;
                                }
                            }
                            else
                            {
                                oCGChangeLog.ExcludeFromVendorExportChangedType = ExcludeFromVendorExportChangedType.None;
                            }
                            bool bOldValueDeleted = false;
                            // A NULL old Deleted value fails TryParse and logs nothing. A stored
                            // true with an incoming false counts as the group being added back.
                            if (bool.TryParse(dr[5].ToString(), out bOldValueDeleted))
                            {
                                if (bOldValueDeleted && !oCurrRec.Deleted)
                                {
                                    if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                    {
                                        oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.Added;
                                        // GroupAddedBack records the name of the restored
                                        // grouping.
                                        oCGChangeLog.GroupAddedBack = oCGChangeLog.GroupName;
                                    }
                                    else
                                    {
                                        oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.Added;
                                        oCGChangeLog.GroupAddedBack = oCGChangeLog.GroupName;
                                    }
                                }
                                else if (!bOldValueDeleted && oCurrRec.Deleted)
                                {
                                    // Stored false or parsable non-true and incoming true is
                                    // logged as a deletion.
                                    if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                        oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.Deleted;
                                    else
                                        oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.Deleted;
                                }
                            }
                            // The log is added even when nothing changed; it may still pick up
                            // child, client or version changes in the second pass.
                            lstClientGroupingChangeLog.Add(oCGChangeLog);
                            #endregion
                        }
                    }
                }

                #region Get Client Details
                // All seven commands share the connection and transaction, so the link queries
                // below see the rows the first pass wrote and everything commits or rolls back
                // together.
                using (SqlCommand selectClientDetailsCmd = new SqlCommand("Select ClientName from Clients where ClientId = @ClientID", conn, trans))
                using (
                    SqlCommand selectChildCmd = new SqlCommand(
                      "Select CG.ClientGroupingID,CG.GroupBackendName from ClientGroupingsToClientGroupings CGCG "
                    + "Inner Join ClientGroupings CG on CG.ClientGroupingID=CGCG.ChildID "
                    + "where CGCG.ParentID=@ClientGroupingID", conn, trans
                    )
                )
                using (
                    SqlCommand selectClientsCmd = new SqlCommand(
                      "Select CL.ClientID,CL.ClientName from ClientsToClientGroupings CCG "
                    + "Inner Join Clients CL on CL.ClientID=CCG.ClientID "
                    + "where CCG.ClientGroupingID=@ClientGroupingID and CCG.CreatedByFlattening is null", conn, trans
                    )
                )
                using (
                    SqlCommand deleteSql = new SqlCommand(
                        "delete from ClientsToClientGroupings where ClientGroupingID = @ClientGroupingID " +
                        "; delete from ClientGroupingsToClientGroupings where ParentID = @ClientGroupingID",
                        conn, trans))
                using (
                    SqlCommand insertClientSql = new SqlCommand(
                        "insert into ClientsToClientGroupings (ClientID, ClientGroupingID) values (@ClientID, @ClientGroupingID)",
                        conn, trans))
                using (
                    SqlCommand insertChildSql = new SqlCommand(
                        "insert into ClientGroupingsToClientGroupings (ParentID, ChildID) values (@ParentID, @ChildID)",
                        conn, trans))
                using (
                    SqlCommand flattenCmd = new SqlCommand("FlattenClientGrouping", conn, trans))
                {

                    deleteSql.Parameters.Add("@ClientGroupingID", SqlDbType.UniqueIdentifier);
                    insertClientSql.Parameters.Add("@ClientGroupingID", SqlDbType.UniqueIdentifier);
                    insertClientSql.Parameters.Add("@ClientID", SqlDbType.UniqueIdentifier);
                    insertChildSql.Parameters.Add("@ParentID", SqlDbType.UniqueIdentifier);
                    insertChildSql.Parameters.Add("@ChildID", SqlDbType.UniqueIdentifier);
                    flattenCmd.Parameters.Add("@ClientGroupingID", SqlDbType.UniqueIdentifier);
                    selectClientsCmd.Parameters.Add("@ClientGroupingID", SqlDbType.UniqueIdentifier);
                    selectChildCmd.Parameters.Add("@ClientGroupingID", SqlDbType.UniqueIdentifier);
                    selectClientDetailsCmd.Parameters.Add("ClientID", SqlDbType.UniqueIdentifier);

                    selectChildCmd.CommandType = CommandType.Text;
                    selectClientsCmd.CommandType = CommandType.Text;
                    selectClientDetailsCmd.CommandType = CommandType.Text;
                    flattenCmd.CommandType = CommandType.StoredProcedure;

                    // Second pass: only records selected for export that got a non-empty ID have
                    // their links compared, rewritten and flattened.
                    for (int i = 0; i < recordsToImport.Count; ++i)
                    {
                        ClientGroupingForAdmin oRecord = recordsToImport[i];
                        if (oRecord.SelectedForExport)
                        {
                            Guid ngid = aryClientGroupingIDs[i];
                            if (ngid != Guid.Empty)
                            {
                                // Every per-grouping command is bound to the stored ID, not the
                                // incoming one, before any of them runs.
                                deleteSql.Parameters[0].Value = ngid;
                                insertClientSql.Parameters[0].Value = ngid;
                                insertChildSql.Parameters[0].Value = ngid;
                                flattenCmd.Parameters[0].Value = ngid;
                                selectClientsCmd.Parameters[0].Value = ngid;
                                selectChildCmd.Parameters[0].Value = ngid;
                                // The timestamp update runs both before and after the links are
                                // rewritten.
                                if (updateTimestamps)
                                {
                                    UpdateUserLastUpdatedForClientGrouping(ngid, conn, trans);
                                }

                                #region Details of Child CG
                                // The current children and clients must be read before deleteSql
                                // runs, because the change log is built by comparing these stored
                                // links with the incoming lists.
                                Dictionary<Guid, string> dictChildCG = new Dictionary<Guid, string>();
                                using (SqlDataReader dr = selectChildCmd.ExecuteReader())
                                {
                                    while (dr.Read())
                                    {
                                        Guid gChildCGID = dr.GetGuid(0);
                                        // A child that appears twice in the join is kept once.
                                        if (!dictChildCG.ContainsKey(gChildCGID))
                                            dictChildCG.Add(gChildCGID, dr.GetString(1));
                                    }
                                }
                                #endregion

                                #region Details of Client
                                // Only direct client links are read; rows with CreatedByFlattening
                                // set are excluded, so flattened memberships are never reported as
                                // added or deleted stores.
                                Dictionary<Guid, string> dictClient = new Dictionary<Guid, string>();
                                using (SqlDataReader dr = selectClientsCmd.ExecuteReader())
                                {
                                    while (dr.Read())
                                    {
                                        Guid gClientID = dr.GetGuid(0);
                                        if (!dictClient.ContainsKey(gClientID))
                                            dictClient.Add(gClientID, dr.GetString(1));
                                    }
                                }
                                #endregion

                                #region Search CG ChangeLog
                                // The log is found by the incoming ClientGroupingID, while its
                                // GroupID holds the returned ID. A match only happens when the two
                                // are equal, so a record imported with an empty ID gets no link or
                                // version details here.
                                ClientGroupingChangeLog oCGChangeLog = lstClientGroupingChangeLog.Where(obj => obj.GroupID.Equals(oRecord.ClientGroupingID)).FirstOrDefault();
                                #endregion

                                #region Setting ChangeActionType of OldKeyValuePair CG List
                                if (oCGChangeLog != null)
                                {
                                    #region Added To CG
                                    // Incoming children not stored yet. For example, incoming
                                    // {A,B} against stored {B,C} gives {A}.
                                    IEnumerable<Guid> enumerable = oRecord.ChildGroupingIDs.Except(dictChildCG.Select(obj => obj.Key));
                                    // Count() evaluates the deferred Except; the foreach below
                                    // evaluates it again on the same, unchanged inputs.
                                    if (enumerable.Count() > 0)
                                    {
                                        if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                            oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.ChildGroupsAdded;
                                        else
                                            oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.ChildGroupsAdded;
                                    }
                                    foreach (Guid gAddedGroupID in enumerable)
                                    {
                                        // Names for added children come only from this batch,
                                        // matched by their incoming ID. A child outside the batch
                                        // still sets ChildGroupsAdded but gets no detail entry.
                                        string strClientGroupName = recordsToImport.Where(rec => rec.ClientGroupingID.Equals(gAddedGroupID)).Select(obj => obj.GroupBackendName).FirstOrDefault();
                                        if (!string.IsNullOrEmpty(strClientGroupName))
                                        {
                                            if (oCGChangeLog.AddedHierarchyDetails == null) { oCGChangeLog.AddedHierarchyDetails = new ClientGroupingChangeHierarchyDetailsList(); }
                                            oCGChangeLog.AddedHierarchyDetails.Add(new ClientGroupingChangeHierarchyDetails { HierarchyID = gAddedGroupID, HierarchyName = strClientGroupName });
                                        }
                                    }
                                    #endregion
                                    #region Deleted From CG
                                    // Stored children no longer wanted. Continuing the example,
                                    // stored {B,C} minus incoming {A,B} gives {C}.
                                    IEnumerable<Guid> enumerable1 = dictChildCG.Select(obj => obj.Key).Except(oRecord.ChildGroupingIDs);
                                    if (enumerable1.Count() > 0)
                                    {
                                        if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                            oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.ChildGroupsDeleted;
                                        else
                                            oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.ChildGroupsDeleted;
                                    }
                                    foreach (Guid gDeleteGroupID in enumerable1)
                                    {
                                        string strClientGroupName = string.Empty;
                                        // Names for deleted children come from the snapshot read
                                        // above, so each key is present.
                                        dictChildCG.TryGetValue(gDeleteGroupID, out strClientGroupName);
                                        if (oCGChangeLog.DeletedHierarchyDetails == null) { oCGChangeLog.DeletedHierarchyDetails = new ClientGroupingChangeHierarchyDetailsList(); }
                                        oCGChangeLog.DeletedHierarchyDetails.Add(new ClientGroupingChangeHierarchyDetails { HierarchyID = gDeleteGroupID, HierarchyName = strClientGroupName });
                                    }
                                    #endregion
                                    #region Added To Stores
                                    // The same set difference, applied to clients; added stores
                                    // are the incoming client IDs that are not directly linked
                                    // yet.
                                    enumerable = oRecord.ClientIDs.Except(dictClient.Select(obj => obj.Key));
                                    if (enumerable.Count() > 0)
                                    {
                                        if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                            oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.StoresAdded;
                                        else
                                            oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.StoresAdded;
                                    }
                                    foreach (Guid gAddedClientID in enumerable)
                                    {
                                        string strClientName = string.Empty;
                                        if (oCGChangeLog.AddedStores == null) { oCGChangeLog.AddedStores = new ClientGroupingChangeStoreDetailsList(); }
                                        // One lookup per client. If several rows come back, the
                                        // last name read wins; if there is none, the name stays
                                        // empty.
                                        selectClientDetailsCmd.Parameters[0].Value = gAddedClientID;
                                        using (SqlDataReader dr = selectClientDetailsCmd.ExecuteReader())
                                        {
                                            while (dr.Read())
                                            {
                                                strClientName = dr.GetString(0);
                                            }
                                        }
                                        oCGChangeLog.AddedStores.Add(new ClientGroupingChangeStoreDetails { StoreID = gAddedClientID, StoreName = strClientName });
                                    }
                                    #endregion
                                    #region Deleted From Stores
                                    // Deleted stores are the direct links that are missing from
                                    // the incoming ClientIDs.
                                    enumerable1 = dictClient.Select(obj => obj.Key).Except(oRecord.ClientIDs);
                                    if (enumerable1.Count() > 0)
                                    {
                                        if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                            oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.StoresDeleted;
                                        else
                                            oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.StoresDeleted;
                                    }
                                    foreach (Guid gDeleteClientID in enumerable1)
                                    {
                                        string strClientName = string.Empty;
                                        if (oCGChangeLog.DeletedStores == null) { oCGChangeLog.DeletedStores = new ClientGroupingChangeStoreDetailsList(); }
                                        // The same per-client name lookup, used for removed
                                        // stores.
                                        selectClientDetailsCmd.Parameters[0].Value = gDeleteClientID;
                                        using (SqlDataReader dr = selectClientDetailsCmd.ExecuteReader())
                                        {
                                            while (dr.Read())
                                            {
                                                strClientName = dr.GetString(0);
                                            }
                                        }
                                        oCGChangeLog.DeletedStores.Add(new ClientGroupingChangeStoreDetails { StoreID = gDeleteClientID, StoreName = strClientName });
                                    }
                                    #endregion
                                    #region Version Logging
                                    // If any versions exist, the first entry becomes OldVersion
                                    // and VersionUpdated is flagged, even when the record's
                                    // Version equals it or is null.
                                    ClientGroupingVersionList lstCGVersion = GetAllClientVersions(oCGChangeLog.GroupID);
                                    if ((lstCGVersion.Count()) > 0)
                                    {
                                        oCGChangeLog.OldVersion = lstCGVersion[0].ToString();
                                        if (oRecord.Version != null)
                                        {
                                            oCGChangeLog.NewVersion = oRecord.Version.ToString();
                                        }
                                        if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                                            oCGChangeLog.ClientGroupChangeActionType = oCGChangeLog.ClientGroupChangeActionType | ClientGroupingChangeActionType.VersionUpdated;
                                        else
                                            oCGChangeLog.ClientGroupChangeActionType = ClientGroupingChangeActionType.VersionUpdated;
                                    }
                                    #endregion
                                }
                                #endregion

                                //delete current clients and child groupings
                                deleteSql.ExecuteNonQuery();

                                // The links were just cleared by deleteSql. Each child ID is
                                // translated through hmCGIDs, so only children imported in this
                                // same batch get a link; other IDs are skipped.
                                foreach (Guid gID in oRecord.ChildGroupingIDs)
                                {
                                    Guid childCgID;
                                    if (hmCGIDs.TryGetValue(gID, out childCgID))
                                    {
                                        insertChildSql.Parameters[1].Value = childCgID;
                                        insertChildSql.ExecuteNonQuery();
                                    }
                                }

                                // Client IDs are inserted as given, with no translation or
                                // existence check in this code.
                                foreach (Guid clientID in oRecord.ClientIDs)
                                {
                                    insertClientSql.Parameters[1].Value = clientID;
                                    insertClientSql.ExecuteNonQuery();
                                }

                                // Flattening runs only when the record lists children. It counts
                                // listed IDs, even if none of them were translated and inserted
                                // above.
                                if (oRecord.ChildGroupingIDs.Count > 0)
                                {
                                    flattenCmd.ExecuteNonQuery();
                                }
                                if (updateTimestamps)
                                {
                                    // Second timestamp update, after the new links are in place.
                                    UpdateUserLastUpdatedForClientGrouping(ngid, conn, trans);
                                }
                            }
                        }
                    }
                }
                #endregion
                #region Saving CG ChangeLog
                // Third pass over every log from the first pass, including those for records not
                // selected for export.
                foreach (ClientGroupingChangeLog oCGChangeLog in lstClientGroupingChangeLog)
                {
                    // Logs still carrying GroupList had no detected change and are not saved.
                    if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.GroupList) != ClientGroupingChangeActionType.GroupList)
                    {
                        // A negative distributorID saves the log once under its own grouping. Zero
                        // and positive values take the branch that re-targets the log to parent
                        // groupings.
                        if (distributorID < 0)
                        {
                            SaveClientGroupingChangeLog(oCGChangeLog, ChangeActionBy.Dashboard); //If called by dashboard - distributorID == -1
                        }
                        else
                        {
                            // The scratch dictionary is shared across logs, so it is cleared here
                            // to keep one log's parents from leaking into the next.
                            dDeletedCustomGroups.Clear();
                            #region Added To Stores
                            // For added stores the client links were already inserted in this
                            // transaction, so the lookup can also return the grouping being
                            // imported.
                            if (((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.StoresAdded) == ClientGroupingChangeActionType.StoresAdded))
                            {
                                // The nested foreach runs one lookup per store; duplicate
                                // groupings are dropped by key.
                                foreach (ClientGroupingChangeStoreDetails oStore in oCGChangeLog.AddedStores)
                                foreach (KeyValuePair<Guid, string> obj in FindParentCustomGroups(oStore.StoreID, conn, true, trans))
                                {
                                    if (!dDeletedCustomGroups.ContainsKey(obj.Key))
                                        dDeletedCustomGroups.Add(obj.Key, obj.Value);
                                }
                            }
                            #endregion
                            #region Deleted From Stores
                            // Deleted stores' remaining groupings are collected the same way.
                            if ((oCGChangeLog.ClientGroupChangeActionType & ClientGroupingChangeActionType.StoresDeleted) == ClientGroupingChangeActionType.StoresDeleted)
                            {
                                foreach (ClientGroupingChangeStoreDetails oStore in oCGChangeLog.DeletedStores)
                                foreach (KeyValuePair<Guid, string> obj in FindParentCustomGroups(oStore.StoreID, conn, true, trans))
                                {
                                    if (!dDeletedCustomGroups.ContainsKey(obj.Key))
                                        dDeletedCustomGroups.Add(obj.Key, obj.Value);
                                }
                            }
                            #endregion
                            // Adds every ancestor of the grouping, found through the parent-child
                            // link table.
                            foreach (KeyValuePair<Guid, string> obj in FindParentCustomGroups(oCGChangeLog.GroupID, conn, false, trans))
                            {
                                if (!dDeletedCustomGroups.ContainsKey(obj.Key))
                                    dDeletedCustomGroups.Add(obj.Key, obj.Value);
                            }
                            // If no parent or store grouping is found, this log is not saved at
                            // all in this branch.
                            if (dDeletedCustomGroups.Count() != 0)
                            {
                                foreach (KeyValuePair<Guid, string> obj in dDeletedCustomGroups)
                                {
                                    // The same log object is re-targeted and saved once per
                                    // collected grouping. It is mutated in place, so afterwards it
                                    // holds the last grouping's ID and name.
                                    oCGChangeLog.GroupID = obj.Key;
                                    oCGChangeLog.GroupName = obj.Value;
                                    SaveClientGroupingChangeLog(oCGChangeLog, ChangeActionBy.Dashboard);
                                }
                            }
                        }
                    }
                }
                #endregion
                // Lists every returned ID in input order, including Guid.Empty for NULL results.
                return aryClientGroupingIDs;
            });
        }
        /// <summary>
        /// Returns non-deleted groupings related to gID, keyed by ID with their names. With
        /// bSearchForClients, gID is a client and the result is every grouping linked to it in
        /// ClientsToClientGroupings, flattened links included. Otherwise gID is a grouping and the
        /// result is all its ancestors. It runs on the caller's connection and transaction.
        /// </summary>
        Dictionary<Guid, string> FindParentCustomGroups(Guid gID, SqlConnection conn, bool bSearchForClients, SqlTransaction trans)
        {
            Dictionary<Guid, string> dDeletedCustomGroups = new Dictionary<Guid, string>();
            string strQuery = string.Empty;
            if (bSearchForClients)
            {
                // Only groupings whose Deleted column is NULL are returned.
                strQuery = @"Select CG.ClientGroupingID, CG.GroupBackendName from ClientGroupings CG 
                    WHERE ClientGroupingID in  
                    (SELECT ClientGroupingID from ClientsToClientGroupings where ClientID=@ID)
                    /*and HierarchyID is null*/ and Deleted is null";
            }
            else
            {
                // The recursive CTE climbs the link table one level per step. For links A→B and
                // B→C with @ID = C, the anchor yields (B,C), the next step yields (A,B), and the
                // result is B and A. The starting grouping itself is not included.
                strQuery = @";WITH parents (ParentID, ChildID) AS 
                    (
                        SELECT CGCG.parentid, CGCG.ChildID 
                        FROM ClientGroupingsToClientGroupings CGCG 
                        WHERE CGCG.ChildID = @ID
                        
                        UNION ALL
                        
                        SELECT CGCG.parentid, CGCG.[ChildID] 
                        FROM parents p
                        INNER JOIN ClientGroupingsToClientGroupings CGCG  ON CGCG.[ChildID] = p.ParentID
                    )
                    Select CG.ClientGroupingID, CG.GroupBackendName from Parents p inner join ClientGroupings CG 
                    on p.ParentID=CG.ClientGroupingID
                    where /*HierarchyID is null and*/ Deleted is null";
            }
            using (SqlCommand selectSql = new SqlCommand(strQuery, conn, trans))
            {
                // AddWithValue infers the parameter type from the Guid, giving a uniqueidentifier
                // parameter.
                selectSql.Parameters.AddWithValue("ID", gID);
                using (SqlDataReader dr = selectSql.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        // An ancestor reachable by more than one path appears in several CTE rows;
                        // the key check keeps only its first occurrence.
                        if (!dDeletedCustomGroups.ContainsKey(dr.GetGuid(0)))
                            dDeletedCustomGroups.Add(dr.GetGuid(0), dr.GetString(1));
                    }
                }
            }
            return dDeletedCustomGroups;
        }
        /// <summary>
        /// Public entry point that runs the timestamp update for all given clients in one retried
        /// transaction.
        /// </summary>
        public override void UpdateUserLastUpdatedForClients(Guid[] clientIDs)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                UpdateUserLastUpdatedForClients(clientIDs, conn, trans);
            });
        }

        private void UpdateUserLastUpdatedForClients(Guid[] clientIDs, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand updateSql = new SqlCommand(
                    "update Users set LastUpdated = GetDate() where UserID in (select UsersToClients.UserID from UsersToClients where UsersToClients.ClientID = @ClientID); "
                    + "update Clients set FENMEROExternalClientSearchUpdate = GetDate() where ClientID = @ClientID",
                    conn, trans))
            {
                updateSql.Parameters.Add("@ClientID", SqlDbType.UniqueIdentifier);
                // One round trip per ID reuses the same command. An empty array executes nothing,
                // and a duplicate ID simply re-stamps the same rows.
                foreach (Guid id in clientIDs)
                {
                    updateSql.Parameters[0].Value = id;
                    updateSql.ExecuteNonQuery();
                }
            }
        }
        #endregion
    }
}
