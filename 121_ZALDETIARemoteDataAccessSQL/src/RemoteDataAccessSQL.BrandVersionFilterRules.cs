/*
 * Manages brand access lists and brand version filter rules in SQL Server, and keeps the CanPurge
 * flags on BrandVersions up to date. Each public method passes a lambda to m_oRetry, which
 * supplies an open connection, or a connection and transaction for writes. The private overloads
 * take that connection, so one unit of work can combine them. Save and delete both rewrite
 * CanPurge through MarkPKBrandVersionsForPurging and refresh users' last-updated times in the same
 * transaction, and delete reads the rule through the private loader first.
 * GetBrandVersionFilteringRules reuses the private GetBrandsAllowed on its own connection,
 * together with the instance's AppConfig and UserID.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;




namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Application Specific Implementation of WebServicesDataAccess
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {

        /// <summary>
        /// Gets the allow brands.
        /// </summary>
        /// <param name="BrandFilter">The brand filter.</param>
        /// <param name="UserID">The user identifier.</param>
        /// <param name="ClientID">The client identifier.</param>
        /// <param name="ActiveBrandsOnly">The active brands only.</param>
        /// <returns></returns>
        public override List<int> GetBrandsAllowed(ZALDETIA.CommonLibrary.Brands.BrandFilterType BrandFilter,
                                                 Guid UserID, Guid? ClientID, bool ActiveBrandsOnly)
        {
            // None means no brand restriction applies. Null is returned without opening a
            // connection, and callers treat null as "all brands allowed".
            if (BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.None)
                return null;

            // The actual lookup runs inside the retry wrapper on the connection it supplies. A
            // null result still means that no brand restriction applies.
            return m_oRetry.ExecuteWithRetry(conn => GetBrandsAllowed(BrandFilter, UserID, ClientID, ActiveBrandsOnly, conn));
        }

        /// <summary>
        /// Gets the brands allowed.
        /// </summary>
        /// <param name="BrandFilter">The brand filter.</param>
        /// <param name="UserID">The user identifier.</param>
        /// <param name="ClientID">The client identifier.</param>
        /// <param name="ActiveBrandsOnly">The active brands only.</param>
        /// <param name="Conn">The conn.</param>
        /// <returns></returns>
        private List<int> GetBrandsAllowed(ZALDETIA.CommonLibrary.Brands.BrandFilterType BrandFilter,
                                                 Guid UserID, Guid? ClientID, bool ActiveBrandsOnly, SqlConnection Conn)
        {
            // The check is repeated because GetBrandVersionFilteringRules calls this overload
            // directly with AppConfig.BrandFilter and bypasses the public wrapper.
            if (BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.None)
                return null;

            // An empty UserID counts as no user, and a ClientID that is null or Guid.Empty counts
            // as no client. Only a real client Guid is passed on through clientIDNotNull;
            // otherwise it is Guid.Empty.
            bool bSecurityChecking = ((UserID != Guid.Empty));
            bool bClientChecking = ((ClientID.HasValue) && (ClientID.Value != Guid.Empty));
            Guid clientIDNotNull = bClientChecking ? ClientID.Value : Guid.Empty;

            // Dealer filter
            if (bClientChecking ||
                ((!ClientID.HasValue) && (bSecurityChecking)))
            {

                // The client setup is used for ClientSetup, or for UserAndClient when no user is known. If
                // ClientID is null but a user is known, the client mapping is looked up through
                // the user.
                if (BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.ClientSetup ||
                    (BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserAndClient && (!bSecurityChecking)))
                    return (ClientID.HasValue) ? GetClientsToBrands(clientIDNotNull, null, ActiveBrandsOnly, Conn) :
                        GetClientsToBrands(null, UserID, ActiveBrandsOnly, Conn);

            }

            // User filter
            if (bSecurityChecking)
            {
                // The user setup is used for UserSetup, or for UserAndClient when no client is given.
                if (BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserSetup ||
                    (BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserAndClient && (!bClientChecking)))
                    return GetUsersToBrands(UserID, ActiveBrandsOnly, Conn);
            }


            // Combined user and client filter
            if (BrandFilter == ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserAndClient)
            {
                // The combined query runs under m_oLockObject, so threads sharing this instance
                // issue it one at a time.
                lock (m_oLockObject)
                {
                    var oRetVal = new List<int>();

                    // At this point the filter is UserAndClient. Either the user and client checks
                    // both passed, or neither the user nor the client was known, in which case
                    // both parameters are Guid.Empty.
                    var oCommand = new SqlCommand("GetBrandsAllowed", Conn) { CommandType = CommandType.StoredProcedure };
                    oCommand.Parameters.AddWithValue("@UserID", UserID);
                    oCommand.Parameters.AddWithValue("@ClientID", clientIDNotNull);
                    using (SqlDataReader dr = oCommand.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // Null brand IDs in column 0 are skipped, so the list holds only real
                            // IDs and may be empty.
                            if (!dr.IsDBNull(0)) oRetVal.Add(dr.GetInt32(0));
                        }
                    }

                    // An empty list here means no brand is allowed, which differs from the null
                    // "no restriction" result.
                    return oRetVal;
                }
            }

            // Reached for any filter whose required user or client is missing, for example
            // ClientSetup with no client and no user. Callers then see no restriction.
            return null;
        }

        /// <summary>
        /// Loads the brand version filter rules for brand.
        /// </summary>
        /// <param name="BrandID">The brand id.</param>
        /// <param name="RuleType">Type of the rule.</param>
        /// <returns></returns>
        public override List<VersionFilterRuleForAdmin> LoadBrandVersionFilterRulesForBrand(Int32 BrandID, VersionType RuleType)
        {
            // This read-only lookup uses the connection-only form of the retry wrapper, without a
            // transaction.
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    var returnValue = new List<VersionFilterRuleForAdmin>();

                    using (SqlCommand oCommand = new SqlCommand("LoadBrandVersionFilterRulesForBrand", conn))
                    {
                        oCommand.CommandType = CommandType.StoredProcedure;
                        oCommand.Parameters.AddWithValue("@BrandID", BrandID);
                        oCommand.Parameters.AddWithValue("@RuleType", (int)RuleType);

                        // Each row becomes one VersionFilterRuleForAdmin in the order the
                        // procedure returns them.
                        SqlDataReader dr = oCommand.ExecuteReader();

                        #region Populate return value
                        while (dr.Read())
                        {
                            VersionFilterRuleForAdmin rule = new VersionFilterRuleForAdmin();
                            // These four columns are cast directly, so they must be non-null in
                            // every row.
                            rule.RuleID = (Int32)dr["RuleID"];
                            rule.BrandVersion = (Int32)dr["BrandVersion"];
                            rule.ClientHierarchyID = (Int32)dr["ClientHierarchyID"];
                            rule.AllClients = (Boolean)dr["AllClients"];

                            // Description and dates are optional: on DBNull they keep whatever
                            // value VersionFilterRuleForAdmin starts with.
                            if (dr["ConditionDescription"] != DBNull.Value)
                                rule.ConditionDescription = dr["ConditionDescription"].ToString();
                            if (dr["StartDate"] != DBNull.Value)
                                rule.StartDate = Convert.ToDateTime(dr["StartDate"]);
                            if (dr["EndDate"] != DBNull.Value)
                                rule.EndDate = Convert.ToDateTime(dr["EndDate"]);

                            returnValue.Add(rule);
                        }
                        #endregion

                    }

                    return returnValue;
                });
        }

        /// <summary>
        /// Loads the brand version filter rule.
        /// </summary>
        /// <param name="RuleID">The rule id.</param>
        /// <param name="AllClients">if set to <c>true</c> [all clients].</param>
        /// <returns></returns>
        public override VersionFilterRule LoadBrandVersionFilterRule(Int32 RuleID, bool AllClients)
        {
            // The transactional form is used so that the same private loader can also run inside
            // DeleteBrandVersionFilterRule's transaction.
            return m_oRetry.ExecuteWithRetry((conn, trans) => LoadBrandVersionFilterRule(RuleID, AllClients, conn, trans));
        }

        /// <summary>
        /// Loads the brand version filter rule.
        /// </summary>
        /// <param name="ruleID">The rule id.</param>
        /// <param name="allClients">if set to <c>true</c> [all clients].</param>
        /// <param name="conn">The conn.</param>
        /// <param name="trans">The trans.</param>
        /// <returns></returns>
        private VersionFilterRule LoadBrandVersionFilterRule(Int32 ruleID, bool allClients, SqlConnection conn, SqlTransaction trans)
        {
            VersionFilterRule rule = null;

            // The command is enlisted in the caller's transaction, which SqlCommand needs whenever
            // the connection has one open.
            using (SqlCommand oCommand = new SqlCommand("LoadBrandVersionFilterRule", conn, trans))
            {
                oCommand.CommandType = CommandType.StoredProcedure;
                oCommand.Parameters.AddWithValue("@RuleID", ruleID);

                // The reader is closed before the association queries run, because a connection
                // without multiple active result sets allows only one open reader.
                using (SqlDataReader dr = oCommand.ExecuteReader())
                {
                    // Only the first row is read. If no row matches, the result stays null and no
                    // association queries run.
                    if (dr.Read())
                    {
                        rule = new VersionFilterRule();
                        rule.RuleID = ruleID;
                        rule.AllClients = (bool)dr["AllClients"];
                        rule.BrandVersion = Convert.ToInt32(dr["BrandVersion"]);
                        rule.StartDate = Convert.ToDateTime(dr["StartDate"]);
                        rule.EndDate = Convert.ToDateTime(dr["EndDate"]);
                    }
                }
            }

            // Client and client grouping IDs are loaded only for rules limited to specific
            // clients. Rules for all clients come back with those lists left as constructed.
            if (rule != null && !rule.AllClients)
            {
                // Each association procedure is keyed only by the rule ID and fills one list on
                // the rule.
                using (SqlCommand oCommand = new SqlCommand("GetBrandVersionFilterRuleClients", conn, trans))
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.Parameters.AddWithValue("@RuleID", ruleID);

                    using (SqlDataReader dr = oCommand.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            rule.ClientIds.Add((Guid)dr["ClientID"]);
                        }
                    }
                }

                using (SqlCommand oCommand = new SqlCommand("GetBrandVersionFilterRuleClientGroupings", conn, trans))
                {
                    oCommand.CommandType = CommandType.StoredProcedure;
                    oCommand.Parameters.AddWithValue("@RuleID", ruleID);

                    using (SqlDataReader dr = oCommand.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            rule.ClientGroupingIds.Add((Guid)dr["ClientGroupingID"]);
                        }
                    }
                }
            }

            return rule;
        }

        /// <summary>
        /// Saves the brand version filter rule.
        /// </summary>
        /// <param name="oRule">The o rule.</param>
        /// <param name="oAdminRule">The o admin rule.</param>
        /// <param name="BrandID">The brand ID.</param>
        /// <param name="UserName">Name of the user.</param>
        /// <returns></returns>
        public override int SaveBrandVersionFilterRule(VersionFilterRule oRule, VersionFilterRuleForAdmin oAdminRule, Int32 BrandID, string UserName)
        {
            // The incoming ID is captured once, outside the lambda, because the lambda overwrites
            // oRule.RuleID with the saved ID.
            int OriginalRuleID = oRule.RuleID;
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                int returnValue = -1;
                // Restoring the original ID at the start of each run ensures that, if the lambda
                // runs again, a new rule (-1) is still treated as new rather than as the ID from
                // an earlier attempt.
                oRule.RuleID = OriginalRuleID;
                // -1 marks a rule not yet stored. Any other value makes
                // AddEditBrandVersionFilterRules treat the call as an edit of that rule.
                bool isNewRule = oRule.RuleID == -1;

                    #region Add/Update BrandVersionFilterRule
                    using (SqlCommand oCommand = new SqlCommand("AddEditBrandVersionFilterRules", conn, trans))
                    {
                        oCommand.CommandType = CommandType.StoredProcedure;
                        oCommand.Parameters.AddWithValue("@RuleID", oRule.RuleID);
                        oCommand.Parameters.AddWithValue("@BrandID", BrandID);
                        oCommand.Parameters.AddWithValue("@BrandVersion", oRule.BrandVersion);
                        oCommand.Parameters.AddWithValue("@RuleType", (int)oRule.RuleType);
                        oCommand.Parameters.AddWithValue("@ConditionDescription", oAdminRule.ConditionDescription);
                        oCommand.Parameters.AddWithValue("@ClientHierarchyID", oAdminRule.ClientHierarchyID);
                        oCommand.Parameters.AddWithValue("@AllClients", oAdminRule.AllClients);
                        oCommand.Parameters.AddWithValue("@StartDate", oRule.StartDate);
                        oCommand.Parameters.AddWithValue("@EndDate", oRule.EndDate);
                        oCommand.Parameters.AddWithValue("@UserName", UserName);

                        // The procedure returns the rule's ID as a single Int32 scalar. The method
                        // returns that value and also copies it back into oRule.
                        returnValue = (Int32)oCommand.ExecuteScalar();
                        oRule.RuleID = returnValue;
                    }
                    #endregion

                    // A returned -1 skips all association, purge and user-update work, and the
                    // method returns -1.
                    if (oRule.RuleID != -1)
                    {
                        #region Remove existing associations
                        // For an edit, every existing client and grouping link is removed first,
                        // so the links added below replace the old set rather than merging with
                        // it.
                        if (!isNewRule)
                        {
                            using (SqlCommand oCommand = new SqlCommand("DeleteAllBrandVersionFilterRuleAssociations", conn, trans))
                            {
                                oCommand.CommandType = CommandType.StoredProcedure;
                                oCommand.Parameters.AddWithValue("@RuleID", oRule.RuleID);

                                oCommand.ExecuteNonQuery();
                            }
                        }
                        #endregion

                        #region Add Clients and client groupings
                        // The all-clients flag is taken from oAdminRule, not oRule. It decides
                        // both whether links are written and which users are refreshed later.
                        if (!oAdminRule.AllClients)
                        {
                            if (oRule.ClientIds.Count > 0)
                            {
                                #region Add clients to rule
                                using (SqlCommand oCommand = new SqlCommand("AddBrandVersionFilterRuleClient", conn, trans))
                                {
                                    oCommand.CommandType = CommandType.StoredProcedure;
                                    oCommand.Parameters.AddWithValue("@RuleID", oRule.RuleID);
                                    // One command is reused for every client. Only the typed
                                    // UniqueIdentifier parameter changes per iteration, so n
                                    // clients cost n executions.
                                    oCommand.Parameters.Add("@ClientID", SqlDbType.UniqueIdentifier);

                                    foreach (Guid clientID in oRule.ClientIds)
                                    {
                                        // For example, with ClientIds {A, B}, the procedure runs
                                        // twice on the same transaction, once with A and once with
                                        // B.
                                        oCommand.Parameters["@ClientID"].Value = clientID;
                                        oCommand.ExecuteNonQuery();
                                    }
                                }
                                #endregion
                            }

                            if (oRule.ClientGroupingIds.Count > 0)
                            {
                                #region Add client Groupings to rule
                                using (SqlCommand oCommand = new SqlCommand("AddBrandVersionFilterRuleClientGrouping", conn, trans))
                                {
                                    oCommand.CommandType = CommandType.StoredProcedure;
                                    oCommand.Parameters.AddWithValue("@RuleID", oRule.RuleID);
                                    oCommand.Parameters.Add("@ClientGroupingID", SqlDbType.UniqueIdentifier);

                                    foreach (Guid clientGroupingID in oRule.ClientGroupingIds)
                                    {
                                        oCommand.Parameters["@ClientGroupingID"].Value = clientGroupingID;
                                        oCommand.ExecuteNonQuery();
                                    }
                                }
                                #endregion
                            }
                        }
                        #endregion

                        #region Update PKBrandVersions for purge
                        // Purge flags are recalculated after the rule change, inside the same
                        // transaction.
                        MarkPKBrandVersionsForPurging(conn, trans);
                        #endregion

                        #region Update last updated times to affected users
                        // Affected users are chosen from the new rule state: all users for an
                        // all-clients rule, otherwise those of the listed clients and groupings.
                        if (oAdminRule.AllClients)
                        {
                            // update all
                            UpdateUserLastUpdatedForAllClient(conn, trans);
                        }
                        else
                        {
                            // update client
                            if (oRule.ClientIds.Count > 0)
                            {
                                // All clients are passed in one call, whereas groupings below are
                                // refreshed one call per grouping ID.
                                UpdateUserLastUpdatedForClients(oRule.ClientIds.ToArray(), conn, trans);
                            }

                            // update client groupings
                            if (oRule.ClientGroupingIds.Count > 0)
                            {
                                foreach (Guid clientGroupingId in oRule.ClientGroupingIds)
                                {
                                    UpdateUserLastUpdatedForClientGrouping(clientGroupingId, conn, trans);
                                }
                            }
                        }
                        #endregion
                    }

                return returnValue;
            });
        }

        /// <summary>
        /// Deletes the brand version filter rule.
        /// </summary>
        /// <param name="RuleID">The rule ID.</param>
        /// <param name="UserName">Name of the user.</param>
        public override void DeleteBrandVersionFilterRule(Int32 RuleID, string UserName)
        {
            // Deletion, purge recalculation and user refresh share one transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) => 
                {
                // get rule info - prior to deletion
                VersionFilterRule rule = LoadBrandVersionFilterRule(RuleID, false, conn, trans);

                    #region Delete filter rule
                    using (SqlCommand oCommand = new SqlCommand("DeleteBrandVersinFilterRule", conn, trans))
                    {
                        oCommand.CommandType = CommandType.StoredProcedure;
                        oCommand.Parameters.AddWithValue("@RuleID", RuleID);
                        oCommand.Parameters.AddWithValue("@UserName", UserName);

                        oCommand.ExecuteNonQuery();
                    }
                    #endregion

                    #region Update PKBrandVersions for purge
                    // Purge flags are recalculated even when RuleID matched no rule.
                    MarkPKBrandVersionsForPurging(conn, trans);
                    #endregion

                    #region Update last updated times to affected users
                    // This uses the rule loaded above. If RuleID does not exist, that rule
                    // is null and no users are updated.
                    if (rule == null)
                        return;

                    // The refresh follows the rule as it was before deletion, so the users of its
                    // former clients and groupings are updated.
                    if (rule.AllClients)
                    {
                        // update all
                        UpdateUserLastUpdatedForAllClient(conn, trans);
                    }
                    else
                    {
                        // update client
                        if (rule.ClientIds.Count > 0)
                        {
                            UpdateUserLastUpdatedForClients(rule.ClientIds.ToArray(), conn, trans);
                        }

                        // update client groupings
                        if (rule.ClientGroupingIds.Count > 0)
                        {
                            foreach (Guid clientGroupingId in rule.ClientGroupingIds)
                            {
                                UpdateUserLastUpdatedForClientGrouping(clientGroupingId, conn, trans);
                            }
                        }
                    }
                    #endregion

                return;
            });
        }

        /// <summary>
        /// Marks the PK brand versions for purging.
        /// </summary>
        public override void MarkPKBrandVersionsForPurging()
        {
            // The public entry point just runs the recalculation in its own retry-wrapped
            // transaction.
            m_oRetry.ExecuteWithRetry((conn,trans)=> { MarkPKBrandVersionsForPurging(conn, trans);});
        }

        /// <summary>
        /// Marks the PK brand versions for purging.
        /// </summary>
        private void MarkPKBrandVersionsForPurging(SqlConnection conn, SqlTransaction trans)
        {

            // CanPurge is recalculated for every PK configurator row. Rows are loaded into a
            // DataSet, edited in memory, and the changed rows are written back through the
            // adapter.
            DataSet ds = new DataSet();

            // The adapter's empty select text is replaced below by the parameterised command
            // before Fill runs.
            using (SqlDataAdapter dataAdapter = new SqlDataAdapter(string.Empty, conn))
            {

                #region Get list of brand versions for pk configurator

                // Descending order puts the highest BrandPKVersion in the first row, which the
                // max-version step below relies on.
                string sqlStatement = @"SELECT ConfiguratorType, BrandPKVersion,CanPurge,BrandID, PKVersion FROM BrandVersions 
                                            WHERE ConfiguratorType = @ConfiguratorType ORDER BY BrandPKVersion DESC";

                using (SqlCommand oCommand = CreateCommand(conn, sqlStatement, CommandType.Text, trans))
                {
                    oCommand.Parameters.AddWithValue("@ConfiguratorType", (((int)CommonLibrary.ConfiguratorTypes.PKConfigurator)));

                    // AddWithKey also loads key information from the table schema into the
                    // DataTable.
                    dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                    dataAdapter.SelectCommand = oCommand;
                    dataAdapter.Fill(ds, "BrandVersions");
                }

                #endregion

                #region Get Most recent pk version for used all brands
                // The first row holds the newest version. For example, rows with versions 14, 12
                // and 10 give maxVersion 14.
                int maxVersion = (int)ds.Tables[0].Rows[0]["BrandPKVersion"];
                // maxVersion is passed to GetUsedPKVersions as a one-element array, along with an
                // empty list and the IDs from GetBrandIDs. The returned list is searched by
                // PKVersion below.
                int[] count = new int[1];
                count[0] = maxVersion;

                ZALDETIA.AutoloaderLib.PKBrandDependenciesList dependencies =
                GetUsedPKVersions(GetConfiguratorID(CommonLibrary.ConfiguratorTypes.PKConfigurator),
                count, new List<int>(), GetBrandIDs(), conn, trans);
                #endregion

                #region Update "CanPurge" Column in the DataTable and Push to the db

                #region Update DataTable

                // Each row's flag is written only when it changes. Assigning a value marks a
                // DataRow modified, so this keeps Update from sending rows whose flag is
                // unchanged.
                foreach (DataRow oBrandVersionRow in ds.Tables[0].Rows)
                {
                    bool oldVersionValue = false;
                    // A DBNull flag is read as false, so it is never changed to false. It either
                    // stays null or becomes true.
                    if (oBrandVersionRow["CanPurge"] != DBNull.Value) oldVersionValue = (bool)oBrandVersionRow["CanPurge"];

                    // Rows of the newest version are never purgeable, whatever their brand.
                    if (oBrandVersionRow.Field<int>("BrandPKVersion").Equals(maxVersion))
                    {
                        if (oldVersionValue)
                            oBrandVersionRow["CanPurge"] = false;
                        continue;
                    }

                    // Rows are matched to dependency entries by BrandPKVersion. No entry for that
                    // version yields null.
                    ZALDETIA.AutoloaderLib.PKBrandDependencies version = 
                    dependencies.Find(delegate(ZALDETIA.AutoloaderLib.PKBrandDependencies obj)
                    {
                        return obj.PKVersion == Convert.ToInt32(oBrandVersionRow["BrandPKVersion"]);
                    });

                    // A row becomes purgeable when no dependency lists its version, or when its
                    // version's entry does not contain its BrandID. For example, version 12 used
                    // only by brand 3 keeps brand 3's row and frees brand 5's.
                    if (version == null || (!version.Brands.Contains((int)oBrandVersionRow["BrandID"])))
                    {
                        // A row that is in use gets false, but only if it was true before.
                        if (!oldVersionValue) oBrandVersionRow["CanPurge"] = true;
                    }
                    else
                    {
                        if (oldVersionValue)
                            oBrandVersionRow["CanPurge"] = false;
                    }

                }
                #endregion

                #region Push changes to the db
                // The WHERE clause identifies rows by configurator type, PKVersion and BrandID.
                // The in-memory matching above used BrandPKVersion.
                sqlStatement = @"UPDATE BrandVersions SET CanPurge = @CanPurge 
                                     WHERE ConfiguratorType = @ConfiguratorType AND PKVersion = @PKVersion AND BrandID = @BrandID";

                dataAdapter.UpdateCommand = CreateCommand(conn, sqlStatement, CommandType.Text, trans);
                // The configurator type is a fixed value shared by every update, while the
                // remaining parameters are filled from each row.
                dataAdapter.UpdateCommand.Parameters.Add(new SqlParameter("@ConfiguratorType", CommonLibrary.ConfiguratorTypes.PKConfigurator));

                // The constructor's second argument is only an initial value. SourceColumn makes
                // the adapter take each modified row's current CanPurge value when it runs the
                // update.
                SqlParameter oParam = new SqlParameter("@CanPurge", "CanPurge");
                oParam.SourceColumn = "CanPurge";
                dataAdapter.UpdateCommand.Parameters.Add(oParam);

                oParam = new SqlParameter("@PKVersion", "PKVersion");
                oParam.SourceColumn = "PKVersion";
                dataAdapter.UpdateCommand.Parameters.Add(oParam);

                oParam = new SqlParameter("@BrandID", "BrandID");
                oParam.SourceColumn = "BrandID";
                dataAdapter.UpdateCommand.Parameters.Add(oParam);

                // Batched updates in SqlDataAdapter need UpdatedRowSource None, because no results
                // are read back into the rows.
                dataAdapter.UpdateCommand.UpdatedRowSource = UpdateRowSource.None;

                // Up to 100 changed rows are sent to the server per round trip.
                dataAdapter.UpdateBatchSize = 100;

                // Only rows marked modified by the loop above are written.
                dataAdapter.Update(ds, "BrandVersions");
                #endregion

                #endregion
            }
        }

        /// <summary>
        /// Gets the PK versions for purge.
        /// </summary>
        /// <param name="versionsToCheck">The versions to check.</param>
        /// <param name="brandSpecific">if set to <c>true</c> [brand specific].</param>
        /// <returns></returns>
        public override ZALDETIA.AutoloaderLib.PKBrandDependenciesList GetPKVersionsForPurge(List<Int32> versionsToCheck, bool brandSpecific)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    ZALDETIA.AutoloaderLib.PKBrandDependenciesList returnVersions = new ZALDETIA.AutoloaderLib.PKBrandDependenciesList();

                    DataSet ds = new DataSet();

                    // An empty input list skips the query and returns an empty dependency list.
                    if (versionsToCheck.Count > 0)
                    {
                        // The integers are joined with commas for the IN clause. For example, [5,
                        // 7] becomes "5,7".
                        string strTotalList = versionsToCheck.Select(s1 => s1.ToString()).ToList().Aggregate((s1, s2) => s1 + "," + s2);

                        if (!string.IsNullOrEmpty(strTotalList))
                        {
                            using (SqlDataAdapter dataAdapter = new SqlDataAdapter())
                            {
                                using (SqlCommand oCommand = new SqlCommand())
                                {
                                    oCommand.Connection = conn;
                                    oCommand.CommandTimeout = CommandTimeOut;
                                    // BrandID is selected only for the brand-specific mode. IsNull
                                    // maps a missing CanPurge to 0, so Field<bool> below never
                                    // meets DBNull.
                                    oCommand.CommandText = "SELECT " + (brandSpecific ? "BrandID, " : string.Empty) +
                                        " BrandPKVersion, IsNull(CanPurge,0) as CanPurge FROM BrandVersions WHERE BrandPKVersion in (" +
                                        strTotalList + ")";

                                    dataAdapter.SelectCommand = oCommand;
                                    dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                                    dataAdapter.Fill(ds, "BrandVersions");

                                    var brandVersions = ds.Tables["BrandVersions"].AsEnumerable();

                                    foreach (var iVersion in versionsToCheck)
                                    {
                                        if (brandSpecific)
                                        {
                                            // Brand-specific mode adds one entry for every
                                            // requested version, holding only the brands whose row
                                            // is purgeable. A version with no purgeable rows still
                                            // appears, with an empty brand list.
                                            var depedency = new ZALDETIA.AutoloaderLib.PKBrandDependencies(iVersion);

                                            foreach (var row in brandVersions.Where(dr => dr.Field<int>("BrandPKVersion").Equals(iVersion)))
                                            {
                                                // For example, version 9 with rows for brand 1
                                                // (CanPurge 1) and brand 2 (CanPurge 0) yields an
                                                // entry for 9 with brand 1 only.
                                                if (row.Field<bool>("CanPurge"))
                                                    depedency.Brands.Add(row.Field<int>("BrandID"));
                                            }

                                            returnVersions.Add(depedency);
                                        }
                                        else
                                        {
                                            // In non-brand mode, a version is listed only when
                                            // every row for it is purgeable. All is true on an
                                            // empty sequence, so a version with no rows in
                                            // BrandVersions is also listed.
                                            if (brandVersions.Where(dr => dr.Field<int>("BrandPKVersion").Equals(iVersion))
                                                .Select(dr => new { CanPurge = dr.Field<bool>("CanPurge") }).All(obj => obj.CanPurge))
                                            {
                                                returnVersions.Add(new ZALDETIA.AutoloaderLib.PKBrandDependencies(iVersion));
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }

                    return returnVersions;
                });
        }

        /// <summary>
        /// Returns Brand Filtering Rules for a client
        /// </summary>
        /// <param name="eType"></param>
        /// <param name="ID"></param>
        /// <param name="bIncludeInactiveRule"></param>
        /// <returns></returns>
        public override List<VersionFilterRuleForStoreView> LoadBrandVersionFilterRulesForClient(CatalogVersionFilterRulesSearchType eType, Guid? ID, Boolean bIncludeInactiveRule)
        {
            // The rules are read through one stored procedure and mapped into store-view objects,
            // keeping the procedure's row order.
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    List<VersionFilterRuleForStoreView> returnValue = new List<VersionFilterRuleForStoreView>();

                    using (SqlCommand oCommand = new SqlCommand("LoadBrandVersionFilterRulesForClient", conn))
                    {
                        oCommand.CommandType = CommandType.StoredProcedure;

                        // ID, search type and the include-inactive flag are all passed straight to
                        // the procedure. The type enum is sent as its int value.
                        oCommand.Parameters.AddWithValue("@ID", ID);
                        oCommand.Parameters.AddWithValue("@Type", (int)eType);
                        oCommand.Parameters.AddWithValue("@IncludeInactiveRules", bIncludeInactiveRule);

                        SqlDataReader dr = oCommand.ExecuteReader();

                        #region Populate return value
                        while (dr.Read())
                        {
                            VersionFilterRuleForStoreView oRule = new VersionFilterRuleForStoreView();
                            oRule.RuleID = (Int32)dr["RuleID"];
                            oRule.BrandVersion = (Int32)dr["BrandVersion"];
                            // RuleType is optional here. A DBNull leaves the object's default, and
                            // other values are converted to int and cast to VersionType.
                            if (dr["RuleType"] != DBNull.Value) oRule.RuleType = (VersionType)Convert.ToInt32(dr["RuleType"]);

                            if (dr["StartDate"] != DBNull.Value)
                                oRule.StartDate = Convert.ToDateTime(dr["StartDate"]);
                            if (dr["EndDate"] != DBNull.Value)
                                oRule.EndDate = Convert.ToDateTime(dr["EndDate"]);

                            // RuleID, BrandVersion and BrandID are cast without null checks, so
                            // the procedure must return values for them.
                            oRule.BrandID = (int)dr["BrandID"];
                            if (dr["DisplayName"] != DBNull.Value)
                                oRule.BrandName = dr["DisplayName"].ToString();
                            if (dr["ConditionDescription"] != DBNull.Value)
                                oRule.ConditionDescription = dr["ConditionDescription"].ToString();

                            returnValue.Add(oRule);
                        }
                        #endregion
                    }

                    return returnValue;
                });
        }

        /// <summary>
        /// Returns Brand version filter rules for client
        /// </summary>
        /// <param name="RuleID"></param>
        /// <returns></returns>
        public override List<Guid> GetBrandVersionFilterRuleClients(Int32 RuleID)
        {
            // Returns the client IDs linked to the rule, one per row, as a standalone
            // connection-only call.
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    List<Guid> returnValue = new List<Guid>();

                    using (SqlCommand oCommand = new SqlCommand("GetBrandVersionFilterRuleClients", conn))
                    {
                        oCommand.CommandType = CommandType.StoredProcedure;

                        oCommand.Parameters.AddWithValue("@RuleID", RuleID);

                        // ClientID is cast directly to Guid, so every returned row must hold a
                        // non-null value.
                        SqlDataReader dr = oCommand.ExecuteReader();

                        #region Populate return value
                        while (dr.Read())
                        {
                            Guid ID = (Guid)dr["ClientID"];
                            returnValue.Add(ID);
                        }
                        #endregion

                    }

                    return returnValue;
                });
        }

        /// <summary>
        /// Returns Brand version filter rules for client groupings
        /// </summary>
        /// <param name="RuleID"></param>
        /// <returns></returns>
        public override List<Guid> GetBrandVersionFilterRuleClientGroupings(Int32 RuleID)
        {
            // Mirrors the client lookup above, but for client grouping IDs linked to the rule.
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    List<Guid> returnValue = new List<Guid>();

                    using (SqlCommand oCommand = new SqlCommand("GetBrandVersionFilterRuleClientGroupings", conn))
                    {
                        oCommand.CommandType = CommandType.StoredProcedure;

                        oCommand.Parameters.AddWithValue("@RuleID", RuleID);

                        SqlDataReader dr = oCommand.ExecuteReader();

                        #region Populate return value
                        while (dr.Read())
                        {
                            Guid ID = (Guid)dr["ClientGroupingID"];
                            returnValue.Add(ID);
                        }
                        #endregion
                    }

                    return returnValue;
                });
        }

        /// <summary>
        /// Gets brand version filtering rules
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="RuleType"></param>
        /// <returns></returns>
        public override VersionFilterRuleList GetBrandVersionFilteringRules(Guid ClientID, VersionType RuleType)
        {
            // The available-version lookup and the brand check both run on the same connection
            // within one retry attempt.
            return m_oRetry.ExecuteWithRetry(conn =>
                {
                    // get list of available versions for that client
                    var availableVersions = GetAvailableVersionRulesByClient(RuleType, ClientID, null, conn);

                    // get brands authorized to see for that user
                    List<Int32> brandsAllowed = null;

                    // The brand check uses the instance's AppConfig and UserID, not arguments.
                    // Without either, brandsAllowed stays null and no brand is excluded.
                    if (AppConfig != null && UserID != Guid.Empty)
                    {
                        // The private overload is called so it reuses this connection, and false
                        // requests the brand list without the active-only restriction.
                        brandsAllowed = GetBrandsAllowed(AppConfig.BrandFilter, UserID, ClientID, false, conn);
                    }

                    // The capacity is sized for one rule per brand key in the dictionary.
                    VersionFilterRuleList filteringRules = new VersionFilterRuleList(availableVersions.Count);

                    // Get top available version for each authorized brand
                    foreach (KeyValuePair<Int32, VersionFilterRuleList> availableVersion in availableVersions)
                    {
                        // A null allow-list admits every brand. A list, even an empty one, admits
                        // only brands it contains.
                        if (brandsAllowed == null || brandsAllowed.Contains(availableVersion.Key))
                        {
                            // Brands whose rule list is empty are skipped, so they add nothing to
                            // the result.
                            if (availableVersion.Value.Count > 0)
                            {
                                // Only the first rule of each brand's list is taken, so the result
                                // holds at most one rule per allowed brand.
                                filteringRules.Add(availableVersion.Value[0]);
                            }
                        }
                    }

                    // The result's order follows the dictionary's enumeration of brand keys.
                    return filteringRules;
                });
        }

        /// <summary>
        /// Returns all configuration for the client that are greater than or equal to the PKVersion. The PKVersion provides the current vVersion for the brand
        /// This method is used when some checks need to be done before publishing the pk configurations
        /// </summary>
        /// <param name="clientID"></param>
        /// <param name="PKVersion"></param>
        /// <param name="brandID"></param>
        /// <returns></returns>
        public override VersionFilterRuleList GetAvailableBrandVersionsByClient(Guid clientID, Int32 brandID, Int32 PKVersion)
        {
            // The lookup is limited to PK configurator rules for one client and brand, and then
            // trimmed against PKVersion.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                    // get list of available versions for that client
                    var availableVersions = GetAvailableVersionRulesByClient(VersionType.PKConfigurator, clientID, brandID, conn);

                    VersionFilterRuleList filteringRules;
                    // A missing brand key yields a new empty list, never null.
                    if (availableVersions.TryGetValue(brandID, out filteringRules))
                    {
                        // Rules at or above PKVersion are removed, so only lower versions remain.
                        // For example, with PKVersion 12 and versions 10, 12 and 14, only 10 is
                        // returned.
                        filteringRules.RemoveAll(x => x.BrandVersion >= PKVersion);
                        return filteringRules;
                    }
                    else
                        return new VersionFilterRuleList(0);

                });
        }
    }
}
