/*
 * Reads and writes rows in a local database through a provider-neutral layer: nearly every method
 * opens a connection with GetDBConnection, builds a command with DBFactory for the provider held
 * in m_eCenterpointDBType, and either maps result rows into objects or runs inserts and deletes.
 * It covers client and order-type flags, installation categories with their charges, picking old
 * local quotes for deletion, the installed-language table, ship-day calendars, sales-rep links and
 * a record of started processes. Loading installation categories nests queries: each category
 * calls GetInstallationCharges, which runs one query per category and then
 * InstallationRangesForChargeGet for each charge. Some methods serialize work on the shared
 * m_oLockObject: the localization and process methods always do, while GetLocalQuotesToDelete does
 * so only in VendorMode.
 */
using System;
using System.Data.Common;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Globalization;
using System.Threading;
using Ionic.Zip;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : IDataAccess.IDataAccess
    {
        #region Public Methods

        /// <summary>
        /// Returns the client's RequiresRetention flag, or false when no Clients row matches the ID
        /// or the column is NULL; the GUID literal is formatted for the current provider by
        /// SQLHelper.GetGuidSyntax.
        /// </summary>
        public bool DoesClientRequireRetention(Guid gClientID)
        {
            // Starts false so a missing row or a NULL column both report that no retention is
            // required.
            bool bRet = false;

            using (DbConnection cnn = GetDBConnection())
            {
                // create the required SQL object
                string sSQL = "SELECT RequiresRetention FROM Clients ";
                sSQL += "WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientID);

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn);
                cmd.CommandType = CommandType.Text;

                // create a DataReader to hold the results of the query
                using (DbDataReader dr = cmd.ExecuteReader())
                {
                    // Only the first row is read; the lookup is by ClientID, so at most one row is
                    // expected.
                    if (dr.Read())
                    {
                        if (dr["RequiresRetention"] != DBNull.Value)
                            bRet = Convert.ToBoolean(dr["RequiresRetention"]);
                    }
                }
            }

            return bRet;
        }

        /// <summary>
        /// Same pattern as DoesClientRequireRetention, reading RequireQuoteVerification instead; a
        /// missing client or NULL column gives false.
        /// </summary>
        public bool IsQuoteVerificationRequiredForClient(Guid gClientID)
        {
            bool bRet = false;

            using (DbConnection cnn = GetDBConnection())
            {
                // create the required SQL object
                string sSQL = "SELECT RequireQuoteVerification FROM Clients ";
                sSQL += "WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gClientID);

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn);
                cmd.CommandType = CommandType.Text;

                // create a DataReader to hold the results of the query
                using (DbDataReader dr = cmd.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        if (dr["RequireQuoteVerification"] != DBNull.Value)
                            bRet = Convert.ToBoolean(dr["RequireQuoteVerification"]);
                    }
                }
            }

            return bRet;
        }


        /// <summary>
        /// Looks up RequiresRetention on OrderTypes by integer ID; an unknown ID or a NULL column
        /// returns false.
        /// </summary>
        public bool DoesOrderTypeRequireRetention(int iOrderTypeID)
        {
            bool bRet = false;

            using (DbConnection cnn = GetDBConnection())
            {
                // create the required SQL object
                string sSQL = "SELECT RequiresRetention FROM OrderTypes ";
                // The integer is appended as text, so any int, including zero or a negative value,
                // yields a valid query that simply matches no row if the ID is absent.
                sSQL += "WHERE ID = " + iOrderTypeID.ToString();

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn);
                cmd.CommandType = CommandType.Text;

                // create a DataReader to hold the results of the query
                using (DbDataReader dr = cmd.ExecuteReader())
                {
                    if (dr.Read())
                    {
                        if (dr["RequiresRetention"] != DBNull.Value)
                            bRet = Convert.ToBoolean(dr["RequiresRetention"]);
                    }
                }
            }

            return bRet;
        }

        /// <summary>
        /// Inserts one link row between a user and a client; the GUIDs are written in their default
        /// hyphenated form inside quotes, and duplicates are accepted or refused only by whatever
        /// constraints the table has.
        /// </summary>
        public void InsertUsersToClientsRecord(Guid UserID, Guid ClientID)
        {
            string sSQL;
            // This connection is not wrapped in a using block, so it is closed only by the
            // explicit Close call after the insert succeeds.
            DbConnection cnn = GetDBConnection();

            //create the required SQL Object.
            sSQL = "INSERT INTO UsersToClients (UserID, ClientID) VALUES ('" + UserID.ToString() + "','" + ClientID.ToString() + "')";

            DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn);
            cmd.CommandType = CommandType.Text;

            cmd.ExecuteNonQuery();

            cnn.Close();
        }


        /// <summary>
        /// Builds the folder paths for a quote's non-invoiced charge line and hands them to
        /// SaveLineToFileSystem; it returns true only if that call finishes without throwing, and
        /// any exception is swallowed and reported as false.
        /// </summary>
        public bool SaveLineToFileSystemForNonInvoicedCharge(clsQuotation Quote, clsLineItemMaster LIM, bool SavingToCache)
        {
            bool success = false;

            try
            {
                string sSavePath = msSavePath;
                string sSaveConfigPath = "";
                string sSaveDrawingPath = "";
                string sQuote = "";

                //save the additional charges
                sQuote = Quote.QuotationID.ToString() + "-D\\";

                sSavePath = msSavePath;
                // Without the cache, configurations go under the base path itself rather than the
                // quote folder, while drawings go under the quote's own folder. Because the parts
                // are joined by plain concatenation, msSavePath must already end with a backslash.
                sSaveConfigPath = sSavePath + "UnitConfigurations\\";
                sSaveDrawingPath = sSavePath + sQuote + "LineItemDrawings\\";

                // When saving to the cache, every path is rebased on the cache directory and both
                // configurations and drawings move inside the quote folder; the cache directory
                // must also end with a separator.
                if (SavingToCache)
                {
                    sSavePath = m_oCacheOptions.CacheDirectory;
                    sSaveConfigPath = sSavePath + sQuote + "UnitConfigurations\\";
                    sSaveDrawingPath = sSavePath + sQuote + "LineItemDrawings\\";
                }

                // A fresh, empty line item is passed in; SaveLineToFileSystem receives the master
                // record and this new object.
                clsLineItem li = new clsLineItem();
                SaveLineToFileSystem(LIM, sSavePath + sQuote, SavingToCache, ref success, sSaveConfigPath, sSaveDrawingPath, li);

                // Set after the call regardless of what SaveLineToFileSystem wrote into the ref
                // argument, so the result reflects only whether an exception was thrown.
                success = true;
            }
            catch
            {
            }
            return success;

        }

        #endregion

        #region Private methods

        /// <summary>
        /// Get all of the defined installation categories.
        /// </summary>
        /// <param name="licenseID">The license id of the client if specified.</param>
        /// <param name="useLicenseFiltering">Specify whether or not to filter the Categories by the license id.</param>
        public InstallationCategoryList GetInstallationCategories(int licenseID, bool useLicenseFiltering, Guid? clientID)
        {
            // Each returned category carries its charges, loaded by GetInstallationCharges after
            // the category rows are read.
            InstallationCategoryList categories = new InstallationCategoryList();

            using (DbConnection cnn = GetDBConnection())
            {
                string sSQL = "SELECT * FROM InstallationCategories ";
                // The @LicenseID clauses give three modes: NULL means no license filter, 0 keeps
                // only categories with no LicenseID, and a positive value keeps only that
                // license's rows. A negative value fits none of the three, so filtering with one
                // returns no categories.
                sSQL += "WHERE (@LicenseID IS NULL OR ";
                sSQL += "(@LicenseID = 0 AND LicenseID IS NULL) OR ";
                sSQL += "(@LicenseID > 0 AND LicenseID = @LicenseID)) ";
                // With @ClientID NULL only categories that have no ClientID are returned; with a
                // client given, only that client's own rows match, not the ones without a
                // ClientID.
                sSQL += "AND ((ClientID IS NULL AND @ClientID IS NULL ) OR ClientID = @ClientID)";
                sSQL += "ORDER BY CategoryName";

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn);
                cmd.CommandType = CommandType.Text;

                // The named parameter is added once but referenced several times in the SQL text,
                // so the value set below applies to every @LicenseID occurrence.
                DbParameter param = DBFactory.GetParameter(m_eCenterpointDBType, "LicenseID");
                param.DbType = DbType.Int32;
                cmd.Parameters.Add(param);

                DbParameter param2 = DBFactory.GetParameter(m_eCenterpointDBType, "ClientID");
                param2.DbType = DbType.Guid;
                cmd.Parameters.Add(param2);

                // When filtering is off the parameter is sent as NULL, which the first WHERE
                // clause turns into "match every license".
                if (useLicenseFiltering == true)
                {
                    param.Value = licenseID;
                }
                else
                {
                    param.Value = DBNull.Value;
                }



                // A null clientID goes to the database as DBNull so the IS NULL branch of the
                // client condition applies.
                if (clientID != null)
                {
                    param2.Value = clientID;
                }
                else
                {
                    param2.Value = DBNull.Value;
                }

                using (DbDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        InstallationCategory category = new InstallationCategory();

                        category.CategoryID = Convert.ToInt32(dr["ID"]);
                        category.CategoryName = Convert.ToString(dr["CategoryName"]);

                        if (dr["ClientID"] != DBNull.Value)
                        {
                            // The GUID is rebuilt from the column's string form, which handles
                            // providers that return it as text as well as those returning a Guid.
                            category.ClientID = new Guid(dr["ClientID"].ToString());
                        }

                        categories.Add(category);
                    }
                }

                // Charges are fetched after the category reader is disposed;
                // GetInstallationCharges opens its own connection, so this costs one extra query
                // per category.
                foreach (InstallationCategory category in categories)
                {
                    category.Charges = GetInstallationCharges(category.CategoryID);
                }
            }

            return categories;
        }


        /// <summary>
        /// Loads every charge for one category, ordered by name, mapping the dealer and customer
        /// halves of each row into an InstallationCharge and then attaching its ranges.
        /// </summary>
        private InstallationChargeList GetInstallationCharges(int CategoryID)
        {
            InstallationChargeList charges = new InstallationChargeList();
            using (DbConnection cnn = GetDBConnection())
            {
                string sSQL = "SELECT * FROM InstallationChargesV2 WHERE CategoryID = " + CategoryID.ToString() + " ORDER BY ChargeName";

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn);
                cmd.CommandType = CommandType.Text;

                using (DbDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        InstallationCharge charge = new InstallationCharge();

                        // The ID, name, charge type, charge quantity, markup flag and tax
                        // selection for both dealer and customer are read without a NULL check; a
                        // NULL in any of the numeric or boolean ones would make Convert throw,
                        // while a NULL name becomes an empty string.
                        charge.ChargeID = Convert.ToInt32(dr["InstallationChargeID"]);
                        charge.ChargeName = Convert.ToString(dr["ChargeName"]);
                        if (dr["CategoryID"] != DBNull.Value)
                        {
                            charge.CategoryID = Convert.ToInt32(dr["CategoryID"]);
                        }

                        // Integer columns are cast straight to the enum types, so a stored number
                        // with no matching enum member still produces that enum value rather than
                        // an error.
                        charge.DealerChargeType = (InstallationChargeTypes)Convert.ToInt32(dr["DealerChargeType"]);
                        // Optional dealer fields are set only when the column holds a value;
                        // otherwise the property keeps whatever default InstallationCharge gives
                        // it.
                        if (dr["DealerMaterialType"] != DBNull.Value)
                        {
                            charge.DealerMaterialType = (InstallationMaterialTypes)Convert.ToInt32(dr["DealerMaterialType"]);
                        }
                        if (dr["DealerMaterialPrice"] != DBNull.Value)
                        {
                            charge.DealerMaterialPrice = Convert.ToDecimal(dr["DealerMaterialPrice"]);
                        }
                        if (dr["DealerMaterialPercent"] != DBNull.Value)
                        {
                            charge.DealerMaterialPercent = Convert.ToDecimal(dr["DealerMaterialPercent"]);
                        }
                        if (dr["DealerMaterialUsesChargeQty"] != DBNull.Value)
                        {
                            charge.DealerMaterialUsesChargeQty = Convert.ToBoolean(dr["DealerMaterialUsesChargeQty"]);
                        }
                        if (dr["DealerLaborType"] != DBNull.Value)
                        {
                            charge.DealerLaborType = (InstallationLaborTypes)Convert.ToInt32(dr["DealerLaborType"]);
                        }
                        if (dr["DealerLaborPrice"] != DBNull.Value)
                        {
                            charge.DealerLaborPrice = Convert.ToDecimal(dr["DealerLaborPrice"]);
                        }
                        if (dr["DealerLaborPercent"] != DBNull.Value)
                        {
                            charge.DealerLaborPercent = Convert.ToDecimal(dr["DealerLaborPercent"]);
                        }
                        if (dr["DealerLaborUsesChargeQty"] != DBNull.Value)
                        {
                            charge.DealerLaborUsesChargeQty = Convert.ToBoolean(dr["DealerLaborUsesChargeQty"]);
                        }
                        if (dr["DealerQuantityType"] != DBNull.Value)
                        {
                            charge.DealerQuantityType = (InstallationQuantityTypes)Convert.ToInt32(dr["DealerQuantityType"]);
                        }
                        charge.DealerChargeQuantity = Convert.ToDecimal(dr["DealerChargeQuantity"]);
                        charge.DealerApplyMarkupsDiscounts = Convert.ToBoolean(dr["DealerApplyMarkupsDiscounts"]);
                        charge.DealerTaxSelection = (InstallationTaxSelections)Convert.ToInt32(dr["DealerTaxSelection"]);

                        // The customer side mirrors the dealer side column for column, with the
                        // same required and optional split.
                        charge.CustomerChargeType = (InstallationChargeTypes)Convert.ToInt32(dr["CustomerChargeType"]);
                        if (dr["CustomerMaterialType"] != DBNull.Value)
                        {
                            charge.CustomerMaterialType = (InstallationMaterialTypes)Convert.ToInt32(dr["CustomerMaterialType"]);
                        }
                        if (dr["CustomerMaterialPrice"] != DBNull.Value)
                        {
                            charge.CustomerMaterialPrice = Convert.ToDecimal(dr["CustomerMaterialPrice"]);
                        }
                        if (dr["CustomerMaterialPercent"] != DBNull.Value)
                        {
                            charge.CustomerMaterialPercent = Convert.ToDecimal(dr["CustomerMaterialPercent"]);
                        }
                        if (dr["CustomerMaterialUsesChargeQty"] != DBNull.Value)
                        {
                            charge.CustomerMaterialUsesChargeQty = Convert.ToBoolean(dr["CustomerMaterialUsesChargeQty"]);
                        }
                        if (dr["CustomerLaborType"] != DBNull.Value)
                        {
                            charge.CustomerLaborType = (InstallationLaborTypes)Convert.ToInt32(dr["CustomerLaborType"]);
                        }
                        if (dr["CustomerLaborPrice"] != DBNull.Value)
                        {
                            charge.CustomerLaborPrice = Convert.ToDecimal(dr["CustomerLaborPrice"]);
                        }
                        if (dr["CustomerLaborPercent"] != DBNull.Value)
                        {
                            charge.CustomerLaborPercent = Convert.ToDecimal(dr["CustomerLaborPercent"]);
                        }
                        if (dr["CustomerLaborUsesChargeQty"] != DBNull.Value)
                        {
                            charge.CustomerLaborUsesChargeQty = Convert.ToBoolean(dr["CustomerLaborUsesChargeQty"]);
                        }
                        if (dr["CustomerQuantityType"] != DBNull.Value)
                        {
                            charge.CustomerQuantityType = (InstallationQuantityTypes)Convert.ToInt32(dr["CustomerQuantityType"]);
                        }
                        charge.CustomerChargeQuantity = Convert.ToDecimal(dr["CustomerChargeQuantity"]);
                        charge.CustomerApplyMarkupsDiscounts = Convert.ToBoolean(dr["CustomerApplyMarkupsDiscounts"]);
                        charge.CustomerTaxSelection = (InstallationTaxSelections)Convert.ToInt32(dr["CustomerTaxSelection"]);

                        charges.Add(charge);
                    }
                }

                // The reader has been disposed by this point, so the same open connection is free
                // to run the range query for each charge.
                foreach (InstallationCharge charge in charges)
                {
                    InstallationRangesForChargeGet(charge, cnn);
                }
            }

            return charges;
        }

        /// <summary>
        /// Retrieves a list of Quotes on the local database that are there completely and are untouched...they can be deleted.
        /// </summary>
        /// <returns></returns>
        public List<Guid> GetLocalQuotesToDelete(Int32 DaysToHold, bool includeErrorQuotes)
        {
            List<Guid> quoteIds = new List<Guid>();

            // In VendorMode the query runs under m_oLockObject; the matching Exit is in the
            // finally block so the lock is released even if the query throws.
            if (VendorMode)
            {
                Monitor.Enter(m_oLockObject);
            }
            try
            {

                DbDataReader dr = null;

                using (DbConnection cnn = GetDBConnection())
                {
                    DateTime dQuotesOlderThan = System.DateTime.Now;
                    // The cutoff is now minus DaysToHold days; for example 30 moves it 30 days
                    // back, 0 makes the cutoff the current moment, and a negative value would
                    // place it in the future.
                    dQuotesOlderThan = dQuotesOlderThan.AddDays(((Int32)(DaysToHold * (-1))));

                    // Dirty values 0 and NULL are always eligible; value 2 is added below only
                    // when quotes are not being saved to and opened from the cache.
                    string sql = "SELECT QuoteID FROM Quotes WHERE (Dirty = 0 OR Dirty IS NULL";

                    if (!m_oCacheOptions.SaveAndOpenQuoteFromCache)
                    {
                        //we only want to delete quotes that that have been uploaded - not quotes that were saved to the cache
                        sql += " OR Dirty = 2";
                    }

                    // The cutoff is formatted with the invariant culture as month/day/year and
                    // 12-hour time with an AM/PM marker, so an hour of 14 is written as "02"
                    // followed by "PM", and DBFactory.GetDateSyntax wraps it as a date literal for
                    // the provider. Quotes with a LastServerUpdate are judged by it; only those
                    // without one fall back to CreationDate.
                    sql += ") AND (( LastServerUpdate is not null and LastServerUpdate < " + DBFactory.GetDateSyntax(m_eCenterpointDBType, dQuotesOlderThan.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)) + ") or ( LastServerUpdate is null and CreationDate < " + DBFactory.GetDateSyntax(m_eCenterpointDBType, dQuotesOlderThan.ToString("MM/dd/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture)) + "))";

                    if (!includeErrorQuotes)
                    {
                        // Without error quotes, only rows whose ErrorStatus is NULL or 0 remain.
                        sql += " And (ErrorStatus is null OR ErrorStatus = 0)";
                    }

                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, cnn);
                    cmd.CommandType = CommandType.Text;

                    dr = cmd.ExecuteReader();
                    while (dr.Read())
                    {
                        // Column 0 is read as a Guid directly, so the provider must return QuoteID
                        // as a Guid type.
                        quoteIds.Add(dr.GetGuid(0));
                    }

                    dr.Close();
                }
            }
            finally
            {
                if (VendorMode)
                {
                    Monitor.Exit(m_oLockObject);
                }
            }
            return quoteIds;
        }

        /// <summary>
        /// Returns the languages stored in Localizations, optionally leaving out the parent
        /// entries, while holding m_oLockObject so it cannot interleave with
        /// UpdateInstalledLanguages.
        /// </summary>
        public List<FENMEROCultureInfo> GetLocalizations(bool includeParents)
        {
            List<FENMEROCultureInfo> lstCultures = new List<FENMEROCultureInfo>();
            lock (m_oLockObject)
            {
                using (DbConnection cnn = GetDBConnection())
                {
                    string sql;
                    if (includeParents)
                    {
                        sql = "SELECT LCID, IsParent, ParentID FROM Localizations";
                    }
                    else
                    {
                        // Rows with IsParent NULL count as non-parents and are kept in this
                        // filtered query.
                        sql = "SELECT LCID, IsParent, ParentID FROM Localizations where (IsParent is null or IsParent = 0)";
                    }

                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sql, cnn);
                    cmd.CommandType = CommandType.Text;

                    using (DbDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            bool isParent = false;
                            int? parentId = null;

                            if (!(dr.IsDBNull(1)))
                            {
                                // IsParent is stored as an integer; any non-zero value becomes
                                // true and a NULL leaves it false.
                                isParent = Convert.ToBoolean(dr.GetInt32(1));
                            }

                            if (!(dr.IsDBNull(2)))
                            {
                                // A NULL ParentID stays null, meaning the culture has no parent
                                // recorded.
                                parentId = dr.GetInt32(2);
                            }

                            // Column 0 is read with GetInt32 without a NULL check, so every row
                            // must have an LCID.
                            FENMEROCultureInfo ci = new FENMEROCultureInfo(dr.GetInt32(0), isParent, parentId);
                            lstCultures.Add(ci);

                        }
                    }
                }
            }
            return lstCultures;
        }

        /// <summary>
        /// Replaces the whole Localizations table with the given list: every existing row is
        /// deleted first, then one row is inserted per culture, all under m_oLockObject.
        /// </summary>
        public void UpdateInstalledLanguages(List<FENMEROCultureInfo> alInstalledLanguages)
        {
            lock (m_oLockObject)
            {
                using (DbConnection cnn = GetDBConnection())
                {
                    string sQuery = "DELETE FROM Localizations";

                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sQuery, cnn);
                    cmd.CommandType = CommandType.Text;
                    cmd.ExecuteNonQuery();

                    // A single command and parameter set is reused for every insert; only the
                    // parameter values change from one culture to the next.
                    cmd = DBFactory.GetCommand(m_eCenterpointDBType);
                    cmd.CommandType = CommandType.Text;
                    cmd.Connection = cnn;
                    // The parameters are unnamed and bound by position to the ? placeholders, so
                    // they must be added in the same order as the column list: LCID, CultureName,
                    // DisplayName, IsParent, ParentID.
                    DbParameter lcidParam = DBFactory.GetParameter(m_eCenterpointDBType);
                    lcidParam.DbType = DbType.Int32;
                    cmd.Parameters.Add(lcidParam);
                    DbParameter cultureParam = DBFactory.GetParameter(m_eCenterpointDBType);
                    cultureParam.DbType = DbType.String;
                    cmd.Parameters.Add(cultureParam);
                    DbParameter displayNameParam = DBFactory.GetParameter(m_eCenterpointDBType);
                    displayNameParam.DbType = DbType.String;
                    cmd.Parameters.Add(displayNameParam);
                    DbParameter isParentParam = DBFactory.GetParameter(m_eCenterpointDBType);
                    isParentParam.DbType = DbType.Int32;
                    cmd.Parameters.Add(isParentParam);
                    DbParameter parentIDParam = DBFactory.GetParameter(m_eCenterpointDBType);
                    parentIDParam.DbType = DbType.Int32;
                    cmd.Parameters.Add(parentIDParam);

                    foreach (FENMEROCultureInfo ci in alInstalledLanguages)
                    {
                        cmd.CommandText = "INSERT INTO Localizations (LCID, CultureName, DisplayName, IsParent, ParentID) VALUES (?, ?, ?, ?, ?)";
                        // The invariant culture is skipped, so it never gets a row even when it
                        // appears in the list.
                        if (ci.LCID != CultureInfo.InvariantCulture.LCID)
                        {
                            lcidParam.Value = ci.LCID;
                            cultureParam.Value = ci.Name;
                            displayNameParam.Value = ci.DisplayName;
                            // The boolean IsParent is written as 1 or 0, matching the integer form
                            // that GetLocalizations reads back.
                            isParentParam.Value = Convert.ToInt32(ci.IsParent);
                            if (ci.ParentId != null)
                            {
                                parentIDParam.Value = ci.ParentId.Value;
                            }
                            else
                            {
                                parentIDParam.Value = DBNull.Value;
                            }

                            cmd.ExecuteNonQuery();
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Builds the ship-day calendar for a client from its default ship address, falling back to
        /// one of its other addresses when none is marked as default; with no address at all, every
        /// day keeps ClientShipCalenderData's default.
        /// </summary>
        public ClientShipCalenderData GetClientDefaultShipCalendarData(Guid ClientID)
        {
            ClientShipCalenderData CalenderData = new ClientShipCalenderData();
            using (DbConnection cnn = GetDBConnection())
            {
                bool bFound = false;

                // Query for default ship address
                string sSQL = "SELECT * FROM ClientsShipAddresses WHERE DefaultShipAddress = 1 AND ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);

                DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn);
                cmd.CommandType = CommandType.Text;

                using (DbDataReader drOrder = cmd.ExecuteReader())
                {
                    // If several addresses are flagged as default, every row is read in turn and
                    // later rows overwrite values set by earlier ones, so a day ends with the
                    // value from the last row that had it non-NULL.
                    while (drOrder.Read())
                    {
                        bFound = true;
                        if (drOrder["ShipMonday"] != DBNull.Value)
                        {
                            // The column is unboxed to int before converting, so it must come back
                            // as a 32-bit integer; any other stored numeric type would fail the
                            // cast. Non-zero means the day is a ship day.
                            CalenderData.ShipMonday = Convert.ToBoolean((int)drOrder["ShipMonday"]);
                        }
                        if (drOrder["ShipTuesday"] != DBNull.Value)
                        {
                            CalenderData.ShipTuesday = Convert.ToBoolean((int)drOrder["ShipTuesday"]);
                        }
                        if (drOrder["ShipWenesday"] != DBNull.Value)
                        {
                            CalenderData.ShipWenesday = Convert.ToBoolean((int)drOrder["ShipWenesday"]);
                        }
                        if (drOrder["ShipThursday"] != DBNull.Value)
                        {
                            CalenderData.ShipThursday = Convert.ToBoolean((int)drOrder["ShipThursday"]);
                        }
                        if (drOrder["ShipFriday"] != DBNull.Value)
                        {
                            CalenderData.ShipFriday = Convert.ToBoolean((int)drOrder["ShipFriday"]);
                        }
                        if (drOrder["ShipSaturday"] != DBNull.Value)
                        {
                            CalenderData.ShipSaturday = Convert.ToBoolean((int)drOrder["ShipSaturday"]);
                        }
                        if (drOrder["ShipSunday"] != DBNull.Value)
                        {
                            CalenderData.ShipSunday = Convert.ToBoolean((int)drOrder["ShipSunday"]);
                        }
                    }
                }


                //Some customers have ship addresses but have failed to check one of them as the default.  This causes problems when the app tries to look up the shipping calendar 
                //and it can not find one.  This was only causing a db exception in the error logs.
                //To fix, I have modified the query to get the first shipping address for the client and use it as the default if we do not
                //find one in the query above.

                if (bFound == false)
                {
                    // The providers take different TOP/LIMIT syntax, so the fallback query is built
                    // per database type.
                    if (m_eCenterpointDBType == DataProviderType.SqlServer)
                    {
                        // The fallback has no ORDER BY, so which address is taken when the client
                        // has several is left to the database.
                        sSQL = "SELECT TOP 1 * FROM ClientsShipAddresses WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
                    }
                    else if (m_eCenterpointDBType == DataProviderType.SQLite)
                    {
                        sSQL = "SELECT * FROM ClientsShipAddresses WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID) + " LIMIT 1";
                    }
                    else
                    {
                        sSQL = "SELECT TOP (1) * FROM ClientsShipAddresses WHERE ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
                    }

                    cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn);
                    cmd.CommandType = CommandType.Text;

                    using (DbDataReader drOrder = cmd.ExecuteReader())
                    {
                        while (drOrder.Read())
                        {
                            bFound = true;
                            if (drOrder["ShipMonday"] != DBNull.Value)
                            {
                                CalenderData.ShipMonday = Convert.ToBoolean((int)drOrder["ShipMonday"]);
                            }
                            if (drOrder["ShipTuesday"] != DBNull.Value)
                            {
                                CalenderData.ShipTuesday = Convert.ToBoolean((int)drOrder["ShipTuesday"]);
                            }
                            if (drOrder["ShipWenesday"] != DBNull.Value)
                            {
                                CalenderData.ShipWenesday = Convert.ToBoolean((int)drOrder["ShipWenesday"]);
                            }
                            if (drOrder["ShipThursday"] != DBNull.Value)
                            {
                                CalenderData.ShipThursday = Convert.ToBoolean((int)drOrder["ShipThursday"]);
                            }
                            if (drOrder["ShipFriday"] != DBNull.Value)
                            {
                                CalenderData.ShipFriday = Convert.ToBoolean((int)drOrder["ShipFriday"]);
                            }
                            if (drOrder["ShipSaturday"] != DBNull.Value)
                            {
                                CalenderData.ShipSaturday = Convert.ToBoolean((int)drOrder["ShipSaturday"]);
                            }
                            if (drOrder["ShipSunday"] != DBNull.Value)
                            {
                                CalenderData.ShipSunday = Convert.ToBoolean((int)drOrder["ShipSunday"]);
                            }
                        }
                    }
                }
            }
            return CalenderData;
        }
        /// <summary>
        /// Reads the ship days of one specific ship address by its ID; if no row matches, the
        /// calendar is returned with its default values.
        /// </summary>
        public ClientShipCalenderData GetClientShipCalendarData(Guid ID)
        {
            ClientShipCalenderData CalenderData = new ClientShipCalenderData();
            string sSQL = "";
            using (DbConnection cnn = GetDBConnection())
            {
                if (m_eCenterpointDBType == DataProviderType.SqlServer)
                {
                    sSQL = "SELECT TOP 1 * FROM ClientsShipAddresses WHERE ID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ID);
                }
                else if (m_eCenterpointDBType == DataProviderType.SQLite)
                {
                    sSQL = "SELECT * FROM ClientsShipAddresses WHERE ID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ID) + " LIMIT 1";
                }
                else
                {
                    sSQL = "SELECT TOP (1) * FROM ClientsShipAddresses WHERE ID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ID);
                }

                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn))
                {
                    cmd.CommandType = CommandType.Text;

                    using (DbDataReader drOrder = cmd.ExecuteReader())
                    {
                        // At most one row is expected, so only the first row is read and no other
                        // lookup follows when it is missing.
                        if (drOrder.Read())
                        {
                            if (drOrder["ShipMonday"] != DBNull.Value)
                            {
                                CalenderData.ShipMonday = Convert.ToBoolean((int)drOrder["ShipMonday"]);
                            }
                            if (drOrder["ShipTuesday"] != DBNull.Value)
                            {
                                CalenderData.ShipTuesday = Convert.ToBoolean((int)drOrder["ShipTuesday"]);
                            }
                            if (drOrder["ShipWenesday"] != DBNull.Value)
                            {
                                CalenderData.ShipWenesday = Convert.ToBoolean((int)drOrder["ShipWenesday"]);
                            }
                            if (drOrder["ShipThursday"] != DBNull.Value)
                            {
                                CalenderData.ShipThursday = Convert.ToBoolean((int)drOrder["ShipThursday"]);
                            }
                            if (drOrder["ShipFriday"] != DBNull.Value)
                            {
                                CalenderData.ShipFriday = Convert.ToBoolean((int)drOrder["ShipFriday"]);
                            }
                            if (drOrder["ShipSaturday"] != DBNull.Value)
                            {
                                CalenderData.ShipSaturday = Convert.ToBoolean((int)drOrder["ShipSaturday"]);
                            }
                            if (drOrder["ShipSunday"] != DBNull.Value)
                            {
                                CalenderData.ShipSunday = Convert.ToBoolean((int)drOrder["ShipSunday"]);
                            }
                        }
                    }
                }
            }
            return CalenderData;
        }

        /// <summary>
        /// Finds the SalesRepID for a sales-rep code, returning Guid.Empty when no row matches.
        /// </summary>
        public Guid GetSalesRepID(string SalesRepCode)
        {

            Guid SalesRepID = System.Guid.Empty;

            using (DbConnection cnn = GetDBConnection())
            {
                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType))
                {

                    string sSQL = "SELECT SalesRepID FROM SalesRep WHERE SalesRepCode = @SalesRepCode";

                    cmd.CommandText = sSQL;
                    cmd.Connection = cnn;
                    cmd.CommandType = CommandType.Text;

                    DbParameter param = DBFactory.GetParameter(m_eCenterpointDBType, "SalesRepCode");
                    param.DbType = DbType.String;
                    // A null code is sent as DBNull; an equality comparison with NULL matches no
                    // row in SQL, so the result is Guid.Empty.
                    param.Value = (object)SalesRepCode ?? DBNull.Value;
                    cmd.Parameters.Add(param);

                    using (DbDataReader dr = cmd.ExecuteReader())
                    {

                        // Only the first match is used if several reps share a code.
                        if (dr.Read())
                        {
                            // The ID is parsed from the column's text; a NULL column would give an
                            // empty string, which the Guid constructor rejects with a
                            // FormatException.
                            SalesRepID = new Guid(dr["SalesRepID"].ToString());

                        }
                    }
                }
            }

            return SalesRepID;
        }
        /// <summary>
        /// Links the client to each sales rep in the list by inserting one row per entry on a
        /// single shared connection; an empty list inserts nothing.
        /// </summary>
        public void SaveClientToSalesRep(Guid ClientID, NameGUIDList alData)
        {
            string sSQL;
            DbCommand cmd;

            //create the required SQL Object.

            using (DbConnection cnn = GetDBConnection())
            {
                foreach (NameGUID ngd in alData)
                {
                    // No existing link is checked first, so a rep already linked, or listed twice,
                    // is inserted again unless a table constraint refuses it.
                    sSQL = "INSERT INTO ClientsToSalesRep (ClientID, SalesRepID) VALUES ('" + ClientID.ToString() + "','" + ngd.ID.ToString() + "')";

                    // Each insert gets its own command, disposed after it runs, so if one insert
                    // fails the earlier ones stay saved and the rest are skipped.
                    using (cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn))
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }
        /// <summary>
        /// Records a started process against a dealer vendor, storing the process start time and OS
        /// process ID, under m_oLockObject.
        /// </summary>
        public void DealerVendorProcessAdded(Int32 dealerVendorID, Process process)
        {
            lock (m_oLockObject)
            {
                // A null process or one that has already exited is ignored and nothing is written.
                if (process != null && !process.HasExited)
                {
                    string sSQL;

                    //create the required SQL Object.

                    using (DbConnection cnn = GetDBConnection())
                    {
                        // Positional placeholders, so the three parameters below must be added in
                        // the order DealerVendorID, StartTime, ProcessID.
                        sSQL = "INSERT INTO DealerVendorProcesses (DealerVendorID, StartTime, ProcessID) VALUES (?, ?, ?)";

                        using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, cnn))
                        {

                            cmd.CommandType = CommandType.Text;

                            DbParameter param = DBFactory.GetParameter(m_eCenterpointDBType);
                            param.DbType = DbType.Int32;
                            param.Value = dealerVendorID;
                            cmd.Parameters.Add(param);

                            DbParameter parm2 = DBFactory.GetParameter(m_eCenterpointDBType);
                            // SQL CE gets a DateTime parameter for the start time; every other
                            // provider is given DbType.Date.
                            if (m_eCenterpointDBType == DataProviderType.SQLCE)
                            {
                                parm2.DbType = DbType.DateTime;
                            }
                            else
                            {
                                parm2.DbType = DbType.Date;
                            }

                            parm2.Value = process.StartTime;
                            cmd.Parameters.Add(parm2);

                            DbParameter param3 = DBFactory.GetParameter(m_eCenterpointDBType);
                            param3.DbType = DbType.Int32;
                            param3.Value = process.Id;
                            cmd.Parameters.Add(param3);

                            cmd.ExecuteNonQuery();
                        }
                    }
                }
            }
        }

        #endregion
    }
}
