/*
 * Stores a client's links to child clients, groupings, vendor records, users and contacts, and
 * reads the discounts that apply to a client or ship address on a given day. The save helpers do
 * not open connections; they run on the one the caller passes. Each save deletes the owner's
 * existing rows first and then inserts the new set, so the list passed in becomes the complete new
 * state. Discount reads load the linked discounts, attach the buckets that are active on the
 * effective date, and then apply per-owner date overrides and preset IDs. Public entry points take
 * m_oLockObject and share m_oDataAccessCache, which holds per-client discount lists and a flag
 * saying whether any discount or promotion carries dates. The version methods delete a version
 * together with the rows keyed by its PKVersion and ConfiguratorType, or look up the highest
 * PKVersion of a configurator.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon;

namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : IDataAccess.IDataAccess
	{
        #region Clients

        /// <summary>
        /// Replaces every child-client link of ClientID with the IDs in alChildClientIDs. An empty
        /// list leaves the client with no children. Duplicate IDs in the list are each added as
        /// their own row.
        /// </summary>
        private void AddClientsToClients(Guid ClientID, List<Guid> alChildClientIDs, DbConnection Connection)
        {
            DeleteClientsToClients(ClientID, Connection);

            DbCommand dbCmd;

            // "WHERE 1=0" matches no rows. Fill still loads the table's columns, so NewRow
            // produces rows with the right shape without reading any data.
            string SQLStatement = "SELECT * FROM ClientsToClients WHERE 1=0";

            dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, SQLStatement, Connection);

            dbCmd.CommandType = CommandType.Text;
            using (DbDataAdapter dbda = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCmd))
            {
                DataSet dsUsersToClients;
                DataRow newRow;

                dsUsersToClients = new DataSet();
                DBFactory.BuildCommand(m_eCenterpointDBType, dbda);
                // AddWithKey also loads the primary-key information, so the DataTable carries the
                // table's key as well as its columns.
                dbda.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                // After Fill the table is empty, so the Update below sends only the rows added in
                // the loop.
                dbda.Fill(dsUsersToClients, "ClientsToClients");

                for (int x = 0; x < alChildClientIDs.Count; x++)
                {
                    newRow = dsUsersToClients.Tables[0].NewRow();

                    newRow["ClientID"] = ClientID;
                    newRow["ChildClientID"] = alChildClientIDs[x];
                    dsUsersToClients.Tables[0].Rows.Add(newRow);

                }
                // Nothing is written before this call; Update sends one insert for each added row
                // on the caller's connection.
                dbda.Update(dsUsersToClients, "ClientsToClients");
            }
        }

        /// <summary>
        /// Only rows where ClientID is the parent are removed. Rows that list this client as
        /// someone else's ChildClientID are left in place. The Guid is written into the SQL text in
        /// the provider's syntax by SQLHelper.GetGuidSyntax.
        /// </summary>
        private void DeleteClientsToClients(Guid ClientID, DbConnection pplusConn)
        {
            string sSQLStatement = "DELETE FROM ClientsToClients WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);

            DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQLStatement, pplusConn);

            dbCmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Works in two phases. First it rewrites the client's links in ClientsToClientGroupings.
        /// Then it replaces each listed grouping's own row in ClientGroupings with the values in
        /// the list. If groups is null or empty, the client ends with no grouping links and
        /// ClientGroupings is not touched.
        /// </summary>
        private void SaveClientToClientGroupings(Guid clientID, ClientGroupingList groups, DbConnection pplusConn)
        {
            // One command serves both the delete and the inserts. The @ClientID parameter added
            // here stays attached when CommandText changes, so each insert reuses it.
            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "delete from ClientsToClientGroupings where ClientID = @ClientID", pplusConn))
            {
                cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", clientID));
                cmd.ExecuteNonQuery();

                if ((groups != null) && (groups.Count > 0))
                {
                    cmd.CommandText = "insert into ClientsToClientGroupings (ClientID, ClientGroupingID) values (@ClientID, @ClientGroupingID)";
                    // The parameter is created without a value; each pass of the loop sets it
                    // before executing.
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientGroupingID"));

                    foreach (ClientGrouping group in groups)
                    {
                        cmd.Parameters["@ClientGroupingID"].Value = group.ClientGroupingID;
                        cmd.ExecuteNonQuery();
                    }
                }
            }

            // Second phase: the grouping rows themselves. Other clients may link to the same
            // grouping, so replacing the row here also changes what they see.
            if ((groups != null) && (groups.Count > 0))
            {
                string sqlDelete = "delete from ClientGroupings where ClientGroupingID = @ClientGroupingID";
                string sqlInsert = "insert into ClientGroupings (ClientGroupingID, GroupBackendName, GroupType, IntegrationID, IntegrationID2) values (@ClientGroupingID, @GroupBackendName, @GroupType, @IntegrationID, @IntegrationID2)";

                // The command starts with the delete text, but all five parameters are added once
                // up front. The loop then switches the same command between the delete and insert
                // texts, and the delete text uses only @ClientGroupingID.
                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sqlDelete, pplusConn))
                {
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientGroupingID"));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@GroupBackendName"));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@GroupType"));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@IntegrationID"));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@IntegrationID2"));

                    foreach (ClientGrouping group in groups)
                    {
                        cmd.Parameters["@ClientGroupingID"].Value = group.ClientGroupingID;
                        cmd.Parameters["@GroupBackendName"].Value = group.GroupBackendName;
                        // A null property is sent as DBNull.Value, because ADO.NET treats a
                        // parameter whose Value is null as having no value rather than as SQL
                        // NULL. IntegrationID and IntegrationID2 below follow the same rule.
                        if (group.GroupType == null)
                        {
                            cmd.Parameters["@GroupType"].Value = DBNull.Value;
                        }
                        else
                        {
                            cmd.Parameters["@GroupType"].Value = group.GroupType;
                        }
                        if (group.IntegrationID == null)
                        {
                            cmd.Parameters["@IntegrationID"].Value = DBNull.Value;
                        }
                        else
                        {
                            cmd.Parameters["@IntegrationID"].Value = group.IntegrationID;
                        }
                        if (group.IntegrationID2 == null)
                        {
                            cmd.Parameters["@IntegrationID2"].Value = DBNull.Value;
                        }
                        else
                        {
                            cmd.Parameters["@IntegrationID2"].Value = group.IntegrationID2;
                        }

                        // try to delete, but don't worry if the delete doesn't find the row
                        cmd.CommandText = sqlDelete;
                        cmd.ExecuteNonQuery();

                        // Because the delete ran first, a grouping already in the table is
                        // replaced instead of being added a second time. For example, a grouping
                        // with ID G that is already stored is removed and then inserted again with
                        // the new GroupBackendName.
                        cmd.CommandText = sqlInsert;
                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Replaces the client's vendor mappings. Each GuidInt becomes one row: IntKey goes to
        /// PKVendorID and GuidKey goes to PKVendorClientID. If mappings is null, only the delete
        /// runs and the client ends with no mappings.
        /// </summary>
        private void SaveClientPKVendorMappings(Guid clientID, GuidIntList mappings, DbConnection conn)
        {
            string sql = "delete from ClientsToPKVendorClients where ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID);
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn);
            cmd.ExecuteNonQuery();

            sql = "insert into ClientsToPKVendorClients (ClientID,PKVendorID,PKVendorClientID) values (@ClientID,@PKVendorID,@PKVendorClientID)";
            if (mappings != null)
            {
                foreach (GuidInt gi in mappings)
                {
                    // A new command with fresh parameters is built for every mapping rather than
                    // reusing one command.
                    cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn);
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientID", clientID));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@PKVendorID", gi.IntKey));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@PKVendorClientID", gi.GuidKey));
                    cmd.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Same delete-then-insert pattern as SaveClientPKVendorMappings, keyed by the ship address
        /// ID. Each GuidKey is stored as PKVendorClientShipAddressID.
        /// </summary>
        private void SaveClientShipPKVendorMappings(Guid shipID, GuidIntList mappings, DbConnection conn)
        {
            string sql = "delete from ClientsShipAddressesToPKVendorClientsShipAddresses where ClientShipAddressID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, shipID);
            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn);
            cmd.ExecuteNonQuery();

            sql = "insert into ClientsShipAddressesToPKVendorClientsShipAddresses (ClientShipAddressID,PKVendorID,PKVendorClientShipAddressID) values (@ClientShipAddressID,@PKVendorID,@PKVendorClientShipAddressID)";
            if (mappings != null)
            {
                foreach (GuidInt gi in mappings)
                {
                    cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, conn);
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ClientShipAddressID", shipID));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@PKVendorID", gi.IntKey));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@PKVendorClientShipAddressID", gi.GuidKey));
                    cmd.ExecuteNonQuery();
                }
            }
        }
        
        #endregion

        #region User2Client

        /// <summary>
        /// DeleteUsersToClients runs first and receives both the client list and
        /// DeleteAllUserToClientEntries; how much it removes is decided there. The method then adds
        /// a direct UsersToClients row for each client whose IndirectUserAssociation is false.
        /// alClients is read without a null check, so it must not be null.
        /// </summary>
        private void UpdateUserToClients(ClientsList alClients, Guid UserID, DbConnection pplusConn, bool DeleteAllUserToClientEntries)
        {
            DeleteUsersToClients(UserID, pplusConn, alClients, DeleteAllUserToClientEntries);

            DbCommand dbCmd;

            string SQLStatement = "Select * from UsersToClients where 1=0";

            dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, SQLStatement, pplusConn);

            dbCmd.CommandType = CommandType.Text;
            using (DbDataAdapter dbda = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCmd))
            {
                DataSet dsUsersToClients = new DataSet();
                DataRow newRow;

                DBFactory.BuildCommand(m_eCenterpointDBType, dbda);
                dbda.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                // As in AddClientsToClients, the 1=0 query loads only the schema, with keys, into
                // an empty table.
                dbda.Fill(dsUsersToClients, "UsersToClients");

                // Assign the clients to the user.
                if (alClients.Count > 0)
                {
                    foreach (Clients client in alClients)
                    {
                        // Clients linked to the user only indirectly are skipped, so they never
                        // get a UsersToClients row from this method.
                        if (!client.IndirectUserAssociation)
                        {
                            newRow = dsUsersToClients.Tables[0].NewRow();
                            newRow["ClientID"] = client.ClientID;
                            newRow["UserID"] = UserID;
                            dsUsersToClients.Tables[0].Rows.Add(newRow);
                        }
                    }
                    // If every client is indirect, no rows were added and Update writes nothing.
                    dbda.Update(dsUsersToClients, "UsersToClients");
                }
            }
        }

        #endregion

        #region Discount 2 Client

        /// <summary>
        /// Returns the cached flag if one is stored. Otherwise it opens a connection of its own and
        /// computes the flag. The C# lock is reentrant, so GetDiscountsForClient can call this
        /// while it already holds m_oLockObject without deadlocking.
        /// </summary>
        private bool DiscountEffectiveDatesAreUsed()
        {
            lock (m_oLockObject)
            {
                bool bIs;

                if (m_oDataAccessCache.DiscountEffectiveDatesUsed.HasValue)
                {
                    bIs = m_oDataAccessCache.DiscountEffectiveDatesUsed.Value;
                }
                else
                {
                    using (DbConnection pplusConn = GetDBConnection())
                    {
                        bIs = DiscountEffectiveDatesAreUsed(pplusConn);

                        // The overload has already written this value to the cache; this line
                        // stores the same value again.
                        m_oDataAccessCache.DiscountEffectiveDatesUsed = bIs;
                    }
                }

                return bIs;
            }
        }

        /// <summary>
        /// Returns true when any discount bucket has a StartDate or EndDate, or any promotion has a
        /// StartDate or StopDate. Promotions are queried only when no dated bucket is found. This
        /// overload reads and writes the cache without taking m_oLockObject itself; the
        /// parameterless overload calls it while holding the lock.
        /// </summary>
        private bool DiscountEffectiveDatesAreUsed(DbConnection pplusConn)
        {
            bool bIs;

            if (m_oDataAccessCache.DiscountEffectiveDatesUsed.HasValue)
            {
                bIs = m_oDataAccessCache.DiscountEffectiveDatesUsed.Value;
            }
            else
            {
                bIs = false;
                // The command is created with no text and no connection. The text is chosen per
                // provider below, and the connection is attached just before the first query runs.
                using (DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType))
                {
                    // Only SqlServer, SqlServerCe and SQLite get a query here. For any other provider the
                    // command text stays unset, and the reader call that follows depends on how
                    // that provider treats an empty command.
                    switch (m_eCenterpointDBType)
                    {
                        case DataProviderType.SqlServer:
                            // Each dialect limits the result to one row: TOP 1, TOP (1) or LIMIT
                            // 1. Only whether a row exists matters, so a single Read decides the
                            // result.
                            dbCmd.CommandText = "SELECT TOP 1 1 FROM DiscountBuckets WHERE StartDate IS NOT NULL OR EndDate IS NOT NULL";
                            break;

                        case DataProviderType.SQLCE:
                            dbCmd.CommandText = "SELECT TOP (1) 1 FROM DiscountBuckets WHERE StartDate IS NOT NULL OR EndDate IS NOT NULL";
                            break;

                        case DataProviderType.SQLite:
                            dbCmd.CommandText = "SELECT 1 FROM DiscountBuckets WHERE StartDate IS NOT NULL OR EndDate IS NOT NULL LIMIT 1";
                            break;
                    }

                    dbCmd.Connection = pplusConn;

                    // The reader is disposed before the second query runs on the same command and
                    // connection, so only one reader is open at a time.
                    using (IDataReader dr = dbCmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            bIs = true;
                        }
                    }

                    if (!bIs)
                    {
                        switch (m_eCenterpointDBType)
                        {
                            case DataProviderType.SqlServer:
                                // In Promotions the closing date column is StopDate, not EndDate
                                // as in DiscountBuckets.
                                dbCmd.CommandText = "SELECT TOP 1 1 FROM Promotions WHERE StartDate IS NOT NULL OR StopDate IS NOT NULL";
                                break;

                            case DataProviderType.SQLCE:
                                dbCmd.CommandText = "SELECT TOP (1) 1 FROM Promotions WHERE StartDate IS NOT NULL OR StopDate IS NOT NULL";
                                break;

                            case DataProviderType.SQLite:
                                dbCmd.CommandText = "SELECT 1 FROM Promotions WHERE StartDate IS NOT NULL OR StopDate IS NOT NULL LIMIT 1";
                                break;
                        }

                        using (IDataReader dr = dbCmd.ExecuteReader())
                        {
                            if (dr.Read())
                            {
                                bIs = true;
                            }
                        }
                    }

                    // A false result is cached as well, so neither table is queried again while
                    // the cache keeps its value.
                    m_oDataAccessCache.DiscountEffectiveDatesUsed = bIs;
                }
            }

            return bIs;
        }

        /// <summary>
        /// Loads every discount linked to the client and gives each one the buckets that are active
        /// on EffectiveDate. It then fetches the client-specific date overrides and passes them,
        /// together with the preset IDs, to ModifyDiscountValuesOnEffectiveDate. The list it
        /// returns is the same instance that was handed to that call.
        /// </summary>
        private DiscountInfoList GetDiscountsForClientFromDatabase(Guid ClientID, DateTime EffectiveDate, DbConnection pplusConn)
        {
            string SQLStatement = "SELECT Discounts.DiscountID, Discounts.DiscountName, Discounts2Clients.DiscountPercent, Discounts2Clients.Token, Discounts2Clients.PresetDiscountID" +
                                    " FROM Clients INNER JOIN (Discounts INNER JOIN Discounts2Clients ON Discounts.DiscountID = Discounts2Clients.DiscountID) ON Clients.ClientID = Discounts2Clients.ClientID" +
                                    " WHERE (((Clients.ClientID)=" + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + "))";

            DiscountInfoList discounts = new DiscountInfoList();
            // Maps DiscountID to PresetDiscountID, but only for rows whose PresetDiscountID is not
            // null. Dictionary.Add throws ArgumentException on a repeated key, so a discount that
            // appears twice with preset IDs would throw here.
            Dictionary<Guid, Guid> dictPresetDiscIDs = new Dictionary<Guid, Guid>();
            List<Guid> alDiscountIDs = new List<Guid>();

            DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, SQLStatement, pplusConn);

            dbCmd.CommandType = CommandType.Text;
            using (IDataReader dr = dbCmd.ExecuteReader())
            {

                while (dr.Read())
                {
                    //create the discount
                    DiscountInfo discount = new DiscountInfo();
                    discount.ID = (Guid)dr["DiscountID"];
                    discount.Name = (String)dr["DiscountName"];
                    // This unboxing cast works only when the provider returns the column as
                    // System.Single; any other numeric type throws InvalidCastException. The
                    // bucket code below uses Convert for its numbers instead.
                    discount.Value = (float)dr["DiscountPercent"];
                    discount.Source = DiscountInfo.DiscountSourceEnum.Client;
                    if (!(dr["Token"] is DBNull))
                    { discount.Token = (string)dr["Token"]; }

                    if (!(dr["PresetDiscountID"] is DBNull))
                    { dictPresetDiscIDs.Add(discount.ID, (Guid)dr["PresetDiscountID"]); }

                    alDiscountIDs.Add(discount.ID);
                    discounts.Add(discount);
                }
            }

            // Buckets are loaded after the discount reader has been disposed. Each
            // GetBucketsForDiscount call opens its own reader on pplusConn, so doing it here keeps
            // one reader open at a time.
            foreach (DiscountInfo discount in discounts)
            {
                discount.Buckets = GetBucketsForDiscount((Guid)discount.ID, pplusConn, EffectiveDate);
            }

            // alDiscountIDs holds the discount IDs in the order they were read, and it is used
            // only to ask for the overrides.
            Dictionary<Guid, ClientDiscountEffectiveDate> dictDiscOverrides = this.GetEffectiveDatesForClientDiscountIds(EffectiveDate, ClientID, alDiscountIDs, pplusConn);

            this.ModifyDiscountValuesOnEffectiveDate(discounts, dictDiscOverrides, dictPresetDiscIDs, EffectiveDate, pplusConn);

            return discounts;
        }

        /// <summary>
        /// Returns the client's discounts from the per-client cache, or loads them and caches the
        /// result. When no dates are used anywhere, the cache date is DateTime.MinValue for every
        /// call, so one cached list serves any EffectiveDate. When dates are used, an example: a
        /// call for day A caches the list with DiscountEffectiveDate A. A later call for day B
        /// finds a different date, clears the date-related data and reloads the list for B.
        /// </summary>
        public DiscountInfoList GetDiscountsForClient(Guid ClientID, DateTime EffectiveDate)
        {
            lock (m_oLockObject)
            {
                // Dates stored on the owner are ignored here; only the global
                // DiscountEffectiveDatesAreUsed flag decides whether the requested date matters
                // for caching.
                DateTime dtEffectiveDate = DiscountEffectiveDatesAreUsed()
                    ? EffectiveDate : DateTime.MinValue;

                DataCachedByClient oDataCachedByClient;

                // The first request for a client creates its cache entry and registers it, even if
                // the load below later fails.
                if (!m_oDataAccessCache.ClientCache.TryGetValue(ClientID, out oDataCachedByClient))
                {
                    oDataCachedByClient = new DataCachedByClient();
                    m_oDataAccessCache.ClientCache[ClientID] = oDataCachedByClient;
                }

                if (oDataCachedByClient.DiscountEffectiveDate != null)
                {
                    // If the cached date differs, the entry's date-dependent data is cleared
                    // before the check below chooses between the cached list and a fresh load.
                    if (oDataCachedByClient.DiscountEffectiveDate != dtEffectiveDate)
                    {
                        oDataCachedByClient.ClearEffectiveDateRelatedData();
                    }
                }

                DiscountInfoList discounts;

                if (oDataCachedByClient.DiscountEffectiveDate != null && oDataCachedByClient.Discounts != null)
                {
                    discounts = oDataCachedByClient.Discounts;
                }
                else
                {
                    using (DbConnection pplusConn = GetDBConnection())
                    {
                        // The database read receives the caller's EffectiveDate even when the
                        // cache key was collapsed to MinValue. When no bucket has dates, every
                        // bucket passes the date filter in GetBucketsForDiscount anyway, so the
                        // result does not depend on the date.
                        discounts = GetDiscountsForClientFromDatabase(ClientID, EffectiveDate, pplusConn);
                    }

                    // The collapsed date, not the caller's date, is stored as the cache key for
                    // this entry.
                    oDataCachedByClient.DiscountEffectiveDate = dtEffectiveDate;
                    oDataCachedByClient.Discounts = discounts;
                }

                return discounts;
            }
        }

        #endregion Discount 2 Client

        #region Discount2ClientSA

        /// <summary>
        /// Same steps as GetDiscountsForClientFromDatabase, but for a client ship address. The
        /// discounts are tagged with ClientShip as their source, and the overrides come from
        /// GetEffectiveDatesForShippingDiscountIds.
        /// </summary>
        private DiscountInfoList GetDiscountsForClientShipAddrFromDatabase(Guid ShipID, DateTime EffectiveDate, DbConnection pplusConn)
        {
            string SQLStatement = "SELECT Discounts.DiscountID, Discounts.DiscountName, Discounts2ClientsShipAddresses.DiscountPercent, Discounts2ClientsShipAddresses.Token, Discounts2ClientsShipAddresses.PresetDiscountID" +
                                    " FROM ClientsShipAddresses INNER JOIN (Discounts INNER JOIN Discounts2ClientsShipAddresses ON Discounts.DiscountID = Discounts2ClientsShipAddresses.DiscountID) ON ClientsShipAddresses.ID = Discounts2ClientsShipAddresses.ClientShipAddressID" +
                                    " WHERE ClientsShipAddresses.ID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ShipID);

            DiscountInfoList discounts = new DiscountInfoList();
            List<Guid> alDiscountIDs = new List<Guid>();
            Dictionary<Guid, Guid> dictPresetDiscIDs = new Dictionary<Guid, Guid>();

            DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, SQLStatement, pplusConn);

            dbCmd.CommandType = CommandType.Text;
            using (IDataReader dr = dbCmd.ExecuteReader())
            {

                while (dr.Read())
                {
                    //create the discount
                    DiscountInfo discount = new DiscountInfo();
                    discount.ID = (Guid)dr["DiscountID"];
                    discount.Name = (String)dr["DiscountName"];
                    discount.Value = (float)dr["DiscountPercent"];
                    discount.Source = DiscountInfo.DiscountSourceEnum.ClientShip;
                    if (!(dr["Token"] is DBNull))
                    { discount.Token = (string)dr["Token"]; }

                    // As for clients, Dictionary.Add throws if the same discount comes back twice
                    // with a preset ID.
                    if (!(dr["PresetDiscountID"] is DBNull))
                    { dictPresetDiscIDs.Add(discount.ID, (Guid)dr["PresetDiscountID"]); }

                    alDiscountIDs.Add(discount.ID);
                    discounts.Add(discount);
                }
            }

            foreach (DiscountInfo discount in discounts)
            {
                discount.Buckets = GetBucketsForDiscount((Guid)discount.ID, pplusConn, EffectiveDate);
            }

            Dictionary<Guid, ClientDiscountEffectiveDate> dictDiscOverrides =
                GetEffectiveDatesForShippingDiscountIds(EffectiveDate, ShipID, alDiscountIDs, pplusConn);

            this.ModifyDiscountValuesOnEffectiveDate(discounts, dictDiscOverrides, dictPresetDiscIDs, EffectiveDate, pplusConn);

            return discounts;
        }

        #endregion Discount2ClientSA

        #region ClientContact

        /// <summary>
        /// Replaces the contacts of a client when bForClient is true, or of a shipping address when
        /// it is false; in that case gClientID holds the shipping address ID. The old contacts and
        /// their links are deleted first. One contact row and one link row are then added for each
        /// entry. alClientContacts must not be null; an empty list leaves the owner with no
        /// contacts.
        /// </summary>
        private void SaveClientContacts(Guid gClientID, ClientContactList alClientContacts, DbConnection pplusConn, bool bForClient)
        {
            DataTable dtClientContacts = new DataTable();
            DataTable dtClientTo = new DataTable();

            DeleteClientContacts(gClientID, pplusConn, bForClient);

            // Both 1=0 queries load only the empty table schemas, with keys, so new rows can be
            // built and inserted.
            string SQLStatement = "SELECT ClientContacts.* FROM ClientContacts WHERE 1=0";

            DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, SQLStatement, pplusConn);

            dbCmd.CommandType = CommandType.Text;
            using (DbDataAdapter dbda = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCmd))
            {
                DBFactory.BuildCommand(m_eCenterpointDBType, dbda);
                dbda.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                dbda.Fill(dtClientContacts);

                if (bForClient)
                {
                    SQLStatement = "SELECT * FROM ClientsToClientContacts WHERE 1=0";
                }
                else
                {
                    SQLStatement = "SELECT * FROM ClientShippingAddressesToClientContacts WHERE 1=0";
                }

                dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, SQLStatement, pplusConn);

                dbCmd.CommandType = CommandType.Text;
                using (DbDataAdapter daCC = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCmd))
                {
                    DBFactory.BuildCommand(m_eCenterpointDBType, daCC);
                    daCC.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    daCC.Fill(dtClientTo);

                    foreach (ClientContact clContact in alClientContacts)
                    {
                        DataRow dr = dtClientContacts.NewRow();
                        DataRow drCC = dtClientTo.NewRow();
                        dr["ClientContactID"] = clContact.ClientContactID;
                        dr["Name"] = clContact.Name;
                        dr["Role"] = clContact.Role;
                        dr["FaxNumber"] = clContact.Fax;
                        dr["PhoneNumber"] = clContact.Phone;
                        dr["EmailAddress"] = clContact.Email;
                        dr["SendOrderAckToThisFax"] = clContact.SendOrderAckToThisFax;
                        dr["MobilePhoneNumber"] = clContact.MobilePhone;
                        // The owner ID is set by column position because its column name differs
                        // between the two link tables (ClientID or ClientShippingAddressID). This
                        // relies on that column being the first column in both tables.
                        drCC[0] = gClientID;
                        drCC["ClientContactID"] = clContact.ClientContactID;
                        dtClientContacts.Rows.Add(dr);
                        dtClientTo.Rows.Add(drCC);
                    }

                    // The link rows are sent before the contact rows they refer to; both use the
                    // caller's connection.
                    daCC.Update(dtClientTo);
                }

                dbda.Update(dtClientContacts);
            }
        }

        /// <summary>
        /// The contacts are deleted before the link rows. The subquery finds the contacts through
        /// those link rows, so deleting the links first would leave the contacts behind.
        /// </summary>
        private void DeleteClientContacts(Guid gClientID, DbConnection pplusConn, bool bForClient)
        {
            string strSQL = "DELETE FROM ClientContacts ";
            strSQL += "WHERE ClientContactID IN (SELECT ClientContactID FROM ";

            if (bForClient)
            {
                strSQL += "ClientsToClientContacts WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientID) + ")";
            }
            else
            {
                strSQL += "ClientShippingAddressesToClientContacts WHERE ClientShippingAddressID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientID) + ")";
            }

            DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn);

            dbCmd.CommandType = CommandType.Text;
            dbCmd.ExecuteNonQuery();

            if (bForClient)
            {
                strSQL = "DELETE FROM ClientsToClientContacts WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientID);
            }
            else
            {
                strSQL = "DELETE FROM ClientShippingAddressesToClientContacts WHERE ClientShippingAddressID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientID);
            }
            // The same command object runs the second delete, with only its text replaced.
            dbCmd.CommandText = strSQL;
            dbCmd.ExecuteNonQuery();
        }

        #endregion

        #region Other Helper Methods

        /// <summary>
        /// Reads all buckets of DiscountID and keeps those active on EffectiveDate. A null
        /// StartDate or EndDate becomes DateTime.MinValue, which means the bucket has no limit on
        /// that side.
        /// </summary>
        private DiscountBucketList GetBucketsForDiscount(Guid DiscountID, DbConnection pplusConn, DateTime EffectiveDate)
        {
            DiscountBucketList bucketList = new DiscountBucketList();

            string SQLStatement = "SELECT DiscountBuckets.* FROM DiscountBuckets WHERE DiscountID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, DiscountID);

            DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, SQLStatement, pplusConn);

            dbCmd.CommandType = CommandType.Text;
            IDataReader dr = dbCmd.ExecuteReader();

            while (dr.Read())
            {
                object objValue = dr["StartDate"];

                // The stored date is cut to its day with .Date. A stored value that is already
                // DateTime.MinValue cannot be told apart from null and also counts as no limit.
                DateTime dtStart = (objValue is DBNull
                    ? DateTime.MinValue : System.Convert.ToDateTime(objValue)).Date;

                objValue = dr["EndDate"];

                DateTime dtEnd = (objValue is DBNull
                    ? DateTime.MinValue : System.Convert.ToDateTime(objValue)).Date;

                // The check compares EffectiveDate with its time of day included. For example,
                // with dtEnd at midnight of day D, an EffectiveDate of D 00:00 passes, but D 10:00
                // is later than dtEnd and the bucket is dropped.
                if (dtStart == DateTime.MinValue || EffectiveDate >= dtStart)
                {
                    if (dtEnd == DateTime.MinValue || EffectiveDate <= dtEnd)
                    {
                        DiscountBucket bucket = new DiscountBucket();

                        // Convert is used for the numeric columns, so any numeric column type the
                        // provider returns is accepted, unlike the direct float cast in the
                        // discount queries.
                        bucket.DiscountBucketID = System.Convert.ToInt32(dr["DiscountBucketID"]);

                        if (!(dr["Name"] is DBNull))
                        { bucket.Name = dr["Name"].ToString(); }

                        bucket.DiscountID = (Guid)dr["DiscountID"];

                        if (!(dr["TreeID"] is DBNull))
                        { bucket.TreeID = System.Convert.ToInt32(dr["TreeID"]); }

                        if (!(dr["DiscountPercent"] is DBNull))
                        { bucket.DiscountPercent = (float)System.Convert.ToDouble(dr["DiscountPercent"]); }

                        if (!(dr["LowThreshold"] is DBNull))
                        { bucket.LowThreshold = (float)System.Convert.ToDouble(dr["LowThreshold"]); }

                        if (!(dr["HighThreshold"] is DBNull))
                        { bucket.HighThreshold = (float)System.Convert.ToDouble(dr["HighThreshold"]); }

                        // Convert.ToByte throws OverflowException for a Priority outside 0 to 255.
                        if (!(dr["Priority"] is DBNull))
                        { bucket.Priority = System.Convert.ToByte(dr["Priority"]); }

                        bucket.StartDate = dtStart;

                        bucket.EndDate = dtEnd;

                        bucketList.Add(bucket);
                    }
                }
            }

            // Closing the reader frees the connection for the next discount's bucket query, which
            // runs on the same connection.
            dr.Close();

            return bucketList;
        }


        #endregion

        #region PublishKit

        /// <summary>
        /// Handles the disqualification of all of the publish kits associated with the versionID specified.
        /// </summary>
        /// <param name="VersionID">ID of the version to publish.</param>
        public void DeleteVersionEntry(Guid VersionID)
        {
            // The whole deletion runs under m_oLockObject on one connection that this method opens
            // itself.
            lock (m_oLockObject)
            {
                using (DbConnection pplusConn = GetDBConnection())
                {
                    int iConfiguratorType;
                    // The version's PKVersion and ConfiguratorType are fetched first. The three
                    // deletes after the versions row are keyed by this pair rather than by
                    // VersionID.
                    int iPKVersion = this.GetConfiguratorPKVersion(VersionID, out iConfiguratorType);

                    string strSQL = "DELETE FROM versions WHERE versionid = @VersionID";

                    using (DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn))
                    {
                        dbCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@VersionID", VersionID));
                        dbCmd.ExecuteNonQuery();
                    }

                    // This delete and the two after it remove every row that carries this
                    // PKVersion and ConfiguratorType, whichever version entry created them.
                    strSQL = "DELETE FROM PKDLLList WHERE PKVersion = @PKVersion AND ConfiguratorType = @ConfiguratorType";

                    using (DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn))
                    {
                        dbCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@PKVersion", iPKVersion));
                        dbCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ConfiguratorType", iConfiguratorType));
                        dbCmd.ExecuteNonQuery();
                    }

                    strSQL = "DELETE FROM BrandVersions WHERE PKVersion = @PKVersion AND ConfiguratorType = @ConfiguratorType";

                    using (DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn))
                    {
                        dbCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@PKVersion", iPKVersion));
                        dbCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ConfiguratorType", iConfiguratorType));
                        dbCmd.ExecuteNonQuery();
                    }

                    strSQL = "DELETE FROM PKDependencies WHERE PKVersion = @PKVersion AND ConfiguratorType = @ConfiguratorType";

                    using (DbCommand dbCmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn))
                    {
                        dbCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@PKVersion", iPKVersion));
                        dbCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ConfiguratorType", iConfiguratorType));
                        dbCmd.ExecuteNonQuery();
                    }

                    // The connection is closed explicitly and then disposed again when the using
                    // block ends.
                    this.CloseDBConnection(pplusConn);
                }
            }
        }

        /// <summary>
        /// Gets the Max VersionID for the configurator that is specified
        /// </summary>
        /// <param name="ConfiguratorID">GUID of the configurator to check on</param>
        /// <returns>Returns the VersionID</returns>
        public Guid GetMaxVersion(Guid ConfiguratorID)
        {
            // Runs two queries on one connection: the highest PKVersion for the configurator, then
            // the versionid stored with that number.
            lock (m_oLockObject)
            {
                string strSQL;
                Guid gId = System.Guid.Empty;
                int iPKVersion = 0;

                DbConnection pplusConn = GetDBConnection();

                // Here the configurator ID goes into the SQL as a quoted string built from
                // Guid.ToString. The second query passes it as a parameter instead.
                strSQL = "SELECT Max(PKVersion)from versions where configuratorid = '" + ConfiguratorID.ToString() + "'";

                IDataReader dr = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn).ExecuteReader();

                if (dr.Read() && !dr.IsDBNull(0))
                {
                    // If the configurator has no versions, MAX returns NULL and iPKVersion stays
                    // 0, so the next query looks for pkversion 0.
                    iPKVersion = dr.GetInt32(0);
                }
                dr.Close();

                // The configurator's own version of that number. If nothing matches, Guid.Empty is
                // returned.
                strSQL = "SELECT versionid from versions where pkversion = " + iPKVersion.ToString() + " and ConfiguratorID = @ConfiguratorID";
                DbCommand oVersionCmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn);
                oVersionCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ConfiguratorID", ConfiguratorID));
                dr = oVersionCmd.ExecuteReader();

                // If several rows share the number, only the first row read is used.
                if (dr.Read() && !dr.IsDBNull(0))
                {
                    gId = dr.GetGuid(0);
                }
                dr.Close();

                CloseDBConnection(pplusConn);

                return gId;
            }
        }

        /// <summary>
        /// Gets the Max PKVersion number for the configurator that is specified
        /// </summary>
        /// <param name="ConfiguratorID">GUID of the configurator to check on</param>
        /// <returns>Returns the PKVersion</returns>
        public int GetMaxVersionInt(Guid ConfiguratorID)
        {
            // Returns only the highest PKVersion for the configurator, using the same first query
            // as GetMaxVersion.
            lock (m_oLockObject)
            {
                string strSQL;
                int iPKVersion = 0;

                DbConnection pplusConn = GetDBConnection();

                strSQL = "SELECT Max(PKVersion)from versions where configuratorid = '" + ConfiguratorID.ToString() + "'";

                IDataReader dr = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, pplusConn).ExecuteReader();

                // A NULL result, which means no versions, is returned as 0. A caller cannot tell
                // that apart from a configurator whose highest PKVersion really is 0.
                if (dr.Read() && !dr.IsDBNull(0))
                {
                    iPKVersion = dr.GetInt32(0);
                }
                dr.Close();

                CloseDBConnection(pplusConn);

                return iPKVersion;
            }
        }

        #endregion
    }
}
