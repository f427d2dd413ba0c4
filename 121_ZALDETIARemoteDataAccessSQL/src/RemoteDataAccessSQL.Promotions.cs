/*
 * Reads and writes centralized product filter rules, record locks, a per-user price-code flag, and
 * promotions with their client, discount and per-client override associations, using SQL Server
 * stored procedures and inline SQL. Each method passes its database work to
 * m_oRetry.ExecuteWithRetry as a delegate. Write methods take the (connection, transaction) form,
 * so every command in one call runs on the same transaction. Read methods take the connection-only
 * form. The promotion association savers all delete every existing row for the promotion, insert
 * the new set through a schema-only adapter, and then call UpdateUsersLastServerUpdate on the same
 * transaction.
 */
#region using

using System;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using WeltaRia.WebCommon;
using Newtonsoft.Json;
using FENMERO.ParadigmSqlRetry.SqlServer;
#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        public override int SaveCentralizedProductFilterRule(CentralizedProductFilterRule oRule,
            CentralizedProductFilterRuleForAdmin oAdminRule, int BrandID, out int RuleOrder)
        {
            // The lambda cannot assign the out parameter directly, because C# forbids using out
            // parameters inside lambdas. The value is therefore staged here and copied to
            // RuleOrder once the delegate returns.
            int RuleOrderTemp = 0;
            // The caller's ID is captured before the delegate runs, because the delegate
            // overwrites oRule.RuleID with the procedure's result.
            int OriginalRuleID = oRule.RuleID;

            int iRuleID = m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                int RuleID = -1;
                // Restoring the captured ID means each run of the delegate starts from the
                // caller's value. Without this, a second run would see the ID assigned by an
                // earlier run and treat a new rule as an update.
                oRule.RuleID = OriginalRuleID;
                // An incoming ID of -1 marks a new rule. That value decides below whether the old
                // associations must be deleted first.
                bool Created = oRule.RuleID == -1;
                using (SqlCommand cmd = new SqlCommand("AddEditCentralizedProductFilterRules", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@RuleID", oRule.RuleID);
                    cmd.Parameters.AddWithValue("@BrandID", BrandID);
                    // @RuleOrder is both sent and read back, so the procedure can replace the
                    // order the caller supplied. The value left in the parameter after execution
                    // is read into RuleOrderTemp.
                    SqlParameter oRuleOrder = cmd.Parameters.AddWithValue("@RuleOrder", oRule.RuleOrder);
                    oRuleOrder.Direction = ParameterDirection.InputOutput;
                    cmd.Parameters.AddWithValue("@TargetActionDescription", oAdminRule.TargetActionDescription);
                    cmd.Parameters.AddWithValue("@ConditionDescription", oAdminRule.ConditionDescription);
                    cmd.Parameters.AddWithValue("@ClientHierarchyID", oAdminRule.ClientHierarchyID);
                    cmd.Parameters.AddWithValue("@AllClients", oAdminRule.AllClients);
                    // Only the date part is sent, so a rule running from 10:30 on day A to 18:00
                    // on day B is stored as midnight A to midnight B.
                    cmd.Parameters.AddWithValue("@EffectiveDate", oAdminRule.EffectiveDate.Date);
                    cmd.Parameters.AddWithValue("@EndDate", oAdminRule.EndDate.Date);
                    // The enum values are converted to 16-bit integers before binding, so the
                    // parameters go to the server as smallint rather than as enum objects.
                    cmd.Parameters.AddWithValue("@TargetType", System.Convert.ToInt16(oRule.TargetType));
                    cmd.Parameters.AddWithValue("@ActionType", System.Convert.ToInt16(oRule.ActionType));

                    // Each optional object ID is bound as DBNull.Value when it is null. In
                    // SqlClient, a parameter whose value is a plain null is treated as not
                    // supplied, whereas DBNull sends SQL NULL.
                    if (oRule.ObjectIDGuid1 != null)
                    {
                        cmd.Parameters.AddWithValue("@ObjectIDGuid1", oRule.ObjectIDGuid1);
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@ObjectIDGuid1", System.DBNull.Value);
                    }
                    if (oRule.ObjectIDGuid2 != null)
                    {
                        cmd.Parameters.AddWithValue("@ObjectIDGuid2", oRule.ObjectIDGuid2);
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@ObjectIDGuid2", System.DBNull.Value);
                    }
                    if (oRule.ObjectIDInt1 != null)
                    {
                        cmd.Parameters.AddWithValue("@ObjectIDInt1", oRule.ObjectIDInt1);
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@ObjectIDInt1", System.DBNull.Value);
                    }
                    if (oRule.ObjectIDInt2 != null)
                    {
                        cmd.Parameters.AddWithValue("@ObjectIDInt2", oRule.ObjectIDInt2);
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@ObjectIDInt2", System.DBNull.Value);
                    }

                    // The direct (int) cast requires the procedure's first column to come back as
                    // an int. Any other type, or no row at all, throws instead of converting.
                    RuleID = (int)cmd.ExecuteScalar();
                    oRule.RuleID = RuleID;
                    RuleOrderTemp = System.Convert.ToInt32(oRuleOrder.Value);
                }

                // Association work happens only when the procedure returned a real ID. A result of
                // -1 skips it, and -1 is what the method then returns.
                if (oRule.RuleID != -1)
                {
                    // On an edit, every existing client and grouping link is removed, so the lists
                    // below fully replace the old ones. With AllClients set, this leaves the rule
                    // with no links at all.
                    if (!Created) // this is an update so lets delete all associations and re-add
                    {
                        using (SqlCommand cmd = new SqlCommand("DeleteAllCentralizedProductFilterRuleAssociations", conn, trans))
                        {
                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.Parameters.AddWithValue("@RuleID", oRule.RuleID);
                            cmd.ExecuteNonQuery();
                        }
                    }

                    // When AllClients is true, the rule applies to everyone and no client or
                    // grouping rows are written. On an edit, any earlier links have already been
                    // deleted above.
                    if (!oAdminRule.AllClients) // only manage client associations if all clients is shut off
                    {
                        // An empty list skips creating the command, so the rule ends up with no
                        // client links.
                        if (oRule.ClientIds.Count > 0)
                        {
                            using (SqlCommand cmd = new SqlCommand("AddCentralizedProductFilterRuleClient", conn, trans))
                            {
                                cmd.CommandType = CommandType.StoredProcedure;
                                cmd.Parameters.AddWithValue("@RuleID", oRule.RuleID);
                                // One command and one typed parameter are reused for every ID.
                                // Only the value changes per iteration, so n client IDs cost n
                                // procedure calls on the same transaction.
                                cmd.Parameters.Add("@ClientID", SqlDbType.UniqueIdentifier);
                                foreach (Guid clientId in oRule.ClientIds)
                                {
                                    cmd.Parameters["@ClientID"].Value = clientId;
                                    cmd.ExecuteNonQuery();
                                }
                            }
                        }

                        // The client-grouping links follow the same pattern as the client links: a
                        // single reused command, and one execution per grouping ID.
                        if (oRule.ClientGroupingIds.Count > 0)
                        {
                            using (SqlCommand cmd = new SqlCommand("AddCentralizedProductFilterRuleClientGrouping", conn, trans))
                            {
                                cmd.CommandType = CommandType.StoredProcedure;
                                cmd.Parameters.AddWithValue("@RuleID", oRule.RuleID);
                                cmd.Parameters.Add("@ClientGroupingID", SqlDbType.UniqueIdentifier);
                                foreach (Guid clientGroupingId in oRule.ClientGroupingIds)
                                {
                                    cmd.Parameters["@ClientGroupingID"].Value = clientGroupingId;
                                    cmd.ExecuteNonQuery();
                                }
                            }
                        }
                    }
                }

                return RuleID;
            });

            // RuleOrderTemp holds the value from the last run of the delegate, which came from the
            // procedure's @RuleOrder output.
            RuleOrder = RuleOrderTemp;
            return iRuleID;
        }

        /// <summary>
        /// Removal of the rule row, and of anything the procedure cascades to, is left entirely to
        /// DeleteCentralizedProductFilterRule. This method only supplies the ID.
        /// </summary>
        public override void DeleteCentralizedProductFilterRule(int RuleID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("DeleteCentralizedProductFilterRule", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@RuleID", RuleID);
                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Sets the order value of a single rule. Any reshuffling of other rules' orders is up to
        /// the UpdateCentralizedProductFilterRuleOrder procedure.
        /// </summary>
        public override void UpdateCentralizedProductFilterRuleOrder(int ruleID, int ruleOrder)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("UpdateCentralizedProductFilterRuleOrder", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@RuleID", ruleID);
                    cmd.Parameters.AddWithValue("@RuleOrder", ruleOrder);
                    cmd.ExecuteNonQuery();
                }
            });
        }

        /// <summary>
        /// Asks the AddLock procedure to lock a set of records for a user and returns the
        /// procedure's view of the lock. A null oLock returns null without touching the database.
        /// Succeeded in the result says whether the lock was granted. The other fields may describe
        /// the holder the procedure reports rather than the caller's input.
        /// </summary>
        public override LockResult AddLock(Lock oLock)
        {
            if (oLock == null)
                return null;

            LockResult oReturn = null;
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("AddLock", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    // Every parameter is InputOutput, so the procedure can overwrite each one. For
                    // example, it can report the existing holder's UserID and AcquiredDate when
                    // the lock is already taken. @Succeeded starts as false and @ID as -1.
                    cmd.Parameters.Add(new SqlParameter("@Succeeded", false) { Direction = ParameterDirection.InputOutput });
                    cmd.Parameters.Add(new SqlParameter("@ID", -1) { Direction = ParameterDirection.InputOutput });
                    cmd.Parameters.Add(new SqlParameter("@RecordType", (int)oLock.Type) { Direction = ParameterDirection.InputOutput });
                    // The record IDs travel as a single delimited string built by
                    // DelimitatedString. The procedure is expected to split it.
                    cmd.Parameters.Add(new SqlParameter("@RecordIDs", oLock.LockToRecords.DelimitatedString()) { Direction = ParameterDirection.InputOutput });
                    cmd.Parameters.Add(new SqlParameter("@UserID", oLock.UserID) { Direction = ParameterDirection.InputOutput });
                    // The fixed size of 50 gives the output value room up to 50 characters.
                    // Without a size, an output string is bounded by the input value's length.
                    cmd.Parameters.Add(new SqlParameter("@UserName", oLock.UserName) { Direction = ParameterDirection.InputOutput, Size = 50 });
                    cmd.Parameters.Add(new SqlParameter("@AcquiredDate", oLock.AcquiredDate) { Direction = ParameterDirection.InputOutput });
                    // @RuleListID is sent only for positive values. Otherwise the parameter is
                    // omitted and the procedure falls back to its own default.
                    if (oLock.RuleListID > 0)
                    {
                        cmd.Parameters.AddWithValue("@RuleListID", oLock.RuleListID);
                    }
                    cmd.ExecuteNonQuery();

                    // Each output value is turned into a string and parsed back into its type. If
                    // the procedure leaves any of these outputs as NULL, the string is empty and
                    // the parse throws.
                    oReturn = new LockResult()
                    {
                        AcquiredDate = DateTime.Parse(cmd.Parameters["@AcquiredDate"].Value.ToString()),
                        ID = int.Parse(cmd.Parameters["@ID"].Value.ToString()),
                        Succeeded = bool.Parse(cmd.Parameters["@Succeeded"].Value.ToString()),
                        Type = (LockTypes)int.Parse(cmd.Parameters["@RecordType"].Value.ToString()),
                        UserID = new Guid(cmd.Parameters["@UserID"].Value.ToString()),
                        UserName = cmd.Parameters["@UserName"].Value.ToString()
                    };
                }
                return oReturn;
            });
        }

        /// <summary>
        /// Deletes the lock by its ID. The result is true only when the command reports at least
        /// one affected row, so an unknown ID gives false. A null oLock also gives false, with no
        /// database call.
        /// </summary>
        public override bool RemoveLock(Lock oLock)
        {
            if (oLock == null)
                return false;

            bool bReturn = false;
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("DeleteLock", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ID", oLock.ID);
                    // ExecuteNonQuery's row count decides the result. If the procedure runs SET
                    // NOCOUNT ON, the count is -1 and this reads as false.
                    bReturn = cmd.ExecuteNonQuery() > 0;
                }
                return bReturn;
            });
        }

        /// <summary>
        /// Asks UseCustomerListPriceCodesForUser for a flag for the given user, with Manufacturer
        /// as an extra switch. Any non-zero first value counts as true.
        /// </summary>
        public override bool UseCustomerListPriceCodesForUser(Guid UserID, bool Manufacturer)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                bool bReturn = false;
                using (SqlCommand cmd = new SqlCommand("UseCustomerListPriceCodesForUser", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;

                    cmd.Parameters.Add(new SqlParameter("@UserID", UserID));
                    cmd.Parameters.Add(new SqlParameter("@Manufacturer", Manufacturer));

                    // When the procedure returns no rows, ExecuteScalar yields null,
                    // Convert.ToInt32 turns null into 0, and the answer is false.
                    bReturn = Convert.ToInt32(cmd.ExecuteScalar()) != 0;
                }
                return bReturn;
            });
        }


        #region Promotion Methods Public

        /// <summary>
        /// Builds one SELECT for either every promotion or a single promotion. With AllPromotions
        /// false, only the row whose ID equals PromotionID is read, and includeDeleted has no
        /// effect. With AllPromotions true, deleted promotions are filtered out unless
        /// includeDeleted is set.
        /// </summary>
        private PromotionList GetPromotions(bool AllPromotions, int PromotionID, bool includeDeleted)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                PromotionList oPromotions = new PromotionList();

                // The ID column is selected only for the all-promotions query. The
                // single-promotion path already knows the ID and copies PromotionID into each row
                // instead.
                string sCmd = @"SELECT ";
                if (AllPromotions)
                {
                    sCmd += "ID,";
                }

                sCmd += "Name, StartDate, StopDate, Description, LastUpdated, BackendName, SelectedOnQuoteHeader, Deleted FROM Promotions";

                // The two WHERE clauses cannot both apply. A single-ID query therefore returns the
                // promotion even when it is marked deleted.
                if (!AllPromotions)
                {
                    sCmd += " WHERE ID = @PromotionID";
                }
                else if (!includeDeleted)
                {
                    // Deleted = 0 also excludes rows whose Deleted column is NULL, even though
                    // such rows would map to a non-deleted Promotion below.
                    sCmd += " WHERE Deleted = 0";
                }

                using (SqlCommand cmd = new SqlCommand(sCmd, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    // @PromotionID is added only when the SQL text references it.
                    if (!AllPromotions)
                    {
                        cmd.Parameters.AddWithValue("@PromotionID", PromotionID);
                    }

                    SqlDataAdapter SDA = new SqlDataAdapter(cmd);
                    DataSet DS = new DataSet();
                    // The filled table is the only one in the DataSet, so Tables[0] is the
                    // Promotions table just filled. With no rows, an empty list is returned.
                    SDA.Fill(DS, "Promotions");
                    if (DS.Tables[0].Rows.Count > 0)
                    {
                        foreach (DataRow dr in DS.Tables[0].Rows)
                        {
                            Promotion oPromotion = new Promotion();
                            // Reading dr["ID"] on the single-promotion path would fail, because ID
                            // is not in that column list.
                            if (AllPromotions)
                            {
                                oPromotion.ID = Convert.ToInt32(dr["ID"]);
                            }
                            else
                            {
                                oPromotion.ID = PromotionID;
                            }
                            oPromotion.Name = dr["Name"].ToString();
                            // Description, BackendName, SelectedOnQuoteHeader and Deleted are
                            // nullable here. When NULL, they keep the Promotion's default values.
                            if (dr["Description"] != DBNull.Value)
                            {
                                oPromotion.Description = dr["Description"].ToString();
                            }
                            // LastUpdated, StartDate and StopDate are cast directly, so a NULL in
                            // any of them throws InvalidCastException.
                            oPromotion.LastUpdated = (DateTime)dr["LastUpdated"];
                            oPromotion.StartDate = (DateTime)dr["StartDate"];
                            oPromotion.StopDate = (DateTime)dr["StopDate"];
                            if (dr["BackendName"] != DBNull.Value)
                            {
                                oPromotion.BackendName = (string)dr["BackendName"];
                            }
                            if (dr["SelectedOnQuoteHeader"] != DBNull.Value)
                            {
                                oPromotion.SelectedOnQuoteHeader = Convert.ToBoolean(dr["SelectedOnQuoteHeader"]);
                            }
                            if (dr["Deleted"] != DBNull.Value)
                            {
                                oPromotion.Deleted = Convert.ToBoolean(dr["Deleted"]);
                            }
                            oPromotions.Add(oPromotion);
                        }
                    }
                }

                return oPromotions;
            });
        }

        /// <summary>
        /// Returns only promotions that are not marked deleted.
        /// </summary>
        public override PromotionList GetAllPromotions()
        {
            return GetPromotions(true, -1, false);
        }

        /// <summary>
        /// With includeDeleted true, every row in Promotions is returned.
        /// </summary>
        public PromotionList GetAllPromotions(bool includeDeleted)
        {
            return GetPromotions(true, -1, includeDeleted);
        }

        /// <summary>
        /// Looks up one promotion by ID, including a deleted one. Returns null when no row matches.
        /// If several rows share the ID, only the first is used.
        /// </summary>
        public override Promotion GetPromotion(int PromotionID)
        {
            // The true passed as includeDeleted is ignored on the single-ID path. The ID filter
            // alone decides the result.
            PromotionList oPromotions = GetPromotions(false, PromotionID, true);
            Promotion oReturn = null;
            if (oPromotions.Count > 0)
            {
                oReturn = oPromotions[0];
            }
            return oReturn;
        }


        /// <summary>
        /// Reads the clients attached to a promotion, as reported by
        /// GetLimitedClientInfoForPromotion, streaming rows with a data reader.
        /// </summary>
        public override ClientDataLimitedList GetPromotionClientList(int PromotionID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                ClientDataLimitedList oClients = new ClientDataLimitedList();

                using (SqlCommand cmd = new SqlCommand("GetLimitedClientInfoForPromotion", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;

                    cmd.Parameters.AddWithValue("@PromotionID", PromotionID);

                    using (SqlDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            ClientDataLimited oClient = new ClientDataLimited();
                            oClient.ClientID = (Guid)reader["ClientID"];

                            // A NULL IntegrationID or ClientName is replaced by the literal
                            // "None", so callers never see null in these two fields.
                            if (reader["IntegrationID"] != DBNull.Value)
                            {
                                oClient.IntegrationID = reader["IntegrationID"].ToString();
                            }
                            else { oClient.IntegrationID = "None"; }

                            if (reader["ClientName"] != DBNull.Value)
                            {
                                oClient.ClientName = reader["ClientName"].ToString();
                            }
                            else { oClient.ClientName = "None"; }

                            oClients.Add(oClient);
                        }
                    }
                }

                return oClients;
            });
        }
        /// <summary>
        /// Returns one entry per PromotionsToClients row for the promotion. The PromotionID on each
        /// entry comes from the argument rather than from the row.
        /// </summary>
        public override PromotionClientList GetPromotionClients(int PromotionID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                PromotionClientList oPromotionClients = new PromotionClientList();
                // The ClientID cast to Guid needs a non-NULL uniqueidentifier in every row, or it
                // throws.
                using (SqlCommand cmd = new SqlCommand("SELECT ClientID FROM PromotionsToClients WHERE PromotionID = @PromotionID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@PromotionID", PromotionID);

                    SqlDataAdapter SDA = new SqlDataAdapter(cmd);
                    DataSet DS = new DataSet();
                    SDA.Fill(DS, "PromotionsToClients");
                    // An unknown or empty promotion yields an empty list, not null.
                    if (DS.Tables[0].Rows.Count > 0)
                    {
                        foreach (DataRow dr in DS.Tables[0].Rows)
                        {
                            PromotionClient oPromotionClient = new PromotionClient();
                            oPromotionClient.PromotionID = PromotionID;
                            oPromotionClient.ClientID = (Guid)dr["ClientID"];
                            oPromotionClients.Add(oPromotionClient);
                        }
                    }
                }

                return oPromotionClients;
            });
        }

        /// <summary>
        /// Returns the discounts linked to a promotion, one entry per PromotionsToDiscounts row.
        /// </summary>
        public override PromotionDiscountList GetPromotionDiscounts(int PromotionID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                PromotionDiscountList oPromotionDiscounts = new PromotionDiscountList();
                using (SqlCommand cmd = new SqlCommand("SELECT DiscountID, DiscountPercentage FROM PromotionsToDiscounts WHERE PromotionID = @PromotionID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@PromotionID", PromotionID);

                    SqlDataAdapter SDA = new SqlDataAdapter(cmd);
                    DataSet DS = new DataSet();
                    SDA.Fill(DS, "PromotionsToDiscounts");
                    if (DS.Tables[0].Rows.Count > 0)
                    {
                        foreach (DataRow dr in DS.Tables[0].Rows)
                        {
                            PromotionDiscount oPromotionDiscount = new PromotionDiscount();
                            oPromotionDiscount.PromotionID = PromotionID;
                            oPromotionDiscount.DiscountID = (Guid)dr["DiscountID"];
                            // Convert.ToSingle accepts whatever numeric type the column holds,
                            // such as decimal or float, and narrows it to float. A NULL percentage
                            // throws.
                            oPromotionDiscount.DiscountPercentage = Convert.ToSingle(dr["DiscountPercentage"]);
                            oPromotionDiscounts.Add(oPromotionDiscount);
                        }
                    }
                }
                return oPromotionDiscounts;
            });
        }

        /// <summary>
        /// Returns client-specific discount percentages for a promotion, one entry per
        /// PromotionClientDiscountOverrides row. Each entry ties a ClientID and a DiscountID to a
        /// percentage.
        /// </summary>
        public override PromotionClientDiscountOverrideList GetPromotionDiscountOverrides(int PromotionID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                PromotionClientDiscountOverrideList oPromotionClientDiscountOverrideList = new PromotionClientDiscountOverrideList();
                using (SqlCommand cmd = new SqlCommand("SELECT ClientID, DiscountID, DiscountPercentage FROM PromotionClientDiscountOverrides WHERE PromotionID = @PromotionID", conn))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@PromotionID", PromotionID);

                    SqlDataAdapter SDA = new SqlDataAdapter(cmd);
                    DataSet DS = new DataSet();
                    SDA.Fill(DS, "PromotionClientDiscountOverrides");
                    if (DS.Tables[0].Rows.Count > 0)
                    {
                        foreach (DataRow dr in DS.Tables[0].Rows)
                        {
                            PromotionClientDiscountOverride oPromotionClientDiscountOverride = new PromotionClientDiscountOverride();
                            oPromotionClientDiscountOverride.PromotionID = PromotionID;
                            oPromotionClientDiscountOverride.ClientID = (Guid)dr["ClientID"];
                            oPromotionClientDiscountOverride.DiscountID = (Guid)dr["DiscountID"];
                            oPromotionClientDiscountOverride.DiscountPercentage = Convert.ToSingle(dr["DiscountPercentage"]);
                            oPromotionClientDiscountOverrideList.Add(oPromotionClientDiscountOverride);
                        }
                    }
                }
                return oPromotionClientDiscountOverrideList;
            });
        }

        /// <summary>
        /// Saves a promotion through the SavePromotion procedure and returns true once the
        /// procedure reports a positive ID. A result of 0 or less returns false, and the later
        /// steps are not run. On success, the new or existing ID is written back into promotion.ID.
        /// </summary>
        public override bool SavePromotion(Promotion promotion, int copyPromotionID)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                int intPromotionID = -1;
                using (SqlCommand cmd = new SqlCommand("SavePromotion", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;
                    // Unlike the filter-rule save, these parameters are bound directly, even when
                    // a value is null. A null Description or BackendName is therefore treated by
                    // SqlClient as not supplied rather than as SQL NULL.
                    cmd.Parameters.Add(new SqlParameter("@ID", promotion.ID));
                    cmd.Parameters.Add(new SqlParameter("@Name", promotion.Name));
                    cmd.Parameters.Add(new SqlParameter("@StartDate", promotion.StartDate));
                    cmd.Parameters.Add(new SqlParameter("@StopDate", promotion.StopDate));
                    cmd.Parameters.Add(new SqlParameter("@Description", promotion.Description));
                    cmd.Parameters.Add(new SqlParameter("@LastUpdated", promotion.LastUpdated));
                    // copyPromotionID is passed straight through. Any copying of another
                    // promotion's data is decided by the procedure.
                    cmd.Parameters.Add(new SqlParameter("@CopyPromotionID", copyPromotionID));
                    cmd.Parameters.Add(new SqlParameter("@BackendName", promotion.BackendName));
                    cmd.Parameters.Add(new SqlParameter("@SelectedOnQuoteHeader", promotion.SelectedOnQuoteHeader));

                    // Convert.ToInt32 turns a null scalar into 0, which the next check treats as a
                    // failed save.
                    intPromotionID = Convert.ToInt32(cmd.ExecuteScalar());
                }

                if (intPromotionID <= 0)
                {
                    // there was an error saving the promotion
                    return false;
                }
                else
                {
                    //update the promotion id for the passed back promotion
                    promotion.ID = intPromotionID;
                }

                // update the user's last update time
                UpdateUsersLastServerUpdate(conn, false, trans);

                // The null-conditional makes a missing AppConfig count as sync disabled, because
                // null == true is false. Only an explicit true sends the update.
                if (AppConfig?.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP == true)
                {
                    var jsonSettings = new JsonSerializerSettings
                    {
                        Formatting = Formatting.Indented
                    };

                    // The JSON carries nine promotion fields. The ID is the one just returned by
                    // the procedure. Deleted comes from the object passed in, since it is not
                    // among the procedure's parameters.
                    var promotionJson = JsonConvert.SerializeObject(new
                    {
                        promotion.ID,
                        promotion.Name,
                        promotion.StartDate,
                        promotion.StopDate,
                        promotion.Description,
                        promotion.LastUpdated,
                        promotion.BackendName,
                        promotion.SelectedOnQuoteHeader,
                        promotion.Deleted
                    }, jsonSettings);

                    // The message is keyed by the promotion ID. It is sent inside the same
                    // delegate, after the database work, using a POST to the
                    // "fenmero/v1/promotion" path.
                    SendUpdateMessage(SeparationMode.ApiMessageKeyType.PromotionID, promotion.ID.ToString(), "fenmero/v1/promotion", promotionJson, "POST");
                }

                // Returns true even when sync is disabled. The result reflects only the database
                // save.
                return true;
            });
        }

        /// <summary>
        /// Replaces the promotion's client links. Existing rows are deleted, then one row per list
        /// entry is inserted, all on one transaction. An empty list simply leaves the promotion
        /// with no clients. The result is always true unless an exception is raised.
        /// </summary>
        public override bool SavePromotionClients(int PromotionID, PromotionClientList PromotionClients)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // remove any Clear associations
                using (SqlCommand cmd = new SqlCommand("DELETE FROM PromotionsToClients WHERE PromotionID = @PromotionID", conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@PromotionID", PromotionID);

                    cmd.ExecuteNonQuery();
                }

                // The WHERE 1 = 0 filter returns no rows but still loads the table's column
                // schema. That gives an empty DataTable with the correct columns to add new rows
                // to.
                using (SqlCommand cmd = new SqlCommand("SELECT * FROM PromotionsToClients where 1 = 0", conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;

                    SqlDataAdapter SDA = new SqlDataAdapter(cmd);
                    // The command builder derives the INSERT statement from the SELECT. It must
                    // exist before SDA.Update runs, or the adapter has no insert command.
                    SqlCommandBuilder SCB = new SqlCommandBuilder(SDA);
                    // AddWithKey also loads primary-key and constraint information into the
                    // DataTable. This keeps the table's constraints matching the database.
                    SDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                    DataSet DS = new DataSet();
                    SDA.Fill(DS, "PromotionsToClients");
                    DataTable DT = DS.Tables[0];
                    foreach (PromotionClient oPromotionClient in PromotionClients)
                    {
                        // Rows created with NewRow and added to the table are in the Added state.
                        // Update therefore issues one INSERT per row.
                        DataRow dr = DT.NewRow();
                        dr["PromotionID"] = PromotionID;
                        dr["ClientID"] = oPromotionClient.ClientID;
                        DT.Rows.Add(dr);
                    }

                    // The rows are sent on the adapter's select command's connection and
                    // transaction. Because that is the same trans, the delete and inserts commit
                    // or roll back together.
                    SDA.Update(DS, "PromotionsToClients");
                }

                // update the user's last update time
                UpdateUsersLastServerUpdate(conn, false, trans);

                // The user's last-update time is touched only after the insert succeeds. Any
                // exception before this point skips it.
                return true;
            });
        }

        /// <summary>
        /// Replaces the promotion's discount rows, using the same delete-then-insert steps as
        /// SavePromotionClients. Each list entry adds a DiscountID and a DiscountPercentage row.
        /// </summary>
        public override bool SavePromotionDiscounts(int PromotionID, PromotionDiscountList PromotionDiscounts)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // remove any Clear associations
                using (SqlCommand cmd = new SqlCommand())
                {
                    // A single command object serves both the DELETE and the schema SELECT. It is
                    // bound to the connection and transaction once, before either statement runs.
                    cmd.Connection = conn;
                    cmd.Transaction = trans;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandText = "DELETE FROM PromotionsToDiscounts WHERE PromotionID = @PromotionID";
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@PromotionID", PromotionID);
                    cmd.ExecuteNonQuery();

                    // The @PromotionID parameter from the DELETE stays attached. The SELECT text
                    // does not reference it, and the schema query runs the same either way.
                    cmd.CommandText = "SELECT * FROM PromotionsToDiscounts where 1 = 0";
                    cmd.CommandType = CommandType.Text;

                    SqlDataAdapter SDA = new SqlDataAdapter(cmd);
                    SqlCommandBuilder SCB = new SqlCommandBuilder(SDA);
                    SDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                    DataSet DS = new DataSet();
                    SDA.Fill(DS, "PromotionsToDiscounts");
                    DataTable DT = DS.Tables[0];
                    foreach (PromotionDiscount oPromotionDiscount in PromotionDiscounts)
                    {
                        DataRow dr = DT.NewRow();
                        dr["PromotionID"] = PromotionID;
                        dr["DiscountID"] = oPromotionDiscount.DiscountID;
                        dr["DiscountPercentage"] = oPromotionDiscount.DiscountPercentage;
                        DT.Rows.Add(dr);
                    }

                    // One INSERT per discount entry. An empty list leaves only the DELETE's
                    // effect.
                    SDA.Update(DS, "PromotionsToDiscounts");
                }

                // update the user's last update time
                UpdateUsersLastServerUpdate(conn, false, trans);

                return true;
            });
        }

        /// <summary>
        /// Replaces the promotion's per-client discount overrides with the given list, deleting all
        /// existing rows for the promotion first. The command created for the DELETE is reused for
        /// the schema SELECT, keeping the same transaction.
        /// </summary>
        public override bool SavePromotionOverrideDiscounts(int PromotionID, PromotionClientDiscountOverrideList PromotionClientDiscountOverrides)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // remove any Clear associations
                using (SqlCommand cmd = new SqlCommand("DELETE FROM PromotionClientDiscountOverrides WHERE PromotionID = @PromotionID", conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@PromotionID", PromotionID);

                    cmd.ExecuteNonQuery();

                    // The command type stays Text from the DELETE, so only the text needs changing
                    // to load the empty schema.
                    cmd.CommandText = "SELECT * FROM PromotionClientDiscountOverrides where 1 = 0";
                    SqlDataAdapter SDA = new SqlDataAdapter(cmd);
                    SqlCommandBuilder SCB = new SqlCommandBuilder(SDA);
                    SDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                    DataSet DS = new DataSet();
                    SDA.Fill(DS, "PromotionClientDiscountOverrides");
                    DataTable DT = DS.Tables[0];
                    foreach (PromotionClientDiscountOverride oPromotionClientDiscountOverride in PromotionClientDiscountOverrides)
                    {
                        DataRow dr = DT.NewRow();
                        dr["PromotionID"] = PromotionID;
                        dr["DiscountID"] = oPromotionClientDiscountOverride.DiscountID;
                        dr["DiscountPercentage"] = oPromotionClientDiscountOverride.DiscountPercentage;
                        // Each override row needs all three keys: client, discount and promotion.
                        // Otherwise the insert fails on any non-null column left unset.
                        dr["ClientID"] = oPromotionClientDiscountOverride.ClientID;
                        DT.Rows.Add(dr);
                    }

                    SDA.Update(DS, "PromotionClientDiscountOverrides");
                }

                // update the user's last update time
                UpdateUsersLastServerUpdate(conn, false, trans);

                return true;
            });
        }

        #endregion
    }
}
