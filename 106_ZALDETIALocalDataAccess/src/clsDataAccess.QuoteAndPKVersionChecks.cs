/*
 * Reads and checks data for the data-access class: special order statuses and client tax codes,
 * whether quotes, users and configurators exist, whether a configurator's version and its
 * dependent versions are recorded in the Versions table and present as folders on disk,
 * client-to-report links, report association flags, and quote error and flag values. Many public
 * methods take m_oLockObject, open a connection with GetDBConnection and pass it to an overload
 * that takes a DbConnection, so nested queries share one connection. The version check runs in a
 * fixed order: gather dependencies, confirm every version row (consulting m_oDataAccessCache
 * first), then confirm the working-path folders and per-brand subfolders. The quote error and flag
 * methods load a quote, change it and write it back through AddSmartQuote.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Xml;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using PKBrandDependenciesList = ZALDETIA.AutoloaderLib.PKBrandDependenciesList;
using PKBrandDependencies = ZALDETIA.AutoloaderLib.PKBrandDependencies;
using static ZALDETIA.AutoloaderLib.XmlUtilities;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        #region Get Methods

        /// <summary>
        /// This method returns all the special order statuses
        /// </summary>
        /// <returns>SpecialOrderStatusList</returns>
        public SpecialOrderStatusList GetSpecialOrderStatuses()
        {
            var list = new SpecialOrderStatusList();

            // SELECT * makes the code depend on column order: ID is read at ordinal 0 and Name at
            // ordinal 1, while IsFinal and DefaultFor are read by name.
            string sql = "SELECT * FROM SpecialOrderStatuses ORDER BY Name";
            // Reads from the centerpoint2 database reached through GetSQLToAccessDBConnection, not
            // the connection from GetDBConnection; when that call returns null, the method returns
            // an empty list without querying.
            using (var dbConnection = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath))
            {
                if (dbConnection != null)
                {
                    dbConnection.Open();
                    using (DbCommand cmd = DBFactory.GetCommand(sql, dbConnection))
                    {
                        cmd.CommandType = CommandType.Text;

                        using (DbDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                var data = new SpecialOrderStatusDynamic();
                                data.ID = reader.GetInt32(0);
                                data.Name = reader.GetString(1);

                                // IsFinal and DefaultFor keep the object's defaults when their
                                // column is null.
                                if (reader["IsFinal"] != DBNull.Value)
                                {
                                    data.IsFinal = Convert.ToBoolean(reader["IsFinal"]);
                                }

                                if (reader["DefaultFor"] != DBNull.Value)
                                {
                                    // The stored integer is cast straight to SpecialOrderTypes, so
                                    // a number with no named member still becomes an enum value
                                    // holding that number.
                                    data.DefaultFor = (SpecialOrderTypes)Convert.ToInt32(reader["DefaultFor"]);
                                }

                                list.Add(data);
                            }
                        }
                    }
                }
            }

            return list;
        }

        /// <summary>
        /// This method returns all client tax codes.
        /// </summary>
        /// <returns>ClientTaxCodeList</returns>
        public ClientTaxCodeList GetClientTaxCodes()
        {
            ClientTaxCodeList allTaxes = new ClientTaxCodeList();

            IDbConnection dbConnection = null;

            // m_eTaxCodeLocation picks the source: the centerpoint2 database for CenterPointDb,
            // and the main connection from GetDBConnection for any other location.
            if (m_eTaxCodeLocation == ClientTaxCodeLocations.CenterPointDb)
            {
                dbConnection = clsDataAccessStatic.GetSQLToAccessDBConnection(m_oAppConfig, "centerpoint2", m_sCenterPoint2AccessKey, m_sDataBasePath);
            }
            else
            {
                dbConnection = GetDBConnection();
            }
            try
            {
                // The state check lets a connection that is already open be used as it is instead
                // of calling Open on it again.
                if (dbConnection.State != ConnectionState.Open)
                {
                    dbConnection.Open();
                }
                // Column order in this SELECT matters: ConvertToClientTaxCode reads the first ten
                // columns by ordinal, ID at 0 through TaxExemptType at 9, and the remaining
                // columns by name.
                using (var myDbCommand = DBFactory.GetCommand("SELECT ID, Name, City, County, State, CityRate, StateRate, CountyRate, OtherRate, TaxExemptType, "
                    + " CityGroup, StateGroup, CountyGroup, OtherGroup, ShippingTaxableDefault, HandlingTaxableDefault, MiscTaxableDefault, GroupOneName, GroupTwoName, GroupTwoMultiplicative, "
                    + " SurtaxRate, SurtaxLimit "
                    + " FROM ClientsTaxCodes order by name", dbConnection))
                {
                    myDbCommand.CommandType = CommandType.Text;
                    using (var taxReader = myDbCommand.ExecuteReader())
                    {
                        while (taxReader.Read())
                        {
                            // Rows arrive sorted by name, and the list keeps that order.
                            allTaxes.Add(ConvertToClientTaxCode(taxReader));
                        }
                    }
                }
            }
            finally
            {
                // The finally block disposes the connection whether the query succeeds or throws.
                if (dbConnection != null)
                {
                    dbConnection.Dispose();
                }
            }
            return allTaxes;
        }

        /// <summary>
        /// Coverts a DbDataReader to a Client Tax Code
        /// </summary>
        /// <param name="reader"></param>
        /// <returns>Client Tax Code</returns>
        private ClientTaxCode ConvertToClientTaxCode(DbDataReader reader)
        {
            // A null reader yields null rather than an empty ClientTaxCode.
            var taxCode = new ClientTaxCode();
            if (reader != null)
            {
                // ID and Name are read without null checks, so both columns must hold values;
                // GetInt32 and GetString throw on a null column.
                taxCode.ID = reader.GetInt32(0);
                taxCode.Name = reader.GetString(1);
                if (!reader.IsDBNull(2))
                {
                    taxCode.City = reader.GetString(2);
                }

                if (!reader.IsDBNull(3))
                {
                    taxCode.County = reader.GetString(3);
                }

                if (!reader.IsDBNull(4))
                {
                    taxCode.State = reader.GetString(4);
                }

                taxCode.CityRate = Convert.ToDouble(reader[5]);
                taxCode.StateRate = Convert.ToDouble(reader[6]);
                taxCode.CountyRate = Convert.ToDouble(reader[7]);

                if (!reader.IsDBNull(8))
                {
                    taxCode.OtherRate = Convert.ToSingle(reader[8]);
                }

                if (!reader.IsDBNull(9))
                {
                    taxCode.TaxExemptType = reader.GetString(9);
                }

                // The group columns are stored as integers and cast to ClientTaxCodeGroups, and
                // the three taxable-default columns below are cast the same way to
                // TaxCalculationTypes.
                if (reader["CityGroup"] != DBNull.Value)
                {
                    taxCode.CityGroup = (ClientTaxCodeGroups)Convert.ToInt32(reader["CityGroup"]);
                }

                if (reader["CountyGroup"] != DBNull.Value)
                {
                    taxCode.CountyGroup = (ClientTaxCodeGroups)Convert.ToInt32(reader["CountyGroup"]);
                }

                if (reader["StateGroup"] != DBNull.Value)
                {
                    taxCode.StateGroup = (ClientTaxCodeGroups)Convert.ToInt32(reader["StateGroup"]);
                }

                if (reader["OtherGroup"] != DBNull.Value)
                {
                    taxCode.OtherGroup = (ClientTaxCodeGroups)Convert.ToInt32(reader["OtherGroup"]);
                }

                if (reader["ShippingTaxableDefault"] != DBNull.Value)
                {
                    taxCode.ShippingTaxableDefault = (TaxCalculationTypes)Convert.ToInt32(reader["ShippingTaxableDefault"]);
                }

                if (reader["HandlingTaxableDefault"] != DBNull.Value)
                {
                    taxCode.HandlingTaxableDefault = (TaxCalculationTypes)Convert.ToInt32(reader["HandlingTaxableDefault"]);
                }

                if (reader["MiscTaxableDefault"] != DBNull.Value)
                {
                    taxCode.MiscTaxableDefault = (TaxCalculationTypes)Convert.ToInt32(reader["MiscTaxableDefault"]);
                }

                if (reader["GroupOneName"] != DBNull.Value)
                {
                    taxCode.GroupOneName = reader["GroupOneName"].ToString();
                }

                if (reader["GroupTwoName"] != DBNull.Value)
                {
                    taxCode.GroupTwoName = reader["GroupTwoName"].ToString();
                }

                if (reader["GroupTwoMultiplicative"] != DBNull.Value)
                {
                    // GetBoolean takes an ordinal, so the column's position is looked up by name
                    // first.
                    taxCode.GroupTwoMultiplicative = reader.GetBoolean(reader.GetOrdinal("GroupTwoMultiplicative"));
                }

                if (reader["SurtaxRate"] != DBNull.Value)
                {
                    // The surtax rate and limit go through Convert.ToDecimal, unlike the double
                    // rates above.
                    taxCode.SurTaxRate = Convert.ToDecimal(reader["SurtaxRate"]);
                }

                if (reader["SurtaxLimit"] != DBNull.Value)
                {
                    taxCode.SurTaxLimit = Convert.ToDecimal(reader["SurtaxLimit"]);
                }
            }
            else
            {
                taxCode = null;
            }
            return taxCode;
        }

        /// <summary>
        /// This method returns the quote id corresponding to quote number
        /// </summary>
        /// <param name="QuoteNumber">Quote Number</param>
        /// <returns>Guid</returns>
        public Guid GetQuoteID(String QuoteNumber)
        {
            // Serializes this lookup with every other method on this instance that locks
            // m_oLockObject.
            lock (m_oLockObject)
            {
                Guid QuoteID = Guid.Empty;
                string sql;

                DbConnection connection = GetDBConnection();

                sql = "Select QuoteID from Quotes where QuoteNumber = @QuoteNumber";

                DbCommand myDbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection);
                myDbCommand.CommandType = CommandType.Text;

                DbParameter quoteNumberParameter = myDbCommand.CreateParameter();
                quoteNumberParameter.ParameterName = "@QuoteNumber";
                // A null quote number is sent as an empty string so the parameter always carries a
                // value.
                quoteNumberParameter.Value = QuoteNumber ?? string.Empty;
                myDbCommand.Parameters.Add(quoteNumberParameter);

                DbDataReader reader = myDbCommand.ExecuteReader();

                // Only the first matching row is read; when no row matches, the method returns
                // Guid.Empty.
                if (reader.Read())
                {
                    QuoteID = reader.GetGuid(0);
                }
                reader.Close();
                // The reader is closed before CloseDBConnection releases the connection.
                CloseDBConnection(connection);

                return QuoteID;
            }
        }

        /// <summary>
        /// This method accepts quote number and returns true if the quote exists in quotes table, false otherwise
        /// </summary>
        /// <param name="QuoteNumber">Quote Number</param>
        /// <returns>boolean</returns>
        public bool QuoteExists(String QuoteNumber)
        {
            // Runs the same parameterized lookup as GetQuoteID but only reports whether any row
            // came back; a null number is searched as an empty string.
            lock (m_oLockObject)
            {
                bool found = false;
                string sql;

                DbConnection connection = GetDBConnection();

                sql = "Select QuoteID from Quotes where QuoteNumber = @QuoteNumber";

                DbCommand myDbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection);
                myDbCommand.CommandType = CommandType.Text;

                DbParameter quoteNumberParameter = myDbCommand.CreateParameter();
                quoteNumberParameter.ParameterName = "@QuoteNumber";
                quoteNumberParameter.Value = QuoteNumber ?? string.Empty;
                myDbCommand.Parameters.Add(quoteNumberParameter);

                DbDataReader reader = myDbCommand.ExecuteReader();

                if (reader.Read())
                {
                    found = true;
                }
                reader.Close();
                CloseDBConnection(connection);

                return found;
            }
        }

        /// <summary>
        /// This method accepts quote id and returns true if the quote exists in quotes table, false otherwise
        /// </summary>
        /// <param name="QuoteID">Quote Id</param>
        /// <returns>boolean</returns>
        public bool QuoteExists(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                bool found = false;
                string sql;

                DbConnection connection = GetDBConnection();

                // The GUID is embedded in the SQL as the literal that SQLHelper.GetGuidSyntax
                // produces for m_eCenterpointDBType, so no parameter is used.
                sql = String.Format("Select QuoteID from Quotes where QuoteID = {0}", SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, QuoteID));

                DbCommand myDbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection);
                myDbCommand.CommandType = CommandType.Text;

                DbDataReader reader = myDbCommand.ExecuteReader();

                // Every row is drained, and any row at all sets found, so duplicate IDs still give
                // true.
                while (reader.Read())
                {
                    found = true;
                }
                reader.Close();
                CloseDBConnection(connection);
                return found;
            }
        }
        #endregion

        /// <summary>
        /// Uses the caller's connection and leaves it open; the public overload opens and closes
        /// it.
        /// </summary>
        private bool UserExists(Guid UserID, DbConnection Connection)
        {
            bool found = false;

            string sql = String.Format("Select UserID from users where userid = '{0}'", UserID.ToString());

            DbCommand myDbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, Connection);
            myDbCommand.CommandType = CommandType.Text;

            DbDataReader reader = myDbCommand.ExecuteReader();
            while (reader.Read())
            {
                found = true;
            }
            reader.Close();

            return found;
        }

        /// <summary>
        /// Takes the lock, gets a connection, runs the private check on it, then releases it
        /// through CloseDBConnection.
        /// </summary>
        public bool UserExists(Guid UserID)
        {
            lock (m_oLockObject)
            {
                DbConnection Connection = GetDBConnection();

                bool found = UserExists(UserID, Connection);

                CloseDBConnection(Connection);
                return found;
            }
        }

        /// <summary>
        /// Answers from three caches when it can and queries the versions table by VersionID only
        /// on a miss.
        /// </summary>
        public bool CheckForPKVersion(Guid VersionID)
        {
            // Guid.Empty is treated as found without looking at the cache or the database.
            if (VersionID == Guid.Empty)
            {
                return true;
            }
            lock (m_oLockObject)
            {
                // A hit in ConfiguratorVersions, ConfiguratorVersionsLimited or
                // PKLastAccessedCache returns true at once; a miss in all three, or no cache at
                // all, falls through to the query.
                if (m_oDataAccessCache != null)
                {
                    if (m_oDataAccessCache.ConfiguratorVersions.ContainsKey(VersionID) || m_oDataAccessCache.ConfiguratorVersionsLimited.ContainsKey(VersionID) || this.m_oDataAccessCache.PKLastAccessedCache.ContainsKey(VersionID))
                    {
                        return true;
                    }
                }

                bool found = false;
                string sql;

                DbConnection connection = GetDBConnection();

                sql = String.Format("Select VersionID from versions where versionid = {0}", SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, VersionID));

                DbCommand myDbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection);
                myDbCommand.CommandType = CommandType.Text;

                DbDataReader reader = myDbCommand.ExecuteReader();

                // One row is enough; the reader is closed and the connection released before
                // returning.
                if (reader.Read())
                {
                    found = true;
                }
                reader.Close();
                CloseDBConnection(connection);
                return found;
            }
        }

        /// <summary>
        /// Returns true if the configurator exists.
        /// </summary>
        /// <param name="ConfiguratorID"></param>
        /// <returns></returns>
        public bool ConfiguratorExists(Guid ConfiguratorID)
        {
            using (DbConnection connection = GetDBConnection())
            {
                // The using block disposes this connection once the two-argument overload returns.
                return ConfiguratorExists(ConfiguratorID, connection);
            }
        }

        /// <summary>
        /// Returns true if the configurator exists.
        /// </summary>
        /// <param name="ConfiguratorID"></param>
        /// <returns></returns>
        public bool ConfiguratorExists(Guid ConfiguratorID, DbConnection Connection)
        {
            // Any type other than ErrorCode counts as existing.
            return GetConfiguratorType(ConfiguratorID, false, Connection) == ConfiguratorTypes.ErrorCode ? false : true;
        }

        /// <summary>
        /// Check for PKVerion
        /// </summary>
        /// <param name="ConfiguratorID"></param>
        /// <param name="PKVersion"></param>
        /// <returns></returns>
        public bool CheckForPKVersion(Guid ConfiguratorID, int PKVersion, bool SkipDependencyChecking, bool RespectUserBrandAccess, List<int> BrandsToCheck)
        {
            // Passes ValidatingVersionFilteringRules as false and discards the MissingBrands list
            // the full overload produces.
            using (DbConnection connection = GetDBConnection())
            {
                ZALDETIA.CommonLibrary.Brands.CPBrandList missingBrands;
                return CheckForPKVersion(ConfiguratorID, PKVersion, SkipDependencyChecking, RespectUserBrandAccess, BrandsToCheck, false, out missingBrands, connection);
            }
        }

        /// <summary>
        /// Check for the matching PK version and pk version folder on the server.
        /// </summary>
        /// <param name="ConfiguratorID"></param>
        /// <param name="PKVersion"></param>
        /// <param name="SkipDependencyChecking">Skips dependency checking for versions that don't  have a folder, such as a virtual floor.</param>
        /// <param name="RespectUserBrandAccess">If true then only the brands the user has access to are checked.</param>
        /// <param name="BrandsToCheck">Optional parameter that allows specifying a certain list of brands that we need to check for access</param>
        /// <returns></returns>
        /// <remarks>
        /// The primary goal of this method is to ensure that we have a complete set of information.
        /// Reasons why we would not have a complete set of information would be that the main configurator has been deleted.
        /// Reasons why we should have a complete set of information but dont is that the PK folders have been deleted or have not been replicated
        /// to our local machine.
        /// </remarks>
        public bool CheckForPKVersion(Guid ConfiguratorID, int PKVersion, bool SkipDependencyChecking, bool RespectUserBrandAccess, List<int> BrandsToCheck, bool ValidatingVersionFilteringRules, out CPBrandList MissingBrands)
        {
            using (DbConnection connection = GetDBConnection())
            {
                MissingBrands = null;
                // The caller's out parameter is passed straight through, so MissingBrands ends up
                // as the connection-taking overload leaves it.
                return CheckForPKVersion(ConfiguratorID, PKVersion, SkipDependencyChecking, RespectUserBrandAccess, BrandsToCheck, ValidatingVersionFilteringRules, out MissingBrands, connection);
            }
        }
        #region CheckForPKVersion Methods

        /// <summary>
        /// If a PKVersion does not live in TOM then we must be missing table information (such as the WorkingPath).
        /// </summary>
        /// <param name="ConfiguratorID"></param>
        /// <param name="PKVersion"></param>
        /// <returns></returns>
        private bool CheckForPKVersion(Guid ConfiguratorID, int PKVersion, bool SkipDependencyChecking, bool RespectUserBrandAccess, List<int> BrandsToCheck, bool ValidatingVersionFilteringRules, out CPBrandList MissingBrands, DbConnection Connection)
        {
            // MissingBrands stays null unless the folder check below runs and finds missing
            // brands.
            MissingBrands = null;

            bool success = false;
            // Only in VendorMode is m_oLockObject taken here, with Monitor.Enter paired with
            // Monitor.Exit in finally; in other modes this check runs without the lock.
            if (this.VendorMode)
            {
                System.Threading.Monitor.Enter(this.m_oLockObject);
            }

            try
            {
                // A PKVersion of zero or less skips every check and reports success.
                if (PKVersion > 0)
                {
                    PKBrandDependenciesList dependencies = new PKBrandDependenciesList();

                    // With SkipDependencyChecking set, dependencies stays empty and only the main
                    // version is checked below; otherwise the configurator type is converted to
                    // its integer value for GetPKDependencies.
                    if (!SkipDependencyChecking)
                    {
                        // get the list of pks on which this version depends on
                        foreach (PKBrandDependencies pkDependency in GetPKDependencies(Convert.ToInt32(GetConfiguratorType(ConfiguratorID, true, Connection)), PKVersion, BrandsToCheck, RespectUserBrandAccess, Connection))
                        {
                            dependencies.Add(pkDependency);
                        }
                    }


                    // get a list of the PKVersions.  Include the current one.
                    List<int> pkVersions = dependencies.Select(oPKDependency => oPKDependency.PKVersion).ToList();
                    pkVersions.Add(PKVersion);
                    // For dependencies on versions 3 and 5 and PKVersion 7 the list is [3, 5, 7];
                    // CheckForAllPKVersions removes entries from this list while it works, so it
                    // is not read again afterwards.
                    success = CheckForAllPKVersions(ConfiguratorID, pkVersions, Connection);

                    // now check if the folder exists
                    if (success && !string.IsNullOrEmpty(m_sRootDirectory) && ConfiguratorExists(ConfiguratorID, Connection)
                        && (GetConfiguratorType(ConfiguratorID, false, Connection) == ConfiguratorTypes.Type1))
                    {
                        // Add the main version to PKDependencies as well
                        PKBrandDependencies mainVersionDependencies = new PKBrandDependencies(PKVersion);

                        // Folders are checked only when every version row was found,
                        // m_sRootDirectory is set, and the configurator exists with type Type1;
                        // otherwise success keeps the database result. The main version's brands
                        // are fetched with type 0 and, when BrandsToCheck is given, filtered to
                        // it: brands 1, 2 and 4 filtered by [2, 4] leave 2 and 4.
                        foreach (ZALDETIA.CommonLibrary.Brands.CPBrand cpBrand in GetBrandLimitedInfo(0, PKVersion, Connection))
                        {
                            bool toBeChecked = true;
                            if (BrandsToCheck != null)
                            {
                                toBeChecked = false;
                                for (int i = 0; i < BrandsToCheck.Count; i++)
                                {
                                    if (BrandsToCheck[i] == cpBrand.BrandID)
                                    {
                                        toBeChecked = true;
                                        break;
                                    }
                                }
                            }

                            if (toBeChecked)
                            {
                                mainVersionDependencies.Brands.Add(cpBrand.BrandID);
                            }
                        }
                        // The main version is appended after the dependencies, so dependency
                        // folders are checked first.
                        dependencies.Add(mainVersionDependencies);

                        // The folder result replaces the database result, so a missing folder or
                        // brand subfolder turns success false.
                        success = CheckForAllPKVersionFolders(ConfiguratorID, dependencies, RespectUserBrandAccess, ValidatingVersionFilteringRules, out MissingBrands, Connection);
                    }
                }
                else
                {
                    success = true;
                }
            }
            finally
            {
                if (this.VendorMode)
                {
                    System.Threading.Monitor.Exit(this.m_oLockObject);
                }
            }
            return success;
        }

        /// <summary>
        /// Checks a list of CPBrandInfo to make sure that user has access to those brands and the PK version folders exist with
        /// the list of brands. This method also checks all the dependent version folders of this PKVersionInfo
        /// to make sure that everything is there.
        /// </summary>
        /// <param name="ConfiguratorID"></param>
        /// <param name="PKVersions"></param>
        /// <returns></returns>
        private bool CheckForAllPKVersionFolders(Guid ConfiguratorID, PKBrandDependenciesList PKVersions, bool RespectUserBrandAccess, bool ValidatingVersionFilteringRules, out CPBrandList MissingBrands, DbConnection Connection)
        {
            // allFound starts true and is ANDed with each folder result, so one missing folder
            // makes the result false while the loop keeps gathering missing brands.
            bool allFound = true;
            MissingBrands = null;

            // check for each version folder in the specified PKVersionInfos.
            foreach (PKBrandDependencies pkDependency in PKVersions)
            {
                CPBrandList currentMissingBrands;
                // SkipCheckingBrands is passed as false, so brand subfolders are checked for every
                // version whose type allows it.
                bool found = PKFolderExists(ConfiguratorID, pkDependency.PKVersion, pkDependency.Brands, RespectUserBrandAccess, out currentMissingBrands, false, ValidatingVersionFilteringRules, Connection);

                allFound &= found;

                if (!found)
                {
                    // A failure with no brand list, as when the version folder itself is absent,
                    // clears MissingBrands and stops the loop, so the caller gets false with a
                    // null list.
                    if (currentMissingBrands == null)
                    {
                        MissingBrands = null;
                        break;
                    }
                    if (MissingBrands == null)
                    {
                        MissingBrands = new CPBrandList();
                    }

                    // Brands are merged by BrandID so one missing from several versions is listed
                    // once; version 3 missing brands 2 and 4 and version 7 missing 4 and 9 give 2,
                    // 4 and 9.
                    foreach (CPBrand missingBrand in currentMissingBrands)
                    {
                        if (!MissingBrands.ContainsBrand(missingBrand.BrandID))
                        {
                            MissingBrands.Add(missingBrand);
                        }
                    }
                }
            }

            return allFound;
        }

        /// <summary>
        /// Makes sure that the set of PKVersions that we have in our list exist, if they dont then we are missing data.
        /// </summary>
        /// <param name="PKVersions"></param>
        /// <returns></returns>
        private bool CheckForAllPKVersions(Guid ConfiguratorID, List<int> PKVersions, DbConnection Connection)
        {
            bool allFound = true;

            // to reduce the number of missed cache hits we do a prefiltering step.
            // in this step we remove all known to exist pk versions based on the cache information.
            // if there are any known missing versions we return false; if there are no remaining pk versions to read then we just return true.
            for (int i = PKVersions.Count - 1; i >= 0; i--)
            {
                // The loop runs backwards so RemoveAt does not shift entries not yet visited: for
                // [3, 5, 7] with 7 and 3 cached as present, 7 is removed at index 2, then 3 at
                // index 0, leaving [5].
                bool isPkVersionFound = false;

                // Like the other cache uses in this method, this step is skipped when no cache is
                // present.
                if (m_oDataAccessCache != null && m_oDataAccessCache.CheckConfiguratorForVersion(ConfiguratorID, PKVersions[i], out isPkVersionFound))
                {
                    if (isPkVersionFound == true)
                    {
                        PKVersions.RemoveAt(i);
                    }
                    else
                    {
                        // A version the cache records as absent ends the check before any query
                        // runs; entries already removed stay removed from the caller's list.
                        return false;
                    }
                }
            }

            // When the cache confirmed every version, no query is needed.
            if (PKVersions.Count == 0)
            {
                return true;
            }

            DbDataReader reader = null;

            try
            {
                string sql;
                foreach (int PKVersion in PKVersions)
                {
                    // A row must match both ConfiguratorID and PKVersion; the version goes in as
                    // an integer and the GUID as the GetGuidSyntax literal.
                    sql = "Select PKVersion from versions where ConfiguratorID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, ConfiguratorID) + " and PKVersion = " + PKVersion.ToString();
                    DbCommand myDbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, Connection);
                    myDbCommand.CommandType = CommandType.Text;
                    // Each loop pass disposes the previous reader before replacing it, and the
                    // last one is disposed in finally. Earlier readers must be finished before the
                    // next ExecuteReader on the same connection.
                    if (reader != null)
                    {
                        reader.Dispose();
                        reader = null;
                    }
                    reader = myDbCommand.ExecuteReader();

                    // The first version with no row is cached as absent for this configurator and
                    // stops the loop, so later versions are neither queried nor cached.
                    if (!reader.Read())
                    {
                        if (m_oDataAccessCache != null)
                        {
                            m_oDataAccessCache.AddVersionToConfigurator(ConfiguratorID, PKVersion, false);
                        }

                        allFound = false;
                        break;
                    }

                    if (m_oDataAccessCache != null)
                    {
                        // Each found version is cached as present so the prefilter above can drop
                        // it on later calls.
                        m_oDataAccessCache.AddVersionToConfigurator(ConfiguratorID, PKVersion, true);
                    }
                }
            }
            finally
            {
                if (reader != null)
                {
                    reader.Dispose();
                }
            }

            return allFound;
        }

        private bool HasAccessToBrand(Int32 BrandID, DbConnection Connection)
        {
            // Access defaults to true, so brand 0, HasAccessToAllBrands, or a BrandFilterType
            // other than SystemBrandAccess and UserAccess all pass without a lookup.
            bool accessible = true;

            if (BrandID != 0 && !HasAccessToAllBrands)
            {
                if ((BrandFilterType == ZALDETIA.CommonLibrary.Brands.BrandFilterType.SystemBrandAccess)
                    || (BrandFilterType == ZALDETIA.CommonLibrary.Brands.BrandFilterType.UserAccess))
                {
                    bool BrandFound = false;
                    // Otherwise the brand must be among the brands GetUsersToBrands returns for
                    // this.UserID; a user linked to brands 2 and 5 gets true for 5 and false for
                    // 3.
                    foreach (Int32 AssociatedBrandID in GetUsersToBrands(this.UserID, false, Connection))
                    {
                        if (AssociatedBrandID == BrandID)
                        {
                            BrandFound = true;
                            break;
                        }
                    }
                    accessible &= BrandFound;
                }
            }

            return accessible;
        }

        /// <summary>
        /// Checks that the PKVersion folder exists.
        /// </summary>
        /// <param name="ConfiguratorID"></param>
        /// <param name="PKVersion"></param>
        /// <returns></returns>
        public bool PKFolderExists(Guid ConfiguratorID, int PKVersion, List<int> BrandsToCheck, bool RespectUserBrandAccess, out CPBrandList MissingBrands, bool SkipCheckingBrands)
        {
            using (DbConnection connection = GetDBConnection())
            {
                // Passes ValidatingVersionFilteringRules as false, so when RunInRetailMode is on
                // these callers get no brand subfolder check.
                return PKFolderExists(ConfiguratorID, PKVersion, BrandsToCheck, RespectUserBrandAccess, out MissingBrands, SkipCheckingBrands, false, connection);
            }
        }

        /// <summary>
        /// Checks that the PKVersion folder exists.
        /// </summary>
        /// <param name="ConfiguratorID"></param>
        /// <param name="PKVersion"></param>
        /// <returns></returns>
        private bool PKFolderExists(Guid ConfiguratorID, int PKVersion, List<int> BrandsToCheck, bool RespectUserBrandAccess, out CPBrandList MissingBrands, bool SkipCheckingBrands, bool ValidatingVersionFilteringRules, DbConnection Connection)
        {
            // success here only marks that the type is Type1; it gates the brand subfolder check
            // below and is not returned.
            bool success = false;
            MissingBrands = null;
            bool found = false;
            String PKFolder = string.Empty;

            // The working path comes from the cache or the Versions table; an empty path makes
            // Path.Combine return the root directory itself.
            String pkWorkingPath = this.GetPKWorkingPath(ConfiguratorID, PKVersion, Connection);
            ConfiguratorTypes pkType = GetConfiguratorType(ConfiguratorID, true, Connection);

            // figure out the path
            switch (pkType)
            {
                case ConfiguratorTypes.Type1:
                    // Root R, working path W and version 7 give the folder R\W\pk7.
                    PKFolder = Path.Combine(m_sRootDirectory, pkWorkingPath) + @"\pk" + PKVersion.ToString();
                    success = true;
                    break;
                case ConfiguratorTypes.Type2:
                case ConfiguratorTypes.MasterType2:
                    // Type2 and MasterType2 build the same path but leave success false, so only
                    // the version folder is checked, not its brand subfolders.
                    PKFolder = Path.Combine(m_sRootDirectory, pkWorkingPath) + @"\pk" + PKVersion.ToString();
                    break;
                case ConfiguratorTypes.VirtualFence:
                case ConfiguratorTypes.VirtualPergola:
                case ConfiguratorTypes.VirtualFloor:
                case ConfiguratorTypes.VirtualConfigurator:
                    // The virtual types use the working-path folder itself, with no pk suffix.
                    PKFolder = Path.Combine(m_sRootDirectory, pkWorkingPath.ToString());
                    break;
                // Type3, Sample, TemplateType and any type not listed leave PKFolder unset, and an
                // unset folder counts as found.
                case ConfiguratorTypes.Type3:
                    break;
                case ConfiguratorTypes.Sample:
                    break;
                case ConfiguratorTypes.TemplateType:
                    break;
            }

            // With no folder there is nothing to look for on disk; otherwise found reflects
            // whether the directory exists at this moment.
            found = (PKFolder == string.Empty || new DirectoryInfo(PKFolder).Exists);

            // check if there are folders associated with this version of each brand
            // this also protects us against people who pick up a version of a PK
            // and at a later time we disassociated a brand with it.
            if ((found == true) && (PKFolder != string.Empty) && success == true && !SkipCheckingBrands && (!this.m_oAppConfig.RunInRetailMode || ValidatingVersionFilteringRules))
            {
                // Brand rows are fetched with the configurator type as an int, while
                // CheckForPKVersion fetches the main version's brands with type 0.
                foreach (ZALDETIA.CommonLibrary.Brands.CPBrand cpBrand in GetBrandLimitedInfo((int)pkType, PKVersion, Connection))
                {
                    int brandID = cpBrand.BrandID;

                    bool checkThisBrand;

                    // With RespectUserBrandAccess false, every brand of the version is checked
                    // whatever the current user's access.
                    if (RespectUserBrandAccess)
                    {
                        // first check to see if the user has access to this brand if so then check this product brand.
                        checkThisBrand = HasAccessToBrand(brandID, Connection);
                    }
                    else
                    {
                        checkThisBrand = true;
                    }

                    if (checkThisBrand)
                    {
                        // if the brand was specified
                        if (BrandsToCheck == null || BrandsToCheck.Contains(brandID))
                        {
                            // assume that the brand exists
                            bool brandExists = true;
                            // A brand folder is named by the brand's DisplayName under the version
                            // folder, and counts as present only when the directory exists and
                            // BrandsHelper finds a brand database file in it.
                            string sBrandDir = Path.Combine(PKFolder, cpBrand.DisplayName);
                            brandExists &= new DirectoryInfo(sBrandDir).Exists;
                            if (BrandsHelper.Exists_PPlusDBFile(sBrandDir) == BrandDatabaseType.NotFound)
                            {
                                brandExists = false;
                            }

                            if (!brandExists)
                            {
                                // The first missing brand sets found to false and creates the
                                // list, and later missing brands are appended, so MissingBrands is
                                // non-null exactly when a brand subfolder failed.
                                if (MissingBrands == null)
                                {
                                    found = false;
                                    MissingBrands = new CPBrandList();
                                }
                                MissingBrands.Add(cpBrand);
                            }
                        }
                    }
                }

            }

            return found;
        }

        /// <summary>
        /// This method gets the working path of the configurator with the specified PKVersion.
        /// </summary>
        /// <param name="configuratorID"></param>
        /// <param name="versionOfPK"></param>
        /// <param name="connection"></param>
        /// <returns></returns>
        private string GetPKWorkingPath(Guid configuratorID, int versionOfPK, DbConnection connection)
        {
            // The cache is consulted first; Versions is queried only when the cache has no entry
            // or an empty one.
            string pkWorkingpath = string.Empty;
            DbDataReader drPK = null;

            if (this.m_oDataAccessCache != null)
            {
                string cachedWorkingPath = this.m_oDataAccessCache.GetPKFolderWorkingPath(configuratorID, versionOfPK);
                if (cachedWorkingPath != null)
                {
                    pkWorkingpath = cachedWorkingPath;
                }
            }

            if (string.IsNullOrEmpty(pkWorkingpath))
            {
                try
                {
                    string sql = "SELECT VersionID, WorkingPath FROM Versions WHERE ConfiguratorID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, configuratorID) + " AND PKVersion = " + versionOfPK.ToString();

                    DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, sql, connection);
                    command.CommandType = CommandType.Text;
                    drPK = command.ExecuteReader();

                    // Only the first row is used; no row or a null WorkingPath returns an empty
                    // path that is not cached, so the next call queries again.
                    if (drPK.Read())
                    {
                        if (drPK["WorkingPath"] != DBNull.Value)
                        {
                            pkWorkingpath = drPK["WorkingPath"].ToString();
                            if (this.m_oDataAccessCache != null)
                            {
                                // A path read from the table is cached by configurator and version
                                // so later folder checks skip this query.
                                this.m_oDataAccessCache.SetPKFolderWorkingPath(configuratorID, versionOfPK, pkWorkingpath);
                            }
                        }
                    }
                }
                finally
                {
                    if (drPK != null)
                    {
                        drPK.Dispose();
                    }
                }
            }

            return pkWorkingpath;
        }

        #endregion

        public bool AddClientToReports(string ReportsXML, Guid ClientID, DbConnection Connection)
        {
            //Delete All Reports associated with this client.
            DeleteAllClientsToReports(Connection, ClientID);

            // The always-false WHERE clause loads the ClientsToReports columns with no rows,
            // giving an empty table to add new rows to.
            string sql = String.Format("Select * from ClientsToReports where 1=0");

            DbCommand myDbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sql, Connection);

            myDbCommand.CommandType = CommandType.Text;


            using (DbDataAdapter myDataAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myDbCommand))
            {
                DataSet myDataSet = new DataSet();
                // The adapter is prepared by DBFactory.BuildCommand before Fill; Update later
                // writes each row added here as an insert.
                DBFactory.BuildCommand(m_eCenterpointDBType, myDataAdapter);
                myDataAdapter.Fill(myDataSet, "ClientsToReports");

                myDataAdapter.MissingSchemaAction = MissingSchemaAction.Error;

                XmlDocument xmlDoc = new XmlDocument();
                // With XmlResolver null, loading does not fetch external resources such as DTDs.
                xmlDoc.XmlResolver = null;
                xmlDoc.LoadXml(ReportsXML);

                DataRow newRow;
                XmlNode xnValue;

                // Each child element of the root becomes one row, whose reportid and clientid
                // child nodes supply GUIDs through GetAttrValue; new Guid throws on a value that
                // is not a GUID.
                foreach (XmlNode ReportsNode in xmlDoc.DocumentElement.ChildNodes)
                {
                    newRow = myDataSet.Tables[0].NewRow();

                    xnValue = ReportsNode.SelectSingleNode("reportid");
                    Guid reportid = new Guid(GetAttrValue(xnValue, 0));
                    newRow["ReportID"] = reportid;

                    xnValue = ReportsNode.SelectSingleNode("clientid");
                    // The client ID stored in each row comes from the XML, not from the ClientID
                    // argument, which only drives the delete above.
                    Guid reportclientid = new Guid(GetAttrValue(xnValue, 0));
                    newRow["ClientID"] = reportclientid;

                    myDataSet.Tables[0].Rows.Add(newRow);
                }

                // All new rows are written in one Update after the delete has already run; the
                // method returns true whenever it does not throw.
                myDataAdapter.Update(myDataSet, "ClientsToReports");
            }

            return true;
        }

        public bool AddClientToReports(string ReportsXML, Guid ClientID)
        {
            // Wraps the connection-taking overload in the lock and releases the connection with
            // CloseDBConnection afterwards.
            lock (m_oLockObject)
            {
                DbConnection Connection = GetDBConnection();

                bool result = AddClientToReports(ReportsXML, ClientID, Connection);

                CloseDBConnection(Connection);
                return result;
            }
        }

        public bool UpdateReportAssociationSetting(ReportAssociations reportAssoications)
        {
            lock (m_oLockObject)
            {
                // DateTime.MinValue marks that no timestamp was captured, which happens when
                // m_oReportDatabase is null or the file does not exist; Refresh makes Exists and
                // LastWriteTime current before they are read.
                DateTime originalLastWriteTimeUtc = DateTime.MinValue;
                if (this.m_oReportDatabase != null)
                {
                    this.m_oReportDatabase.Refresh();
                    if (this.m_oReportDatabase.Exists)
                    {
                        originalLastWriteTimeUtc = this.m_oReportDatabase.LastWriteTime;
                    }
                }

                // Updates go to the report database through ReportConnectionString and
                // m_eDataProvider, not the connection from GetDBConnection.
                using (DbConnection Connection = DBFactory.GetConnection(this.m_eDataProvider, this.ReportConnectionString))
                {
                    using (DbCommand Command = DBFactory.GetCommand(this.m_eDataProvider, string.Empty, Connection))
                    {
                        Connection.Open();
                        // An empty collection resets HasClientAssociations to 0 on every report;
                        // otherwise each listed report gets its own value and unlisted reports
                        // keep theirs.
                        if (reportAssoications.Count > 0)
                        {
                            foreach (ReportAssociation reportAssoication in reportAssoications)
                            {
                                // HasAssoications becomes 1 or 0 through Convert.ToInt32, and the
                                // report ID is embedded as a GetGuidSyntax literal for
                                // m_eDataProvider.
                                Command.CommandText = "update reports set HasClientAssociations = " + Convert.ToInt32(reportAssoication.HasAssoications).ToString() + " where reportid = " + SQLHelper.GetGuidSyntax(this.m_eDataProvider, reportAssoication.ReportID);
                                try
                                {
                                    Command.ExecuteNonQuery();
                                }
                                catch
                                {
                                }
                            }
                        }
                        else
                        {
                            Command.CommandText = "update reports set HasClientAssociations = 0";
                            try
                            {
                                Command.ExecuteNonQuery();
                            }
                            catch
                            {
                            }
                        }
                    }
                }

                // restore the original last write time.
                if (originalLastWriteTimeUtc != DateTime.MinValue)
                {
                    // CreationTime is also set to the captured last write time, not to the file's
                    // earlier creation time.
                    this.m_oReportDatabase.CreationTime = originalLastWriteTimeUtc;
                    this.m_oReportDatabase.LastWriteTime = originalLastWriteTimeUtc;
                }
                return true;
            }
        }

        /// <summary>
        /// Given a childQuoteID, returns that child's parent quote ID.
        /// </summary>
        /// <param name="childQuoteID"></param>
        /// <returns></returns>
        public Guid FindParentQuoteID(Guid childQuoteID)
        {
            // Delegates to the connection-taking overload under the lock and releases the
            // connection afterwards.
            lock (m_oLockObject)
            {
                DbConnection connection = GetDBConnection();

                Guid result = FindParentQuoteID(childQuoteID, connection);

                CloseDBConnection(connection);

                return result;
            }
        }
        public string GetQuoteErrorMessage(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                bool QuoteFileNotFound = false;
                // LoadQuote reports through the ref argument whether the quote file was missing.
                clsQuotation Quote = LoadQuote(QuoteID, false, false, false, ref QuoteFileNotFound);
                // A stored error message is returned as it is; only a null or empty one is
                // replaced by a fixed text chosen by whether the quote file was found.
                if (string.IsNullOrEmpty(Quote.QuoteErrorMessage))
                {
                    if (QuoteFileNotFound)
                    {
                        return "The quote file was not found in the Save folder when retrieving the quote error message.";
                    }
                    else
                    {
                        return "Failed to get quote error message.";
                    }
                }
                else
                    return Quote.QuoteErrorMessage;
            }
        }
        public void ClearQuoteError(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                // Nothing happens when LoadQuote returns null; otherwise the error and its message
                // are reset and the quote is saved back through AddSmartQuote with
                // Quote.PIT.gUserID.
                clsQuotation Quote = LoadQuote(QuoteID);
                if (Quote != null)
                {
                    Quote.QuoteError = QuoteErrors.None;
                    Quote.QuoteErrorMessage = "";
                    AddSmartQuote(Quote, Quote.PIT.gUserID);
                }
            }
        }

        /// <summary>
        /// Sets the quote flag.  Saves the quote when done.
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <param name="Flag"></param>
        /// <param name="FlagMessage"></param>
        public void SetQuoteFlag(Guid QuoteID, QuoteFlags Flag, string FlagMessage)
        {
            lock (m_oLockObject)
            {
                clsQuotation Quote = LoadQuote(QuoteID);

                // The flag and its message are replaced together, then the quote is saved with the
                // user ID taken from its PIT.
                if (Quote != null)
                {
                    Quote.QuoteFlag = Flag;
                    Quote.QuoteFlagMessage = FlagMessage;
                    AddSmartQuote(Quote, Quote.PIT.gUserID);
                }
            }
        }

        /// <summary>
        /// Returns out the quote flag and its message if the quote could be loaded.
        /// </summary>
        /// <param name="QuoteID"></param>
        /// <param name="Flag"></param>
        /// <param name="FlagMessage"></param>
        public void ViewQuoteFlag(Guid QuoteID, ref QuoteFlags Flag, ref String FlagMessage)
        {
            lock (m_oLockObject)
            {
                // When the quote cannot be loaded, Flag and FlagMessage keep the values the caller
                // passed in, since ref arguments need not be assigned.
                clsQuotation Quote = LoadQuote(QuoteID);

                if (Quote != null)
                {
                    Flag = Quote.QuoteFlag;
                    FlagMessage = Quote.QuoteFlagMessage;
                }
            }
        }


        /// <summary>
        /// Clears the flag, sets to QuoteFlags.None;
        /// </summary>
        /// <param name="QuoteID"></param>
        public void ClearQuoteFlag(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                clsQuotation Quote = LoadQuote(QuoteID);

                if (Quote != null)
                {
                    // Clearing resets both the flag and its message before the quote is saved
                    // back.
                    Quote.QuoteFlag = QuoteFlags.None;
                    Quote.QuoteFlagMessage = "";
                    AddSmartQuote(Quote, Quote.PIT.gUserID);
                }
            }
        }

    }
}
