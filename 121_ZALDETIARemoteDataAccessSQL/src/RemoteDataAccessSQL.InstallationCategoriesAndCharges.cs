/*
 * Reads and writes environment info, license IDs, installation categories, installation charges
 * and their price ranges on SQL Server, through stored procedures and a few inline SQL statements.
 * Every public method hands its work as a lambda to m_oRetry.ExecuteWithRetry, which supplies the
 * connection. In the save and delete methods it also supplies a transaction that all statements of
 * that call are tied to. Reads fill domain lists row by row from a SqlDataReader, and child data
 * (a category's charges, a charge's ranges) is fetched on the same connection only after the
 * parent reader is closed. Saves build one command per call, reset its parameter values for each
 * item, and write any new ID the procedure returns back into that item.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <remarks>
    /// partial part of the RemoteDataAccessSQL class that handles the database interaction related to 
    /// the environment info, licenses, InstallationCategories and InstallationCharges.
    /// </remarks>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {

        #region Public methods

        #region Environment Info

        /// <summary>
        /// Purpose:  This method gets the environment settings from the database
        /// </summary> 
        public override void LoadEnvironmentInfo(ref Guid ParadigmGuid)
        {
            // Starts at Guid.Empty, so if the procedure returns no rows, the caller gets
            // Guid.Empty back through the ref parameter.
            var guid = Guid.Empty;

            // The result is kept in the captured local and copied into the ref parameter only
            // after the wrapper returns, so the caller's variable is left untouched if the call
            // throws.
            m_oRetry.ExecuteWithRetry(conn =>
            {
                using (var cmd = new SqlCommand("LoadEnvironmentInfo", conn))
                {
                    cmd.CommandType = System.Data.CommandType.StoredProcedure;
                    using (var dr = cmd.ExecuteReader())
                    {
                        // Every row overwrites guid, so with several rows the first column of the
                        // last row wins. The value is parsed from its text form, so a column that
                        // does not hold a GUID makes new Guid throw FormatException.
                        while (dr.Read())
                        {
                            guid = new Guid(dr[0].ToString());
                        }
                    } // using (SqlDataReader dr = cmd.ExecuteReader())
                } // using (SqlCommand cmd = new SqlCommand("LoadEnvironmentInfo", conn))
            });

            ParadigmGuid = guid;
        }

        #endregion Environment Info

        #region Installation Categories

        /// <summary>
        /// Returns the LicenseID of every row that the GetLicenseIDForUser procedure yields for
        /// this user and application, in reader order. No rows gives an empty list, not null.
        /// </summary>
        public override List<int> GetLicenseIDsForUser(Guid userID, string applicationName)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // The list is created inside the lambda, so if the wrapper runs the body again, it
                // starts empty and keeps no rows from an earlier attempt.
                var licenseIDs = new List<int>();
                using (var cmd = new SqlCommand("GetLicenseIDForUser", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    // The shared CommandTimeOut is applied here, in the license-for-client lookup
                    // and in the range queries. The category and charge procedures below keep the
                    // command's default timeout.
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.Add("@userID", SqlDbType.UniqueIdentifier);
                    cmd.Parameters["@userID"].Value = userID;
                    // VarChar is given without a size, so SqlClient takes the size from the string
                    // value on each call.
                    cmd.Parameters.Add("@applicationName", SqlDbType.VarChar);
                    cmd.Parameters["@applicationName"].Value = applicationName;

                    using (var dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // The cast needs the column to hold a non-null int. A NULL, or a
                            // column of another type such as bigint, throws InvalidCastException.
                            licenseIDs.Add((int)dr["LicenseID"]);
                        }
                    }
                }

                return licenseIDs;
            });
        }

        /// <summary>
        /// Purpose: This method gets the LicenseID for the specified ClientID from the DB
        /// </summary> 
        public override int GetLicenseIDForClient(Guid clientID, string applicationName)
        {
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // The -1 start value is always overwritten by the scalar result below, or the
                // method throws before returning.
                int licenseID = -1;
                using (var cmd = new SqlCommand("GetLicenseIDForClient", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.Add("@clientID", SqlDbType.UniqueIdentifier);
                    cmd.Parameters["@clientID"].Value = clientID;
                    cmd.Parameters.Add("@applicationName", SqlDbType.VarChar);
                    cmd.Parameters["@applicationName"].Value = applicationName;

                    // ExecuteScalar yields the first column of the first row. The cast needs that
                    // to be a non-null int, so an empty result (ExecuteScalar gives null) or a
                    // NULL value makes it throw instead of returning -1.
                    licenseID = (int)cmd.ExecuteScalar();
                }

                return licenseID;
            });
        }

        //Scope: Public
        //=============================================================
        //Function: GetInstallationCategories
        //
        //Purpose:  This method gets the installation category list from
        //          the database.
        //
        //Input: loadCharges, license filtering, client ID, category name
        //Output: InstallationCategoryList (all installcats)
        //Exceptions: none
        //=============================================================
        public override InstallationCategoryList GetInstallationCategories(bool loadCharges,
                                                                            int licenseID, 
                                                                            bool useLicenseFiltering, 
                                                                            Guid? clientID,
                                                                            string categoryName)
        {
            // The category list is created inside the lambda, so a rerun of the body starts from
            // an empty list. Charges are added afterwards on the same connection, so both parts
            // come from one pass through the wrapper.
            return m_oRetry.ExecuteWithRetry(conn =>
            {
                // populate the categories
                InstallationCategoryList categories = new InstallationCategoryList();
                using (SqlCommand cmd = new SqlCommand("InstallationCategoriesGet", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    // Each filter is sent only when asked for, and an omitted one is left to the
                    // procedure's own handling. For example, useLicenseFiltering false, clientID
                    // null and categoryName "Doors" sends only @CategoryName. All three off sends
                    // no parameters at all.
                    if (useLicenseFiltering)
                    {
                        cmd.Parameters.AddWithValue("@LicenseID", licenseID);
                    }
                    if (clientID != null)
                    {
                        // AddWithValue boxes the Guid? value. Because the null case is filtered
                        // out by the check above, the parameter always carries a real Guid.
                        cmd.Parameters.AddWithValue("@ClientID", clientID);
                    }
                    if (categoryName != null)
                    {
                        cmd.Parameters.AddWithValue("@CategoryName", categoryName);
                    }

                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            InstallationCategory category = new InstallationCategory();
                            // ID must be non-null. ClientID and LicenseID are checked against
                            // DBNull, so a NULL there leaves the category's property at its
                            // initial value.
                            category.CategoryID = int.Parse(dr["ID"].ToString());
                            // Trim strips surrounding whitespace, such as the padding of a
                            // fixed-width char column, so names read back without trailing blanks.
                            category.CategoryName = dr["CategoryName"].ToString().Trim();
                            if (dr["ClientID"] != DBNull.Value)
                            {
                                category.ClientID = new Guid(dr["ClientID"].ToString());
                            }
                            if (dr["LicenseID"] != DBNull.Value)
                            {
                                category.LicenseID = int.Parse(dr["LicenseID"].ToString());
                            }

                            // Categories are added in the order the procedure returns them. The
                            // method does no sorting or de-duplication.
                            categories.Add(category);
                        }
                    } // using (SqlDataReader dr = cmd.ExecuteReader())
                } // using (SqlCommand cmd = new SqlCommand("InstallationCategoriesGet", conn))

                // Charges are loaded only after the category reader is disposed. A SqlConnection
                // without MARS allows one open reader at a time, and GetInstallationCharges opens
                // its own readers on this connection. Each category costs one charge query plus
                // one range query per charge, so 3 categories with 4 charges each run 1 + 3 + 12 =
                // 16 queries.
                if (loadCharges)
                {
                    // populate the charges for the categories
                    foreach (InstallationCategory category in categories)
                    {
                        // The charge list replaces whatever Charges the new category object held.
                        // With loadCharges false, Charges is left as the InstallationCategory
                        // constructor set it.
                        category.Charges = GetInstallationCharges(category.CategoryID, conn);
                    }
                }

                return categories;
            });
        }

        //Scope: Public
        //=============================================================
        //Function: InstallationCategoriesDelete
        //
        //Purpose:  This method deletes installation category list from
        //          the database.
        //
        //Input: InstallationCategoryList (deletedCategories)
        //Output: none
        //Exceptions: none
        //=============================================================
        public override void InstallationCategoriesDelete(InstallationCategoryList deletedCategories)
        {
            this.m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand())
                {
                    cmd.Connection = conn;
                    // Each delete is bound to the transaction the wrapper hands in, so all rows of
                    // this call are removed within that one transaction.
                    cmd.Transaction = trans;
                    cmd.CommandText = "DELETE FROM InstallationCategories WHERE ID = @ID";
                    // One parameter object is added once and only its Value changes per category,
                    // so the same inline DELETE text is executed once per item with a different
                    // ID.
                    SqlParameter cateIDParam = new SqlParameter("@ID", SqlDbType.Int);
                    cmd.Parameters.Add(cateIDParam);

                    // An empty list executes nothing. A CategoryID with no matching row deletes
                    // zero rows and raises no error. Only CategoryID is used from each item.
                    foreach (InstallationCategory category in deletedCategories)
                    {
                        cateIDParam.Value = category.CategoryID;
                        cmd.ExecuteNonQuery();
                    }
                } // using (SqlCommand cmd = new SqlCommand())
            });
        }

        //Scope: Public
        //=============================================================
        //Function: SaveInstallationCategoryList
        //
        //Purpose:  This method saves installation category list to
        //          the database.
        //
        //Input: InstallationCategoryList (installCategories)
        //Output: none
        //Exceptions: none
        //=============================================================
        public override void SaveInstallationCategoryList(InstallationCategoryList installCategories)
        {
            this.m_oRetry.ExecuteWithRetry((conn, transaction) =>
            {
                using (SqlCommand cmd = new SqlCommand())
                {
                    cmd.Connection = conn;
                    cmd.Transaction = transaction;

                    cmd.CommandText = "InstallationCategorySave";

                    cmd.CommandType = CommandType.StoredProcedure;
                    // All four parameters are created once before the loop, and the loop only
                    // resets their values. CategoryID is sent as BigInt while the property is an
                    // int, which widens without loss.
                    SqlParameter pStrCategoryName = new SqlParameter("@CategoryName", SqlDbType.VarChar, 100);
                    cmd.Parameters.Add(pStrCategoryName);
                    SqlParameter pStrCategoryID = new SqlParameter("@CategoryID", SqlDbType.BigInt);
                    cmd.Parameters.Add(pStrCategoryID);
                    SqlParameter pStrLicenseID = new SqlParameter("@LicenseID", SqlDbType.Int);
                    cmd.Parameters.Add(pStrLicenseID);
                    SqlParameter pStrClientID = new SqlParameter("@ClientID", SqlDbType.UniqueIdentifier);
                    cmd.Parameters.Add(pStrClientID);

                    // An index loop walks the caller's list, and each category object is updated
                    // in place, so the caller sees any new IDs after the call returns.
                    for (int index = 0; index < installCategories.Count; index++)
                    {
                        InstallationCategory category = installCategories[index];

                        pStrCategoryName.Value = category.CategoryName;
                        pStrCategoryID.Value = category.CategoryID;

                        // A LicenseID of 0 or below counts as no license and is sent as NULL. For
                        // example, LicenseID 7 is sent as 7, while LicenseID 0 or -1 is sent as
                        // DBNull.
                        if (category.LicenseID > 0)
                        {
                            pStrLicenseID.Value = category.LicenseID;
                        }
                        else
                        {
                            pStrLicenseID.Value = DBNull.Value;
                        }

                        // Both branches set the value on every iteration, so a NULL from one
                        // category cannot carry over to the next through the reused parameter.
                        if (category.ClientID.HasValue)
                        {
                            pStrClientID.Value = category.ClientID;
                        }
                        else
                        {
                            pStrClientID.Value = DBNull.Value;
                        }

                        // when saving a new Installation category, we want to save the reference new ID 
                        object newCategoryID = cmd.ExecuteScalar();
                        // The procedure's single returned value is taken as the category's ID.
                        // DBNull leaves CategoryID as it was, and any other value replaces it, so
                        // a returned 42 sets CategoryID to 42. If no row comes back, ExecuteScalar
                        // gives null, which is not DBNull, and Convert.ToInt32(null) yields 0, so
                        // the ID becomes 0.
                        if (newCategoryID != System.DBNull.Value)
                        {
                            category.CategoryID = System.Convert.ToInt32(newCategoryID);
                        }
                    } // for (int index = 0; index < installCategories.Count; index++)
                } // using (SqlCommand cmd = new SqlCommand())
            });
        }

        /// <summary>
        /// Loads the charges of one category on the caller's connection, then fills each charge's
        /// material and labor ranges. It is called from GetInstallationCategories after that
        /// method's reader is closed. It opens readers of its own, so no other reader may be open
        /// on pplusConn.
        /// </summary>
        private InstallationChargeList GetInstallationCharges(int CategoryID, SqlConnection pplusConn)
        {
            SqlCommand cmd = new SqlCommand("InstallationChargesGet", pplusConn);
            // Only @CategoryID is sent. GetInstallationChargesAll calls the same procedure with
            // license, client and name filters instead.
            cmd.Parameters.AddWithValue("@CategoryID", CategoryID);
            cmd.CommandType = CommandType.StoredProcedure;

            InstallationChargeList charges = new InstallationChargeList();
            using (SqlDataReader dr = cmd.ExecuteReader())
            {
                while (dr.Read())
                {
                    InstallationCharge charge = new InstallationCharge();
                    // ChargeID is read through its text form and must be non-null. The same holds
                    // for the charge-type, charge-quantity, markup flag and tax-selection columns
                    // on both dealer and customer sides, because Convert throws
                    // InvalidCastException on DBNull.
                    charge.ChargeID = System.Convert.ToInt32(dr["InstallationChargeID"].ToString());
                    charge.ChargeName = dr["ChargeName"].ToString().Trim();
                    // Each nullable column is checked against DBNull first, so a NULL leaves the
                    // matching property at its initial value instead of throwing.
                    if (dr["CategoryID"] != System.DBNull.Value)
                    {
                        charge.CategoryID = System.Convert.ToInt32(dr["CategoryID"]);
                    }
                    //set settings for which charges are apply when
                    //the optimization settings are loaded
                    charge.DealerChargeType =
                        (InstallationChargeTypes) System.Convert.ToInt32(dr["DealerChargeType"]);

                    // Type columns go through ToByte before the enum cast, so a stored value above
                    // 255 throws OverflowException. The two charge-type columns use ToInt32
                    // instead.
                    if (dr["DealerMaterialType"] != System.DBNull.Value)
                    {
                        charge.DealerMaterialType =
                            (InstallationMaterialTypes) System.Convert.ToByte(dr["DealerMaterialType"]);
                    }

                    if (dr["DealerMaterialPrice"] != System.DBNull.Value)
                    {
                        charge.DealerMaterialPrice = System.Convert.ToDecimal(dr["DealerMaterialPrice"]);
                    }

                    if (dr["DealerMaterialPercent"] != System.DBNull.Value)
                    {
                        charge.DealerMaterialPercent = System.Convert.ToDecimal(dr["DealerMaterialPercent"]);
                    }

                    if (dr["DealerMaterialUsesChargeQty"] != System.DBNull.Value)
                    {
                        charge.DealerMaterialUsesChargeQty =
                            System.Convert.ToBoolean(dr["DealerMaterialUsesChargeQty"]);
                    }

                    if (dr["DealerLaborType"] != System.DBNull.Value)
                    {
                        charge.DealerLaborType = (InstallationLaborTypes)System.Convert.ToByte(dr["DealerLaborType"]);
                    }

                    if (dr["DealerLaborPrice"] != System.DBNull.Value)
                    {
                        charge.DealerLaborPrice = System.Convert.ToDecimal(dr["DealerLaborPrice"]);
                    }

                    if (dr["DealerLaborPercent"] != System.DBNull.Value)
                    {
                        charge.DealerLaborPercent = System.Convert.ToDecimal(dr["DealerLaborPercent"]);
                    }

                    if (dr["DealerLaborUsesChargeQty"] != System.DBNull.Value)
                    {
                        charge.DealerLaborUsesChargeQty = System.Convert.ToBoolean(dr["DealerLaborUsesChargeQty"]);
                    }

                    if (dr["DealerQuantityType"] != System.DBNull.Value)
                    {
                        charge.DealerQuantityType = (InstallationQuantityTypes)System.Convert.ToByte(dr["DealerQuantityType"]);
                    }

                    // These three are read with no NULL check, unlike the guarded columns above,
                    // so the procedure must always return values for them.
                    charge.DealerChargeQuantity = System.Convert.ToDecimal(dr["DealerChargeQuantity"]);
                    charge.DealerApplyMarkupsDiscounts = System.Convert.ToBoolean(dr["DealerApplyMarkupsDiscounts"]);
                    charge.DealerTaxSelection = (InstallationTaxSelections)System.Convert.ToByte(dr["DealerTaxSelection"]);

                    //set settings for which charges are apply when
                    //the optimization settings are loaded
                    charge.CustomerChargeType =
                        (InstallationChargeTypes)System.Convert.ToInt32(dr["CustomerChargeType"]);

                    // The customer columns follow the same rules as the dealer ones. Charge type,
                    // quantity, markup flag and tax selection are required, and the rest are
                    // guarded against NULL.
                    if (dr["CustomerMaterialType"] != System.DBNull.Value)
                    {
                        charge.CustomerMaterialType =
                            (InstallationMaterialTypes)System.Convert.ToByte(dr["CustomerMaterialType"]);
                    }

                    if (dr["CustomerMaterialPrice"] != System.DBNull.Value)
                    {
                        charge.CustomerMaterialPrice = System.Convert.ToDecimal(dr["CustomerMaterialPrice"]);
                    }

                    if (dr["CustomerMaterialPercent"] != System.DBNull.Value)
                    {
                        charge.CustomerMaterialPercent = System.Convert.ToDecimal(dr["CustomerMaterialPercent"]);
                    }

                    if (dr["CustomerMaterialUsesChargeQty"] != System.DBNull.Value)
                    {
                        charge.CustomerMaterialUsesChargeQty =
                            System.Convert.ToBoolean(dr["CustomerMaterialUsesChargeQty"]);
                    }

                    if (dr["CustomerLaborType"] != System.DBNull.Value)
                    {
                        charge.CustomerLaborType = (InstallationLaborTypes)System.Convert.ToByte(dr["CustomerLaborType"]);
                    }

                    if (dr["CustomerLaborPrice"] != System.DBNull.Value)
                    {
                        charge.CustomerLaborPrice = System.Convert.ToDecimal(dr["CustomerLaborPrice"]);
                    }

                    if (dr["CustomerLaborPercent"] != System.DBNull.Value)
                    {
                        charge.CustomerLaborPercent = System.Convert.ToDecimal(dr["CustomerLaborPercent"]);
                    }

                    if (dr["CustomerLaborUsesChargeQty"] != System.DBNull.Value)
                    {
                        charge.CustomerLaborUsesChargeQty = System.Convert.ToBoolean(dr["CustomerLaborUsesChargeQty"]);
                    }

                    if (dr["CustomerQuantityType"] != System.DBNull.Value)
                    {
                        charge.CustomerQuantityType = (InstallationQuantityTypes)System.Convert.ToByte(dr["CustomerQuantityType"]);
                    }

                    charge.CustomerChargeQuantity = System.Convert.ToDecimal(dr["CustomerChargeQuantity"]);
                    charge.CustomerApplyMarkupsDiscounts = System.Convert.ToBoolean(dr["CustomerApplyMarkupsDiscounts"]);
                    charge.CustomerTaxSelection = (InstallationTaxSelections)System.Convert.ToByte(dr["CustomerTaxSelection"]);

                    // Charges are added in procedure order. Their range lists are still unfilled
                    // at this point.
                    charges.Add(charge);
                }
            } // using (SqlDataReader dr = cmd.ExecuteReader())

            // Ranges are fetched only after the charge reader is disposed, for the same
            // one-open-reader reason as in the category load. This costs one range query per
            // charge.
            foreach (InstallationCharge charge in charges)
            {
                InstallationRangesForChargeGet(charge, pplusConn);
            }

            return charges;
        }

        #endregion Installation Categories

        #region Installation Charges

        //Scope: Public
        //=============================================================
        //Function: GetInstallationChargesAll
        //
        //Purpose:  This method gets the installation charge list from
        //          the database.
        //
        //Input: license filtering, client ID, charge name
        //Output: InstallationChargeList (all installcharges)
        //Exceptions: none
        //=============================================================
        public override CommonLibrary.InstallationChargeList GetInstallationChargesAll(int licenseID,
            bool useLicenseFiltering,
            Guid? clientID,
            string chargeName)
        {
            // Loads charges across categories, with optional filters. Each charge is filled in the
            // same two phases as in GetInstallationCharges: first all rows, then each charge's
            // ranges.
            return m_oRetry.ExecuteWithRetry(sqlConn =>
            {
                // populate the categories
                InstallationChargeList charges = new InstallationChargeList();
                using (SqlCommand cmd = new SqlCommand("InstallationChargesGet", sqlConn))
                {
                    // This uses the same optional-parameter pattern as GetInstallationCategories.
                    // Each filter is added only when requested, so with all three off the
                    // procedure receives no parameters.
                    if (useLicenseFiltering)
                    {
                        cmd.Parameters.AddWithValue("@LicenseID", licenseID);
                    }

                    if (clientID != null)
                    {
                        cmd.Parameters.AddWithValue("@ClientID", clientID);
                    }

                    if (chargeName != null)
                    {
                        cmd.Parameters.AddWithValue("@ChargeName", chargeName);
                    }

                    // CommandType is set after the parameters here. The order does not matter as
                    // long as it is set before ExecuteReader.
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            InstallationCharge charge = new InstallationCharge();
                            // The row-to-charge mapping repeats GetInstallationCharges column for
                            // column. A column added to the procedure's result has to be mapped in
                            // both places to appear on both load paths.
                            charge.ChargeID = System.Convert.ToInt32(dr["InstallationChargeID"].ToString());
                            charge.ChargeName = dr["ChargeName"].ToString().Trim();
                            if (dr["CategoryID"] != System.DBNull.Value)
                            {
                                charge.CategoryID = System.Convert.ToInt32(dr["CategoryID"]);
                            }

                            //set settings for which charges are apply when
                            //the optimization settings are loaded
                            charge.DealerChargeType =
                                (InstallationChargeTypes)System.Convert.ToInt32(dr["DealerChargeType"]);

                            // The guarded dealer columns follow: a NULL leaves the property at its
                            // initial value, and a type value above 255 overflows ToByte.
                            if (dr["DealerMaterialType"] != System.DBNull.Value)
                            {
                                charge.DealerMaterialType =
                                    (InstallationMaterialTypes)System.Convert.ToByte(dr["DealerMaterialType"]);
                            }

                            if (dr["DealerMaterialPrice"] != System.DBNull.Value)
                            {
                                charge.DealerMaterialPrice = System.Convert.ToDecimal(dr["DealerMaterialPrice"]);
                            }

                            if (dr["DealerMaterialPercent"] != System.DBNull.Value)
                            {
                                charge.DealerMaterialPercent = System.Convert.ToDecimal(dr["DealerMaterialPercent"]);
                            }

                            if (dr["DealerMaterialUsesChargeQty"] != System.DBNull.Value)
                            {
                                charge.DealerMaterialUsesChargeQty =
                                    System.Convert.ToBoolean(dr["DealerMaterialUsesChargeQty"]);
                            }

                            if (dr["DealerLaborType"] != System.DBNull.Value)
                            {
                                charge.DealerLaborType =
                                    (InstallationLaborTypes)System.Convert.ToByte(dr["DealerLaborType"]);
                            }

                            if (dr["DealerLaborPrice"] != System.DBNull.Value)
                            {
                                charge.DealerLaborPrice = System.Convert.ToDecimal(dr["DealerLaborPrice"]);
                            }

                            if (dr["DealerLaborPercent"] != System.DBNull.Value)
                            {
                                charge.DealerLaborPercent = System.Convert.ToDecimal(dr["DealerLaborPercent"]);
                            }

                            if (dr["DealerLaborUsesChargeQty"] != System.DBNull.Value)
                            {
                                charge.DealerLaborUsesChargeQty = System.Convert.ToBoolean(dr["DealerLaborUsesChargeQty"]);
                            }

                            if (dr["DealerQuantityType"] != System.DBNull.Value)
                            {
                                charge.DealerQuantityType =
                                    (InstallationQuantityTypes)System.Convert.ToByte(dr["DealerQuantityType"]);
                            }

                            // These dealer columns are read with no NULL check, so DBNull here
                            // throws InvalidCastException.
                            charge.DealerChargeQuantity = System.Convert.ToDecimal(dr["DealerChargeQuantity"]);
                            charge.DealerApplyMarkupsDiscounts =
                                System.Convert.ToBoolean(dr["DealerApplyMarkupsDiscounts"]);
                            charge.DealerTaxSelection = (InstallationTaxSelections)System.Convert.ToByte(dr["DealerTaxSelection"]);

                            charge.CustomerChargeType =
                                (InstallationChargeTypes)System.Convert.ToInt32(dr["CustomerChargeType"]);

                            // The customer block mirrors the dealer block, with the same required
                            // and guarded columns.
                            if (dr["CustomerMaterialType"] != System.DBNull.Value)
                            {
                                charge.CustomerMaterialType =
                                    (InstallationMaterialTypes)System.Convert.ToByte(dr["CustomerMaterialType"]);
                            }

                            if (dr["CustomerMaterialPrice"] != System.DBNull.Value)
                            {
                                charge.CustomerMaterialPrice = System.Convert.ToDecimal(dr["CustomerMaterialPrice"]);
                            }

                            if (dr["CustomerMaterialPercent"] != System.DBNull.Value)
                            {
                                charge.CustomerMaterialPercent = System.Convert.ToDecimal(dr["CustomerMaterialPercent"]);
                            }

                            if (dr["CustomerMaterialUsesChargeQty"] != System.DBNull.Value)
                            {
                                charge.CustomerMaterialUsesChargeQty =
                                    System.Convert.ToBoolean(dr["CustomerMaterialUsesChargeQty"]);
                            }

                            if (dr["CustomerLaborType"] != System.DBNull.Value)
                            {
                                charge.CustomerLaborType =
                                    (InstallationLaborTypes)System.Convert.ToByte(dr["CustomerLaborType"]);
                            }

                            if (dr["CustomerLaborPrice"] != System.DBNull.Value)
                            {
                                charge.CustomerLaborPrice = System.Convert.ToDecimal(dr["CustomerLaborPrice"]);
                            }

                            if (dr["CustomerLaborPercent"] != System.DBNull.Value)
                            {
                                charge.CustomerLaborPercent = System.Convert.ToDecimal(dr["CustomerLaborPercent"]);
                            }

                            if (dr["CustomerLaborUsesChargeQty"] != System.DBNull.Value)
                            {
                                charge.CustomerLaborUsesChargeQty =
                                    System.Convert.ToBoolean(dr["CustomerLaborUsesChargeQty"]);
                            }

                            if (dr["CustomerQuantityType"] != System.DBNull.Value)
                            {
                                charge.CustomerQuantityType =
                                    (InstallationQuantityTypes)System.Convert.ToByte(dr["CustomerQuantityType"]);
                            }

                            // These customer columns are read with no NULL check, so DBNull here
                            // throws InvalidCastException.
                            charge.CustomerChargeQuantity = System.Convert.ToDecimal(dr["CustomerChargeQuantity"]);
                            charge.CustomerApplyMarkupsDiscounts =
                                System.Convert.ToBoolean(dr["CustomerApplyMarkupsDiscounts"]);
                            charge.CustomerTaxSelection =
                                (InstallationTaxSelections)System.Convert.ToByte(dr["CustomerTaxSelection"]);

                            charges.Add(charge);
                        }
                    } // using (SqlDataReader dr = cmd.ExecuteReader())
                } // using (SqlCommand cmd = new SqlCommand("InstallationChargesGet", sqlConn))

                // populate the ranges for each charge
                foreach (InstallationCharge charge in charges)
                {
                    // Each charge's MaterialRanges and LaborRanges are appended to on the same
                    // connection once the charge reader is closed.
                    this.InstallationRangesForChargeGet(charge, sqlConn);
                }

                return charges;
            });
        }

        //Scope: Public
        //=============================================================
        //Function: SaveInstallationCharges
        //
        //Purpose:  This method saves installation charge list to
        //          the database.
        //
        //Input: InstallationChargeList (installCharges)
        //Output: none
        //Exceptions: none
        //=============================================================
        public override void SaveInstallationCharges(InstallationChargeList installCharges)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // save the charges
                using (SqlCommand cmd = new SqlCommand("InstallationChargeSave", conn, trans))
                {
                    // The command is created with conn and trans, so every save and the range
                    // saves made through the same pair share one transaction.
                    cmd.CommandType = CommandType.StoredProcedure;
                    // All 29 parameters are added once before the loop, and only their values
                    // change per charge. The stored procedure binds them by name, so each name
                    // must match the procedure's signature.
                    SqlParameter pIntChargeID = new SqlParameter("@ChargeID", DbType.Int32);
                    cmd.Parameters.Add(pIntChargeID);
                    SqlParameter pIntCategoryID = new SqlParameter("@CategoryID", DbType.Int32);
                    cmd.Parameters.Add(pIntCategoryID);
                    SqlParameter pStrChargeName = new SqlParameter("@ChargeName", SqlDbType.VarChar, 100);
                    cmd.Parameters.Add(pStrChargeName);
                    SqlParameter pChargeType = new SqlParameter("@DealerChargeType", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pChargeType);
                    SqlParameter pMaterialType = new SqlParameter("@DealerMaterialType", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pMaterialType);
                    // Prices are sent as Money, which SQL Server stores with four decimal places.
                    SqlParameter pMaterialPrice = new SqlParameter("@DealerMaterialPrice", SqlDbType.Money);
                    cmd.Parameters.Add(pMaterialPrice);
                    SqlParameter pMaterialPercent = new SqlParameter("@DealerMaterialPercent", DbType.Decimal);
                    cmd.Parameters.Add(pMaterialPercent);
                    SqlParameter pdmChargeMatAsChargeQty = new SqlParameter("@DealerMaterialUsesChargeQty", DbType.Boolean);
                    cmd.Parameters.Add(pdmChargeMatAsChargeQty);
                    SqlParameter pLaborType = new SqlParameter("@DealerLaborType", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pLaborType);
                    SqlParameter pLaborPrice = new SqlParameter("@DealerLaborPrice", SqlDbType.Money);
                    cmd.Parameters.Add(pLaborPrice);
                    SqlParameter pLaborPercent = new SqlParameter("@DealerLaborPercent", DbType.Decimal);
                    cmd.Parameters.Add(pLaborPercent);
                    SqlParameter pdlChargeLaborAsChargeQty = new SqlParameter("@DealerLaborUsesChargeQty", DbType.Boolean);
                    cmd.Parameters.Add(pdlChargeLaborAsChargeQty);
                    SqlParameter pdQuantityType = new SqlParameter("@DealerQuantityType", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pdQuantityType);
                    SqlParameter pdChargeQuantity = new SqlParameter("@DealerChargeQuantity", DbType.Decimal);
                    cmd.Parameters.Add(pdChargeQuantity);
                    SqlParameter pdApplyMarkupsDiscounts = new SqlParameter("@DealerApplyMarkupsDiscounts", DbType.Boolean);
                    cmd.Parameters.Add(pdApplyMarkupsDiscounts);
                    SqlParameter pdTaxSelection = new SqlParameter("@DealerTaxSelection", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pdTaxSelection);
                    SqlParameter pcChargeType = new SqlParameter("@CustomerChargeType", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pcChargeType);
                    SqlParameter pcMaterialType = new SqlParameter("@CustomerMaterialType", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pcMaterialType);
                    SqlParameter pcMaterialPrice = new SqlParameter("@CustomerMaterialPrice", SqlDbType.Money);
                    cmd.Parameters.Add(pcMaterialPrice);
                    SqlParameter pcMaterialPercent = new SqlParameter("@CustomerMaterialPercent", DbType.Decimal);
                    cmd.Parameters.Add(pcMaterialPercent);
                    SqlParameter pcmChargeMatAsChargeQty = new SqlParameter("@CustomerMaterialUsesChargeQty", DbType.Boolean);
                    cmd.Parameters.Add(pcmChargeMatAsChargeQty);
                    SqlParameter pcLaborType = new SqlParameter("@CustomerLaborType", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pcLaborType);
                    SqlParameter pcLaborPrice = new SqlParameter("@CustomerLaborPrice", SqlDbType.Money);
                    cmd.Parameters.Add(pcLaborPrice);
                    SqlParameter pcLaborPercent = new SqlParameter("@CustomerLaborPercent", DbType.Decimal);
                    cmd.Parameters.Add(pcLaborPercent);
                    SqlParameter pclChargeLaborAsChargeQty = new SqlParameter("@CustomerLaborUsesChargeQty", DbType.Boolean);
                    cmd.Parameters.Add(pclChargeLaborAsChargeQty);
                    SqlParameter pcQuantityType = new SqlParameter("@CustomerQuantityType", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pcQuantityType);
                    SqlParameter pcChargeQuantity = new SqlParameter("@CustomerChargeQuantity", DbType.Decimal);
                    cmd.Parameters.Add(pcChargeQuantity);
                    SqlParameter pcApplyMarkupsDiscounts = new SqlParameter("@CustomerApplyMarkupsDiscounts", DbType.Boolean);
                    cmd.Parameters.Add(pcApplyMarkupsDiscounts);
                    SqlParameter pcTaxSelection = new SqlParameter("@CustomerTaxSelection", SqlDbType.TinyInt);
                    cmd.Parameters.Add(pcTaxSelection);

                    // An index loop updates each charge of the caller's list in place, so the
                    // caller sees new ChargeIDs after the call returns.
                    for (int index = 0; index < installCharges.Count; index++)
                    {
                        InstallationCharge charge = installCharges[index];

                        // Every parameter is written on every iteration, so no value from the
                        // previous charge survives in the reused parameters.
                        pIntChargeID.Value = charge.ChargeID;
                        pIntCategoryID.Value = charge.CategoryID;
                        pStrChargeName.Value = charge.ChargeName;
                        pChargeType.Value = charge.DealerChargeType;
                        pMaterialType.Value = charge.DealerMaterialType;
                        pMaterialPrice.Value = charge.DealerMaterialPrice;
                        pMaterialPercent.Value = charge.DealerMaterialPercent;
                        pdmChargeMatAsChargeQty.Value = charge.DealerMaterialUsesChargeQty;
                        pLaborType.Value = charge.DealerLaborType;
                        pLaborPrice.Value = charge.DealerLaborPrice;
                        pLaborPercent.Value = charge.DealerLaborPercent;
                        pdlChargeLaborAsChargeQty.Value = charge.DealerLaborUsesChargeQty;
                        pdQuantityType.Value = charge.DealerQuantityType;
                        pdChargeQuantity.Value = charge.DealerChargeQuantity;
                        pdApplyMarkupsDiscounts.Value = charge.DealerApplyMarkupsDiscounts;
                        pdTaxSelection.Value = charge.DealerTaxSelection;

                        pcChargeType.Value = charge.CustomerChargeType;
                        pcMaterialType.Value = charge.CustomerMaterialType;
                        pcMaterialPrice.Value = charge.CustomerMaterialPrice;
                        pcMaterialPercent.Value = charge.CustomerMaterialPercent;
                        pcmChargeMatAsChargeQty.Value = charge.CustomerMaterialUsesChargeQty;
                        pcLaborType.Value = charge.CustomerLaborType;
                        pcLaborPrice.Value = charge.CustomerLaborPrice;
                        pcLaborPercent.Value = charge.CustomerLaborPercent;
                        pclChargeLaborAsChargeQty.Value = charge.CustomerLaborUsesChargeQty;
                        pcQuantityType.Value = charge.CustomerQuantityType;
                        pcChargeQuantity.Value = charge.CustomerChargeQuantity;
                        pcApplyMarkupsDiscounts.Value = charge.CustomerApplyMarkupsDiscounts;
                        pcTaxSelection.Value = charge.CustomerTaxSelection;

                        // when saving a new Installation charge, we want to save the reference new ID 
                        object NewChargeID = cmd.ExecuteScalar();
                        // DBNull keeps the existing ChargeID, and any other value replaces it. For
                        // example, a new charge sent with ChargeID 0 that gets 58 back is stored
                        // as 58. This happens before the ranges are saved, so
                        // InstallationChargeRangesSave receives the charge carrying its new ID.
                        if (NewChargeID != System.DBNull.Value)
                        {
                            // Convert.ToInt32 takes any numeric type the procedure returns, not
                            // only int.
                            charge.ChargeID = System.Convert.ToInt32(NewChargeID);
                        }

                        // Save the ranges for this charge
                        this.InstallationChargeRangesSave(charge, conn, trans);

                    } // for (int index = 0; index < installCharges.Count; index++)
                } // using (SqlCommand cmd = new SqlCommand("InstallationChargeSave", conn, trans))

                //Update users' last update date so they know their local copies of data is outdated
                using (SqlCommand cmdLastUpdate = new SqlCommand("UpdateUserLastUpdateDateAllUsers", conn, trans))
                {
                    // Runs once, after the whole loop, inside the same transaction. It also runs
                    // when installCharges is empty.
                    cmdLastUpdate.CommandType = CommandType.StoredProcedure;
                    cmdLastUpdate.ExecuteNonQuery();
                }
            });
        }

        //Scope: Public
        //=============================================================
        //Function: DeleteInstallationCharges
        //
        //Purpose:  This method deletes installation charge list from
        //          the database.
        //
        //Input: InstallationChargeList (deletedCharges)
        //Output: none
        //Exceptions: none
        //=============================================================
        public override void DeleteInstallationCharges(InstallationChargeList deletedCharges)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                //Delete charges
                using (SqlCommand cmd = new SqlCommand("InstallationChargesDelete", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    // A single parameter is added once and its Value is reset for each charge that
                    // is deleted.
                    SqlParameter pID = new SqlParameter("@ID", DbType.Int32);
                    cmd.Parameters.Add(pID);

                    //Iterate through the deleted charges and update database
                    foreach (InstallationCharge charge in deletedCharges)
                    {
                        // A ChargeID of 0 or below is skipped. For example, a list with IDs 12, 0
                        // and 15 runs the procedure twice, for 12 and 15. An empty list runs it
                        // not at all.
                        if (charge.ChargeID > 0)
                        {
                            //If the charge is in the database(ID != 0), delete it from the database
                            pID.Value = charge.ChargeID;
                            cmd.ExecuteNonQuery();
                        }
                    } // foreach (InstallationCharge charge in deletedCharges)
                } // using (SqlCommand cmd = new SqlCommand("InstallationChargesDelete", conn, trans))
            });
        } // public override void DeleteInstallationCharges(InstallationChargeList deletedCharges)

        #endregion Installation Charges

        #endregion Public methods

        #region Private methods

        /// <summary>
        /// Builds the range query text. The column-list constant goes through string.Format with an
        /// empty string, so any {0} placeholder in it is removed. Rows come back sorted by
        /// MinimumBound, so each range list is built in ascending lower-bound order.
        /// </summary>
        private string GetInstallationRangesForChargeGetSQL()
        {
            string sql = "SELECT " + string.Format(LINE_ITEM_INSTALLATION_RANGE_COLUMNS, string.Empty) +
                         " FROM InstallationRanges WHERE ChargeID = @ChargeID ORDER BY MinimumBound";
            return sql;
        }

        /// <summary>
        /// Appends the stored ranges of one charge to MaterialRanges or LaborRanges, according to
        /// RangeType. A row of any other type is read and dropped. The lists are only added to,
        /// never cleared, so entries already present are kept.
        /// </summary>
        private void InstallationRangesForChargeGet(InstallationCharge installCharge, SqlConnection sqlConn)
        {
            // CreateCommand leaves CommandType as Text, which the inline SELECT needs. No
            // transaction is set, and the caller's connection must have no other reader open.
            using (SqlCommand cmd = sqlConn.CreateCommand())
            {
                cmd.CommandText = GetInstallationRangesForChargeGetSQL();
                cmd.CommandTimeout = CommandTimeOut;
                // The charge's current ChargeID is used. For a freshly saved charge, that is the
                // ID written back by the save.
                cmd.Parameters.AddWithValue("@ChargeID", installCharge.ChargeID);

                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        InstallationRange oInstallationRange = ReadInstallationRange(dr);

                        if (oInstallationRange.Type == InstallationRangeTypes.Material)
                        {
                            installCharge.MaterialRanges.Add(oInstallationRange);
                        }
                        else if (oInstallationRange.Type == InstallationRangeTypes.Labor)
                        {
                            installCharge.LaborRanges.Add(oInstallationRange);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Uses the same query, parameter and type routing as InstallationRangesForChargeGet, but
        /// fills a Charge instead of an InstallationCharge. Ranges are appended in MinimumBound
        /// order, and rows of other types are dropped.
        /// </summary>
        private void InstallationRangesForLineLevelChargeGet(Charge charge, SqlConnection sqlConn)
        {
            using (SqlCommand cmd = sqlConn.CreateCommand())
            {
                cmd.CommandText = GetInstallationRangesForChargeGetSQL();
                cmd.CommandTimeout = CommandTimeOut;
                cmd.Parameters.AddWithValue("@ChargeID", charge.ChargeID);

                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        InstallationRange oInstallationRange = ReadInstallationRange(dr);

                        if (oInstallationRange.Type == InstallationRangeTypes.Material)
                        {
                            charge.MaterialRanges.Add(oInstallationRange);
                        }
                        else if (oInstallationRange.Type == InstallationRangeTypes.Labor)
                        {
                            charge.LaborRanges.Add(oInstallationRange);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Maps the row the reader is currently on, so Read must already have returned true. Every
        /// column is converted with no NULL check, so a NULL in any of the five throws
        /// InvalidCastException. RangeType is cast to the enum without range checking, and the
        /// callers route only Material and Labor.
        /// </summary>
        private InstallationRange ReadInstallationRange(SqlDataReader oReader)
        {
            return new InstallationRange
            {
                Type = (InstallationRangeTypes)System.Convert.ToInt32(oReader["RangeType"]),
                MinimumBound = System.Convert.ToDecimal(oReader["MinimumBound"]),
                MaximumBound = System.Convert.ToDecimal(oReader["MaximumBound"]),
                DealerPrice = System.Convert.ToDecimal(oReader["DealerPrice"]),
                CustomerPrice = System.Convert.ToDecimal(oReader["CustomerPrice"])
            };
        }

        #endregion Private methods
    }
} // namespace ZALDETIA.RemoteDataAccessSQL
