/*
 * Reads and writes pricing margins, brands, user preferences, pricing preferences, excluded dates,
 * shipping branches, zones and methods, deferred conversions and pay terms, mapping each result
 * into CommonLibrary objects or a DataSet. Many public methods take m_oLockObject, get a
 * connection from GetDBConnection and hand it to an overload that takes a DbConnection, then
 * release it through CloseDBConnection or a using block. The connection-taking overloads hold the
 * SQL and the row mapping, so code that already has a connection can reuse them. Every DBFactory
 * and SQLHelper call is given m_eCenterpointDBType to pick the database dialect. Excluded dates
 * are cached per UserID in m_oDataAccessCache, and deferred conversions are kept in
 * m_lDeferredConversionData once loaded.
 */
using System;
using System.Globalization;

using System.Data;
using System.Data.Common;
using System.Text;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Brands;







namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// Summary description for DataAccess.
    /// </summary>
    public partial class clsDataAccess : IDataAccess.IDataAccess
    {
        #region Margins

        /// <summary>
        /// Saves the system wide margins settings
        /// </summary>
        /// <param name="dMinPct">The lowest allowed marginin percentage on System level</param>
        /// <param name="dMaxPct">The highest allowed marginin percentage on System level</param>
        /// <param name="dMinAmt">The lowest allowed marginin amount on System level</param>
        /// <param name="dMaxAmt">The highest allowed marginin amount on System level</param>
        /// <param name="Connection">Open DbConnection to use for this request</param>
        /// <returns>True if successful. Throws exceptions on error</returns>
        public bool SaveSystemMarginSettings(double dMinPct, double dMaxPct, double dMinAmt, double dMaxAmt, System.Data.Common.DbConnection Connection)
        {
            string strSQL;

            // The row count decides the statement. The settings are kept as a single record: the
            // UPDATE below has no WHERE, so it rewrites every row, and the INSERT runs only when
            // the table is empty.
            strSQL = "SELECT Count(1) FROM SystemPricingSettings";

            using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, strSQL, Connection))
            {
                cmd.CommandType = CommandType.Text;
                // ExecuteScalar returns the count as an object, and Convert.ToInt32 turns it into
                // an int. A count of 1 picks the UPDATE; a count of 0 picks the INSERT.
                if (Convert.ToInt32(cmd.ExecuteScalar()) > 0)
                {
                    strSQL = "UPDATE SystemPricingSettings SET " +
                        "MinMarkupPct = @MinPct, " +
                        "MaxMarkupPct = @MaxPct, " +
                        "MinMarkupAmt = @MinAmt, " +
                        "MaxMarkupAmt = @MaxAmt"
                        ;
                }
                else
                {
                    strSQL = "INSERT INTO SystemPricingSettings (" +
                        "MinMarkupPct, MaxMarkupPct, MinMarkupAmt, MaxMarkupAmt) " +
                        "VALUES (" +
                        "@MinPct, @MaxPct, @MinAmt, @MaxAmt" +
                        ")";
                }
                // The same command object is reused. Its text is swapped here, and parameters are
                // added only now, so the count query ran with none.
                cmd.CommandText = strSQL;

                // Minimums use double.MinValue to mean "no value" and store it as NULL. For
                // example, dMinPct = double.MinValue gives @MinPct = DBNull, while dMinPct = 5
                // stores 5.
                if (dMinPct != double.MinValue)
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MinPct", dMinPct));
                else
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MinPct", DBNull.Value));

                // Maximums use double.MaxValue, not MinValue, as the "no value" marker. Passing
                // double.MinValue for a maximum therefore stores that number itself rather than
                // NULL.
                if (dMaxPct != double.MaxValue)
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MaxPct", dMaxPct));
                else
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MaxPct", DBNull.Value));

                if (dMinAmt != double.MinValue)
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MinAmt", dMinAmt));
                else
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MinAmt", DBNull.Value));

                if (dMaxAmt != double.MaxValue)
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MaxAmt", dMaxAmt));
                else
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@MaxAmt", DBNull.Value));

                cmd.ExecuteNonQuery();
            }
            // Always returns true when it finishes; any failure arrives as an exception from
            // ExecuteScalar or ExecuteNonQuery instead.
            return true;
        }

        /// <summary>
        /// Saves the system wide margins settings
        /// </summary>
        /// <param name="dMinPct">The lowest allowed marginin percentage on System level</param>
        /// <param name="dMaxPct">The highest allowed marginin percentage on System level</param>
        /// <param name="dMinAmt">The lowest allowed marginin amount on System level</param>
        /// <param name="dMaxAmt">The highest allowed marginin amount on System level</param>
        /// <returns>True if successful. Throws exceptions on error</returns>
        public bool SaveSystemMarginSettings(double dMinPct, double dMaxPct, double dMinAmt, double dMaxAmt)
        {
            // Holding m_oLockObject keeps callers of this instance from running the connection
            // open, save and close steps at the same time.
            lock (m_oLockObject)
            {
                System.Data.Common.DbConnection oPPlusConnection = GetDBConnection();
                bool bReturn = SaveSystemMarginSettings(dMinPct, dMaxPct, dMinAmt, dMaxAmt, oPPlusConnection);
                CloseDBConnection(oPPlusConnection);
                return bReturn;
            }
        }

        #endregion

        /// <summary>
        /// Locks, gets a connection, delegates to the overload that takes a connection, then closes
        /// it through CloseDBConnection.
        /// </summary>
        public bool SaveBrands(CPBrandList Brands)
        {
            lock (m_oLockObject)
            {
                DbConnection oPPlusConnection = GetDBConnection();
                bool bReturn = SaveBrands(Brands, oPPlusConnection);
                CloseDBConnection(oPPlusConnection);
                return bReturn;
            }
        }

        /// <summary>
        /// The existing list is replaced wholesale: every Brands row is deleted first and then each
        /// brand in Brands is inserted. An empty list leaves the table empty. A BrandID that
        /// appears twice in the list fails at Update, and the delete is then rolled back.
        /// </summary>
        public bool SaveBrands(CPBrandList Brands, DbConnection Connection)
        {
            DbCommand oCommand;
            DataSet oDS;
            DataRow oRow;
            string sSQL = "Delete from Brands";

            // The delete and the inserts run in one transaction on the caller's connection. Each
            // command must have this transaction set, or the provider can refuse to run it while
            // the transaction is pending.
            DbTransaction oTransaction = Connection.BeginTransaction();
            try
            {
                oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
                oCommand.Transaction = oTransaction;
                oCommand.ExecuteNonQuery();

                // "where 1=0" returns no rows but still gives the adapter the Brands column
                // layout, so Fill creates an empty DataTable with matching columns to add new rows
                // into.
                sSQL = "Select * from Brands where 1=0";
                oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection);
                oCommand.CommandType = CommandType.Text;
                oCommand.Transaction = oTransaction;

                // The adapter is built on the schema query, which already carries the transaction.
                using (DbDataAdapter oDA = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
                {
                    oDS = new DataSet();
                    // Update needs commands for the rows added below, so BuildCommand is called on
                    // the adapter before Fill and Update.
                    DBFactory.BuildCommand(m_eCenterpointDBType, oDA);
                    // AddWithKey makes Fill also load primary key information from the schema into
                    // the empty DataTable.
                    oDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    oDA.Fill(oDS, "Brands");

                    foreach (CPBrand oBrand in Brands)
                    {
                        // NewRow takes the column set of the filled table, so the names assigned
                        // next must exist in the Brands table.
                        oRow = oDS.Tables[0].NewRow();
                        oRow["BrandID"] = oBrand.BrandID;
                        oRow["DisplayName"] = oBrand.DisplayName;
                        // An Unknown status leaves BrandStatus at the DataTable column default,
                        // DBNull unless the schema supplied a default. Any other status is stored
                        // as its enum integer.
                        if (oBrand.Status != BrandStatus.Unknown)
                            oRow["BrandStatus"] = (int)oBrand.Status;
                        oRow["PKVendorBackendName"] = oBrand.PKVendorBackendName;
                        oRow["ProductTreeImageLocation"] = oBrand.ProductTreeImageLocation;

                        oDS.Tables[0].Rows.Add(oRow);
                    }
                    // Update sends one insert for each row in the Added state, all inside the open
                    // transaction.
                    oDA.Update(oDS, "Brands");
                }
                // Commit happens only after both the delete and all inserts succeed, so readers
                // never see a half-written brand list.
                oTransaction.Commit();
            }
            catch
            {
                // Rolling back undoes the delete, so the old brands come back. The bare throw then
                // passes the original exception on with its stack intact.
                oTransaction.Rollback();
                throw;
            }

            return true;
        }

        #region Customer related functions

        /// <summary>
        /// Get user preferences, using the passed-in connection.
        /// </summary>
        /// <param name="pplusConn">GBP database connection to use</param>
        /// <returns>A list of preferences objects for the particular user.</returns>
        private ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetUserPreferences(System.Data.Common.DbConnection pplusConn)
        {
            System.Data.Common.DbCommand pplusComm;
            System.Data.Common.DbDataReader pplusReader;
            ZALDETIA.CommonLibrary.Preferences.clsPreferences objUser;
            ZALDETIA.CommonLibrary.Preferences.clsPreferencesList arlFinal = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();
            string sql;

            // Seven columns per preference row are read by name below, so their names here must
            // match the reader lookups.
            sql = "SELECT Name,QuestionAnswerValue,QuestionAnswerName,GroupName,HeaderName,BrandID,BackendGroupName";
            // The user filter uses the gUserID field, formatted as a literal by
            // SQLHelper.GetGuidSyntax for the current dialect.
            sql += " FROM preferences WHERE UserID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);

            pplusComm = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
            pplusComm.CommandType = System.Data.CommandType.Text;
            pplusReader = pplusComm.ExecuteReader();

            // The using block disposes the reader after the loop. It does not close the
            // connection, which stays with the caller.
            using (pplusReader)
            {
                while (pplusReader.Read())
                {
                    // Name, QuestionAnswerValue and QuestionAnswerName are cast straight to
                    // string, so a NULL in any of them throws InvalidCastException. The optional
                    // columns below are null-checked instead.
                    string strPrefName = (string)pplusReader["Name"];
                    string strPrefValue = (string)pplusReader["QuestionAnswerValue"];

                    objUser = new ZALDETIA.CommonLibrary.Preferences.clsPreferences();
                    objUser.Name = strPrefName;
                    objUser.AnswerName = (string)pplusReader["QuestionAnswerName"];
                    objUser.AnswerValue = strPrefValue;
                    object oTemp;
                    oTemp = pplusReader["GroupName"];
                    // A NULL GroupName or HeaderName becomes string.Empty rather than null.
                    objUser.GroupName = (oTemp == DBNull.Value) ? string.Empty : (string)oTemp;
                    oTemp = pplusReader["HeaderName"];
                    objUser.HeaderName = (oTemp == DBNull.Value) ? string.Empty : (string)oTemp;
                    // BrandID is assigned only when not NULL, so a row without a brand leaves the
                    // property at whatever clsPreferences starts it with.
                    oTemp = pplusReader["BrandID"];
                    if (oTemp != DBNull.Value)
                        objUser.BrandID = System.Convert.ToInt32(oTemp);
                    oTemp = pplusReader["BackendGroupName"];
                    // BackendGroupName goes through ToString instead of a cast, so a non-string
                    // column type is accepted too.
                    objUser.BackendGroupName = (oTemp == DBNull.Value) ? String.Empty : oTemp.ToString();
                    arlFinal.Add(objUser);
                } // end while
            }// End Using oPPlusReader

            // When QuotingPreferences.CheckForTranslation is set, the list is replaced by whatever
            // TranslatePreferenceList returns for it; otherwise the rows are returned exactly as
            // read.
            if (ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.CheckForTranslation)
            {
                arlFinal = ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.TranslatePreferenceList(arlFinal, true);
            }

            return arlFinal;
        } // end function GetUserPreferences()


        /// <summary>
        /// Returns all user preferences from Default group and all groups for the current user.
        /// </summary>
        /// <returns>preferences collection</returns>
        public ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetUserPreferencesAll()
        {
            // Has no logic of its own; it returns the same result as
            // GetUserPreferencesConfigurator.
            return GetUserPreferencesConfigurator();
        }

        /// <summary>
        /// Returns all user preferences from Default group and all groups for the 
        /// current user to the configurator
        /// </summary>
        /// <returns>preferences collection</returns>
        public ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetUserPreferencesConfigurator()
        {
            lock (m_oLockObject)
            {
                // The using block disposes the connection when the call returns or throws, instead
                // of calling CloseDBConnection.
                using (System.Data.Common.DbConnection oPPlusConnection = GetDBConnection())
                {
                    return GetUserPreferencesConfigurator(oPPlusConnection);
                }
            }
        }

        /// <summary>
        /// Returns all user preferences from Default group and all groups for the 
        /// current user to the configurator
        /// </summary>
        private ZALDETIA.CommonLibrary.Preferences.clsPreferencesList GetUserPreferencesConfigurator(System.Data.Common.DbConnection pplusConn)
        {
            // Only forwards to GetUserPreferences on the given connection.
            return GetUserPreferences(pplusConn);
        }


        /// <summary>
        /// Gets the rule set variables from the database for the current user.
        /// </summary>
        public void GetUserPreferencesPricing(ref float marginAmt, ref float marginPct, ref double tax1, ref double tax2,
                                                ref float freightPct, ref float freightAmt, ref float laborAmt, ref float laborPct, ref bool freightTaxable, ref bool laborTaxable,
                                                ref float cpcMarginAmt, ref float cpcMarginPct, ref ZALDETIA.CommonLibrary.Quotation.MarkupTypes pricingType)
        {
            // Opens a connection in a using block and passes every ref argument through unchanged,
            // so the caller's starting values act as defaults.
            using (System.Data.Common.DbConnection oPPlusConnection = GetDBConnection())
            {
                GetUserPreferencesPricing(
                    ref marginAmt, ref marginPct, ref tax1, ref tax2,
                    ref freightPct, ref freightAmt, ref laborAmt, ref laborPct, ref freightTaxable, ref laborTaxable,
                    ref cpcMarginAmt, ref cpcMarginPct, ref pricingType,
                    oPPlusConnection
                    );
            }
        }

        /// <summary>
        /// Reads the first UserPricingPreferences row for UserID. Each ref argument is overwritten
        /// only when its column is not NULL, and no argument is touched when no row matches.
        /// Callers must therefore set defaults before calling.
        /// </summary>
        private void GetUserPreferencesPricing(ref float marginAmt, ref float marginPct, ref double tax1, ref double tax2,
                                                ref float freightPct, ref float freightAmt, ref float laborAmt, ref float laborPct, ref bool freightTaxable, ref bool laborTaxable,
                                                ref float cpcMarginAmt, ref float cpcMarginPct, ref ZALDETIA.CommonLibrary.Quotation.MarkupTypes pricingType,
                                            System.Data.Common.DbConnection connection)
        {
            DbDataReader oReader;
            string sSQL;

            // The user filter uses the UserID property as a bound parameter, not a GUID literal
            // built into the text.
            sSQL = "SELECT * FROM UserPricingPreferences WHERE UserID = @UserID";
            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, connection);
            oCommand.CommandType = CommandType.Text;
            oCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", UserID));
            using (oReader = oCommand.ExecuteReader())
            {
                // Only the first matching row is read; any further rows for the same user are
                // ignored.
                if (oReader.Read())
                {
                    if (oReader["MarginAmount"] != DBNull.Value)
                        marginAmt = float.Parse(oReader["MarginAmount"].ToString(), CultureInfo.InvariantCulture);
                    if (oReader["MarginPercent"] != DBNull.Value)
                        marginPct = float.Parse(oReader["MarginPercent"].ToString(), CultureInfo.InvariantCulture);

                    if (oReader["Tax1"] != DBNull.Value)
                        tax1 = double.Parse(oReader["Tax1"].ToString(), CultureInfo.InvariantCulture);
                    if (oReader["Tax2"] != DBNull.Value)
                        tax2 = double.Parse(oReader["Tax2"].ToString(), CultureInfo.InvariantCulture);

                    if (oReader["FreightPercent"] != DBNull.Value)
                        freightPct = float.Parse(oReader["FreightPercent"].ToString(), CultureInfo.InvariantCulture);
                    if (oReader["FreightAmount"] != DBNull.Value)
                        freightAmt = float.Parse(oReader["FreightAmount"].ToString(), CultureInfo.InvariantCulture);

                    if (oReader["LaborAmount"] != DBNull.Value)
                        laborAmt = float.Parse(oReader["LaborAmount"].ToString(), CultureInfo.InvariantCulture);
                    if (oReader["LaborPercent"] != DBNull.Value)
                        laborPct = float.Parse(oReader["LaborPercent"].ToString(), CultureInfo.InvariantCulture);

                    if (oReader["FreightTaxable"] != DBNull.Value)
                        freightTaxable = Convert.ToBoolean(oReader["FreightTaxable"].ToString());
                    if (oReader["LaborTaxable"] != DBNull.Value)
                        laborTaxable = Convert.ToBoolean(oReader["LaborTaxable"].ToString());
                    
                    if (oReader["CPCMarginAmount"] != DBNull.Value)
                        cpcMarginAmt = float.Parse(oReader["CPCMarginAmount"].ToString(), CultureInfo.InvariantCulture);
                    if (oReader["CPCMarginPercent"] != DBNull.Value)
                        cpcMarginPct = float.Parse(oReader["CPCMarginPercent"].ToString(), CultureInfo.InvariantCulture);

                    if (oReader["PricingType"] != DBNull.Value)
                        pricingType = (ZALDETIA.CommonLibrary.Quotation.MarkupTypes)Convert.ToInt32(oReader["PricingType"].ToString());
                }
            }// End Using oPPlusReader
        }
        #endregion

        #region Current date related functions
        /// <summary>
        /// Returns the excluded dates from the per-user cache when present. Otherwise it loads them
        /// under the lock and adds them to the cache.
        /// </summary>
        public ZALDETIA.CommonLibrary.ExcludedDatesList GetAllExcludedDates()
        {
            ZALDETIA.CommonLibrary.ExcludedDatesList excludedDates = new ZALDETIA.CommonLibrary.ExcludedDatesList();

            // The first check runs without the lock, so a cache hit never waits on m_oLockObject.
            if (m_oDataAccessCache != null && m_oDataAccessCache.ExcludedDates.ContainsKey(this.UserID))
            {
                excludedDates = m_oDataAccessCache.ExcludedDates[this.UserID];
            }
            else
            {
                lock (m_oLockObject)
                {
                    // Checked again after taking the lock, because another thread may have filled
                    // the entry while this one waited.
                    if (m_oDataAccessCache != null && m_oDataAccessCache.ExcludedDates.ContainsKey(this.UserID))
                    {
                        excludedDates = m_oDataAccessCache.ExcludedDates[this.UserID];
                    }
                    else
                    {
                        System.Data.Common.DbConnection pplusConn = GetDBConnection();
                        DbDataReader pplusReader;
                        // The query has no user filter. Each UserID's cache entry therefore holds
                        // the whole ExcludedDates table.
                        string sql = "select ID, ExcludedDay from ExcludedDates";

                        System.Data.Common.DbCommand pplusComm = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
                        pplusComm.CommandType = System.Data.CommandType.Text;
                        pplusReader = pplusComm.ExecuteReader();
                       
                        while (pplusReader.Read())
                        {
                            ZALDETIA.CommonLibrary.ExcludedDates excludedDate = new ZALDETIA.CommonLibrary.ExcludedDates();
                            // Direct casts need ID to come back as int and ExcludedDay as
                            // DateTime; a NULL or another type throws InvalidCastException.
                            excludedDate.ID = (int)pplusReader["ID"];
                            excludedDate.ExcludedDay = (DateTime)pplusReader["ExcludedDay"];
                            excludedDates.Add(excludedDate);
                        }
                        pplusReader.Close();
                        CloseDBConnection(pplusConn);

                        // The cache dictionary is guarded by its own lock, m_oCacheLockObject,
                        // separate from m_oLockObject.
                        lock (m_oCacheLockObject)
                        {
                            // ContainsKey is tested again before Add, so an entry stored in the
                            // meantime is not added twice. With no cache object, the list is still
                            // returned but the next call queries again.
                            if (m_oDataAccessCache != null && !m_oDataAccessCache.ExcludedDates.ContainsKey(this.UserID))
                                m_oDataAccessCache.ExcludedDates.Add(this.UserID, excludedDates);
                        }
                    }
                }
            }       

            return excludedDates;
        }

        #endregion
        #region Shipping Branch functions

        /// <summary>
        /// Queries for the single branch with this ID. It returns the first row found, or null when
        /// none matches.
        /// </summary>
        public ZALDETIA.CommonLibrary.ShippingBranch GetShippingBranch(Guid ID)
        {
            ZALDETIA.CommonLibrary.ShippingBranchList branches = GetShippingBranches(false, ID);
            ZALDETIA.CommonLibrary.ShippingBranch branch = null;

            if (branches.Count > 0)
                branch = branches[0];
            return branch;

        }
        /// <summary>
        /// Passing true lists every branch ordered by Name; the Guid.Empty argument is ignored in
        /// that mode.
        /// </summary>
        public ZALDETIA.CommonLibrary.ShippingBranchList GetShippingBranches()
        {
            return GetShippingBranches(true,Guid.Empty);
        }

        /// <summary>
        /// Gets the shipping branch identifiers for product group.
        /// </summary>
        /// <param name="productGroupName">Name of the product group.</param>
        /// <returns></returns>
        public List<Guid> GetShippingBranchIdsForProductGroup(string productGroupName)
        {
            // A null group name returns an empty list without opening a connection. Any other
            // name, including an empty one, is queried.
            List<Guid> shippingBranchesIds = new List<Guid>();
            if (productGroupName != null)
            {
                StringBuilder sqlShippingBranchIds = new StringBuilder();
                sqlShippingBranchIds.AppendLine("SELECT ShippingBranchId ");
                sqlShippingBranchIds.AppendLine("FROM ProductGroupsToShippingBranches ");
                sqlShippingBranchIds.AppendLine("WHERE ProductGroupName = @ProductGroupName ");

                using (System.Data.Common.DbConnection pplusConn = GetDBConnection())
                {
                    using (DbCommand pplusComm = DBFactory.GetCommand(m_eCenterpointDBType, sqlShippingBranchIds.ToString(), pplusConn))
                    {
                        pplusComm.CommandType = System.Data.CommandType.Text;
                        DbParameter paramProductGroupName = DBFactory.GetParameter(m_eCenterpointDBType, "@ProductGroupName", productGroupName);
                        // The parameter size is fixed at 50 characters for the ProductGroupName
                        // comparison.
                        paramProductGroupName.Size = 50;
                        pplusComm.Parameters.Add(paramProductGroupName);

                        using (DbDataReader pplusReader = pplusComm.ExecuteReader())
                        {
                            while (pplusReader.Read())
                            {
                                // The value goes through ToString into the Guid constructor, so a
                                // column returned as either Guid or string text both work.
                                shippingBranchesIds.Add(new Guid(pplusReader["ShippingBranchId"].ToString()));
                            }
                        }
                    }
                }
            }
            return shippingBranchesIds;
        }

        /// <summary>
        /// When All is false only the branch matching ShippingBranchID is selected; when true every
        /// branch is selected and sorted by Name.
        /// </summary>
        private ZALDETIA.CommonLibrary.ShippingBranchList GetShippingBranches(bool All, Guid ShippingBranchID, System.Data.Common.DbConnection pplusConn)
        {
            DataSet ds;
            DbCommand pplusComm;
            string sql;

            sql = "SELECT ShippingBranch.* FROM ShippingBranch";
            if (!All)
                sql += " WHERE ShippingBranch.ShippingBranchID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ShippingBranchID);
                // Despite its indent, this is a separate statement from the WHERE branch: ORDER BY
                // is added only for the full list.
                if (All)
                    sql += " ORDER BY Name";

            pplusComm = DBFactory.GetCommand(m_eCenterpointDBType, sql,
                pplusConn);

            pplusComm.CommandType = CommandType.Text;
            using (DbDataAdapter pplusAdap = DBFactory.GetDataAdapter(m_eCenterpointDBType, pplusComm))
            {
                ds = new DataSet();
                // Fill puts the result into a table named "ShippingBranch", which is read back as
                // the first table below.
                pplusAdap.Fill(ds, "ShippingBranch");
            }
            ZALDETIA.CommonLibrary.ShippingBranchList shippingBranchList = new ZALDETIA.CommonLibrary.ShippingBranchList();
            foreach (DataRow shippingBranchRow in ds.Tables[0].Rows)
            {
                // Each DataRow is passed to the ShippingBranch constructor, which takes the row as
                // it stands.
                shippingBranchList.Add(new ZALDETIA.CommonLibrary.ShippingBranch(shippingBranchRow));
            }

            return shippingBranchList;
        }

        private ZALDETIA.CommonLibrary.ShippingBranchList GetShippingBranches(bool All, Guid ShippingBranchID)
        {
            lock (m_oLockObject)
            {
                using (System.Data.Common.DbConnection pplusConn = GetDBConnection())
                {
                    return GetShippingBranches(All, ShippingBranchID, pplusConn);
                }
            }
        }

        /// <summary>
        /// Returns the Name of the branch with this ID, or string.Empty when no row matches.
        /// </summary>
        private string GetShippingBranchName(Guid shippingBranchID)
        {
            lock (m_oLockObject)
            {
                string sName = string.Empty;
                System.Data.Common.DbConnection pplusConn = GetDBConnection();
                string sql = "SELECT ShippingBranch.Name FROM ShippingBranch WHERE ShippingBranch.ShippingBranchID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, shippingBranchID);
                System.Data.Common.DbCommand pplusComm = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn);
                pplusComm.CommandType = System.Data.CommandType.Text;

                DbDataReader pplusReader = pplusComm.ExecuteReader();
                if (pplusReader.Read())
                {
                    // GetString(0) reads the first selected column, Name.
                    sName = pplusReader.GetString(0);
                }
                pplusReader.Close();
                CloseDBConnection(pplusConn);
                return sName;
            }
        }

        /// <summary>
        /// Columns are read by position: 0 ShippingZoneID, 1 Name, 2 Notes. Reordering the SELECT
        /// list would break the mapping. Each property is set only when its column is not NULL.
        /// </summary>
        private ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList GetShippingZoneList(System.Data.Common.DbConnection pplusConn)
        {
            string sSQL;
            ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList oShippingZoneList = new ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList();

            sSQL = "SELECT ShippingZoneID, Name, Notes FROM ShippingZone ORDER BY Name";

            // CommandType is not set here; DbCommand defaults to Text, which this statement needs.
            using (DbDataReader oReader = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn).ExecuteReader())
            {
                while (oReader.Read())
                {
                    ZALDETIA.CommonLibrary.Scheduling.ShippingZone oShippingZone = new ZALDETIA.CommonLibrary.Scheduling.ShippingZone();

                    if (!oReader.IsDBNull(0))
                        oShippingZone.ShippingZoneID = oReader.GetGuid(0);
                    if (!oReader.IsDBNull(1))
                        oShippingZone.Name = oReader.GetString(1);
                    if (!oReader.IsDBNull(2))
                        oShippingZone.Notes = oReader.GetString(2);

                    oShippingZoneList.Add(oShippingZone);
                }
            }
            return oShippingZoneList;
        }
        /// <summary>
        /// Locks, opens a connection in a using block and delegates to the overload that takes a
        /// connection.
        /// </summary>
        public ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList GetShippingZoneList()
        {
            lock (m_oLockObject)
            {
                using (System.Data.Common.DbConnection pplusConn = GetDBConnection())
                {
                    return GetShippingZoneList(pplusConn);
                }
            }
        }

        /// <summary>
        /// Unlike GetShippingZoneList, returns every ShippingZone column as a DataSet table named
        /// "ShippingZone", ordered by Name.
        /// </summary>
        public DataSet GetShippingZones()
        {
            lock (m_oLockObject)
            {
                System.Data.Common.DbConnection pplusConn = GetDBConnection();
                string sSQL;
                DataSet dsReturn = new DataSet();

                sSQL = "SELECT ShippingZone.* " +
                        "FROM ShippingZone " +
                        "ORDER BY Name";

                System.Data.Common.DbCommand pplusComm = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
                pplusComm.CommandType = CommandType.Text;

                using (DbDataAdapter pplusAdap = DBFactory.GetDataAdapter(m_eCenterpointDBType, pplusComm))
                {
                    dsReturn = new DataSet();
                    pplusAdap.Fill(dsReturn, "ShippingZone");

                }
                // The connection is closed only after Fill has run, because the adapter reads
                // through it.
                CloseDBConnection(pplusConn);
                return dsReturn;
            }
        }

        /// <summary>
        /// Returns the address's DefaultShippingMethodID, or Guid.Empty when the address row is
        /// missing or the column is NULL.
        /// </summary>
        private Guid GetDefaultShippingMethod(Guid ShippingID, System.Data.Common.DbConnection pplusConn)
        {
            string sSQL;

            Guid methodID = Guid.Empty;
            sSQL = "SELECT DefaultShippingMethodID from ClientsShipAddresses where ID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ShippingID);

            System.Data.Common.DbCommand pplusComm = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
            pplusComm.CommandType = CommandType.Text;
            using (System.Data.Common.DbDataReader pplusReader = pplusComm.ExecuteReader())
            {
                // The && short-circuits, so IsDBNull is tested only after Read has found a row.
                if (pplusReader.Read() && !pplusReader.IsDBNull(0))
                    methodID = pplusReader.GetGuid(0);
            }
            return methodID;
        }
        /// <summary>
        /// Locks, opens a connection in a using block and delegates to the overload that takes a
        /// connection.
        /// </summary>
        public Guid GetDefaultShippingMethod(Guid ShippingID)
        {
            lock (m_oLockObject)
            {
                using (System.Data.Common.DbConnection pplusConn = GetDBConnection())
                {
                    return GetDefaultShippingMethod(ShippingID, pplusConn);
                }
            }
        }
        #endregion

        #region Deferred Conversion
        /// <summary>
        /// Loads the DeferredConversions table on the first call and keeps it in
        /// m_lDeferredConversionData. Later calls return that same list object without querying.
        /// </summary>
        public DeferredConversionDataList GetDeferredConversionData()
        {
            if (m_lDeferredConversionData == null)
            {
                lock (m_oLockObject)
                {
                    m_lDeferredConversionData = new DeferredConversionDataList();
                    using (System.Data.Common.DbConnection pplusConn = GetDBConnection())
                    {
                        string sql;
                        sql = "SELECT ID, Name, Completed FROM DeferredConversions";

                        using (System.Data.Common.DbDataReader pplusReader = DBFactory.GetCommand(m_eCenterpointDBType, sql, pplusConn).ExecuteReader())
                        {
                            while (pplusReader.Read())
                            {
                                // ID and Completed are read as text and parsed as int. Completed
                                // then becomes a bool through Convert.ToBoolean(int): "0" gives
                                // false and any other number, such as "1", gives true.
                                m_lDeferredConversionData.Add(new ZALDETIA.CommonLibrary.DeferredConversionData()
                                {
                                    ID = int.Parse(pplusReader["ID"].ToString()),
                                    Name = pplusReader["Name"].ToString(),
                                    Completed = Convert.ToBoolean(int.Parse(pplusReader["Completed"].ToString()))
                                });
                            }
                        }// end Using pplusReader
                    }
                }
            }
            return m_lDeferredConversionData;
        }
        #endregion

        #region Shipping Methods functions

        /// <summary>
        /// Locks, opens a connection in a using block and delegates to the overload that takes a
        /// connection.
        /// </summary>
        public ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList GetShippingMethods(Guid? ClientShippingID, bool OnlyVisibleToConsumer)
        {
            lock (m_oLockObject)
            {
                using (System.Data.Common.DbConnection pplusConn = GetDBConnection())
                {
                    return GetShippingMethods(ClientShippingID, OnlyVisibleToConsumer, pplusConn);
                }
            }
        }

        /// <summary>
        /// A null ClientShippingID applies no client filter. Guid.Empty limits results to
        /// AlwaysVisible methods. A real ID also admits methods linked to that address, and adds
        /// each link's FOB as RelateFOB.
        /// </summary>
        private ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList GetShippingMethods(Guid? ClientShippingID, bool OnlyVisibleToConsumer,
                                                                    System.Data.Common.DbConnection pplusConn)
        {
            ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList oMethodCol = new ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList();
            string sSQL;

            sSQL = "SELECT SM.ShippingMethodID,SM.Name,SM.Notes,SM.TrackingNumberType,SM.TruckingMethodType,SM.AlwaysVisible,SM.UseCalender,SM.DefaultFOB";

            // VisibleToConsumer is selected only when it is not already a filter; when filtering,
            // every row would be 1, so it is set to true in code instead.
            if (!OnlyVisibleToConsumer)
                sSQL += ",SM.VisibleToConsumer";

            if (ClientShippingID.HasValue && ClientShippingID.Value != Guid.Empty)
            {
                // The link's FOB is selected under the alias RelateFOB so it does not clash with
                // SM.DefaultFOB.
                sSQL += ",CSASM.DefaultFOB AS RelateFOB";
            }

            sSQL += " FROM ShippingMethods SM";

            if (ClientShippingID.HasValue && ClientShippingID.Value != Guid.Empty)
            {
                // The address ID is part of the ON clause, not the WHERE clause, so the LEFT JOIN
                // keeps every method and leaves CSASM columns NULL where this address has no link.
                sSQL += " LEFT OUTER JOIN ClientShippingAddrToShipMethod CSASM ON (CSASM.ShippingMethodID = SM.ShippingMethodID" +
                    " AND CSASM.ClientShipAddrID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientShippingID.Value) + ")";
            }

            //Handle the where statement
            bool bFirst = false;
            if (OnlyVisibleToConsumer)
            {
                if (bFirst)
                    sSQL += " AND ";
                else
                {
                    sSQL += " WHERE ";
                    bFirst = true;
                }
                sSQL += "(SM.VisibleToConsumer = 1)";
            }

            // Example: ClientShippingID = Guid.Empty and OnlyVisibleToConsumer = true give "WHERE
            // (SM.VisibleToConsumer = 1) AND (SM.AlwaysVisible = 1)". A real ID instead makes the
            // second condition "(SM.AlwaysVisible = 1 OR CSASM.ShippingMethodID IS NOT NULL)".
            if (ClientShippingID.HasValue)
            {
                if (bFirst)
                    sSQL += " AND ";
                else
                {
                    sSQL += " WHERE ";
                    bFirst = true;
                }
                
                sSQL += "(SM.AlwaysVisible = 1";

                if (ClientShippingID.Value != Guid.Empty)
                {
                    sSQL += " OR CSASM.ShippingMethodID IS NOT NULL";
                }

                sSQL += ")";
            }

            sSQL += " ORDER BY SM.Name";

            using (System.Data.Common.DbDataReader pplusReader = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn).ExecuteReader())
            {
                while (pplusReader.Read())
                {
                    ZALDETIA.CommonLibrary.Scheduling.ShippingMethod oMethod = new ZALDETIA.CommonLibrary.Scheduling.ShippingMethod();

                    // ShippingMethodID is cast straight to Guid, so it must never be NULL. The
                    // other columns are null-checked.
                    oMethod.ShippingMethodID = (Guid)pplusReader["ShippingMethodID"];

                    object oData;
                    oData = pplusReader["Name"];
                    if (oData != DBNull.Value)
                        oMethod.Name = oData.ToString();

                    oData = pplusReader["Notes"];
                    if (oData != DBNull.Value)
                        oMethod.Notes = oData.ToString();

                    if (OnlyVisibleToConsumer)
                        oMethod.VisibleToConsumer = true;
                    else
                    {
                        oData = pplusReader["VisibleToConsumer"];
                        if (oData != DBNull.Value)
                            oMethod.VisibleToConsumer = Convert.ToInt32(oData) == 1;
                    }

                    oData = pplusReader["TrackingNumberType"];
                    if (oData != DBNull.Value)
                        oMethod.TrackingNumberType = (ZALDETIA.CommonLibrary.Scheduling.ShippingInfoTypes)Convert.ToInt32(oData);

                    oData = pplusReader["TruckingMethodType"];
                    if (oData != DBNull.Value)
                        oMethod.TruckingMethodType = (ZALDETIA.CommonLibrary.Scheduling.ShippingInfoTypes)Convert.ToInt32(oData);

                    oData = pplusReader["AlwaysVisible"];
                    if (oData != DBNull.Value)
                        oMethod.AlwaysVisible = Convert.ToInt32(oData) == 1;

                    oData = pplusReader["UseCalender"];
                    if (oData != DBNull.Value)
                        oMethod.UseCalender = Convert.ToInt32(oData) == 1;

                    oData = pplusReader["DefaultFOB"];
                    if (oData != DBNull.Value)
                        oMethod.DefaultFOB = (ZALDETIA.CommonLibrary.FOB)(Convert.ToInt32(oData));

                    // RelateFOB exists only when a non-empty client address ID was given, so it is
                    // read only in that case. A NULL, meaning no link, leaves
                    // ShippingAddressDefaultFOB unset.
                    if (ClientShippingID.HasValue && ClientShippingID.Value != Guid.Empty)
                    {
                        oData = pplusReader["RelateFOB"];
                        if (oData != DBNull.Value)
                            oMethod.ShippingAddressDefaultFOB = (ZALDETIA.CommonLibrary.FOB?)(Convert.ToInt32(oData));
                    }

                    oMethodCol.Add(oMethod);
                }
            }// end Using pplusReader
            return oMethodCol;
        }
        #endregion

        #region PayTerms functions

        /// <summary>
        /// A null or empty code returns null without querying, and so does a code with no matching
        /// row.
        /// </summary>
        private ZALDETIA.CommonLibrary.PayTerms GetPayTermByCode(string payTermsCode, System.Data.Common.DbConnection pplusConn)
        {
            ZALDETIA.CommonLibrary.PayTerms oPayTerms = null;
            if (!string.IsNullOrEmpty(payTermsCode))
            {
                // The SELECT has no PayTermsCode, ClientID or ExtraField1, so the mapper is told
                // there are no client fields and is handed the code directly.
                string sSQL = "SELECT PT.PayTermsID,PT.Terms,PT.Abbrev,PT.DiscountPct,PT.DiscountDay,PT.InvoiceDay,PT.Notes,PT.AlwaysVisible FROM PayTerms PT where PayTermsCode = @PayTermsCode";
                System.Data.Common.DbCommand pplusComm = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, pplusConn);
                DbParameter parm = DBFactory.GetParameter(m_eCenterpointDBType, "@PayTermsCode", payTermsCode);
                pplusComm.Parameters.Add(parm);
                pplusComm.CommandType = CommandType.Text;
                using (System.Data.Common.DbDataReader oReader = pplusComm.ExecuteReader())
                {
                    if (oReader.Read())
                    {
                        oPayTerms = GetPayTermsFromDataReader(oReader, false, payTermsCode);
                    }
                }
            }
            return oPayTerms;
        }

        /// <summary>
        /// The empty-code check runs before the lock, so that case needs no connection.
        /// </summary>
        public ZALDETIA.CommonLibrary.PayTerms GetPayTermByCode(string payTermsCode)
        {
            if (String.IsNullOrEmpty(payTermsCode))
            {
                return null;
            }
            lock (m_oLockObject)
            {
                using (System.Data.Common.DbConnection pplusConn = GetDBConnection())
                {
                    return GetPayTermByCode(payTermsCode, pplusConn);
                }
            }
        }


        /// <summary>
        /// Maps the current reader row to a PayTerms. PayTermsID must be a non-NULL Guid. If
        /// PayTermsCode is null the reader must contain a PayTermsCode column; if
        /// HasClientAssociationFields is true it must also contain ClientID and ExtraField1.
        /// </summary>
        private ZALDETIA.CommonLibrary.PayTerms GetPayTermsFromDataReader(System.Data.Common.DbDataReader oReader, bool HasClientAssociationFields, string PayTermsCode)
        {
            ZALDETIA.CommonLibrary.PayTerms oPayTerms = new ZALDETIA.CommonLibrary.PayTerms();
            oPayTerms.PayTermsID = (Guid)oReader["PayTermsID"];

            object oData;
            if (PayTermsCode != null)
                oPayTerms.PayTermsCode = PayTermsCode;
            else
            {
                oData = oReader["PayTermsCode"];
                if (oData != DBNull.Value)
                    oPayTerms.PayTermsCode = oData.ToString();
            }

            oData = oReader["Terms"];
            if (oData != DBNull.Value)
                oPayTerms.Terms = oData.ToString();

            oData = oReader["Abbrev"];
            if (oData != DBNull.Value)
                oPayTerms.Abbrev = oData.ToString();

            oData = oReader["DiscountPct"];
            if (oData != DBNull.Value)
                oPayTerms.DiscountPct = Convert.ToSingle(oData);

            oData = oReader["DiscountDay"];
            if (oData != DBNull.Value)
                oPayTerms.DiscountDay = Convert.ToInt32(oData);

            oData = oReader["InvoiceDay"];
            if (oData != DBNull.Value)
                oPayTerms.InvoiceDay = Convert.ToInt32(oData);

            oData = oReader["Notes"];
            if (oData != DBNull.Value)
                oPayTerms.Notes = oData.ToString();

            oData = oReader["AlwaysVisible"];
            // Convert.ToBoolean on an object accepts a bool, or a number where any nonzero value
            // is true.
            if (oData != DBNull.Value)
                oPayTerms.AlwaysVisible = Convert.ToBoolean(oData);
            
			if(HasClientAssociationFields)
            {
                // Any non-NULL ClientID marks the terms as associated; otherwise
                // IsClientAssociated keeps its default.
                if (oReader["ClientID"] != DBNull.Value)
                   oPayTerms.IsClientAssociated = true;
                   
                oData = oReader["ExtraField1"];
                if (oData != DBNull.Value)
                    oPayTerms.PayTermsCustom = oData.ToString();
            }

            return oPayTerms;
        }

        /// <summary>
        /// Locks, opens a connection in a using block and delegates to the overload that takes a
        /// connection.
        /// </summary>
        public ZALDETIA.CommonLibrary.PayTerms GetPayTermsForClientShipAddress(Guid ClientShipAddressID)
        {
            lock (m_oLockObject)
            {
                using (System.Data.Common.DbConnection oPPlusConnection = GetDBConnection())
                {
                    return GetPayTermsForClientShipAddress(ClientShipAddressID, oPPlusConnection);
                }
            }
        }

        #endregion
    }
}
