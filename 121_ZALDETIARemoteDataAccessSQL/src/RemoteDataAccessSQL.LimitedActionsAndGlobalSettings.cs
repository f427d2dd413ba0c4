/*
 * Moves promotion, territory, status, limited-action and global-setting data between the object
 * model and SQL Server through ADO.NET commands, stored procedures and inline SQL. Promotion
 * loading reads joined rows in which each translation adds a row, so a promotion already seen only
 * contributes its translation; saving deletes a line item's promotions and then writes them again
 * with their translations. The public methods run inside m_oRetry.ExecuteWithRetry and build their
 * results inside the delegate. The private helpers take a caller-supplied connection, and where
 * given, a transaction, so their writes commit or roll back with the caller's work.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;

using clsLineItem = ZALDETIA.CommonLibrary.Quotation.clsLineItem;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// This class is responsible for sql server operations
    /// on all transactional data
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region private functions


        #region Line item Customer Promotion Analytics

        /// <summary>
        /// Loads the applied customer promotions of every line item under one quote in a single
        /// query and attaches each one to its line item found in childLineMapping. Line items
        /// missing from that mapping are skipped, so their promotions are read but dropped.
        /// </summary>
        private void LoadQuoteLineItemAppliedCustomerPromotions(SqlConnection conn, Guid QuoteID,
            Dictionary<Guid, LineItemMetaData> childLineMapping)
        {
            //Create variables
            var lstLIAppliedCP = new List<Tuple<Guid, AppliedCustomerPromotion>>();

            using (SqlCommand comm = conn.CreateCommand())
            {
                // The LEFT JOIN yields one row per translation. A promotion with three
                // translations arrives as three rows with the same LineItemID and PromotionID, and
                // a promotion with none arrives as one row whose LCID and TranslatedDescription
                // are null.
                comm.CommandText = @"SELECT LICP.PromotionID,LICP.Description,LICP.StartDate,LICP.EndDate,LICP.Savings,LICP.IsTieredPromotion,LICP.ExtraDataString,LICP.ExtraDataDouble,LICP.TieredDiscountType,LICP.TieredDiscountValue,LICPT.LCID,LICPT.Description AS TranslatedDescription,LI.LineItemID FROM LineItemCustomerPromotions LICP LEFT JOIN LineItemCustomerPromotionsTranslations LICPT ON LICP.LineItemIDInt = LICPT.LineItemIDInt AND LICP.PromotionID = LICPT.PromotionID INNER JOIN LineItems LI ON LI.LineItemIDInt = LICP.LineItemIDInt INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID WHERE LIM.QuoteID = @QuoteID";
                comm.CommandTimeout = CommandTimeOut;
                comm.Parameters.AddWithValue("@QuoteID", QuoteID);
                using (SqlDataReader oReader = comm.ExecuteReader())
                {
                    while (oReader.Read())
                    {
                        Guid liID = (Guid)oReader["LineItemID"];
                        int PromotionID = Convert.ToInt32(oReader["PromotionID"]);
                        // Linear search over everything read so far. The first row of a line item
                        // and promotion pair builds the object, and later rows for that pair reuse
                        // it so that only their translations are added.
                        var current = lstLIAppliedCP.Find(x => x.Item1 == liID && x.Item2.PromotionID == PromotionID);
                        AppliedCustomerPromotion lip;
                        if (current == null)
                        {
                            lip = ReadLineItemCustomerPromotion(oReader, PromotionID);
                            lstLIAppliedCP.Add(new Tuple<Guid, AppliedCustomerPromotion>(liID, lip));
                        }
                        else
                            lip = current.Item2;

                        // Runs for the first row too, so the translation carried on the row that
                        // created the promotion is not lost.
                        ReadLineItemCustomerPromotionTranslation(oReader, lip);
                    }
                }
            }

            // Attaching is done after the reader is closed and appends to each line item's
            // existing AppliedCustomerPromotions rather than replacing it.
            foreach (var item in lstLIAppliedCP)
            {
                LineItemMetaData lineItemMD;
                if (childLineMapping.TryGetValue(item.Item1, out lineItemMD))
                    lineItemMD.LineItemObject.AppliedCustomerPromotions.Add(item.Item2);
            }
        }

        /// <summary>
        /// Loads one line item's promotions through a stored procedure and replaces
        /// oLI.AppliedCustomerPromotions with the result. When lineItemIDInt is null nothing is
        /// queried and the line item's current list is left as it is.
        /// </summary>
        private void LoadLineItemAppliedCustomerPromotions(clsLineItem oLI, SqlConnection conn, long? lineItemIDInt)
        {
            if (lineItemIDInt != null)
            {
                var lstLineItemCustomerDiscounts = new AppliedCustomerPromotionList();
                var oComm = new SqlCommand("LoadLineItemAppliedCustomerPromotions", conn) { CommandType = CommandType.StoredProcedure };
                oComm.Parameters.AddWithValue("@LineItemIDInt", lineItemIDInt);
                using (SqlDataReader oReader = oComm.ExecuteReader())
                {
                    while (oReader.Read())
                    {
                        var PromotionID = Convert.ToInt32(oReader["PromotionID"]);
                        AppliedCustomerPromotion appliedPromotion = null;

                        // Same merging rule as the quote-wide loader: the first row for a
                        // PromotionID builds the object, and repeated rows for that PromotionID
                        // only contribute translations.
                        if (lstLineItemCustomerDiscounts.Find(li => li.PromotionID == PromotionID) == null)
                        {
                            appliedPromotion = ReadLineItemCustomerPromotion(oReader, PromotionID);
                            lstLineItemCustomerDiscounts.Add(appliedPromotion);
                        }
                        else
                            appliedPromotion = lstLineItemCustomerDiscounts.Find(li => li.PromotionID == PromotionID);

                        ReadLineItemCustomerPromotionTranslation(oReader, appliedPromotion);
                    }
                }

                // Assigned even when the reader returned no rows, so an existing line item with no
                // stored promotions ends up with an empty list.
                oLI.AppliedCustomerPromotions = lstLineItemCustomerDiscounts;
            }
        }

        /// <summary>
        /// Adds one translated description from the current row, keyed by LCID. Rows where either
        /// column is null are ignored, which covers promotions that have no translation at all. A
        /// repeated LCID overwrites the earlier text, so the last row read wins.
        /// </summary>
        private void ReadLineItemCustomerPromotionTranslation(SqlDataReader oReader, AppliedCustomerPromotion oItem)
        {
            if (oReader["LCID"] != DBNull.Value && oReader["TranslatedDescription"] != DBNull.Value)
            {
                var LCID = Convert.ToInt32(oReader["LCID"]);
                var TranslatedDescription = oReader["TranslatedDescription"].ToString();

                if (!oItem.TranslatedDescriptions.ContainsKey(LCID))
                    oItem.TranslatedDescriptions.Add(LCID, TranslatedDescription);
                else
                    oItem.TranslatedDescriptions[LCID] = TranslatedDescription;
            }
        }

        /// <summary>
        /// Builds a promotion from the current row's columns. Description, dates and savings are
        /// converted without a null check, while the tiered and extra-data columns are optional and
        /// keep the object's defaults when null. TranslatedDescriptions starts empty so the
        /// translation reader can add to it.
        /// </summary>
        private AppliedCustomerPromotion ReadLineItemCustomerPromotion(SqlDataReader oReader, int iPromotionID)
        {
            var oItem = new AppliedCustomerPromotion();
            oItem.TranslatedDescriptions = new Dictionary<int, string>();
            oItem.PromotionID = iPromotionID;
            oItem.DefaultDescription = oReader["Description"].ToString();
            oItem.StartDate = Convert.ToDateTime(oReader["StartDate"]);
            oItem.EndDate = Convert.ToDateTime(oReader["EndDate"]);
            oItem.Savings = Convert.ToDouble(oReader["Savings"]);

            if (oReader["IsTieredPromotion"] != DBNull.Value)
            {
                oItem.IsTieredPromotion = Convert.ToBoolean(oReader["IsTieredPromotion"]);
            }

            if (oReader["ExtraDataString"] != DBNull.Value)
            {
                oItem.ExtraDataString = oReader["ExtraDataString"].ToString();
            }

            if (oReader["ExtraDataDouble"] != DBNull.Value)
            {
                oItem.ExtraDataDouble = Convert.ToDouble(oReader["ExtraDataDouble"]);
            }

            if (oReader["TieredDiscountType"] != DBNull.Value)
            {
                // Direct unboxing cast: the column value is cast straight to the enum, so it must
                // come back from the database as an int-compatible value.
                oItem.TieredDiscountType = (CustomerPriceItem.TieredDiscountTypes)oReader["TieredDiscountType"];
            }

            if (oReader["TieredDiscountValue"] != DBNull.Value)
            {
                oItem.TieredDiscountValue = Convert.ToDouble(oReader["TieredDiscountValue"]);
            }

            return oItem;
        }

        /// <summary>
        /// Rewrites a line item's promotions inside the caller's transaction by deleting every
        /// stored row for lineItemIDInt and then inserting the current list. An empty list
        /// therefore leaves the line item with no promotions, and a null lineItemIDInt skips both
        /// the delete and the inserts.
        /// </summary>
        private void SaveLineItemAppliedCustomerPromotions(clsLineItem lineitem, SqlConnection conn, long? lineItemIDInt, bool newLineItem, DateTime quoteLastModified, SqlTransaction trans)
        {
            if (lineItemIDInt != null)
            {
                SqlCommand oComm = null;

                oComm = new SqlCommand("DeleteLineItemAppliedCustomerPromotions", conn, trans);
                oComm.CommandType = CommandType.StoredProcedure;
                oComm.Parameters.AddWithValue("@LineItemIDInt", lineItemIDInt);
                // The delete runs before the count check, so clearing the in-memory list also
                // clears the stored rows.
                oComm.ExecuteNonQuery();

                if (lineitem.AppliedCustomerPromotions.Count > 0)
                {
                    // One command per table is prepared with typed parameters, and only their
                    // values change on each pass of the loop below.
                    oComm = new SqlCommand("SaveLineItemAppliedCustomerPromotion", conn, trans);
                    oComm.CommandType = CommandType.StoredProcedure;
                    oComm.Parameters.AddWithValue("@LineItemIDInt", lineItemIDInt);
                    oComm.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);

                    oComm.Parameters.Add("@PromotionID", SqlDbType.Int);
                    oComm.Parameters.Add("@Description", SqlDbType.NVarChar);
                    oComm.Parameters.Add("@StartDate", SqlDbType.SmallDateTime);
                    oComm.Parameters.Add("@EndDate", SqlDbType.SmallDateTime);
                    oComm.Parameters.Add("@Savings", SqlDbType.Money);
                    oComm.Parameters.Add("@IsTieredPromotion", SqlDbType.Bit);
                    oComm.Parameters.Add("@ExtraDataString", SqlDbType.NVarChar);
                    oComm.Parameters.Add("@ExtraDataDouble", SqlDbType.Float);
                    oComm.Parameters.Add("@TieredDiscountType", SqlDbType.Int);
                    oComm.Parameters.Add("@TieredDiscountValue", SqlDbType.Float);

                    var oTransComm = new SqlCommand("SaveLineItemAppliedCustomerPromotionTranslation", conn, trans);
                    oTransComm.CommandType = CommandType.StoredProcedure;
                    oTransComm.Parameters.AddWithValue("@LineItemIDInt", lineItemIDInt);
                    oTransComm.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified);

                    oTransComm.Parameters.Add("@PromotionID", SqlDbType.Int);
                    oTransComm.Parameters.Add("@LCID", SqlDbType.Int);
                    oTransComm.Parameters.Add("@TranslatedDescription", SqlDbType.NVarChar);

                    // The stored PromotionID is the promotion's zero-based position in the list,
                    // not item.PromotionID. With three promotions the rows get 0, 1 and 2, and
                    // each promotion's translations are written with the same number so that they
                    // link back to it.
                    var PromotionID = 0;
                    foreach (var item in lineitem.AppliedCustomerPromotions)
                    {
                        oComm.Parameters["@PromotionID"].Value = PromotionID;
                        oComm.Parameters["@Description"].Value = item.DefaultDescription;
                        // Values past the extension's largest smalldatetime are clamped to it
                        // before being bound, because the parameter is SqlDbType.SmallDateTime.
                        // EndDate uses the same rule on the next line.
                        oComm.Parameters["@StartDate"].Value = item.StartDate > item.StartDate.MaxValueForSmallDateTime() ? item.StartDate.MaxValueForSmallDateTime() : item.StartDate;
                        oComm.Parameters["@EndDate"].Value = item.EndDate > item.EndDate.MaxValueForSmallDateTime() ? item.EndDate.MaxValueForSmallDateTime() : item.EndDate;
                        oComm.Parameters["@Savings"].Value = item.Savings;
                        oComm.Parameters["@IsTieredPromotion"].Value = item.IsTieredPromotion;
                        oComm.Parameters["@ExtraDataString"].Value = item.ExtraDataString;
                        oComm.Parameters["@ExtraDataDouble"].Value = item.ExtraDataDouble;
                        oComm.Parameters["@TieredDiscountType"].Value = (int)item.TieredDiscountType;
                        oComm.Parameters["@TieredDiscountValue"].Value = item.TieredDiscountValue;
                        oComm.ExecuteNonQuery();

                        // A null or empty translation dictionary writes no translation rows, but
                        // the promotion row itself has already been saved.
                        if (item.TranslatedDescriptions != null && item.TranslatedDescriptions.Count > 0)
                        {
                            foreach (var LCID in item.TranslatedDescriptions.Keys)
                            {
                                var TranslatedDescription = item.TranslatedDescriptions[LCID];

                                oTransComm.Parameters["@PromotionID"].Value = PromotionID;
                                oTransComm.Parameters["@LCID"].Value = LCID;
                                oTransComm.Parameters["@TranslatedDescription"].Value = TranslatedDescription;
                                oTransComm.ExecuteNonQuery();
                            }
                        }

                        // Incremented after the translations so that the promotion row and its
                        // translation rows share one number.
                        PromotionID++;
                    }
                }
            }
        }

        #endregion


        #region R5.10 - Roll up Role
        /// <summary>
        /// Gets the Sales Territory list for the user.
        /// </summary>
        public override SalesTerritoryList GetSalesTerritoriesForUser(Guid userID, bool isManufacturer)
        {

            // The list is created inside the retried delegate, so a retry starts from an empty
            // list and does not append to rows read by a failed attempt.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var SalesTerritories = new SalesTerritoryList();

                using (var oComm = new SqlCommand("GetSalesTerritoriesForUser", conn))
                {
                    oComm.CommandTimeout = CommandTimeOut;
                    oComm.CommandType = CommandType.StoredProcedure;

                    oComm.Parameters.AddWithValue("@UserID", userID);
                    oComm.Parameters.AddWithValue("@IsManufacturer", isManufacturer);

                    using (SqlDataReader oReader = oComm.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            SalesTerritory territory = new SalesTerritory();
                            // Columns are read by position: 0 is the integer ID and 1 is the name.
                            // A null name leaves the territory's Name at its default.
                            territory.ID = oReader.GetInt32(0);
                            if (!oReader.IsDBNull(1))
                            {
                                territory.Name = oReader.GetString(1);
                            }
                            SalesTerritories.Add(territory);
                        }
                    }
                }
                return SalesTerritories;
            });
        }
        #endregion

        #region Sent to Manufacturing

        /// <summary>
        /// Runs a stored procedure keyed only by the line item's ID on the caller's connection and
        /// transaction, so the status change commits or rolls back with the rest of the caller's
        /// save.
        /// </summary>
        private void UpdateLIManufacturingStatus(clsLineItem oLI, SqlConnection pplusConn, SqlTransaction trans)
        {
            using (var oComm = new SqlCommand("UpdateLIManufacturingStatus", pplusConn, trans))
            {
                oComm.CommandTimeout = CommandTimeOut;
                oComm.CommandType = CommandType.StoredProcedure;

                oComm.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);

                oComm.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Writes both status fields of the line item whose LineItemID matches, inside the caller's
        /// transaction. When no row matches, nothing changes and no error is raised.
        /// </summary>
        private void UpdateCalnoVioLineItemStatuses(clsLineItem oLI, SqlConnection connection, SqlTransaction trans)
        {
            using (var oComm = new SqlCommand(
                                @"UPDATE LineItems
                               SET ManufacturingStatus = @ManufacturingStats,
                               ProductionStatus = @ProductionStatus
                               WHERE LineItemID = @LineItemID", connection, trans))
            {
                oComm.CommandTimeout = CommandTimeOut;
                oComm.CommandType = CommandType.Text;

                oComm.Parameters.AddWithValue("@LineItemID", oLI.LineItemID);
                // The SQL text uses @ManufacturingStats, so the parameter name here has to match
                // that spelling exactly.
                oComm.Parameters.AddWithValue("@ManufacturingStats", oLI.ManufacturingStatus);
                oComm.Parameters.AddWithValue("@ProductionStatus", oLI.productionStatus);
                oComm.ExecuteNonQuery();
            }
        }
        #endregion

        #region Feature 20046 Limited Actions Support

        public override LimitedActionsList GetAllLimitedActionInformation(string sAssociatedSecurity)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // Built inside the retried delegate, so each attempt starts a fresh list.
                var LAs = new LimitedActionsList(0);

                using (var oComm = new SqlCommand("GetAllLimitedActionInformation ", conn))
                {
                    oComm.CommandType = CommandType.StoredProcedure;
                    oComm.Parameters.AddWithValue("@SecuritySetting", sAssociatedSecurity);

                    using (SqlDataReader oReader = oComm.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            LimitedActions la = new LimitedActions();
                            // Each column is read with a direct cast, so a null value in any of
                            // them throws and the read fails instead of the row being skipped.
                            la.GroupName = (string)oReader["GroupName"];
                            la.AssociatedSecurity = (string)oReader["AssociatedSecurity"];
                            la.StatusName = (string)oReader["StatusName"];
                            la.StatusLevel = (int)oReader["StatusLevel"];
                            la.AcceptedActions = (LimitedActionsAcceptedActions)oReader["AcceptedActions"];

                            LAs.Add(la);
                        }
                    }
                }
                return LAs;
            });
        }

        /// <summary>
        /// Saves every limited-action entry in one transaction, running the stored procedure once
        /// for each entry, and then records the users' last server update in the same transaction.
        /// An empty list saves no rows but still runs that update.
        /// </summary>
        public override void SaveAllLimitedActionInformation(LimitedActionsList lal)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {

                // Update Limited Action Status
                foreach (LimitedActions la in lal)
                {
                    // A new command is created and disposed for each entry, so no parameter values
                    // carry over from one entry to the next.
                    using (var comm = CreateCommand(conn, "SaveAllLimitedActionInformation", CommandType.StoredProcedure, trans))
                    {
                        comm.Parameters.AddWithValue("@GroupName", la.GroupName);
                        comm.Parameters.AddWithValue("@AssociatedSecurity", la.AssociatedSecurity);
                        comm.Parameters.AddWithValue("@StatusName", la.StatusName);
                        comm.Parameters.AddWithValue("@StatusLevel", la.StatusLevel);
                        comm.Parameters.AddWithValue("@AcceptedActions", la.AcceptedActions);

                        comm.ExecuteNonQuery();
                    }
                }

                // Placed after the loop so that it runs only once all entries have been saved
                // without an exception, and it commits or rolls back together with them.
                UpdateUsersLastServerUpdate(conn, false, trans);
            });
        }

        #endregion Feature 20046 Limited Actions Support

        #region R6

        #region Global Settings

        public override GlobalSettings GetGlobalSettings()
        {
            // Reads every row of the GlobalSettings table into a GlobalSettings collection keyed
            // by setting name.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                GlobalSettings oItems = new GlobalSettings();

                using (var oComm = new SqlCommand("SELECT * FROM GlobalSettings", conn))
                {
                    using (var oReader = oComm.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            // Rows with a null name or a null value are skipped, so such a setting
                            // is absent from the result rather than present with an empty value.
                            if (oReader["SettingName"] != DBNull.Value && oReader["SettingValue"] != DBNull.Value)
                            {
                                var sSettingName = oReader["SettingName"].ToString();
                                var sSettingValue = oReader["SettingValue"].ToString();

                                oItems.Add(sSettingName, new GlobalSetting(sSettingName, sSettingValue));
                            }
                        }
                    }
                }

                return oItems;
            });
        }

        #endregion

        /// <summary>
        /// Calls the stored procedure inside the caller's transaction, so the deletion is undone if
        /// the caller rolls back.
        /// </summary>
        private void DeleteClientCompanies(Guid ClientID, SqlConnection conn, SqlTransaction trans)
        {
            var oComm = new SqlCommand("dbo.DeleteClientCompanies", conn, trans) { CommandType = CommandType.StoredProcedure };
            // The ID is sent as its string form rather than as a Guid parameter.
            oComm.Parameters.AddWithValue("@ClientID", ClientID.ToString());
            oComm.ExecuteNonQuery();
        }

        #endregion Phase 3 - BI Companies


        #endregion // private functions
    }
}
