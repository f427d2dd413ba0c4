/*
 * Reads and writes client-grouping data in SQL Server: discount effective dates, group version
 * history, grouping hierarchies, groupings with their clients and child groups, a duplicate-name
 * check, and distributor import records. Each public override hands a lambda to
 * m_oRetry.ExecuteWithRetry and runs its SQL on the SqlConnection that lambda receives; the
 * distributor import's lambda also receives a SqlTransaction. Private overloads that take the
 * connection let one lambda chain several reads. A single SqlCommand is often reused for a run of
 * queries, with its text and parameters swapped between steps, and each reader is closed by its
 * using block before the next command runs. When a grouping has stored versions, its clients and
 * child groups come from version tables; otherwise they come from the live mapping tables.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using System.Data;

using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : IDataAccess.ARemoteDataAccessSQL
    {
        #region Discount Stuff
        /// <summary>
        /// Groups the client's effective-date rows by discount name, with one
        /// ClientDiscountEffectiveDate per matching row, in reader order, since the query has no
        /// ORDER BY. The inner join drops effective dates whose DiscountID has no Discounts row,
        /// and an unknown client gives an empty dictionary.
        /// </summary>
        public override Dictionary<string, List<ClientDiscountEffectiveDate>> GetClientDiscountEffectiveDates(Guid clientId)
        {
            return m_oRetry.ExecuteWithRetry<Dictionary<string, List<ClientDiscountEffectiveDate>>>(conn =>
                {
                    // The dictionary is created inside the lambda, so every run of the lambda
                    // starts from an empty result.
                    Dictionary<string, List<ClientDiscountEffectiveDate>> ret = new Dictionary<string, List<ClientDiscountEffectiveDate>>();
                    using (SqlCommand cmd = new SqlCommand("SELECT d.DiscountName, ed.DiscountID, ed.Value, ed.PresetDiscountID, ed.StartDate, ed.EndDate" +
                                " FROM Discounts d" +
                                " INNER JOIN ClientDiscountEffectiveDates ed" +
                                " ON ed.DiscountID = d.DiscountID" +
                                " WHERE ed.ClientID = @ClientId", conn))
                    {
                        cmd.Parameters.Add(new SqlParameter("ClientId", clientId));
                        using (SqlDataReader rdr = cmd.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                string discName = string.Empty;
                                // Rows with a NULL DiscountName are skipped entirely and appear
                                // under no key.
                                if (rdr[0] != DBNull.Value)
                                {
                                    discName = rdr[0].ToString();
                                    List<ClientDiscountEffectiveDate> dscList = null;
                                    // Example: rows named "Volume", "Volume" and "Loyalty" give
                                    // two keys, "Volume" with a two-item list and "Loyalty" with
                                    // one. Keys use the dictionary's default case-sensitive
                                    // comparison, so names that differ only in case get separate
                                    // lists.
                                    if (!ret.TryGetValue(discName, out dscList))
                                    {
                                        dscList = new List<ClientDiscountEffectiveDate>();
                                        ret.Add(discName, dscList);
                                    }
                                    ClientDiscountEffectiveDate ced = new ClientDiscountEffectiveDate();
                                    ced.ClientID = clientId;
                                    // Each nullable column is copied only when present; a NULL
                                    // leaves the property at whatever a new
                                    // ClientDiscountEffectiveDate holds.
                                    if (rdr[1] != DBNull.Value)
                                    {
                                        ced.DiscountID = (Guid)rdr[1];
                                    }
                                    if (rdr[2] != DBNull.Value)
                                    {
                                        // The Value column is stored as Percent; Convert.ToSingle
                                        // turns any numeric column type into a float.
                                        ced.Percent = Convert.ToSingle(rdr[2]);
                                    }
                                    if (rdr[3] != DBNull.Value)
                                    {
                                        ced.PresetDiscountID = (Guid)rdr[3];
                                    }
                                    if (rdr[4] != DBNull.Value)
                                    {
                                        ced.StartDate = Convert.ToDateTime(rdr[4]);
                                    }
                                    if (rdr[5] != DBNull.Value)
                                    {
                                        ced.EndDate = Convert.ToDateTime(rdr[5]);
                                    }
                                    dscList.Add(ced);
                                }
                            }
                        }
                    }
                    return ret;
                });
        }

        /// <summary>
        /// Returns every effective-date row of one preset discount, in reader order, and an empty
        /// list for an unknown preset.
        /// </summary>
        public override PresetDiscountEffectiveDateList GetEffectiveDatesForPresetDiscount(Guid presetId)
        {
            return m_oRetry.ExecuteWithRetry<PresetDiscountEffectiveDateList>(conn =>
            {
                PresetDiscountEffectiveDateList ret = new PresetDiscountEffectiveDateList();
                using (SqlCommand cmd = new SqlCommand("SELECT value, StartDate, EndDate, LastUpdated" +
                            " FROM PresetDiscountEffectiveDates" +
                            " WHERE PresetDiscountID = @PresetId", conn))
                {
                    cmd.Parameters.Add(new SqlParameter("PresetId", presetId));
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            PresetDiscountEffectiveDate ped = new PresetDiscountEffectiveDate();
                            ped.PresetDiscountID = presetId;
                            // value, StartDate and LastUpdated are read without a DBNull check, so
                            // a NULL in any of them makes Convert throw InvalidCastException and
                            // the whole call fails; only EndDate may be NULL.
                            ped.Percent = Convert.ToSingle(rdr[0]);
                            ped.StartDate = Convert.ToDateTime(rdr[1]);
                            if (rdr[2] != DBNull.Value)
                            {
                                ped.EndDate = Convert.ToDateTime(rdr[2]);
                            }
                            ped.LastUpdated = Convert.ToDateTime(rdr[3]);
                            ret.Add(ped);
                        }
                    }
                }
                return ret;
            });
        }
        #endregion Discount Stuff

        #region versioning
        public override ClientGroupingVersionList GetAllClientVersions(Guid groupID)
        {
            // Runs the connection-taking overload below inside a single ExecuteWithRetry call.
            return m_oRetry.ExecuteWithRetry<ClientGroupingVersionList>(conn =>
            {
                return GetAllClientVersions(conn, groupID);
            });
        }

        public override ClientGroupingVersion GetCurrentClientVersion(Guid groupID)
        {
            return m_oRetry.ExecuteWithRetry<ClientGroupingVersion>(conn =>
            {
                // The current version is the first element because the list is ordered by
                // ClientGroupVersionNumber descending. For example, versions 1, 3 and 2 come back
                // as 3, 2, 1, and version 3 is returned; null means the grouping has no versions.
                ClientGroupingVersionList ret = GetAllClientVersions(conn, groupID);
                if (ret.Count > 0)
                {
                    return ret[0];
                }
                return null;
            });
        }
        /// <summary>
        /// Reads all version rows of one grouping, highest version number first. All three columns
        /// use typed getters, which throw on NULL, so every column must be non-null.
        /// </summary>
        private ClientGroupingVersionList GetAllClientVersions(SqlConnection conn, Guid groupID)
        {
            ClientGroupingVersionList ret = new ClientGroupingVersionList();
            using (SqlCommand cmd = new SqlCommand(
                @"Select ClientGroupVersionID, ClientGroupVersionNumber, ClientGroupVersionDate
                    From ClientGroupVersions
                Where ClientGroupingID = @groupID
                Order By ClientGroupVersionNumber Desc", conn))
            {
                cmd.Parameters.AddWithValue("@groupID", groupID);
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        ClientGroupingVersion ver = new ClientGroupingVersion();

                        ver.VersionID = rdr.GetInt32(0);
                        ver.VersionNumber = rdr.GetInt32(1);
                        ver.VersionDate = rdr.GetDateTime(2);

                        ret.Add(ver);
                    }
                }
            }
            return ret;
        }

        public override ClientGroupingVersion GetClientVersion(int versionID)
        {
            return m_oRetry.ExecuteWithRetry<ClientGroupingVersion>(conn =>
            {
                return GetClientVersion(conn, versionID);
            });
        }

        /// <summary>
        /// Returns the version row with this ID, or null when no row matches; only the first row is
        /// read.
        /// </summary>
        private ClientGroupingVersion GetClientVersion(SqlConnection conn, int versionID)
        {
            ClientGroupingVersion ret = null;
            using (SqlCommand cmd = new SqlCommand(
                @"SELECT ClientGroupVersionID, ClientGroupVersionNumber, ClientGroupVersionDate, ClientGroupVersionInfo
                        FROM ClientGroupVersions WHERE(ClientGroupVersionID = @versionID)", conn))
            {
                cmd.Parameters.AddWithValue("@versionID", versionID);
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    if (rdr.Read())
                    {
                        ClientGroupingVersion ver = new ClientGroupingVersion();

                        ver.VersionID = rdr.GetInt32(0);
                        ver.VersionNumber = rdr.GetInt32(1);
                        ver.VersionDate = rdr.GetDateTime(2);

                        ret = ver;
                    }
                }
            }
            return ret;
        }

        #endregion 

        public override ClientGroupingHierarchyList GetAllClientGroupingHierarchies()
        {
            // Passing -1 fails the distributorID > 0 test in the overload below, so every
            // hierarchy row is returned unfiltered.
            return m_oRetry.ExecuteWithRetry<ClientGroupingHierarchyList>(conn =>
                {
                    return GetAllClientGroupingHierarchies(conn, -1);
                });
        }

        /// <summary>
        /// A distributorID of zero or below adds no filter, and a positive value appends a WHERE on
        /// DistributorID. ID and Name use typed getters and must be non-null, while LastUpdated may
        /// be NULL.
        /// </summary>
        private ClientGroupingHierarchyList GetAllClientGroupingHierarchies(SqlConnection conn, int distributorID)
        {
            ClientGroupingHierarchyList ret = new ClientGroupingHierarchyList();
            using (SqlCommand cmd = new SqlCommand("SELECT ID, Name, LastUpdated FROM ClientGroupingHierarchies", conn))
            {
                if (distributorID > 0)
                {
                    cmd.CommandText = cmd.CommandText + " WHERE DistributorID = @DistributorID";
                    cmd.Parameters.AddWithValue("@DistributorID", distributorID);
                }
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    while (rdr.Read())
                    {
                        ClientGroupingHierarchy hierarchy = new ClientGroupingHierarchy();
                        hierarchy.ID = rdr.GetInt32(0);
                        hierarchy.Name = rdr.GetString(1);
                        if (!rdr.IsDBNull(2))
                        {
                            hierarchy.LastUpdated = rdr.GetDateTime(2);
                        }

                        ret.Add(hierarchy);
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Loads groupings with optional client and child-group ID lists. With forVendorExport
        /// true, rows not excluded from vendor export are kept, deleted ones included; with false,
        /// non-deleted rows are kept. hierarchyID then narrows the set: -1 keeps rows with no
        /// hierarchy, a positive value keeps that hierarchy, and 0 or other negatives add no
        /// hierarchy condition.
        /// </summary>
        public override ClientGroupingForAdminList GetAllClientGroupings(bool forVendorExport, bool loadChildGroupIDs, bool loadClientIDs, int hierarchyID)
        {
            return m_oRetry.ExecuteWithRetry<ClientGroupingForAdminList>(conn =>
            {
                ClientGroupingForAdminList ret = new ClientGroupingForAdminList();
                using (SqlCommand cmd = new SqlCommand(@"SELECT ClientGroupingID, GroupBackendName, GroupType, IntegrationID, IntegrationID2, Deleted, HierarchyID, HierarchyLevel, ExcludeFromVendorExport, GroupHierarchyID FROM ClientGroupings", conn))
                {
                    if (forVendorExport)
                    {
                        cmd.CommandText = cmd.CommandText + " WHERE (ExcludeFromVendorExport IS NULL OR ExcludeFromVendorExport = 0)";
                    }
                    else
                    {
                        cmd.CommandText = cmd.CommandText + " WHERE (Deleted IS NULL OR Deleted = 0)";
                    }
                    // Appending with AND is valid because both branches above add a WHERE clause.
                    if (hierarchyID == -1)
                    {
                        cmd.CommandText += " AND HierarchyID IS NULL";
                    }
                    else if (hierarchyID > 0)
                    {
                        cmd.CommandText += " AND HierarchyID = @HierarchyID";
                        cmd.Parameters.AddWithValue("@HierarchyID", hierarchyID);
                    }
                    // Maps grouping ID to loaded object so the later mapping rows can be attached.
                    // It is filled only when a load flag is set, and Add throws if the same
                    // ClientGroupingID is read twice.
                    Dictionary<Guid, ClientGroupingForAdmin> cgDict = new Dictionary<Guid, ClientGroupingForAdmin>();
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            ClientGroupingForAdmin clientGroup = new ClientGroupingForAdmin();

                            clientGroup.ClientGroupingID = rdr.GetGuid(0);
                            if (!rdr.IsDBNull(1))
                            {
                                clientGroup.GroupBackendName = rdr.GetString(1);
                            }
                            if (!rdr.IsDBNull(2))
                            {
                                clientGroup.GroupType = rdr.GetString(2);
                            }
                            if (!rdr.IsDBNull(3))
                            {
                                clientGroup.IntegrationID = rdr.GetString(3);
                            }
                            if (!rdr.IsDBNull(4))
                            {
                                clientGroup.IntegrationID2 = rdr.GetString(4);
                            }
                            if (!rdr.IsDBNull(5))
                            {
                                clientGroup.Deleted = rdr.GetBoolean(5);
                            }
                            if (!rdr.IsDBNull(6))
                            {
                                clientGroup.HierarchyID = rdr.GetInt32(6);
                            }
                            if (!rdr.IsDBNull(7))
                            {
                                clientGroup.HierarchyLevel = rdr.GetByte(7);
                            }
                            if (!rdr.IsDBNull(8))
                            {
                                clientGroup.ExcludeFromVendorExport = rdr.GetBoolean(8);
                            }
                            if (!rdr.IsDBNull(9))
                            {
                                clientGroup.GroupHierarchyID = rdr.GetInt32(9);
                            }

                            ret.Add(clientGroup);
                            if (loadClientIDs || loadChildGroupIDs)
                            {
                                cgDict.Add(clientGroup.ClientGroupingID, clientGroup);
                            }
                        }
                    }
                    // The HierarchyID parameter is dropped before the cmd is reused for mapping
                    // queries that don't declare it.
                    cmd.Parameters.Clear();
                    if (loadClientIDs)
                    {
                        // With hierarchyID -1 every client mapping is taken; for any other value,
                        // mappings flagged CreatedByFlattening are left out. For example, with
                        // hierarchyID 5, a row with CreatedByFlattening = 1 is skipped, while NULL
                        // or 0 is kept.
                        if (hierarchyID == -1)
                        {
                            cmd.CommandText = @"select ClientGroupingID, ClientID from ClientsToClientGroupings";
                        }
                        else
                        {
                            cmd.CommandText = @"select ClientGroupingID, ClientID from ClientsToClientGroupings where (CreatedByFlattening is null or CreatedByFlattening = 0)";
                        }
                        using (SqlDataReader rdr = cmd.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                ClientGroupingForAdmin cg;
                                // The mapping queries read whole tables, so rows for groupings
                                // filtered out of the first query find no entry and are ignored.
                                // For example, a deleted grouping, when forVendorExport is false,
                                // gets none of its mappings loaded.
                                if (cgDict.TryGetValue(rdr.GetGuid(0), out cg))
                                {
                                    cg.ClientIDs.Add(rdr.GetGuid(1));
                                }
                            }
                        }
                    }
                    if (loadChildGroupIDs)
                    {
                        // Child links are filtered only by the parent being among the loaded
                        // groupings; the child ID is added whether or not the child itself was
                        // loaded.
                        cmd.CommandText = @"select ParentID, ChildID from ClientGroupingsToClientGroupings";
                        using (SqlDataReader rdr = cmd.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                ClientGroupingForAdmin cg;
                                if (cgDict.TryGetValue(rdr.GetGuid(0), out cg))
                                {
                                    cg.ChildGroupingIDs.Add(rdr.GetGuid(1));
                                }
                            }
                        }
                    }
                }

                return ret;
            });
        }

        /// <summary>
        /// Returns only non-deleted groupings from all hierarchies, without client or child ID
        /// lists, using the same column mapping as the overload above.
        /// </summary>
        public override ClientGroupingForAdminList GetAllClientGroupings()
        {
            return m_oRetry.ExecuteWithRetry<ClientGroupingForAdminList>(conn =>
            {
                ClientGroupingForAdminList ret = new ClientGroupingForAdminList();
                using (SqlCommand cmd = new SqlCommand((@"SELECT ClientGroupingID, GroupBackendName, GroupType, IntegrationID, IntegrationID2, Deleted, HierarchyID, HierarchyLevel, ExcludeFromVendorExport, GroupHierarchyID FROM ClientGroupings") +
                    (@" WHERE (Deleted IS NULL OR Deleted = 0)"), conn))
                {
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            ClientGroupingForAdmin clientGroup = new ClientGroupingForAdmin();

                            clientGroup.ClientGroupingID = rdr.GetGuid(0);
                            if(!rdr.IsDBNull(1))
                            {
                                clientGroup.GroupBackendName = rdr.GetString(1);
                            }
                            if (!rdr.IsDBNull(2))
                            {
                                clientGroup.GroupType = rdr.GetString(2);
                            }
                            if (!rdr.IsDBNull(3))
                            {
                                clientGroup.IntegrationID = rdr.GetString(3);
                            }
                            if (!rdr.IsDBNull(4))
                            {
                                clientGroup.IntegrationID2 = rdr.GetString(4);
                            }
                            if (!rdr.IsDBNull(5))
                            {
                                clientGroup.Deleted = rdr.GetBoolean(5);
                            }
                            if (!rdr.IsDBNull(6))
                            {
                                clientGroup.HierarchyID = rdr.GetInt32(6);
                            }
                            if (!rdr.IsDBNull(7))
                            {
                                clientGroup.HierarchyLevel = rdr.GetByte(7);
                            }
                            if (!rdr.IsDBNull(8))
                            {
                                clientGroup.ExcludeFromVendorExport = rdr.GetBoolean(8);
                            }
                            if (!rdr.IsDBNull(9))
                            {
                                clientGroup.GroupHierarchyID = rdr.GetInt32(9);
                            }

                            ret.Add(clientGroup);
                        }
                    }
                }

                return ret;
            });
        }

        /// <summary>
        /// Builds the export list. Each requested grouping is loaded with its clients and child IDs
        /// and marked SelectedForExport, then each direct child not already loaded is fetched
        /// without its own clients or children. Children come first in the result and the selected
        /// groupings are appended last, so only one level below the selection is included.
        /// </summary>
        public override ClientGroupingForAdminList GetClientGroupingsForExport(Guid[] groupIDs)
        {
            return m_oRetry.ExecuteWithRetry<ClientGroupingForAdminList>(conn =>
                {
                    ClientGroupingForAdminList ret = new ClientGroupingForAdminList();
                    Dictionary<Guid, ClientGroupingForAdmin> loadedGroupings = new Dictionary<Guid, ClientGroupingForAdmin>();
                    ClientGroupingForAdminList tmpSelectedGroups = new ClientGroupingForAdminList();
                    foreach (Guid groupID in groupIDs)
                    {
                        ClientGroupingForAdmin group = null;
                        // GetCurrentClientVersion is the public method, so it runs its own
                        // ExecuteWithRetry call rather than using conn.
                        ClientGroupingVersion version = GetCurrentClientVersion(groupID);
                        // With a current version, the grouping is read from that version's tables.
                        // Without one, the no-version overload is used; its own latest-version
                        // lookup also finds nothing, so clients and children come from the live
                        // mapping tables.
                        if (version != null)
                        {
                            group = GetClientGrouping(groupID, true, true, conn, version.VersionID, false);
                        }
                        else
                        {
                            group = GetClientGrouping(groupID, true, true, conn);
                        }
                        if (group != null)
                        {
                            group.SelectedForExport = true;
                            tmpSelectedGroups.Add(group);
                            // Tracks loaded IDs so a selected grouping that is also a child of
                            // another selected grouping, or a child shared by several, is added
                            // only once. A repeated ID in groupIDs is loaded again and appears
                            // twice in tmpSelectedGroups.
                            loadedGroupings[group.ClientGroupingID] = group;
                        }
                    }
                    foreach (ClientGroupingForAdmin group in tmpSelectedGroups)
                    {
                        foreach (Guid childID in group.ChildGroupingIDs)
                        {
                            if (!loadedGroupings.ContainsKey(childID))
                            {
                                // Children are loaded with both flags false, so their own children
                                // are not followed; the private overload still looks up their
                                // latest version and sets Version.
                                ClientGroupingForAdmin childGroup = GetClientGrouping(childID, false, false, conn);
                                if (childGroup != null)
                                {
                                    loadedGroupings[childGroup.ClientGroupingID] = childGroup;
                                    ret.Add(childGroup);
                                }
                            }
                        }
                    }
                    ret.AddRange(tmpSelectedGroups);

                    return ret;
                });
        }

        /// <summary>
        /// Passes no version and no forced live read, so the main overload uses the grouping's
        /// latest stored version if it has one.
        /// </summary>
        private ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs, SqlConnection conn, SqlTransaction trans =null)
        {
            return GetClientGrouping(groupID, loadChildGroupIDs, loadClientIDs, conn, null, false, trans);
        }

        /// <summary>
        /// Loads one grouping, then optionally its client IDs with client details and its child
        /// grouping IDs. A versionID picks a stored version; null with forceLoadUnversionedData
        /// false picks the highest-numbered version; forceLoadUnversionedData true reads the live
        /// mapping tables. Every query runs on the same cmd, and so inside trans when one is given.
        /// The result is null if no ClientGroupings row matches.
        /// </summary>
        private ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs, SqlConnection conn, 
            int? versionID, bool forceLoadUnversionedData, SqlTransaction trans = null)
        {
            // Asking for a specific version and for a forced live read at once is rejected before
            // any query runs.
            if (forceLoadUnversionedData && versionID != null)
            {
                throw new InvalidOperationException();
            }
            
            ClientGroupingForAdmin ret = null;
            using (SqlCommand cmd = new SqlCommand(@"SELECT ClientGroupingID, GroupBackendName, GroupType, IntegrationID, IntegrationID2, Deleted, HierarchyID, HierarchyLevel, ExcludeFromVendorExport, GroupHierarchyID FROM ClientGroupings WHERE ClientGroupingID = @GroupID", conn))
            {
                if (trans != null)
                {
                    cmd.Transaction = trans;
                }
                // This @GroupID parameter stays on cmd and is reused by the latest-version lookup
                // below.
                cmd.Parameters.Add("@GroupID", SqlDbType.UniqueIdentifier).Value = groupID;
                using (SqlDataReader rdr = cmd.ExecuteReader())
                {
                    if (rdr.Read())
                    {
                        ret = new ClientGroupingForAdmin();

                        ret.ClientGroupingID = rdr.GetGuid(0);
                        if (!rdr.IsDBNull(1))
                        {
                            ret.GroupBackendName = rdr.GetString(1);
                        }
                        if (!rdr.IsDBNull(2))
                        {
                            ret.GroupType = rdr.GetString(2);
                        }
                        if (!rdr.IsDBNull(3))
                        {
                            ret.IntegrationID = rdr.GetString(3);
                        }
                        if (!rdr.IsDBNull(4))
                        {
                            ret.IntegrationID2 = rdr.GetString(4);
                        }
                        if (!rdr.IsDBNull(5))
                        {
                            ret.Deleted = rdr.GetBoolean(5);
                        }
                        if (!rdr.IsDBNull(6))
                        {
                            ret.HierarchyID = rdr.GetInt32(6);
                        }
                        if (!rdr.IsDBNull(7))
                        {
                            ret.HierarchyLevel = rdr.GetByte(7);
                        }
                        if (!rdr.IsDBNull(8))
                        {
                            ret.ExcludeFromVendorExport = rdr.GetBoolean(8);
                        }
                        if (!rdr.IsDBNull(9))
                        {
                            ret.GroupHierarchyID = rdr.GetInt32(9);
                        }
                    }
                }

                // This lookup runs even when no grouping row was found. The "as int?" cast turns
                // both "no row" and a NULL result into null. For example, with versions 1 and 4
                // the ID of version 4's row is taken; with no versions, versionID stays null and
                // the live tables are used.
                if (versionID == null && !forceLoadUnversionedData)
                {
                    cmd.CommandText = @"Select ClientGroupVersionID From ClientGroupVersions 
                                Where ClientGroupingID = @GroupID 
                                    and ClientGroupVersionNumber = (Select Max(ClientGroupVersionNumber)  
                                                                    From ClientGroupVersions 
                                                                    Where ClientGroupingID = @GroupID)";
                    versionID = cmd.ExecuteScalar() as int?;
                    // Cleared so the following steps can add their own parameters without a
                    // duplicate @GroupID.
                    cmd.Parameters.Clear();
                }

                if (ret != null && loadClientIDs)
                {
                    cmd.Parameters.Clear();
                    string queryText;
                    if (versionID != null)
                    {
                        queryText = "SELECT DISTINCT ClientID FROM ClientGroupVersionClients WHERE ClientGroupVersionID = @versionID";
                        cmd.Parameters.AddWithValue("@versionID", versionID);
                    }
                    else
                    {
                        queryText = "SELECT DISTINCT ClientID FROM ClientsToClientGroupings WHERE ClientGroupingID = @GroupID";
                        cmd.Parameters.AddWithValue("@GroupID", groupID);
                    }

                    // The LEFT JOIN keeps every associated client ID even without a Clients row.
                    // For example, if the mapping holds A and B and only A exists in Clients,
                    // ClientIDs gets A and B, while ClientInformations holds only A.
                    cmd.CommandText = @"SELECT AssociatedClients.ClientID AssociatedClientID,Clients.ClientID,Clients.ClientName,Clients.IntegrationID,Clients.IntegrationID2 FROM (" + queryText
                          + @") AssociatedClients LEFT JOIN Clients ON AssociatedClients.ClientID = Clients.ClientID";
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        // The DISTINCT subqueries give one row per client ID; the indexer
                        // assignment means a repeated ID would overwrite rather than throw.
                        Dictionary<Guid, Clients> dict = new Dictionary<Guid, Clients>();
                        while (rdr.Read())
                        {
                            Guid associatedClientID = (Guid)rdr[0];
                            ret.ClientIDs.Add(associatedClientID);

                            if (rdr[1] != DBNull.Value)
                            {
                                Clients client = new Clients();
                                client.ClientID = associatedClientID;
                                if (rdr[2] != DBNull.Value)
                                {
                                    client.ClientName = rdr.GetString(2);
                                }
                                if (rdr[3] != DBNull.Value)
                                {
                                    client.IntegrationID = rdr.GetString(3);
                                }
                                if (rdr[4] != DBNull.Value)
                                {
                                    client.IntegrationID2 = rdr.GetString(4);
                                }

                                dict[associatedClientID] = client;
                            }
                        }
                        // ClientInformations is set to this dictionary, which is empty when no
                        // associated client has a Clients row.
                        ret.ClientInformations = dict;
                    }
                }
                if (ret != null && loadChildGroupIDs)
                {
                    // Versioned child IDs come from the version's saved group list; otherwise they
                    // come from this grouping's live parent-child links.
                    if (versionID != null)
                    {
                        cmd.CommandText = "Select ClientGroupingID from ClientGroupVersionGroups where ClientGroupVersionID = @versionID";
                        cmd.Parameters.Clear();
                        cmd.Parameters.AddWithValue("@versionID", versionID);
                        using (SqlDataReader rdr = cmd.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                ret.ChildGroupingIDs.Add(rdr.GetGuid(0));
                            }
                        }
                    }
                    else
                    {
                        cmd.CommandText = @"select CGTCG.ChildID 
from  ClientGroupingsToClientGroupings CGTCG join ClientGroupings CG on CG.ClientGroupingID = CGTCG.parentID 
where CG.ClientGroupingID = @groupID ";
                        cmd.Parameters.Clear();
                        cmd.Parameters.AddWithValue("@GroupID", groupID);
                        using (SqlDataReader rdr = cmd.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                ret.ChildGroupingIDs.Add(rdr.GetGuid(0));
                            }
                        }
                    }
                }
            }

            // Version is fetched through the public GetClientVersion, which runs its own
            // ExecuteWithRetry call and so does not use conn or trans; it is null if no version
            // row has that ID.
            if (ret != null && versionID != null)
            {
                ret.Version = GetClientVersion(versionID.Value);
            }


            return ret;
        }

        public override ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs)
        {
            return m_oRetry.ExecuteWithRetry<ClientGroupingForAdmin>(conn =>
                {
                    // Uses the latest stored version if there is one, otherwise live data.
                    return GetClientGrouping(groupID, loadChildGroupIDs, loadClientIDs, conn);
                });
        }

        public override ClientGroupingForAdmin GetClientGrouping(Guid groupID, bool loadChildGroupIDs, bool loadClientIDs, int? versionID, bool forceLoadUnversionedData)
        {
            return m_oRetry.ExecuteWithRetry<ClientGroupingForAdmin>(conn =>
                {
                    // Passing both a versionID and forceLoadUnversionedData true makes the called
                    // overload throw InvalidOperationException.
                    return GetClientGrouping(groupID, loadChildGroupIDs, loadClientIDs, conn, versionID, forceLoadUnversionedData);
                });
        }

        /// <summary>
        /// Returns false without touching the database when the name or the type is null or empty;
        /// otherwise the CheckForDuplicateClientGrouping stored procedure decides.
        /// </summary>
        public override bool DoesClientGroupingNameExist(String ClientName, String GroupType, Guid EditedGroupID)
        {
            return m_oRetry.ExecuteWithRetry<bool>(conn =>
            {
                bool result = false;

                if (!String.IsNullOrEmpty(ClientName) && !String.IsNullOrEmpty(GroupType)) {
                    using (SqlCommand cmd = new SqlCommand(@"CheckForDuplicateClientGrouping", conn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.AddWithValue("@GroupBackendName", ClientName);
                        cmd.Parameters.AddWithValue("@GroupType", GroupType);
                        // Guid.Empty for EditedGroupID is sent as SQL NULL instead of a zero GUID.
                        cmd.Parameters.Add("@EditedGroupID", SqlDbType.UniqueIdentifier).Value = EditedGroupID == Guid.Empty ? (object)DBNull.Value : EditedGroupID;
                        // A positive scalar means a duplicate exists; a null scalar converts to 0
                        // and gives false.
                        if (Convert.ToInt32(cmd.ExecuteScalar()) > 0)
                        {
                            result = true;
                        }

                    }
                }

                return result;
            });
        }

        /// <summary>
        /// Upserts a Distributors row by backend name and returns its ID. The UPDATE runs first and
        /// returns the updated ID through OUTPUT INSERTED.ID. When no row matched, the INSERT runs
        /// with the same parameters and returns the new ID. Only an FTP import writes the Version
        /// column.
        /// </summary>
        public override int ImportClientDistributor(String backendName, int Version, bool isImportFromFTP)
        {
            return m_oRetry.ExecuteWithRetry<int>((conn, trans) =>
            {
                using(SqlCommand cmd = new SqlCommand())
                {
                    String queryValue = String.Empty;
                    String insertValue = String.Empty;

                    if (isImportFromFTP)
                    {
                        queryValue = "update Distributors set LastClientImport = GetDate(), Version = @Version output INSERTED.ID where BackendName = @BackendName";
                        insertValue = "insert into Distributors (BackendName, LastClientImport, Version) output INSERTED.ID values (@BackendName, GetDate(), @Version)";
                    }
                    else
                    {
                        queryValue = "update Distributors set LastClientImport = GetDate() output INSERTED.ID where BackendName = @BackendName";
                        insertValue = "insert into Distributors (BackendName, LastClientImport) output INSERTED.ID values (@BackendName, GetDate())";
                    }

                    cmd.CommandText = queryValue;
                    cmd.Connection = conn;
                    // The lambda's transaction is set on the cmd, so the update and any follow-up
                    // insert run inside it.
                    cmd.Transaction = trans;

                    cmd.Parameters.AddWithValue("@BackendName", backendName);
                    if (isImportFromFTP)
                    {
                        cmd.Parameters.AddWithValue("@Version", Version);
                    }

                    // ExecuteScalar gives null when the UPDATE matched nothing, which triggers the
                    // insert. For example, with no row for "ABC" the update yields null and the
                    // insert returns the new ID, say 12. If several rows share the backend name,
                    // all are updated and only the first output ID is returned.
                    Object retVal = cmd.ExecuteScalar();
                    if (retVal == null || retVal == DBNull.Value)
                    {
                        cmd.CommandText = insertValue;
                        retVal = cmd.ExecuteScalar();
                        cmd.CommandText = queryValue;
                    }

                    return Convert.ToInt32(retVal);
                }
            });
        }

        /// <summary>
        /// Returns the stored Version for a backend name, or -1 when no row matches or Version is
        /// NULL; the two cases give the same -1.
        /// </summary>
        public override int GetClientDistributorVersion(string backendName)
        {
            return m_oRetry.ExecuteWithRetry<int>((conn) =>
            {
                using (SqlCommand cmd = new SqlCommand())
                {
                    int retValue;
                    String cmdText = "Select Version from Distributors where BackendName = @BackendName";

                    cmd.CommandText = cmdText;
                    cmd.Connection = conn;

                    cmd.Parameters.AddWithValue("@BackendName", backendName);

                    Object retVal = cmd.ExecuteScalar();
                    if (retVal == null || retVal == DBNull.Value)
                    {
                        retValue = -1;
                    }
                    else
                    {
                        retValue = Convert.ToInt32(retVal);
                    }

                    return retValue;
                }
            });
        }
    }
}
