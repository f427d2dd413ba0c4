/*
 * Reads product-filtering rules from SQL Server and maps the rows to in-memory rule objects. It
 * covers brand-version filtering rules that are active today for one client, the edit history and
 * detail text of those rules, centralized product filter rules with their client and
 * client-grouping assignments, and the latest rule version number per brand for a user. Every
 * public method runs its work inside m_oRetry.ExecuteWithRetry, which supplies the SqlConnection.
 * GetAvailableVersionRulesByClient and UpdateUserLastUpdatedForAllClient instead work on a
 * connection, and for the update a transaction, that the caller already holds. Several loaders
 * close one reader before they issue the next command on the same connection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Xml.Serialization;
using System.Net.Http;
using Newtonsoft.Json;


using ZALDETIA.CommonLibrary;

using ZALDETIA.CommonLibrary.ProductGroups;

using FENMERO.ParadigmSqlRetry.SqlServer;

using ZALDETIA.CommonLibrary.CentralizedProductFiltering;


using ZALDETIA.StockUnitDataAccess;


using System.ComponentModel.Design;
using System.Net.Http.Headers;

using System.Windows.Forms.VisualStyles;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        /// <summary>
        /// Returns the rules that apply to the client today, keyed by BrandID, with one list per
        /// brand in query order (BrandVersion descending). A rule applies when it is flagged
        /// AllClients, when it is linked to the client directly, or when it is linked to a client
        /// grouping that contains the client. Its StartDate and EndDate, either of which may be
        /// null, must also bracket today's date. It uses the caller's open connection with no retry
        /// of its own. When no rows match, it returns an empty dictionary.
        /// </summary>
        private Dictionary<int, VersionFilterRuleList> GetAvailableVersionRulesByClient(VersionType ruleType, Guid clientID, int? brandID, SqlConnection conn)
        {
            Dictionary<int, VersionFilterRuleList> retVal = new Dictionary<int, VersionFilterRuleList>();


            using (SqlCommand cmd = conn.CreateCommand())
            {
                cmd.CommandType = CommandType.Text;
                string commandText;

                // VersionType.VersionID selects rules whose RuleType is null or 0 and joins to
                // Versions and type-0 Configurators to obtain each VersionID. Any other ruleType
                // selects rules with RuleType = 1 and returns NULL for VersionID.
                if (ruleType == VersionType.VersionID)
                {
                    commandText = "SELECT BV.BrandID, BV.BrandVersion, V.VersionID, MAX(BV.StartDate) as StartDate";
                    commandText += " FROM BrandVersionFilteringRules BV";
                    commandText += " INNER JOIN Versions V ON BV.BrandVersion = V.PKVersion";
                    commandText += " INNER JOIN Configurators C ON C.ConfiguratorID = V.ConfiguratorID AND C.ConfiguratorType = 0";
                    // Both sides are converted with style 112 to eight-character yyyymmdd text
                    // before they are compared, so the time of day is ignored. A rule that starts
                    // later today, or ends earlier today, still counts as active for the whole
                    // day.
                    commandText += " WHERE (BV.StartDate is null OR CONVERT(CHAR(8),BV.StartDate, 112) <= CONVERT(CHAR(8),dbo.GetTodaySmallDate(), 112)) AND (BV.EndDate is null OR CONVERT(CHAR(8),BV.EndDate, 112) >= CONVERT(CHAR(8),dbo.GetTodaySmallDate(), 112)) AND (  (AllClients = 1)  OR BV.RuleID IN (SELECT BVC.RuleID FROM BrandVersionFilterRulesToClients BVC WHERE BVC.ClientID = @ClientID)  OR BV.RuleID IN (SELECT BVCP.RuleID FROM BrandVersionFilteringRulesToClientGroupings BVCP JOIN ClientsToClientGroupings CCG ON BVCP.ClientGroupingID = CCG.ClientGroupingID WHERE CCG.ClientID = @ClientID) ) AND (BV.RuleType IS NULL OR BV.RuleType = 0)";

                    // A null brandID leaves out the brand filter, so rules for every brand are
                    // returned. The @BrandID parameter is added only when the query text refers to
                    // it.
                    if (brandID != null)
                    {
                        commandText += " AND BV.BrandID = @BrandID";
                        cmd.Parameters.AddWithValue("@BrandID", brandID.Value);
                    }

                    // The grouping merges rules that share brand, version and VersionID into one
                    // row carrying the latest StartDate. Two matching rules for the same brand and
                    // version therefore produce one VersionFilterRule, not two.
                    commandText += " GROUP BY BV.BrandID, BV.BrandVersion, V.VersionID";
                    commandText += " ORDER BY BrandID, BrandVersion desc";
                }
                else
                {
                    commandText = "SELECT BV.BrandID, BV.BrandVersion, NULL as VersionID, MAX(BV.StartDate) as StartDate";
                    commandText += " FROM BrandVersionFilteringRules BV";
                    commandText += " WHERE (BV.StartDate is null OR CONVERT(CHAR(8),BV.StartDate, 112) <= CONVERT(CHAR(8),dbo.GetTodaySmallDate(), 112)) AND (BV.EndDate is null OR CONVERT(CHAR(8),BV.EndDate, 112) >= CONVERT(CHAR(8),dbo.GetTodaySmallDate(), 112)) AND (  (AllClients = 1)  OR BV.RuleID IN (SELECT BVC.RuleID FROM BrandVersionFilterRulesToClients BVC WHERE BVC.ClientID = @ClientID)  OR BV.RuleID IN (SELECT BVCP.RuleID FROM BrandVersionFilteringRulesToClientGroupings BVCP JOIN ClientsToClientGroupings CCG ON BVCP.ClientGroupingID = CCG.ClientGroupingID WHERE CCG.ClientID = @ClientID) ) AND BV.RuleType = 1";

                    if (brandID != null)
                    {
                        commandText += " AND BV.BrandID = @BrandID";
                        cmd.Parameters.AddWithValue("@BrandID", brandID.Value);
                    }

                    commandText += " GROUP BY BV.BrandID, BV.BrandVersion";
                    commandText += " ORDER BY BrandID, BrandVersion desc";

                }

                cmd.CommandText = commandText;
                // @ClientID is added after the branch because both query texts use it, once in
                // each client subquery.
                cmd.Parameters.AddWithValue("@ClientID", clientID);

                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    while (reader.Read())
                    {
                        VersionFilterRule newVersionFilterRule = new VersionFilterRule();
                        newVersionFilterRule.BrandID = (int)reader["BrandID"];
                        newVersionFilterRule.BrandVersion = (int)reader["BrandVersion"];

                        // The column is read only for the VersionID query. In the other query it
                        // is NULL, and unboxing DBNull to Guid would throw.
                        if (ruleType == VersionType.VersionID)
                        {
                            newVersionFilterRule.VersionID = (Guid)reader["VersionID"];
                        }

                        // A null StartDate leaves the property at its default value.
                        if (reader["StartDate"] != DBNull.Value)
                        {
                            newVersionFilterRule.StartDate = (DateTime)reader["StartDate"];
                        }

                        newVersionFilterRule.RuleType = ruleType;

                        VersionFilterRuleList newVersionFilterRuleList;
                        // The first row seen for a brand creates its list. Later rows for that
                        // brand append to it, which keeps the descending BrandVersion order from
                        // the query.
                        if (!retVal.TryGetValue(newVersionFilterRule.BrandID, out newVersionFilterRuleList))
                        {
                            newVersionFilterRuleList = new VersionFilterRuleList();
                            retVal.Add(newVersionFilterRule.BrandID, newVersionFilterRuleList);
                        }

                        newVersionFilterRuleList.Add(newVersionFilterRule);
                    }
                }
            }

            return retVal;


        }
        /// <summary>
        /// Finds every client whose IntegrationID matches and, for each one, calls
        /// GetBrandVersionFilteringRules while the client reader is still open. The result is keyed
        /// by ClientID. The cast requires that call to return a List&lt;VersionFilterRule&gt;; any
        /// other object makes it throw InvalidCastException. When no client matches, it returns an
        /// empty dictionary.
        /// </summary>
        public override Dictionary<Guid, List<VersionFilterRule>> GetBrandVersionFilteringRulesByClientIntegrationID(string IntegrationID, VersionType RuleType)
        {

            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                Dictionary<Guid, List<VersionFilterRule>> result = new Dictionary<Guid, List<VersionFilterRule>>();
                using (SqlCommand cmd = new SqlCommand("SELECT ClientID FROM Clients WHERE IntegrationID = @IntegrationID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@IntegrationID", IntegrationID);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            Guid clientId = reader.GetGuid(0);
                            // The indexer is used, so a ClientID repeated in the result set
                            // overwrites its earlier entry instead of throwing.
                            result[clientId] = (List<VersionFilterRule>)GetBrandVersionFilteringRules(clientId, RuleType);
                        }
                        reader.Close();
                    }
                }
                return result;
            });
        }
        /// <summary>
        /// Runs the same IntegrationID lookup but returns only the matching ClientIDs in reader
        /// order. The list is empty when nothing matches and can hold several IDs when clients
        /// share an IntegrationID.
        /// </summary>
        public override List<Guid> GetClientByClientIntegrationID(string IntegrationID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                List<Guid> clientIds = new List<Guid>();
                using (SqlCommand cmd = new SqlCommand("SELECT ClientID FROM Clients WHERE IntegrationID = @IntegrationID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@IntegrationID", IntegrationID);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            Guid clientId = reader.GetGuid(0);
                            clientIds.Add(clientId);
                        }
                        reader.Close();
                    }
                }
                return clientIds;
            });
        }
        /// <summary>
        /// Lists the history entries for one brand and rule type, newest HistoryID first. The query
        /// joins to the rule table so it can filter on the rule's type, and it left-joins Users so
        /// that entries without a known user are still returned. With IncludeInactiveRules false,
        /// only rules whose dates bracket today are kept, compared as yyyymmdd text.
        /// </summary>
        public override List<VersionRuleHistory> LoadBrandVersionRuleHistory(int BrandID, bool IncludeInactiveRules, VersionType RuleType)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                StringBuilder whereClause = new StringBuilder();

                if (!IncludeInactiveRules)
                {
                    // The fragment starts with AND so it can be appended after the fixed WHERE
                    // conditions. It is inserted before the ORDER BY.
                    whereClause.Append(" AND ((StartDate is null OR CONVERT(CHAR(8),StartDate, 112) <= CONVERT(CHAR(8),dbo.GetTodaySmallDate(), 112)) AND (EndDate is null OR CONVERT(CHAR(8),EndDate, 112) >= CONVERT(CHAR(8),dbo.GetTodaySmallDate(), 112))) ");
                }

                List<VersionRuleHistory> retList = new List<VersionRuleHistory>();

                // ISNULL(BVFT.RuleType, 0) lets rules with no stored type match RuleType 0. Null
                // EffectiveDate and EndDate are returned as 1/1/2000, so the later ToDateTime
                // calls never receive DBNull. EditHistoryDescription is produced by a database
                // function from the HistoryID and the '/br/' argument.
                using (SqlCommand cmd = new SqlCommand("select BVFHT.BrandID,BVFHT.BrandVersion,U.UserName,HistoryID,ActionType,ModifiedDate,DetailDescription,EditHistoryDescription = dbo.fnGetBrandVersionFilterRuleLog(BVFHT.HistoryID,'/br/'),EffectiveDate = isnull(EffectiveDate,'1/1/2000'),EndDate = isnull(EndDate,'1/1/2000')  from BrandVersionFilteringRuleHistory BVFHT JOIN BrandVersionFilteringRules BVFT ON BVFT.RuleID = BVFHT.RuleID LEFT OUTER JOIN Users U ON BVFHT.LastUserID = U.UserID WHERE 1 = 1 AND BVFHT.BrandID = @BrandID AND ISNULL(BVFT.RuleType, 0) = @RuleType" + whereClause.ToString() + " ORDER BY  BVFHT.HistoryID desc", conn))
                {
                    cmd.CommandType = CommandType.Text;

                    cmd.Parameters.AddWithValue("@BrandID", BrandID);
                    cmd.Parameters.AddWithValue("@RuleType", RuleType);

                    SqlDataReader reader = cmd.ExecuteReader();

                    while (reader.Read())
                    {
                        VersionRuleHistory newCarHistory = new VersionRuleHistory();

                        newCarHistory.BrandID = reader["BrandID"].ToString();
                        // UserName comes from the outer join. When no user matches,
                        // DBNull.ToString() yields an empty string instead of throwing.
                        newCarHistory.UserName = reader["UserName"].ToString();
                        newCarHistory.HistoryID = reader["HistoryID"].ToString();
                        // The history object's RuleType is filled from the ActionType column,
                        // converted to int and cast to VersionType.
                        newCarHistory.RuleType = (VersionType)System.Convert.ToInt32(reader["ActionType"]);
                        // The value is turned into text and parsed back with the current culture's
                        // date format.
                        newCarHistory.ModifiedDate = System.Convert.ToDateTime(reader["ModifiedDate"].ToString());
                        newCarHistory.DetailDescription = reader["DetailDescription"].ToString();
                        newCarHistory.Description = reader["EditHistoryDescription"].ToString();
                        newCarHistory.BrandVersion = System.Convert.ToInt32(reader["BrandVersion"].ToString());
                        newCarHistory.EffectiveDate = System.Convert.ToDateTime(reader["EffectiveDate"]);
                        newCarHistory.EndDate = System.Convert.ToDateTime(reader["EndDate"]);


                        retList.Add(newCarHistory);
                    }

                    reader.Close();

                }

                return retList;

            });
        }
        /// <summary>
        /// Returns the DetailDescription text of one history entry. If no row matches, it returns
        /// string.Empty. If several rows match, the last one read wins. A NULL column also yields
        /// an empty string, because DBNull.ToString() is empty.
        /// </summary>
        public override string LoadBrandVersionRuleDetails(int HistoryID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                string retVal = string.Empty;

                using (SqlCommand cmd = new SqlCommand("SELECT DetailDescription FROM BrandVersionFilteringRuleHistory WHERE HistoryID=@HistoryID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@HistoryID", HistoryID);

                    SqlDataReader reader = cmd.ExecuteReader();

                    while (reader.Read())
                    {
                        retVal = reader["DetailDescription"].ToString();
                    }

                    reader.Close();
                }

                return retVal;
            });


        }
        /// <summary>
        /// Sets FENMEROExternalClientSearchUpdate on every Clients row and LastUpdated on every
        /// Users row to the server's current time, in one two-statement batch. Because it runs in
        /// the caller's transaction, the timestamps commit or roll back together with the caller's
        /// other changes.
        /// </summary>
        private void UpdateUserLastUpdatedForAllClient(SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand updateAllClients = new SqlCommand("update Clients set FENMEROExternalClientSearchUpdate = GetDate(); update Users set LastUpdated = GetDate();", conn, trans))
            {
                updateAllClients.ExecuteNonQuery();
            }

        }
        /// <summary>
        /// Calls a stored procedure with the optional ID and the search type, sent as its integer
        /// value, and maps each returned row to a store-view rule. RuleID, AllClients,
        /// ClientHierarchyID and BrandID are cast directly and must not be NULL. The two
        /// descriptions and the brand DisplayName stay unset when NULL.
        /// </summary>
        public override List<CentralizedProductFilterRuleForStoreView> LoadCentralizedProductFilterRulesForClient(Guid? ID, CentralizedProductFilterRulesSearchType SearchType)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                List<CentralizedProductFilterRuleForStoreView> retList = new List<CentralizedProductFilterRuleForStoreView>();
                using (SqlCommand cmd = new SqlCommand("GetCentralizedFilteringRulesForHeirarchy", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ID", ID);
                    cmd.Parameters.AddWithValue("@Type", (int)SearchType);
                    SqlDataReader reader = cmd.ExecuteReader();
                    while (reader.Read())
                    {
                        CentralizedProductFilterRuleForStoreView newRule = new CentralizedProductFilterRuleForStoreView();
                        newRule.RuleID = (int)reader["RuleID"];
                        newRule.AllClients = (bool)reader["AllClients"];
                        newRule.ClientHierarchyID = (int)reader["ClientHierarchyID"];
                        if (reader["TargetActionDescription"] != DBNull.Value)
                        {
                            newRule.TargetActionDescription = reader["TargetActionDescription"].ToString();
                        }
                        if (reader["ConditionDescription"] != DBNull.Value)
                        {
                            newRule.ConditionDescription = reader["ConditionDescription"].ToString();
                        }
                        newRule.BrandID = (int)reader["BrandID"];
                        if (reader["DisplayName"] != DBNull.Value)
                        {
                            newRule.BrandName = reader["DisplayName"].ToString();
                        }
                        retList.Add(newRule);
                    }
                }
                return retList;
            });
        }
        /// <summary>
        /// Loads the admin view of one brand's centralized rules through a stored procedure and
        /// keeps rows in the order it returns them. Compared with the store view, it adds RuleOrder
        /// and the two dates, and it leaves each date at its default when the column is NULL.
        /// </summary>
        public override List<CentralizedProductFilterRuleForAdmin> LoadCentralizedProductFilterRulesForBrand(int BrandID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                List<CentralizedProductFilterRuleForAdmin> retList = new List<CentralizedProductFilterRuleForAdmin>();
                using (SqlCommand cmd = new SqlCommand("LoadCentralizedProductFilterRulesForBrand", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@BrandID", BrandID);
                    SqlDataReader reader = cmd.ExecuteReader();
                    while (reader.Read())
                    {
                        CentralizedProductFilterRuleForAdmin newRule = new CentralizedProductFilterRuleForAdmin();
                        newRule.RuleID = (int)reader["RuleID"];
                        newRule.AllClients = (bool)reader["AllClients"];
                        newRule.ClientHierarchyID = (int)reader["ClientHierarchyID"];
                        newRule.RuleOrder = (int)reader["RuleOrder"];
                        if (reader["TargetActionDescription"] != DBNull.Value)
                        {
                            newRule.TargetActionDescription = reader["TargetActionDescription"].ToString();
                        }
                        if (reader["ConditionDescription"] != DBNull.Value)
                        {
                            newRule.ConditionDescription = reader["ConditionDescription"].ToString();
                        }
                        if (reader["EffectiveDate"] != DBNull.Value)
                        {
                            newRule.EffectiveDate = (DateTime)reader["EffectiveDate"];
                        }
                        if (reader["EndDate"] != DBNull.Value)
                        {
                            newRule.EndDate = (DateTime)reader["EndDate"];
                        }
                        retList.Add(newRule);
                    }
                }
                return retList;
            });
        }

        /// <summary>
        /// Runs in two phases on the same connection. First it reads all of the brand's rules and
        /// disposes that reader. Then, for each rule not flagged AllClients, it runs two procedures
        /// to fill ClientIds and ClientGroupingIds. The first reader must be closed first, because
        /// a connection without multiple active result sets allows only one open reader. For
        /// example, 5 rules of which 3 are client-specific take 1 + 3×2 = 7 commands.
        /// </summary>
        public override CentralizedProductFilterRuleSet LoadCentralizedProductFilterRuleSetForBrand(int BrandID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                CentralizedProductFilterRuleSet retList = new CentralizedProductFilterRuleSet();
                using (SqlCommand cmd = new SqlCommand("LoadCentralizedProductFilterRuleSetForBrand", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@BrandID", BrandID);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            CentralizedProductFilterRule newRule = new CentralizedProductFilterRule();
                            newRule.RuleID = (int)reader["RuleID"];
                            newRule.AllClients = (bool)reader["AllClients"];
                            // Each object ID column is optional. A NULL becomes a null nullable
                            // value, while a present value is unboxed to Guid? or int?.
                            newRule.ObjectIDGuid1 = reader["ObjectIDGuid1"] != DBNull.Value ? (Guid?)reader["ObjectIDGuid1"] : null;
                            newRule.ObjectIDGuid2 = reader["ObjectIDGuid2"] != DBNull.Value ? (Guid?)reader["ObjectIDGuid2"] : null;
                            newRule.ObjectIDInt1 = reader["ObjectIDInt1"] != DBNull.Value ? (int?)reader["ObjectIDInt1"] : null;
                            newRule.ObjectIDInt2 = reader["ObjectIDInt2"] != DBNull.Value ? (int?)reader["ObjectIDInt2"] : null;
                            newRule.RuleOrder = (int)reader["RuleOrder"];
                            // Convert.ToInt32 accepts any integer column type, such as tinyint or
                            // smallint, before the cast to the enum. A direct (int) unbox would
                            // throw for those types.
                            newRule.TargetType = (LinkedObjectsForProductGroups)Convert.ToInt32(reader["TargetType"]);
                            newRule.ActionType = (CentralizedProductFilteringActions)Convert.ToInt32(reader["ActionType"]);
                            retList.Add(newRule);
                        }
                    }
                }
                foreach (CentralizedProductFilterRule rule in retList)
                {
                    // Rules that apply to all clients skip both lookups, so their ClientIds and
                    // ClientGroupingIds stay as constructed.
                    if (!rule.AllClients)
                    {
                        using (SqlCommand cmd = new SqlCommand("GetCentralizedProductFilterRuleClients", conn))
                        {
                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.Parameters.AddWithValue("@RuleID", rule.RuleID);
                            using (SqlDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    rule.ClientIds.Add((Guid)reader["ClientID"]);
                                }
                            }
                        }
                        using (SqlCommand cmd = new SqlCommand("GetCentralizedProductFilterRuleClientGroupings", conn))
                        {
                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.Parameters.AddWithValue("@RuleID", rule.RuleID);
                            using (SqlDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    rule.ClientGroupingIds.Add((Guid)reader["ClientGroupingID"]);
                                }
                            }
                        }
                    }
                }
                return retList;
            });
        }
        /// <summary>
        /// Builds one rule in three steps on the same connection. It reads the action row, then the
        /// dates and order from CentralizedProductFilterRules, then the client and grouping lists.
        /// It returns null when the actions procedure yields no row, and only the first row is
        /// used. AllClients is taken from the caller, not the database, and that value alone
        /// decides whether the client lists are loaded.
        /// </summary>
        public override CentralizedProductFilterRule LoadCentralizedProductFilterRule(int RuleID, bool AllClients)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                CentralizedProductFilterRule rule = null;
                using (SqlCommand cmd = new SqlCommand("LoadCentralizedProductFilterRuleActions", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@RuleID", RuleID);
                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        if (reader.Read())
                        {
                            rule = new CentralizedProductFilterRule();
                            rule.RuleID = RuleID;
                            rule.AllClients = AllClients;
                            rule.TargetType = (LinkedObjectsForProductGroups)Convert.ToInt32(reader["TargetType"]);
                            rule.ActionType = (CentralizedProductFilteringActions)Convert.ToInt32(reader["ActionType"]);
                            if (reader["ObjectIDGuid1"] != DBNull.Value)
                            {
                                rule.ObjectIDGuid1 = (Guid?)reader["ObjectIDGuid1"];
                            }
                            if (reader["ObjectIDGuid2"] != DBNull.Value)
                            {
                                rule.ObjectIDGuid2 = (Guid?)reader["ObjectIDGuid2"];
                            }
                            if (reader["ObjectIDInt1"] != DBNull.Value)
                            {
                                rule.ObjectIDInt1 = (int?)reader["ObjectIDInt1"];
                            }
                            if (reader["ObjectIDInt2"] != DBNull.Value)
                            {
                                rule.ObjectIDInt2 = (int?)reader["ObjectIDInt2"];
                            }
                        }
                    }
                }

                if (rule != null)
                {
                    // These defaults remain when the rule row is missing or its dates are NULL:
                    // EffectiveDate is today, and EndDate is whatever the MaxValueForSmallDateTime
                    // extension returns for it.
                    rule.EffectiveDate = System.DateTime.Today;
                    rule.EndDate = rule.EffectiveDate.MaxValueForSmallDateTime();
                    using (SqlCommand cmdd = new SqlCommand("Select CPFR.EffectiveDate,CPFR.EndDate, CPFR.RuleOrder from CentralizedProductFilterRules CPFR WHERE CPFR.RuleID=@RuleID", conn))
                    {
                        cmdd.Parameters.AddWithValue("@RuleID", RuleID);

                        using (SqlDataReader reader = cmdd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                if (reader["EffectiveDate"] != DBNull.Value)
                                {
                                    // The date is turned into text and parsed back with
                                    // DateTime.Parse under the current culture. A NULL leaves the
                                    // default set above.
                                    rule.EffectiveDate = DateTime.Parse(reader["EffectiveDate"].ToString());
                                }
                                if (reader["EndDate"] != DBNull.Value)
                                {
                                    rule.EndDate = DateTime.Parse(reader["EndDate"].ToString());
                                }
                                // A NULL RuleOrder leaves the value the rule object was
                                // constructed with.
                                if (reader["RuleOrder"] != DBNull.Value)
                                {
                                    rule.RuleOrder = Convert.ToInt32(reader["RuleOrder"]);
                                }
                            }
                            
                        }
                    }
                }

                // Skips the client lookups entirely when no action row was found, so a null result
                // costs no further commands.
                if (rule != null)
                {
                    if (!rule.AllClients)
                    {
                        using (SqlCommand cmd = new SqlCommand("GetCentralizedProductFilterRuleClients", conn))
                        {
                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.Parameters.AddWithValue("@RuleID", RuleID);
                            using (SqlDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    rule.ClientIds.Add((Guid)reader["ClientID"]);
                                }
                            }
                        }
                        using (SqlCommand cmd = new SqlCommand("GetCentralizedProductFilterRuleClientGroupings", conn))
                        {
                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.Parameters.AddWithValue("@RuleID", RuleID);
                            using (SqlDataReader reader = cmd.ExecuteReader())
                            {
                                while (reader.Read())
                                {
                                    rule.ClientGroupingIds.Add((Guid)reader["ClientGroupingID"]);
                                }
                            }
                        }
                    }
                }
                return rule;
            });
        }


        /// <summary>
        /// Returns, for each brand linked to the user through UsersToBrands, the highest
        /// VersionNumber recorded in CentralizedProductFilterRuleVersions. A brand with no version
        /// rows is absent from the result. When the user has no brands, the dictionary is empty.
        /// </summary>
        public override Dictionary<int, int> GetCentralizedProductFilterRuleVersions(Guid UserID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                Dictionary<int, int> result = new Dictionary<int, int>();

                using (SqlCommand cmd = new SqlCommand(
                " SELECT CPFRV.BrandID AS BrandID, MAX(CPFRV.VersionNumber) AS MaxVersion " +
                 "FROM CentralizedProductFilterRuleVersions CPFRV " +
                 "INNER JOIN UsersToBrands UTB ON CPFRV.BrandID = UTB.BrandID" +
                 " WHERE UTB.UserID = @UserID" +
                 "  GROUP BY CPFRV.BrandID ORDER BY CPFRV.BrandID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@UserID", UserID);

                    SqlDataReader reader = cmd.ExecuteReader();

                    while (reader.Read())
                    {
                        int BrandID = 0;
                        int MaxVersion = 0;

                        // NULL columns are mapped to 0. For example, a row with BrandID 7 and a
                        // NULL MaxVersion is stored as 7 → 0.
                        if (reader["BrandID"] != DBNull.Value)
                            BrandID = Convert.ToInt32(reader["BrandID"]);

                        if (reader["MaxVersion"] != DBNull.Value)
                            MaxVersion = Convert.ToInt32(reader["MaxVersion"]);

                        // Add is used rather than the indexer. The GROUP BY yields one row per
                        // BrandID, so each key arrives only once.
                        result.Add(BrandID, MaxVersion);

                    }

                }
                return result;


            });

        }
    }
}
