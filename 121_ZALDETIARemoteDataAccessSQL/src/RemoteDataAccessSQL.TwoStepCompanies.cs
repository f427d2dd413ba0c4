/*
 * Reads and writes SQL Server data through ADO.NET for configurator and pk version lookups,
 * ProductBuilder SKU records, user links to two-step companies, user email and integration ID
 * uniqueness, and a quote's unordered-lines flag. Every public method passes its work as a
 * delegate to m_oRetry.ExecuteWithRetry. That call supplies the open connection, and for the save,
 * remove and update methods a transaction too. Each delegate builds its result locally and returns
 * it. The m_oRetry field is the only state the methods share. GetCurrentConfiguratorPKInformation
 * keeps its outputs in locals and copies them to its ref parameters only after the delegate has
 * finished.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using System.Runtime.Caching;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using System.Linq;

using ZALDETIA.CommonLibrary.StockUnits;
using System.Data.Common;


namespace ZALDETIA.RemoteDataAccessSQL {
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL {

        //BEGIN PMS-33

        /// <summary>
        /// Gets the current configurator pk information.
        /// </summary>
        /// <param name="configuratorVersion">The configurator version.</param>
        /// <param name="workingPath">The working path.</param>
        /// <param name="pkVersion">The pk version.</param>
        /// <param name="UserHasAccessToAllBrands">if set to <c>true</c> [user has access to all brands].</param>
        /// <param name="UserBrands">The user brands.</param>
        /// <param name="ConfiguratorID">The configurator ID.</param>
        /// <param name="UserID">The user ID.</param>
        /// <param name="DataToRetrieve">The data to retrieve.</param>
        /// <returns></returns>
        public WeltaRia.WebCommon.ReturnCodes GetCurrentConfiguratorPKInformation(ref int configuratorVersion, ref String workingPath,
            ref int pkVersion, ref bool UserHasAccessToAllBrands, ref List<int> UserBrands, Guid ConfiguratorID, Guid UserID, CurrentConfiguratorVersionData DataToRetrieve, BrandFilterType brandFilterType) {

            // C# lambdas cannot capture ref parameters, so each output gets a local copy that the
            // delegate can write. The copies go back to the ref parameters after ExecuteWithRetry
            // returns.
            Boolean UserHasAccessToAllBrandstemp = false;
            String workingPathtemp = string.Empty;
            int configuratorVersiontemp = 0;
            int pkVersiontemp = 0;
            // Holds the caller's brand list so the delegate can read it when it builds the
            // @brandList parameter. The same variable is later reused to carry the brand list back
            // to the caller.
            List<int> userBrandstemp = UserBrands;

            // The delegate runs up to three stages, each chosen by a DataToRetrieve flag: versions
            // (stored procedure), working path (Versions table) and brand list (UsersToBrands).
            // The first two stages return early on prc_NOCONTENT or
            // prc_INVALID_VALUES_PASSED_TO_API.
            var outReturnCode = m_oRetry.ExecuteWithRetry<ParadigmPlus.WebCommon.ReturnCodes>(conn =>
            {


                // Resets the staged outputs at the start of the delegate, so each run begins from
                // zero or empty values rather than from a value left by an earlier run.
                UserHasAccessToAllBrandstemp = false;
                workingPathtemp = String.Empty;
                configuratorVersiontemp = 0;
                pkVersiontemp = 0;


                // If no flag is set, none of the stages change this value, so the method reports
                // Success.
                ParadigmPlus.WebCommon.ReturnCodes returnCode = ParadigmPlus.WebCommon.ReturnCodes.Success;

                // The version stage runs when any of the configurator version, pk filename or pk
                // version flags is set. For example, a request for only CUR_WORKING_PATH skips
                // this stage completely.
                if ((DataToRetrieve & (CurrentConfiguratorVersionData.CUR_CONFIG_VERSION_NO | CurrentConfiguratorVersionData.CUR_PK_FILENAME | CurrentConfiguratorVersionData.CUR_PK_VERSION_NO)) != 0) {
                    //Get the latest configurator and PK versions
                    bool bRetrieveLatestConfiguratorVersion = (DataToRetrieve & CurrentConfiguratorVersionData.CUR_CONFIG_VERSION_NO) != 0;
                    // The pk filename flag alone is enough to request the latest pk version,
                    // because both flags set the same stored-procedure switch.
                    bool bRetrieveLatestPKVersion = (DataToRetrieve & CurrentConfiguratorVersionData.CUR_PK_VERSION_NO) != 0 ||
                                                    (DataToRetrieve & CurrentConfiguratorVersionData.CUR_PK_FILENAME) != 0;

                    // The user's security string is read once and parsed for each access right
                    // below. These rights decide which pk types the stored procedure may consider.
                    String UserSecurity = GetUserSecurity(conn, UserID);
                    String Pktypelist = "";
                    bool bHasInternalTestPKAccess = UserSecurityParser.ValidateSecurity(UserSecurity, "InternalTestPK");
                    bool bHasInternalPKAccess = UserSecurityParser.ValidateSecurity(UserSecurity, "InternalPK");
                    // Manufacturer status is checked by a separate call that takes the user ID,
                    // not the security string.
                    bool bHasManufacturerPkAccess = UserIsManufacturer(UserID);
                    bool bAutoDownloadServerPk = UserSecurityParser.ValidateSecurity(UserSecurity, "AlwaysAutoDownloadServerPK");
                    bool bDoNotAutoDownloadServerPk = UserSecurityParser.ValidateSecurity(UserSecurity, "DoNotAutoDownloadServerPK");


                    // Standard is always in the list. Internal and InternalTesting are added only
                    // with the matching security right.
                    List<int> pkTypes = new List<int>();
                    pkTypes.Add(Convert.ToInt32(PKTypes.Standard));

                    if (bHasInternalPKAccess) {
                        pkTypes.Add(Convert.ToInt32(PKTypes.Internal));
                    }
                    if (bHasInternalTestPKAccess) {
                        pkTypes.Add(Convert.ToInt32(PKTypes.InternalTesting));
                    }
                    // Manufacturer pks are added for manufacturer users or for users with
                    // AlwaysAutoDownloadServerPK. DoNotAutoDownloadServerPK blocks this in both
                    // cases. For example, a manufacturer who also has DoNotAutoDownloadServerPK
                    // gets no Manufacturer type.
                    if ((bHasManufacturerPkAccess || bAutoDownloadServerPk) && !bDoNotAutoDownloadServerPk) {
                        pkTypes.Add(Convert.ToInt32(PKTypes.Manufacturer));
                    }

                    // Every type value is followed by a comma, so the list always ends with a
                    // trailing comma. With Standard and Internal the string holds two values, each
                    // followed by a comma.
                    foreach (int it in pkTypes) {
                        Pktypelist = Pktypelist + it.ToString() + ',';
                    }

                    // The brand filter is built only when the pk version flag is set. A request
                    // with just the pk filename flag sends no brands, even if the caller passed
                    // some.
                    String sBrandList = string.Empty;
                    if ((DataToRetrieve & CurrentConfiguratorVersionData.CUR_PK_VERSION_NO) != 0) {
                        if (userBrandstemp != null && userBrandstemp.Count > 0) {
                            // Joins the brand IDs into one comma-separated string, for example
                            // three brands 4, 7 and 9 give "4,7,9". A null or empty list leaves
                            // sBrandList empty.
                            sBrandList = string.Join(",", userBrandstemp.ConvertAll<string>(i => i.ToString()).ToArray());
                        }
                    }

                    // The stored procedure returns one row with CurrentConfiguratorVersion and
                    // CurrentPKVersion columns. Only the columns asked for by the two switches are
                    // read.
                    using (SqlCommand oCmd = new SqlCommand("dbo.GetCurrentConfiguratorPKInformation", conn)) {
                        oCmd.CommandType = System.Data.CommandType.StoredProcedure;

                        oCmd.Parameters.AddWithValue("@bRetrieveLatestConfiguratorVersion", bRetrieveLatestConfiguratorVersion);
                        oCmd.Parameters.AddWithValue("@bRetrieveLatestPKVersion", bRetrieveLatestPKVersion);
                        oCmd.Parameters.AddWithValue("@configuratorID", ConfiguratorID);
                        oCmd.Parameters.AddWithValue("@pkTypeList", Pktypelist);
                        // @brandList is sent only when there are brands, so the procedure gets no
                        // brand parameter at all when the filter is empty.
                        if (!string.IsNullOrEmpty(sBrandList)) {
                            oCmd.Parameters.AddWithValue("@brandList", sBrandList);
                        }


                        // Only the first row is read, and any further rows are ignored.
                        using (SqlDataReader oReader = oCmd.ExecuteReader()) {
                            if (oReader.Read()) {

                                // Both requested columns are checked before a code is chosen. A
                                // null in either column gives prc_NOCONTENT, while the other value
                                // may still have been staged.
                                bool fireNoContentException = false;
                                //Configurator version returned
                                if (bRetrieveLatestConfiguratorVersion) {
                                    // The column is read as an object so that DBNull can be told
                                    // apart from a real version number before converting to int.
                                    object objConfigVersionNo = oReader["CurrentConfiguratorVersion"];
                                    if (objConfigVersionNo == null || objConfigVersionNo == DBNull.Value) {
                                        fireNoContentException = true;
                                    } else {
                                        configuratorVersiontemp = Convert.ToInt32(objConfigVersionNo);
                                    }
                                }

                                //PK versions returned
                                if (bRetrieveLatestPKVersion) {
                                    object objPKVersionNo = oReader["CurrentPKVersion"];
                                    if (objPKVersionNo == null || objPKVersionNo == DBNull.Value) {
                                        fireNoContentException = true;
                                    } else {
                                        pkVersiontemp = Convert.ToInt32(objPKVersionNo);
                                    }
                                }

                                if (fireNoContentException) {
                                    returnCode = ParadigmPlus.WebCommon.ReturnCodes.prc_NOCONTENT;
                                } else {
                                    returnCode = ParadigmPlus.WebCommon.ReturnCodes.Success;
                                }

                            } //End if oReader.Read
                            else {
                                // No row at all, for example an unknown configurator ID, is
                                // reported as bad input rather than as missing content.
                                returnCode = ParadigmPlus.WebCommon.ReturnCodes.prc_INVALID_VALUES_PASSED_TO_API;
                            }
                        } //End using oReader

                    }//End using oCmd
                } //End if 1

                // Is NoContent return code/exception then return without querying for other data              
                userBrandstemp = null;

                // userBrandstemp has just been cleared above. On an early return, or when the
                // brand list stage does not run, the caller's UserBrands therefore comes back
                // null.
                if (returnCode == ParadigmPlus.WebCommon.ReturnCodes.prc_NOCONTENT || returnCode == ParadigmPlus.WebCommon.ReturnCodes.prc_INVALID_VALUES_PASSED_TO_API) {
                    return returnCode;
                }

                // The working path comes from the Versions row for this configurator. The Guid is
                // passed as text in this query.
                if ((DataToRetrieve & CurrentConfiguratorVersionData.CUR_WORKING_PATH) != 0) {
                    using (SqlCommand oCmd = new SqlCommand("SELECT WorkingPath FROM Versions WHERE ConfiguratorID = @ConfiguratorID", conn)) {
                        oCmd.CommandType = System.Data.CommandType.Text;
                        oCmd.Parameters.AddWithValue("@ConfiguratorID", ConfiguratorID.ToString());

                        using (SqlDataReader oReader = oCmd.ExecuteReader()) {
                            // As in the version stage, a missing row gives
                            // prc_INVALID_VALUES_PASSED_TO_API and a null WorkingPath gives
                            // prc_NOCONTENT.
                            if (oReader.Read()) {

                                if (!oReader.IsDBNull(0)) {
                                    workingPathtemp = oReader.GetString(0);
                                    // Success here overwrites the code from the version stage,
                                    // which could only have been Success at this point.
                                    returnCode = ParadigmPlus.WebCommon.ReturnCodes.Success;
                                } else {
                                    returnCode = ParadigmPlus.WebCommon.ReturnCodes.prc_NOCONTENT;
                                }
                            } else {
                                returnCode = ParadigmPlus.WebCommon.ReturnCodes.prc_INVALID_VALUES_PASSED_TO_API;
                            }
                        } //End using oReader

                    }//End using oCmd

                } //End if 2
                // Is NoContent return code/exception then return without querying for other data              
                if (returnCode == ParadigmPlus.WebCommon.ReturnCodes.prc_NOCONTENT || returnCode == ParadigmPlus.WebCommon.ReturnCodes.prc_INVALID_VALUES_PASSED_TO_API) {
                    return returnCode;
                }


                // Brand filter User or All loads the user's brand IDs from UsersToBrands. Any
                // other filter type skips the query and marks access to all brands instead.
                if ((DataToRetrieve & CurrentConfiguratorVersionData.CUR_BRAND_LIST) != 0) {
                    if (brandFilterType == BrandFilterType.User || brandFilterType == BrandFilterType.All) {
                        // A fresh list is always created, so a user with no brand rows gets an
                        // empty list, not null. Null BrandID values are skipped.
                        userBrandstemp = new List<int>();
                        using (SqlCommand oCmd = new SqlCommand("SELECT BrandID FROM UsersToBrands WHERE UserID = @UserID", conn)) {
                            oCmd.CommandType = System.Data.CommandType.Text;
                            oCmd.Parameters.AddWithValue("@UserID", UserID.ToString());

                            using (SqlDataReader oReader = oCmd.ExecuteReader()) {
                                while (oReader.Read()) {
                                    object objBrandId = oReader["BrandID"];
                                    if (objBrandId != null && objBrandId != DBNull.Value) {
                                        userBrandstemp.Add(Convert.ToInt32(objBrandId));
                                    }
                                }
                            } //End using oReader

                        }//End using oCmd
                    } else {
                        // In this branch UserBrands stays null, and the all-brands flag is the
                        // only brand information returned.
                        UserHasAccessToAllBrandstemp = true;
                    }
                } //End if 3


                // When no flag is set, this is still Success and all outputs keep their reset
                // values.
                return returnCode;
            });

            // These copies are made after the delegate has finished. On an early return, the
            // outputs of stages that did not run keep their reset values.
            UserHasAccessToAllBrands = UserHasAccessToAllBrandstemp;
            workingPath = workingPathtemp;
            configuratorVersion = configuratorVersiontemp;
            pkVersion = pkVersiontemp;
            UserBrands = userBrandstemp;

            return outReturnCode;
        }
        //END PMS-33

        public override bool SaveSKUFilteringInformation(clsQuotation quote, String FilterOption1, String FilterOption2, String FilterOption3, String FilterOption4)
        {
            // For each line item master on the quote, writes one ProductBuilderSKURecords row,
            // keyed by LineItemMasterID. The single command text updates an existing row or
            // inserts a new one.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var retVal = false;
                // The UPDATE branch changes only Description, SKUIdentifier, prices, Hash and
                // LastUpdated. ClientID, CompanyID and the four filter options are written only
                // when the row is first inserted.
                using (SqlCommand oCmd = new SqlCommand(@"DECLARE @ID integer;
                               IF EXISTS (SELECT ID FROM ProductBuilderSKURecords 
                               WHERE LineItemMasterID = @LineItemMasterID)
                               BEGIN
                                  SELECT @ID = ID FROM ProductBuilderSKURecords 
                                  WHERE LineItemMasterID = @LineItemMasterID

                                  UPDATE ProductBuilderSKURecords
                                  SET Description = @Description,
                                  SKUIdentifier = @SKUIdentifier,
                                  CustomerPrice = @CustomerPrice,
                                  GrossMarginPercent = @GrossMarginPercent,
                                  Hash = @Hash,
                                  LastUpdated = GETDATE(),
                                  LineItemMasterID = @LineItemMasterID
                                  WHERE ID = @ID
                               END
                               ELSE
                               BEGIN
                                  INSERT INTO ProductBuilderSKURecords
                                     (ClientID, SKUIdentifier, CompanyID, FilterOption1, FilterOption2, FilterOption3, FilterOption4, Description, CustomerPrice, GrossMarginPercent, Hash, LastUpdated, LineItemMasterID)
                                  VALUES
                                     (@ClientID, @SKUIdentifier, @CompanyID, @FilterOption1, @FilterOption2, @FilterOption3, @FilterOption4, @Description, @CustomerPrice, @GrossMarginPercent, @Hash, GETDATE(), @LineItemMasterID)
                               END", conn))
                {
                    // One command object is reused for every line item. Its text stays the same,
                    // and only its parameters change each time round the loop.
                    oCmd.CommandType = System.Data.CommandType.Text;

                    // LineItemMasters is cast to ArrayList, and each element is cast to
                    // clsLineItemMaster as it is enumerated.
                    foreach (clsLineItemMaster LIM in (ArrayList)quote.LineItemMasters)
                    {
                        // Line item masters with hard-stop limitations are skipped and get no SKU
                        // record.
                        if (!LIM.HasHardStopLimitations())
                        {
                            // Clears the previous item's parameters before adding this item's, so
                            // no name is added twice to the reused command.
                            oCmd.Parameters.Clear();

                            //BEGIN DEFECT 27473
                            if (LIM.SKUIdentifier != LIM.OldSKUIdentifier && !string.IsNullOrEmpty(LIM.OldSKUIdentifier))
                            {
                                oCmd.Parameters.AddWithValue("OldSKUIdentifier", LIM.OldSKUIdentifier);
                            }
                            else
                            {
                                oCmd.Parameters.AddWithValue("OldSKUIdentifier", LIM.SKUIdentifier);
                            }

                            oCmd.Parameters.AddWithValue("ClientID", quote.ClientID);
                            oCmd.Parameters.AddWithValue("SKUIdentifier", LIM.SKUIdentifier);
                            //END DEFECT 27473

                            oCmd.Parameters.AddWithValue("CompanyID", quote.TwoStepCompanyID);

                            // A null filter option is stored as DBNull. An empty string is stored
                            // as an empty string.
                            if (FilterOption1 != null)
                                oCmd.Parameters.AddWithValue("FilterOption1", FilterOption1);
                            else
                                oCmd.Parameters.AddWithValue("FilterOption1", DBNull.Value);

                            if (FilterOption2 != null)
                                oCmd.Parameters.AddWithValue("FilterOption2", FilterOption2);
                            else
                                oCmd.Parameters.AddWithValue("FilterOption2", DBNull.Value);

                            if (FilterOption3 != null)
                                oCmd.Parameters.AddWithValue("FilterOption3", FilterOption3);
                            else
                                oCmd.Parameters.AddWithValue("FilterOption3", DBNull.Value);

                            if (FilterOption4 != null)
                                oCmd.Parameters.AddWithValue("FilterOption4", FilterOption4);
                            else
                                oCmd.Parameters.AddWithValue("FilterOption4", DBNull.Value);


                            //grab hash code list, we will collect the stock hash code from this
                            var hashCodeList = string.Empty;
                            decimal? GMP = null;
                            double? customerPrice = null;

                            // Price, margin and hash come only from the first line item, and only
                            // when that item is a clsLineItem. Otherwise all three keep their
                            // defaults: null, null and an empty string.
                            if (LIM.LineItems.Count > 0 && LIM.LineItems[0] is clsLineItem)
                            {
                                clsLineItem lineItem = (clsLineItem)LIM.LineItems[0];

                                // Customer price and gross margin are filled only when the
                                // customer price has been overridden. The margin is computed from
                                // the overridden price and the original customer price.
                                if (lineItem.HasCustomerPriceOverride())
                                {
                                    GMP = Pricing.CalculateGrossMarginFromPrice(Convert.ToDecimal(lineItem.CustomerPrice), Convert.ToDecimal(lineItem.OriginalCustomerPrice));
                                    customerPrice = lineItem.CustomerPrice;
                                }

                                // The stock-unit hash codes are stored as a serialized string in
                                // the line item's extra fields. A null entry leaves the hash
                                // empty.
                                clsNameValue hashSerialization = lineItem.ExtraDataClass.ExtraFields["StockUnitHashCodeList"];

                                if (hashSerialization != null)
                                {
                                    StockUnitHashCodeList hashCodeListOld = new StockUnitHashCodeList();
                                    hashCodeListOld.LoadSerialization(hashSerialization.Value);

                                    // Prefers the hash made by ApplyPriceToCost and falls back to
                                    // ApplyPriceToSellingPrice. If neither exists, an empty string
                                    // is stored.
                                    StockUnitHashCode appliedByCost = hashCodeListOld.FindByHashingMethod(StockUnitHashMethods.ApplyPriceToCost);

                                    if (appliedByCost == null)
                                    {
                                        appliedByCost = hashCodeListOld.FindByHashingMethod(StockUnitHashMethods.ApplyPriceToSellingPrice);
                                    }

                                    hashCodeList = appliedByCost != null ? appliedByCost.HashCode : string.Empty;
                                }
                            }

                            oCmd.Parameters.AddWithValue("Description", LIM.Description);

                            // Nullable values are sent as DBNull when empty, so the table gets
                            // NULL rather than a default.
                            if (customerPrice != null)
                                oCmd.Parameters.AddWithValue("CustomerPrice", customerPrice);
                            else
                                oCmd.Parameters.AddWithValue("CustomerPrice", DBNull.Value);

                            if (GMP != null)
                                oCmd.Parameters.AddWithValue("GrossMarginPercent", GMP);
                            else
                                oCmd.Parameters.AddWithValue("GrossMarginPercent", DBNull.Value);

                            oCmd.Parameters.AddWithValue("Hash", hashCodeList);

                            oCmd.Parameters.AddWithValue("LineItemMasterID", LIM.LineItemMasterID);

                            // Runs the update-or-insert at once for each item, one round trip per
                            // line item master.
                            oCmd.ExecuteNonQuery();

                        }
                    }
                }
                // True is returned once the loop completes. The result does not depend on how many
                // items were written, so a quote whose items were all skipped also returns true.
                retVal = true;
                return retVal;
            });




        }
        /// <summary>
        /// Finds all the sku records for a client/brand.  Optionally include a sku identifier filter.
        /// </summary>
        /// <param name="ClientID"></param>
        /// <param name="CompanyID"></param>
        /// <param name="SKUIdentifier"></param>
        /// <param name="FilterOption1"></param>
        /// <param name="FilterOption2"></param>
        /// <param name="FilterOption3"></param>
        /// <param name="FilterOption4"></param>
        /// <returns></returns>
        public override ProductBuilderRecordList FindProductBuilderSKURecords(Guid ClientID, Guid CompanyID,
            String SKUIdentifier, String FilterOption1, String FilterOption2, String FilterOption3, String FilterOption4, String Description)
        {
            // Builds a SELECT whose WHERE clause grows by one AND condition for each filter given.
            // The results come back as a ProductBuilderRecordList.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var prbrResult = new ProductBuilderRecordList();
                using (SqlCommand oCmd = new SqlCommand())
                {
                    oCmd.Connection = conn;
                    var sbcmd = new System.Text.StringBuilder();
                    // The INNER JOIN keeps only SKU records whose line item master still exists,
                    // and it supplies QuoteID for each record.
                    sbcmd.AppendLine(@"SELECT PBSKUR.SKUIdentifier, PBSKUR.Description, PBSKUR.LineItemMasterID, PBSKUR.CustomerPrice, LIM.QuoteID
                                    FROM ProductBuilderSKURecords PBSKUR
                                    INNER JOIN LineItemMaster LIM ON LIM.LineItemMasterID = PBSKUR.LineItemMasterID
                                    WHERE ClientID = @ClientID
                                    AND CompanyID = @CompanyID");
                    
                    oCmd.Parameters.AddWithValue("ClientID", ClientID);
                    oCmd.Parameters.AddWithValue("CompanyID", CompanyID);
                    // A null, empty or "*" SKU identifier applies no filter. Any other value is
                    // matched with LIKE after the helper calls prepare it for a wildcard search.
                    if (!string.IsNullOrEmpty(SKUIdentifier) && SKUIdentifier != "*")
                    {
                        sbcmd.AppendLine("AND SKUIdentifier LIKE @SKUIdentifier");
                        oCmd.Parameters.AddWithValue("SKUIdentifier", SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(SKUIdentifier)));
                    }
                    if (!string.IsNullOrEmpty(Description) && Description != "*")
                    {
                        sbcmd.AppendLine("AND Description LIKE @Description");
                        oCmd.Parameters.AddWithValue("Description", SQLHelper.MakeSQLStatementForWildCardSearch(SQLHelper.MakeSQLStatementSafeQuotesAllowed(Description)));
                    }
                    // Filter options are matched exactly and only when not null. An empty string
                    // still adds a condition, so it matches only rows whose stored value is empty.
                    if (FilterOption1 != null)
                    {
                        sbcmd.AppendLine("AND FilterOption1 = @FilterOption1");
                        oCmd.Parameters.AddWithValue("FilterOption1", FilterOption1);
                    }
                    if (FilterOption2 != null)
                    {
                        sbcmd.AppendLine("AND FilterOption2 = @FilterOption2");
                        oCmd.Parameters.AddWithValue("FilterOption2", FilterOption2);
                    }
                    if (FilterOption3 != null)
                    {
                        sbcmd.AppendLine("AND FilterOption3 = @FilterOption3");
                        oCmd.Parameters.AddWithValue("FilterOption3", FilterOption3);
                    }
                    if (FilterOption4 != null)
                    {
                        sbcmd.AppendLine("AND FilterOption4 = @FilterOption4");
                        oCmd.Parameters.AddWithValue("FilterOption4", FilterOption4);
                    }

                    // The command text is set only after every condition has been appended, so the
                    // SQL and its parameters match.
                    oCmd.CommandText = sbcmd.ToString();

                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        while (oReader.Read())
                        {
                            var skuIdentifier = oReader["SKUIdentifier"].ToString();
                            var description = string.Empty;
                            // A NULL description is returned as an empty string, and a NULL price
                            // as null.
                            if (oReader["Description"] != DBNull.Value)
                            {
                                description = oReader["Description"].ToString();
                            }
                            var lineItemMasterId = (Guid)oReader["LineItemMasterID"];
                            double? customerPrice = null;
                            if (oReader["CustomerPrice"] != DBNull.Value)
                            {
                                // CustomerPrice is turned into a double by formatting the column
                                // value as a string and then parsing it.
                                customerPrice = double.Parse(oReader["CustomerPrice"].ToString());
                            }
                            Guid quoteID = (Guid)oReader["QuoteID"];

                            prbrResult.Add(new ProductBuilderRecord(skuIdentifier, description, lineItemMasterId, customerPrice, quoteID));
                        }
                    }
                }

                return prbrResult;
            });
            
        }
        public override Guid GetDefaultTwoStepCompanyID(Guid userId, bool forceDefault, Guid clientId)
        {

            // Returns the first matching company ID. If no row matches, it returns the all-zero
            // Guid from new Guid().
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var twoStepCompanyId = new Guid();
                using (SqlCommand cmd = conn.CreateCommand())
                {
                    // The company must belong to the given client. When forceDefault is false,
                    // only rows marked IsDefault qualify. When it is true, any of the user's
                    // companies may be returned, ordered with defaults first, then by name, then
                    // by ID. Example: a user with non-default companies Beta and Alpha gets the
                    // empty Guid when forceDefault is false, and Alpha when it is true.
                    cmd.CommandText = "SELECT TOP 1 UT.TwoStepCompanyID FROM UsersToTwoStepCompanies AS UT " +
                     " INNER JOIN TwoStepCompany AS C ON C.CompanyID = UT.TwoStepCompanyID AND C.ClientID = @ClientID " +
                     " WHERE UT.UserID = @UserID " +
                     (forceDefault ? String.Empty : "AND UT.IsDefault = 1 ") +
                     " ORDER BY UT.IsDefault DESC, C.CompanyName, C.CompanyID ";
                    cmd.Parameters.AddWithValue("@UserID", userId);
                    cmd.Parameters.AddWithValue("@ClientID", clientId);
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            twoStepCompanyId = new Guid(dr["TwoStepCompanyID"].ToString());
                        }
                    }
                }
                return twoStepCompanyId;
            });
        }

        public override UserToTwoStepCompanyList GetUsersToTwoStepCompanies(Guid userId, ClientsList clientList)
        {
            // Lists the user's company links, optionally limited to companies of the clients
            // given. The result includes the markup values stored on each link.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var userToTwoStepCompanyList = new UserToTwoStepCompanyList();

                using (SqlCommand cmd = conn.CreateCommand())
                {
                    string sqlCmd = "SELECT B.UserID, B.TwoStepCompanyID, B.IsDefault, B.TwoStepMarkupAmt, B.TwoStepMarkupPct ";
                    sqlCmd += " FROM TwoStepCompany AS A ";
                    sqlCmd += " INNER JOIN UsersToTwoStepCompanies AS B ON B.TwoStepCompanyID = A.CompanyID ";
                    sqlCmd += " WHERE B.UserID = @UserID ";

                    // A null or empty client list adds no client condition, so links for all
                    // clients are returned.
                    if (clientList != null && clientList.Count > 0)
                    {
                        var clientIdList = string.Empty;

                        if (clientList != null && clientList.Count > 0)
                        {
                            List<string> clientIdCollection = new List<string>();
                            int clientIndex = 0;
                            foreach (var client in clientList)
                            {
                                // Each client gets its own numbered parameter. For example, two
                                // clients produce "A.ClientID IN (@ClientID0,@ClientID1)", with
                                // the IDs passed as strings.
                                string parameterName = "@ClientID" + clientIndex++;
                                clientIdCollection.Add(parameterName);
                                cmd.Parameters.AddWithValue(parameterName, client.ClientID.ToString());
                            }
                            clientIdList = string.Join(",", clientIdCollection);

                        }
                        sqlCmd += " AND A.ClientID IN (" + clientIdList + ") ";
                    }

                    cmd.Parameters.AddWithValue("@UserID", userId);
                    cmd.CommandText = sqlCmd;

                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            UserToTwoStepCompany userToTwoStepCompany = new UserToTwoStepCompany();
                            userToTwoStepCompany.UserID = new Guid(dr["UserID"].ToString());
                            userToTwoStepCompany.TwoStepCompanyID = new Guid(dr["TwoStepCompanyID"].ToString());
                            userToTwoStepCompany.IsDefault = Convert.ToBoolean(dr["IsDefault"]);
                            // A NULL markup amount or percentage leaves that property at whatever
                            // UserToTwoStepCompany sets by default.
                            if(dr["TwoStepMarkupAmt"] != DBNull.Value)
                            {
                                userToTwoStepCompany.TwoStepMarkupAmt = Convert.ToDecimal(dr["TwoStepMarkupAmt"]);
                            }
                            if (dr["TwoStepMarkupPct"] != DBNull.Value)
                            {
                                userToTwoStepCompany.TwoStepMarkupPct = Convert.ToDecimal(dr["TwoStepMarkupPct"]);
                            }
                            userToTwoStepCompanyList.Add(userToTwoStepCompany);
                        }
                    }
                }

                return userToTwoStepCompanyList;
            });
        }

        public override UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId = null)
        {
            // Like GetUsersToTwoStepCompanies, but with at most one client. UserID is taken from
            // the argument instead of being read back from the row.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                var userToTwoStepCompanyList = new UserToTwoStepCompanyList();
                using (SqlCommand cmd = conn.CreateCommand())
                {
                    string sqlCmd = "SELECT UT.TwoStepCompanyID, UT.IsDefault, UT.TwoStepMarkupAmt, UT.TwoStepMarkupPct FROM UsersToTwoStepCompanies AS UT ";
                    // The join to TwoStepCompany is added only for a real client ID. A null or
                    // empty Guid returns links across all clients.
                    if (clientId != null && clientId != Guid.Empty)
                    {
                        sqlCmd += " INNER JOIN TwoStepCompany AS C ON C.CompanyID = UT.TwoStepCompanyID AND C.ClientID = @ClientID ";
                        cmd.Parameters.AddWithValue("@ClientID", clientId);
                    }
                    sqlCmd += " WHERE UT.UserID = @UserID";
                    cmd.CommandText = sqlCmd;
                    cmd.Parameters.AddWithValue("@UserID", userId);

                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            var userToTwoStepCompany = new UserToTwoStepCompany();
                            userToTwoStepCompany.UserID = userId;
                            userToTwoStepCompany.TwoStepCompanyID = new Guid(dr["TwoStepCompanyID"].ToString());
                            userToTwoStepCompany.IsDefault = Convert.ToBoolean(dr["IsDefault"]);
                            if (dr["TwoStepMarkupAmt"] != DBNull.Value)
                            {
                                userToTwoStepCompany.TwoStepMarkupAmt = Convert.ToDecimal(dr["TwoStepMarkupAmt"]);
                            }
                            if (dr["TwoStepMarkupPct"] != DBNull.Value)
                            {
                                userToTwoStepCompany.TwoStepMarkupPct = Convert.ToDecimal(dr["TwoStepMarkupPct"]);
                            }
                            userToTwoStepCompanyList.Add(userToTwoStepCompany);
                        }
                    }
                }
                return userToTwoStepCompanyList;
            });
        }

        public override bool SaveUserTwoStepCompany(Guid userId, Guid twoStepCompanyId, bool setDefault)
        {
            // The stored procedure is called inside the transaction supplied by ExecuteWithRetry.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {

                var result = 0;
                using (SqlCommand cmd = new SqlCommand("SaveUserTwoStepCompany", conn,trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;

                    cmd.Parameters.AddWithValue("@UserID", userId);
                    cmd.Parameters.AddWithValue("@TwoStepCompanyID", twoStepCompanyId);
                    cmd.Parameters.AddWithValue("@IsDefault", setDefault);

                    result = cmd.ExecuteNonQuery();
                }
                // True only when the row count reported for the procedure call is exactly 1. Any
                // other count, including a count above one, gives false.
                return (result == 1 ? true : false);
            });
        }

        public override bool UserEmailAddressIsUnique(Guid userId,string userEmail)
        {
            // Looks for any other user with the same email. ExecuteScalar returns null when no row
            // is found, which means the address is unique.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // The user's own row is excluded, so the email they already have counts as unique.
                string SQLCmd = "SELECT 1 FROM Users WHERE Email = @Email AND UserID <> @UserID ";

                using (SqlCommand cmd = CreateCommand(conn, SQLCmd, CommandType.Text))
                {
                    cmd.Parameters.AddWithValue("@UserID", userId);
                    cmd.Parameters.AddWithValue("@Email", userEmail);

                    return cmd.ExecuteScalar() == null;
                }
            });
        }
        public override bool UserIntegrationIdIsUnique(Guid userId, string userIntegrationId)
        {
            // Works like UserEmailAddressIsUnique, but compares IntegrationID, again excluding the
            // user's own row.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                string SQLCmd = "SELECT 1 FROM Users WHERE IntegrationID = @IntegrationID AND UserID <> @UserID "; 
                using (SqlCommand cmd = CreateCommand(conn, SQLCmd, CommandType.Text))
                {
                    cmd.Parameters.AddWithValue("@UserID", userId);
                    cmd.Parameters.AddWithValue("@IntegrationID", userIntegrationId);
                    
                    return cmd.ExecuteScalar() == null;
                }
            });
        }
        public override bool RemoveTwoStepCompanyForUser(Guid userId, Guid twoStepCompanyId)
        {
            // Deletes the link between one user and one company inside the supplied transaction.
            // It returns true whenever the delete runs, even if no row matched.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("DELETE FROM UsersToTwoStepCompanies WHERE UserID=@UserID AND TwoStepCompanyID = @TwoStepCompanyID", conn, trans))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@UserID", userId);
                    cmd.Parameters.AddWithValue("@TwoStepCompanyID", twoStepCompanyId);

                    cmd.ExecuteNonQuery();
                    return true;
                }
            });
        }    
        public override bool RemoveTwoStepCompanyAssociationsForCompany(Guid twoStepCompanyId)
        {
            // Deletes the links of every user to this company, but not the TwoStepCompany row
            // itself. It returns true regardless of how many rows were deleted.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("DELETE FROM UsersToTwoStepCompanies WHERE TwoStepCompanyID = @TwoStepCompanyID", conn, trans))
                {
                    cmd.CommandType = System.Data.CommandType.Text;
                    cmd.Parameters.AddWithValue("@TwoStepCompanyID", twoStepCompanyId);

                    cmd.ExecuteNonQuery();
                    return true;
                }
            });
        }

        public override void UpdateHasLinesThatHaveNotBeenOrdered(Guid QuoteID)
        {
            // Both stored procedures run on the same connection and transaction, so the count and
            // the flag update share one transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                int unorderedPOLineCount = 0;

                using (SqlCommand cmd = CreateCommand(conn, "GetUnorderedPOLineCount", CommandType.StoredProcedure, trans))
                {
                    cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                    using (SqlDataReader sdr = cmd.ExecuteReader())
                    {
                        // The count is the first column of the first row. No row, or a NULL value,
                        // counts as zero.
                        if (sdr.Read() && !sdr.IsDBNull(0))
                        {
                            unorderedPOLineCount = sdr.GetInt32(0);
                        }
                    }
                }

                using (SqlCommand cmd = CreateCommand(conn, "UpdateHasLinesThatHaveNotBeenOrdered", CommandType.StoredProcedure, trans))
                {
                    cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

                    // Any count other than zero sets the flag to 1. For example, a count of 3
                    // stores 1, and a count of 0 stores 0.
                    if (unorderedPOLineCount == 0)
                    {
                        cmd.Parameters.AddWithValue("@HasLinesThatHaveNotBeenOrdered", 0);
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@HasLinesThatHaveNotBeenOrdered", 1);
                    }

                    cmd.ExecuteNonQuery();
                }
            });
        }

	}
}
