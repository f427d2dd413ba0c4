/*
 * Saves line items to SQL Server and reads brand, PK version and DLL-list data. SaveLineItem
 * matches each line against existing-line data (the shape GetExistingLineItems produces) to choose
 * between insert and update. It first adjusts cancel and manufacturing status, then writes the
 * LineItems row, saves the dependent tables, and recurses into child lines. The save-side helpers
 * all share the caller's connection and transaction. Most public methods run their query inside
 * m_oRetry.ExecuteWithRetry, which hands the lambda a connection and, in some overloads, a
 * transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Quotation;
using System.Linq;
using System.Collections.Concurrent;
using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using System.Data.Common;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL
    {
        #region Private methods

        /// <summary>
        /// This method searches the collection of existing line items for the passed in line, and calls insert or 
        /// update data methods depending on whether the line item row already exists
        /// </summary>
        /// <param name="lineItemMasterID">The LineItemMasterID of the parent</param>
        /// <param name="lineItem">The line item to save</param>
        /// <param name="conn">DB connection</param>
        /// <param name="quoteLastModified">The quote's value for LastModified</param>
        /// <param name="serverTime">The database server's time</param>
        /// <param name="existingLines">Data for existing lines that may or may not already be in the database</param>
        /// <param name="trans">Currently executing DB transaction</param>
        private void SaveLineItem(
            Guid lineItemMasterID
            , clsLineItem lineItem
            , SqlConnection conn
            , DateTime quoteLastModified
            , DateTime serverTime
            , List<LineItemExistingData> existingLines
            , SqlTransaction trans)
        {
            // A null line is skipped without error, so a null entry in a parent's LineItems list
            // ends that branch of the recursion quietly.
            if (lineItem == null)
                return;

            // existingLines may be null, in which case every line is treated as unknown.
            // SingleOrDefault throws if two entries share a LineItemID, so the list must hold
            // unique IDs.
            LineItemExistingData existingLine = null;
            if (existingLines != null)
                existingLine = existingLines.SingleOrDefault(x => x.LineItemID == lineItem.LineItemID);

            // A fresh LineItemExistingData stands in for an unmatched line, so every later step
            // can read existingLine without null checks. LineExists is only set true in
            // GetExistingLineItems.
            if (existingLine == null)
                existingLine = new LineItemExistingData(lineItem.LineItemID);

            //cancel checking starts
            if (lineItem.Canceled == CanceledStatus.True)
            {
                // Inventory and status are updated only when a stored line moves from not canceled
                // to canceled. A line already canceled in the database is not processed again.
                if (existingLine.LineExists == true && existingLine.Canceled == CanceledStatus.False)
                    UpdateInventoryAndStatusForCanceledLine(lineItem, conn, trans);
                // A line that is new and already canceled just gets its manufacturing status set
                // to Canceled before its row is first written below.
                if (!existingLine.LineExists)
                    lineItem.ManufacturingStatus = (int)CommonLibrary.Scheduling.ScheduledStatus.Canceled;
            }
            // This should never happen but if it ends up being an occassional problem then this will mask it from the user.
            else if (existingLine.ManufacturingStatus == CommonLibrary.Scheduling.ScheduledStatus.Canceled)
                UpdateLIManufacturingStatus(lineItem, conn, trans);
            // #7605 - Cascade Master Point Quantity Changes To Components
            else if (AppConfig != null && AppConfig.SeparationMode == CommonLibrary.SeparationMode.SeparationMode.Separated)
                UpdateCalnoVioLineItemStatuses(lineItem, conn, trans);

            //SQL Retry: Also, this method needs to use the same connection that was used in base.CreateCommand so that transactions still work
            using (var cmd = CreateCommand(conn, null, CommandType.Text, trans))
            {
                // The command is created with no text. The LineItemID parameter is kept in a
                // variable because it is handed separately to SetUpdateCommandFromParameters,
                // while the other parameters only sit in the collection.
                SqlParameter lineItemIDParam = cmd.Parameters.AddWithValue("@LineItemID", lineItem.LineItemID);
                cmd.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterID);
                cmd.Parameters.AddWithValue("@LastModified", serverTime);
                // FillLineItemParameters also receives existingLine, so the values it adds may
                // depend on what is already stored for this line.
                FillLineItemParameters(cmd, lineItem, quoteLastModified, existingLine);
                // The insert-or-update choice rests only on LineExists. The SQL text is generated
                // from the parameter collection, so every parameter must be added before this
                // point.
                if (existingLine.LineExists)
                    SetUpdateCommandFromParameters("LineItems", cmd, lineItemIDParam);
                else
                    SetInsertCommandFromParameters("LineItems", cmd);
                // The LineItems row is written before any dependent table. Later steps such as
                // GetLineItemIDInt and the child parent-ID update look the line up by its ID.
                cmd.ExecuteNonQuery();
            }

            // The hash entry helper is given the new hash values and the ones stored for the line,
            // plus the command timeout. It is given no connection or transaction.
            if (UseUnitConfigHashing)
                EnsureUnitDrawingHashEntryExists(lineItem.UnitDrawingHashCode,
                    lineItem.UnitDrawingHashCheckDigit,
                    lineItem.SerializedDrawingPrimesNative,
                    CommandTimeOut,
                    existingLine.UnitDrawingHashCode,
                    existingLine.UnitDrawingHashCodeCheckDigit);

            // Schema-version-two tables are saved right after the main row, on the same connection
            // and transaction.
            SaveLineItemSchemaVersionTwoTables(lineItem, conn, quoteLastModified, trans);

            //There's no way to remove the door type after a line item has been created so that means we should never save
            //an empty instance of the POLineItem class
            if (lineItem.POLineItem.HaveData()
                || lineItem.ConfiguratorType == ConfiguratorTypes.Cellar)
                SavePOLineItem(lineItem.POLineItem, lineItem.LineItemID, conn, trans);

            // The integer ID comes from the existing-line data when the read returned it.
            // Otherwise it is queried now, which works only because the row was inserted or
            // updated above.
            long? lineItemIDInt = existingLine.LineItemIDInt;
            if (!lineItemIDInt.HasValue)
                lineItemIDInt = GetLineItemIDInt(lineItem.LineItemID, conn, trans);
            // Discounts get no integer ID; the calls below that take one pass it only when their
            // deferred conversion has completed.
            UpdateDiscounts(lineItem, conn, quoteLastModified, trans);
            // If the LineItemPricingModData conversion has completed and lineItemIDInt is 42,
            // UpdatePricingMods receives 42. If it has not, it receives null even though an ID may
            // be known.
            UpdatePricingMods(lineItem, conn, HasDeferredConversionCompleted(DeferredConversion.LineItemPricingModData, conn, trans) ? lineItemIDInt : (long?)null, quoteLastModified, trans);
            UpdateDiscountCodes(lineItem, conn, quoteLastModified, trans);
            // Customer pricing mods follow the same rule but are gated by their own conversion
            // flag, LineItemPricingModCustomerData.
            UpdatePricingModsCustomer(lineItem, conn, HasDeferredConversionCompleted(DeferredConversion.LineItemPricingModCustomerData, conn, trans) ? lineItemIDInt : (long?)null, quoteLastModified, trans);
            UpdateLineItemManagedAccessories(lineItem, conn, trans);
            SaveLineItemSchemaIndependentFunctions(lineItem,conn,trans);
            UpdateCostMods(lineItem, conn, trans);
            // Promotions are gated by the LineItemData conversion, the same flag
            // GetExistingLineItems uses to decide whether LineItemIDInt is selected at all.
            UpdateLineItemPromotions(lineItem, conn, HasDeferredConversionCompleted(DeferredConversion.LineItemData, conn, trans) ? lineItemIDInt : (long?)null, trans);
            UpdateLineItemCustomerIntegrationData(lineItem, conn, quoteLastModified, trans);

            // The fourth argument is true when this call inserted the line, so applied customer
            // promotions can tell a new line from an update.
            SaveLineItemAppliedCustomerPromotions(lineItem, conn, HasDeferredConversionCompleted(DeferredConversion.LineItemData, conn, trans) ? lineItemIDInt : (long?)null, existingLine.LineExists == false, quoteLastModified, trans);

            //Now call SaveLineItem for this line's child group lines if any exist,
            //setting the parent ID for each child
            foreach (clsLineItem childLine in lineItem.LineItems)
            {
                // Each child is saved with the same master ID, existing-line list and transaction,
                // so it gets the same insert-or-update decision as its parent. Recursion depth
                // follows the nesting of LineItems.
                SaveLineItem(lineItemMasterID, childLine, conn, quoteLastModified, serverTime, existingLines, trans);
                // The parent link is written after the child's save, so the child row is already
                // in LineItems when it is updated.
                UpdateLineItemParentID(childLine.LineItemID, lineItem.LineItemID, conn, trans);
            }
        }

        /// <summary>
        /// Deletes child line item masters of parentLineItemMasterID that the database holds but
        /// childLines no longer contains. It collects all IDs first and deletes afterwards.
        /// </summary>
        private void DeleteChildLineItemMastersNotInCollection(Guid parentLineItemMasterID
            , LineItemMasterList childLines, SqlConnection conn, SqlTransaction trans)
        {
            List<Guid> masterIDsToDelete = new List<Guid>(); //probably won't have any, so pre-loading it shouldn't be a problem
            // This command is built directly rather than through CreateCommand, so it gets the
            // default command timeout.
            using (SqlCommand cmd = new SqlCommand("select lineitemmasterid from LineItemMaster where ParentLineItemMasterID = @ParentLineItemMasterID", conn, trans))
            {

                // Every child master ID under the parent is read into memory before any comparison
                // is made.
                cmd.Parameters.AddWithValue("@ParentLineItemMasterID", parentLineItemMasterID);
                List<Guid> existingIDs = new List<Guid>();
                using (SqlDataReader r = cmd.ExecuteReader())
                {
                    while (r.Read())
                        existingIDs.Add(r.GetGuid(0));
                    r.Close();
                }
                foreach (Guid id in existingIDs)
                {
                    // Only database IDs missing from the collection are queued. For database
                    // {A,B,C} and collection {A,C,D}, only B is deleted; D is ignored here.
                    if (!childLines.ContainsID(id))
                        masterIDsToDelete.Add(id);
                }
            }

            //Have to do deletes after getting all ids because we don't want
            //two open datareaders going at once on the same connection.
            foreach (Guid deleteID in masterIDsToDelete)
                DeleteLineItemMaster(conn, deleteID, true, trans);
        }

        #endregion


        #region Public methods

        //This method is called in LineItemMasterList to check whether a line item master is exists or not. 
        //The returned line item master is missing from the method, GetLineItemMasterList2, which is called by
        //SyncFunctions, but does not include a LineItemMaster entry.
        //See feature 977
        public override bool LineItemMasterExists(Guid LineItemMasterID)
        {
            // The retry wrapper supplies the connection, and the overload below does the lookup
            // without a transaction.
            return m_oRetry.ExecuteWithRetry(conn => LineItemMasterExists(LineItemMasterID, conn));
        }

        /// <summary>
        /// Returns true when any row matches the ID. No transaction is attached, so this cannot be
        /// used on a connection that has an open transaction.
        /// </summary>
        public bool LineItemMasterExists(Guid LineItemMasterID, SqlConnection pplusConn)
        {
            bool bLineItemMasterExists = false;

            SqlCommand myCmd = new SqlCommand("Select LineItemMasterID from LineItemMaster where LineItemMasterid = @LineItemMasterID",
                pplusConn);
            myCmd.Parameters.AddWithValue("@LineItemMasterID", LineItemMasterID);
            myCmd.CommandTimeout = CommandTimeOut;
            myCmd.CommandType = CommandType.Text;

            SqlDataReader dr = myCmd.ExecuteReader();

            // Only the first row is read; one match is enough to report that the master exists.
            if (dr.Read())
                bLineItemMasterExists = true;

            dr.Close();

            return bLineItemMasterExists;
        }

        /// <summary>
        /// Builds the SELECT column by column so that ordinals 0 to 6 stay fixed, and the reader
        /// below uses those positions.
        /// </summary>
        private List<LineItemExistingData> GetExistingLineItems(Guid lineItemMasterID
            , SqlConnection conn, bool onlyIDs, SqlTransaction trans)
        {
            List<LineItemExistingData> results = new List<LineItemExistingData>();

            string selectStatement;
            // Before the LineItemData conversion, NULL is selected in place of LineItemIDInt.
            // Ordinal 1 therefore always exists and simply reads as null.
            if (HasDeferredConversionCompleted(DeferredConversion.LineItemData, conn, trans))
                selectStatement = "SELECT LineItemID, LineItemIDInt";
            else
                selectStatement = "SELECT LineItemID, NULL AS LineItemIDInt";

            // When onlyIDs is true, only ordinals 0 and 1 exist. The check further down keeps the
            // reader from touching columns 2 to 6.
            if (!onlyIDs)
                selectStatement += ", CanceledTiny, ManufacturingStatus, UnitDrawingHashCode, UnitDrawingHashCodeCheckDigit, CreatedByInternalUser";
            selectStatement += " FROM LineItems WHERE LineItemMasterID = @LineItemMasterID";

            using (SqlCommand cmd = CreateCommand(conn, selectStatement, CommandType.Text, trans))
            {
                cmd.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterID);
                using (SqlDataReader r = cmd.ExecuteReader())
                {
                    while (r.Read())
                    {
                        LineItemExistingData lineData = new LineItemExistingData(r.GetGuid(0));
                        lineData.LineExists = true;
                        // A null here makes SaveLineItem fetch the integer ID separately with
                        // GetLineItemIDInt.
                        lineData.LineItemIDInt = r.IsDBNull(1) ? (long?)null : r.GetInt64(1);
                        if (!onlyIDs)
                        {
                            // Null CanceledTiny and ManufacturingStatus values become enum value
                            // 0. Convert.ToInt32 accepts whatever numeric type the column holds.
                            lineData.Canceled = (CanceledStatus)(r.IsDBNull(2) ? 0 : Convert.ToInt32(r[2]));
                            lineData.ManufacturingStatus = (CommonLibrary.Scheduling.ScheduledStatus)(r.IsDBNull(3) ? 0 : Convert.ToInt32(r[3]));
                            lineData.UnitDrawingHashCode = r.IsDBNull(4) ? null : r.GetString(4);
                            // A null hash code stays null, while a null check digit becomes 0.
                            lineData.UnitDrawingHashCodeCheckDigit = r.IsDBNull(5) ? 0 : r.GetInt32(5);
                            // CreatedByInternalUser stays null when the column is null, so an
                            // unknown value is kept apart from false.
                            lineData.CreatedByInternalUser = (r.IsDBNull(6) ? (bool?)null : Convert.ToBoolean(r[6]));
                        }
                        results.Add(lineData);
                    }
                }
            }
            return results;
        }



        //NOTE: the use of pplusconn in the method is a second connection to the same DB
        private void DeleteFaxQueueSecondary(Guid FaxQueueID, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Removes every FaxQueueSecondary row for the ID inside trans. Zero affected rows is
            // not an error.
            SqlCommand myCmd = new SqlCommand("delete from FaxQueueSecondary where FaxQueueID = @ID",
                pplusConn, trans);
            myCmd.Parameters.AddWithValue("@ID", FaxQueueID);
            myCmd.ExecuteNonQuery();
        }

        #endregion


        /// <summary>
        /// Get the POLineItemID and status code ID's for every line item on a quote 
        /// </summary>
        /// <param name="QuoteID">The quote ID</param>
        /// <returns></returns>
        public AllPOLineItemStatusIDsForQuote GetAllPOLineItemStatusIDsForQuote(Guid QuoteID)
        {
            // Each row returned by the stored procedure becomes one entry, in the order the
            // procedure returns them.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                AllPOLineItemStatusIDsForQuote results = new AllPOLineItemStatusIDsForQuote();
                using (SqlCommand cmd = new SqlCommand("GetAllPOLineItemStatusIDs", conn))
                {
                    cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                    cmd.CommandType = CommandType.StoredProcedure;

                    using (SqlDataReader r = cmd.ExecuteReader())
                    {
                        while (r.Read())
                        {
                            // The -1 constructor values are overwritten straight away from the
                            // current row.
                            POLineItemStatusCodeIDs poLine = new POLineItemStatusCodeIDs(-1, -1);
                            poLine.POLineItemID = (Guid)r["POLineItemID"];
                            poLine.StatusCode1ID = Convert.ToInt32(r["StatusCode1"]);
                            poLine.StatusCode2ID = Convert.ToInt32(r["StatusCode2"]);
                            results.Add(poLine);
                        }
                    }
                }
                return results;
            });
        }

        /// <summary>
        /// Retrieves the DLL List XML for the given ConfiguratorType and PK Version
        /// </summary>
        /// <param name="ConfiguratorType">The configurator type</param>
        /// <param name="PKVersion">The PK version</param>
        /// <returns></returns>
        public override string GetPKVersionXML(int ConfiguratorType, int PKVersion)
        {
            // The public method only wraps the transaction-aware private overload, which can also
            // be called from code already holding a connection and transaction.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                return GetPKVersionXML(ConfiguratorType, PKVersion, conn, trans);
            });
        }

        /// <summary>
        /// Returns the DLL list XML from the first matching row only.
        /// </summary>
        private string GetPKVersionXML(int ConfiguratorType, int PKVersion, SqlConnection conn, SqlTransaction trans)
        {
            using (SqlCommand cmd = new SqlCommand("select DLLListXML from PKDLLList where ConfiguratorType = @ConfiguratorType and PKVersion = @PKVersion", conn, trans))
            {
                cmd.Parameters.AddWithValue("@ConfiguratorType", ConfiguratorType);
                cmd.Parameters.AddWithValue("@PKVersion", PKVersion);
                using (SqlDataReader r = cmd.ExecuteReader())
                {
                    if (r.Read() && !r.IsDBNull(0))
                        return r.GetString(0);
                }
            }
            // An empty string means either no matching row or a null DLLListXML; callers cannot
            // tell the two apart.
            return string.Empty;
        }

        /// <summary>
        /// Only the Pricing configurator type reaches the database. Any other type returns an empty
        /// list from inside the retry lambda.
        /// </summary>
        public override List<int> GetBrandIDs(int ConfiguratorType, int PKVersion)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                List<int> results = new List<int>();
                if (ConfiguratorType == (int)ConfiguratorTypes.Pricing)
                {
                    // Rows are filtered by both configurator type and PK version, so brands with
                    // no row for that exact version are not returned.
                    using (SqlCommand cmd = new SqlCommand("SELECT BrandID FROM BrandVersions WHERE ConfiguratorType = @ConfiguratorType and PKVersion = @PKVersion", conn))
                    {
                        cmd.Parameters.AddWithValue("@ConfiguratorType", ConfiguratorType);
                        cmd.Parameters.AddWithValue("@PKVersion", PKVersion);
                        using (SqlDataReader r = cmd.ExecuteReader())
                        {
                            // Every matching row is read, and null brand IDs are skipped.
                            while (r.Read())
                                if (!r.IsDBNull(0))
                                    results.Add(r.GetInt32(0));
                        }
                    }
                }
                return results;
            });
        }

        /// <summary>
        /// Lists each distinct brand found anywhere in BrandVersions, whatever its configurator
        /// type or version.
        /// </summary>
        public override List<int> GetBrandIDs()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                List<int> Results = new List<int>();

                using (SqlCommand myCmd = new SqlCommand("SELECT DISTINCT BrandID FROM BrandVersions", conn))
                {

                    SqlDataReader dr = myCmd.ExecuteReader();

                    while (dr.Read())
                    {
                        if (!dr.IsDBNull(0))
                            Results.Add((int)dr["BrandID"]);
                    }

                    dr.Close();
                }

                return Results;
            });
        }

        public override bool SetCatalogVersionFilteringRulesEnabled(bool Enabled)
        {
            // The settings cache is loaded before the retry lambda, so the dictionary updates
            // inside it always have an object to work on.
            if (GlobalSettings == null)
                GlobalSettings = GetGlobalSettings();

            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                string selectQueryString = "SELECT SettingValue FROM GlobalSettings WHERE SettingName = 'EnableCatalogVersionFilteringRules'";
                bool FoundSetting = false;

                using (SqlCommand myCmd = new SqlCommand(selectQueryString, conn, trans))
                {
                    SqlDataReader dr = myCmd.ExecuteReader();
                    // Only the first matching settings row is considered.
                    if (dr.Read())
                    {
                        FoundSetting = true;

                        // When the stored value already equals the request, only the cache is
                        // synchronized and true is returned. No write happens, and neither the
                        // all-client update nor the purge marking runs. For example, a stored
                        // "True" with Enabled true returns here.
                        if (Convert.ToBoolean(dr["SettingValue"]) == Enabled)
                        {
                            if (!GlobalSettings.ContainsKey("EnableCatalogVersionFilteringRules"))
                                GlobalSettings.Add("EnableCatalogVersionFilteringRules", new CommonLibrary.GlobalSetting("EnableCatalogVersionFilteringRules", Enabled.ToString()));
                            else
                                GlobalSettings["EnableCatalogVersionFilteringRules"].Value = Enabled.ToString();

                            dr.Close();
                            return true;
                        }
                    }

                    dr.Close();
                }

                // FoundSetting is true only when a row exists with a different value, which leads
                // to an UPDATE; when no row exists, the branch below inserts one.
                if (FoundSetting)
                {
                    using (SqlCommand myCmd = new SqlCommand("UPDATE GlobalSettings SET SettingValue = @SettingValue WHERE SettingName = 'EnableCatalogVersionFilteringRules'",
                        conn, trans))
                    {
                        myCmd.Parameters.AddWithValue("@SettingValue", Enabled.ToString());
                        myCmd.ExecuteNonQuery();
                    }
                }
                else
                {
                    // The INSERT has no column list, so it depends on GlobalSettings having
                    // exactly the name column followed by the value column.
                    using (SqlCommand myCmd = new SqlCommand("INSERT INTO GlobalSettings VALUES ('EnableCatalogVersionFilteringRules', @SettingValue)",
                        conn, trans))
                    {
                        myCmd.Parameters.AddWithValue("@SettingValue", Enabled.ToString());
                        myCmd.ExecuteNonQuery();
                    }
                }

                // After a real change, the client last-updated step runs first, then the cache is
                // updated, then brand versions are marked for purging, all in the same
                // transaction.
                UpdateUserLastUpdatedForAllClient(conn, trans);

                if (!GlobalSettings.ContainsKey("EnableCatalogVersionFilteringRules"))
                    GlobalSettings.Add("EnableCatalogVersionFilteringRules", new CommonLibrary.GlobalSetting("EnableCatalogVersionFilteringRules", Enabled.ToString()));
                else
                    GlobalSettings["EnableCatalogVersionFilteringRules"].Value = Enabled.ToString();
                // Purge marking runs only on the path that actually changed the setting, since the
                // unchanged path returned earlier.
                MarkPKBrandVersionsForPurging(conn, trans);
                return true;
            });
        }

        /// <summary>
        /// For PK rules, returns distinct PK versions for the brand where the row is its own brand
        /// version, a DLL list file exists and the configurator is Pricing, newest first. Other
        /// rule types read centralized product filter rule versions, also newest first.
        /// </summary>
        public override List<int> GetVersionsByBrand(int BrandID, CommonLibrary.VersionType RuleType, bool IncludeArchivedAndPurged)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                List<int> VersionList = new List<int>();
                string LineItemStatement = string.Empty;

                if (RuleType == CommonLibrary.VersionType.PK)
                {
                    LineItemStatement = "SELECT DISTINCT BV.PKVersion AS [Version] FROM BrandVersions BV ";
                    LineItemStatement += Environment.NewLine + "INNER JOIN Versions V ON BV.BrandPKVersion = V.PKVersion";
                    LineItemStatement += Environment.NewLine + "INNER JOIN Configurators C ON V.ConfiguratorID = C.ConfiguratorID";
                    LineItemStatement += Environment.NewLine + "WHERE BV.PKVersion = BV.BrandPKVersion AND V.HasPKDLLListFile = 1 AND BrandID = @BrandID";
                    // The Pricing configurator type is written into the SQL as a number; only
                    // BrandID is a parameter.
                    LineItemStatement += Environment.NewLine + "AND C.ConfiguratorType = " + ((int)ConfiguratorTypes.Pricing).ToString();

                    // When archived versions are excluded, a null Archive counts as not archived.
                    if (!IncludeArchivedAndPurged)
                        LineItemStatement += Environment.NewLine + "AND (V.Archive = 0 OR V.Archive IS NULL)";

                    LineItemStatement += Environment.NewLine + "ORDER BY BV.PKVersion DESC";
                }
                else
                    LineItemStatement = "SELECT CPFRV.VersionNumber AS [Version] FROM CentralizedProductFilterRuleVersions CPFRV WHERE BrandID = @BrandID ORDER BY CPFRV.VersionNumber DESC";

                using (SqlCommand myCmd = new SqlCommand(LineItemStatement, conn))
                {
                    myCmd.Parameters.AddWithValue("@BrandID", BrandID);

                    using (SqlDataReader dr = myCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            if (!dr.IsDBNull(0))
                                VersionList.Add((int)dr["Version"]);
                        }
                    }
                }

                return VersionList;
            });
        }

        /// <summary>
        /// This overload includes archived and purged versions by default.
        /// </summary>
        public override List<int> GetVersionsByBrand(int BrandID, CommonLibrary.VersionType RuleType)
        {
            return GetVersionsByBrand(BrandID, RuleType, true);
        }

        /// <summary>
        /// Returns brands whose row at the highest PKVersion in Versions, across all configurators,
        /// points to a version that has a DLL list file. The HasPKDLLListFile = 1 condition also
        /// drops rows that have no matching version.
        /// </summary>
        public override List<int> GetBrandIDsHasPKDLLListFile()
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                List<int> BrandIds = new List<int>();
                using (SqlCommand myCmd = new SqlCommand(
                @"SELECT DISTINCT BrandID FROM BrandVersions bv LEFT JOIN Versions v ON bv.BrandPKVersion = v.PKVersion
                                WHERE bv.pkversion = (SELECT MAX(pkversion) FROM Versions) AND HasPKDLLListFile = 1", conn))
                {
                    using (SqlDataReader dr = myCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            if (!dr.IsDBNull(0))
                                BrandIds.Add((int)dr["BrandID"]);
                        }
                    }
                }

                return BrandIds;
            });
        }

        /// <summary>
        /// Starts at true and turns false at the first row whose flag is null or false. If no rows
        /// come back, the result stays true.
        /// </summary>
        public override bool AllBandsHasPKDLLListFile()
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                bool HasDll = true;

                using (SqlCommand myCmd = new SqlCommand(
                @"SELECT v.HasPKDLLListFile FROM BrandVersions bv LEFT JOIN Versions v ON bv.BrandPKVersion = v.PKVersion
                                WHERE bv.pkversion = (SELECT MAX(pkversion) FROM Versions where Versions.ConfiguratorID = @ConfiguratorID) AND v.ConfiguratorID = @ConfiguratorID", conn, trans))
                {
                    // GetConfiguratorID runs its own query on the same connection and transaction
                    // before this reader opens. The one ID fills both uses of @ConfiguratorID.
                    myCmd.Parameters.AddWithValue("@ConfiguratorID", GetConfiguratorID(ConfiguratorTypes.Pricing, conn, trans));
                    using (SqlDataReader dr = myCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // The null check comes before the cast because unboxing DBNull.Value
                            // to bool would throw.
                            if (dr["HasPKDLLListFile"] == DBNull.Value)
                            {
                                HasDll = false;
                                break;
                            }

                            if (!(bool)dr["HasPKDLLListFile"])
                            {
                                HasDll = false;
                                break;
                            }
                        }
                    }
                }

                return HasDll;
            });
        }

        /// <summary>
        /// Returns true if any row for the brand and PK version has a true flag. With rows flagged
        /// false and then true, the result is true; with no rows, it is false.
        /// </summary>
        public override bool PKBrandHasDLLListFile(Guid ConfiguratorID, int PKVersion, int BrandID)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                bool HasDll = false;

                using (SqlCommand myCmd = new SqlCommand(
                @"SELECT v.HasPKDLLListFile FROM BrandVersions bv JOIN Versions v ON bv.BrandPKVersion = v.PKVersion
                                WHERE bv.pkversion = @PKVersion And bv.BrandID = @BrandID", conn))
                {
                    myCmd.Parameters.AddWithValue("@BrandID", BrandID);
                    myCmd.Parameters.AddWithValue("@PKVersion", PKVersion);
                    using (SqlDataReader dr = myCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            if (dr["HasPKDLLListFile"] != DBNull.Value && (bool)dr["HasPKDLLListFile"])
                                HasDll = true;
                        }
                    }
                }

                return HasDll;
            });
        }

        /// <summary>
        /// Gets the DLL usage dependencies for the PK versions provided.
        /// </summary>
        /// <param name="ConfiguratorID">ConfiguratorID</param>
        /// <param name="PKVersions">PK Versions to retrieve data for</param>
        /// <param name="AlreadyChecked">Existing list of PK versions already checked</param>
        /// <param name="BrandsToCheck">List of brands to check for, empty gets only related to quote items</param>
        /// <returns>PK Dependencies list</returns>
        public PKBrandDependenciesList GetUsedPKVersions(Guid ConfiguratorID, int[] PKVersions, List<int> AlreadyChecked, List<int> BrandsToCheck)
        {
            // The retry wrapper supplies a connection and transaction, and all the work is done by
            // the overload that takes them.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                return GetUsedPKVersions(ConfiguratorID, PKVersions, AlreadyChecked, BrandsToCheck, conn, trans);
            });
        }
    }
}
