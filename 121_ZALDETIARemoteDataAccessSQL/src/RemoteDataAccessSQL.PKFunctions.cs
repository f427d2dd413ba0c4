/*
 * Runs SQL Server lookups for a remote data access class. It works out which catalog (PK) versions
 * a given version needs, reads configurator records together with their current version, and finds
 * quotes by ID, number, line item or integration ID. Most public methods take m_oLockObject and
 * hand their work to m_oRetry.ExecuteWithRetry, which supplies a connection and, in some
 * overloads, a transaction. Overloads that accept a connection and transaction hold the actual
 * SQL, so code already inside a retry can reuse them on the same connection. Brand filtering works
 * the same way throughout: brand 0 is always kept, every brand is kept when the filter list is
 * null, and otherwise only listed brands are kept.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using FENMERO.ParadigmSqlRetry;
using FENMERO.ParadigmSqlRetry.SqlServer;


namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Base class for classes to handle remote communications with a database
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Catalog Version Filtering Rules private methods
        /// <summary>
        /// Builds the set of versions that the requested versions depend on, each with its brands.
        /// A version that has stored dependencies uses them, plus filtering-rule versions when
        /// rules are enabled. A version without stored dependencies falls back to the DLL info in
        /// its version XML and recurses into each new version it finds. The result never contains
        /// the requested versions and is sorted ascending. AlreadyChecked is read and appended to
        /// only on the fallback path, so it must be a real list there, and whatever it holds
        /// carries across calls that share it.
        /// </summary>
        private PKBrandDependenciesList GetUsedPKVersions(Guid ConfiguratorID, int[] PKVersions, List<int> AlreadyChecked, List<int> BrandsToCheck, SqlConnection conn, SqlTransaction trans)
        {
            PKBrandDependenciesList dependencies = new PKBrandDependenciesList();
            // The configurator type is looked up once through GetConfiguratorType, which runs its
            // own retry. It is converted to int because both stored procedures and GetPKVersionXML
            // take the numeric type.
            int iConfiguratorType = Convert.ToInt32(GetConfiguratorType(ConfiguratorID));
            //loop through our version and for each get its brand dependencies and for each get dependencies of all parents
            foreach (int iPKVersion in PKVersions)
            {
                // Stored dependency rows are already brand-filtered by GetPKDependencies. An empty
                // list can therefore mean either no stored rows or only rows whose brands were all
                // filtered out.
                PKBrandDependenciesList otherDependencies = GetPKDependencies(iConfiguratorType, iPKVersion, BrandsToCheck, conn, trans);
                // An empty stored list switches to the DLL-info fallback. Otherwise the else
                // branch merges the stored entries and may add rule-based versions, and it never
                // recurses.
                if (otherDependencies.Count == 0)
                {
                    PKDLLInfoByVersionList DLLDepNode = new PKDLLInfoByVersionList();
                    // A null or empty XML string leaves this version with no contribution at all,
                    // so nothing is added and nothing recurses.
                    string sNode = GetPKVersionXML(iConfiguratorType, iPKVersion, conn, trans);
                    if (null != sNode && sNode.Length > 0)
                    {
                        // The serialized XML is parsed into PKDLLInfoByVersion entries, and each
                        // entry names a version (DLLPKVersion) and a brand.
                        DLLDepNode.LoadSerialization(sNode);
                        foreach (PKDLLInfoByVersion pkDLLInfo in DLLDepNode)
                        {
                            int extraPKVersion = pkDLLInfo.DLLPKVersion;
                            // if its a PK dependent on it, we don't want to include it
                            bool alreadyExists = false;
                            // Entries that point back at a requested version are skipped. For
                            // example, requesting [5] ignores any entry whose DLLPKVersion is 5,
                            // so a version never lists itself as a dependency.
                            for (int j = 0; j < PKVersions.Length; j++)
                            {
                                if (PKVersions[j] == extraPKVersion)
                                {
                                    alreadyExists = true;
                                    break;
                                }
                            }
                            if (!alreadyExists)
                            {   // unlisted stuff always gets let through
                                int iBrandID = pkDLLInfo.BrandID;
                                // This filter matches the stored-dependency path: here a
                                // DLL entry is kept when its brand is unlisted (0), when there is
                                // no brand filter, or when its brand is among BrandsToCheck. A
                                // null BrandsToCheck lets every entry through.
                                if ((iBrandID == 0) || (BrandsToCheck == null) || BrandsToCheck.Contains(iBrandID))
                                {
                                    // The entry is found or created so that each version appears
                                    // once in the result, with its brands collected in a single
                                    // list.
                                    PKBrandDependencies pkdep = dependencies.GetPKBrandDependencies(extraPKVersion);
                                    if (pkdep == null)
                                    {
                                        pkdep = new PKBrandDependencies(extraPKVersion);
                                        dependencies.Add(pkdep);
                                    }
                                    // The brand list stays free of duplicates. If two DLL entries
                                    // for version 8 both carry brand 3, version 8 ends up with
                                    // brands [3].
                                    if (!pkdep.Brands.Contains(pkDLLInfo.BrandID))
                                    {
                                        pkdep.Brands.Add(iBrandID);
                                    }
                                    // we only want to load as many nodes as a parent node in common, specifcally no sibling nodes and no child node, or we only want DLL info
                                    if (!AlreadyChecked.Contains(extraPKVersion))
                                    {
                                        // The version is marked before the recursive call, so
                                        // later encounters record it without expanding it again.
                                        // This ends cycles: if 7 lists 8 and 8 lists 7, requesting
                                        // [7] expands 8 once and then expands 7 once from inside
                                        // 8, where 8 is already marked and stops.
                                        AlreadyChecked.Add(extraPKVersion);
                                        // The recursion shares the same AlreadyChecked list, so
                                        // a version is not expanded twice anywhere in the call.
                                        // Results from the recursion come back with
                                        // extraPKVersion itself already removed.
                                        PKBrandDependenciesList parentsDependencies = GetUsedPKVersions(ConfiguratorID, new int[] { extraPKVersion }, AlreadyChecked, BrandsToCheck, conn, trans);
                                        // Recursive results are merged into this level's list by
                                        // version. A new version takes the recursion's object
                                        // itself rather than a copy, and a version already present
                                        // only gains the brands it was missing.
                                        foreach (PKBrandDependencies parentPK in parentsDependencies)
                                        {
                                            PKBrandDependencies pk2 = dependencies.GetPKBrandDependencies(parentPK.PKVersion);
                                            if (pk2 == null)
                                            {   // brand/PK combo not already in list, so add it as is and continue
                                                dependencies.Add(parentPK);
                                                continue;
                                            }
                                            // PK already in list, so merge the brands
                                            foreach (int iParentBrandPK in parentPK.Brands)
                                            {
                                                if (!pk2.Brands.Contains(iParentBrandPK))
                                                {
                                                    pk2.Brands.Add(iParentBrandPK);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Stored dependencies from GetPKDependencies are merged in the same way as
                    // recursive results. New versions are added as the same object, and existing
                    // ones gain only missing brands.
                    foreach (PKBrandDependencies other in otherDependencies)
                    {
                        PKBrandDependencies pk2 = dependencies.GetPKBrandDependencies(other.PKVersion);
                        if (pk2 == null)
                        {   // brand/PK combo not already in list, so add it as is and continue
                            dependencies.Add(other);
                            continue;
                        }
                        // PK already in list, so merge the brands
                        foreach (int parentBrandPK in other.Brands)
                        {
                            if (!pk2.Brands.Contains(parentBrandPK))
                            {
                                pk2.Brands.Add(parentBrandPK);
                            }
                        }
                    }
                    // Filtering rules are consulted only on this stored-dependency path. Each rule
                    // row supplies a BrandID and a BrandVersion, and the BrandVersion is treated
                    // as one more needed version under the usual brand filter.
                    if (CatalogVersionFilteringRulesEnabled)
                    {
                        using (SqlCommand sc = new SqlCommand("dbo.GetNeededVersionsFromBrandVersionFilteringRules", conn, trans))
                        {
                            sc.CommandType = CommandType.StoredProcedure;
                            sc.Parameters.AddWithValue("@ConfiguratorType", iConfiguratorType);
                            sc.Parameters.AddWithValue("@PKVersion", iPKVersion);

                            using (SqlDataReader dr = sc.ExecuteReader())
                            {
                                while (dr.Read())
                                {
                                    // The brand filter here matches GetPKDependencies. For
                                    // example, with BrandsToCheck [2], rows for brands 0 and 2 are
                                    // kept and a row for brand 4 is dropped.
                                    int iBrandID = Convert.ToInt32(dr["BrandID"]);
                                    if ((iBrandID == 0) || (BrandsToCheck == null) || BrandsToCheck.Contains(iBrandID))
                                    {   // either its unlisted or it is one we are checking, so include it in the usedversions list
                                        int extraPKVersion = Convert.ToInt32(dr["BrandVersion"]);
                                        PKBrandDependencies pkdep = dependencies.GetPKBrandDependencies(extraPKVersion);
                                        if (pkdep == null)
                                        {
                                            pkdep = new PKBrandDependencies(extraPKVersion);
                                            dependencies.Add(pkdep);
                                        }
                                        if (!pkdep.Brands.Contains(iBrandID))
                                        {
                                            pkdep.Brands.Add(iBrandID);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // get rid of anything that exists in the original PKVersions param
            for (int i = dependencies.Count - 1; i >= 0; i--)
            {
                // The loop walks backward so that RemoveAt does not shift entries it has not yet
                // visited. For example, requesting [5] and collecting [3, 5, 9] leaves [3, 9].
                int iPKVersion = dependencies[i].PKVersion;
                for (int j = 0; j < PKVersions.Length; j++)
                {
                    if (PKVersions[j] == iPKVersion)
                    {
                        dependencies.RemoveAt(i);
                        break;
                    }
                }
            }

            // now sort the list because we want it sorted from earliest to latest
            dependencies.Sort(delegate (PKBrandDependencies x, PKBrandDependencies y)
            {
                // Ascending by PKVersion, so collected versions 9 then 3 come back as [3, 9].
                return x.PKVersion.CompareTo(y.PKVersion);
            }
            );

            return dependencies;
        }

        #endregion

        /// <summary>
        /// PK archived info is needed for a Brand KitPK retrieval.
        /// </summary>
        /// <param name="BrandID">The brand to look up the PK information for.</param>
        /// <returns>A FastSerializableDataSet: the PK Archive Information that can be used to return a list of Brand versions.</returns>
        public override FastSerializableDataSet GetPKArchiveInfoForBrand(int BrandID)
        {
            // Runs inside a retry with a transaction. It resolves the configurator ID for the CPQ
            // type first, because the query only keeps versions that belong to that configurator.
            return m_oRetry.ExecuteWithRetry(new Func<SqlConnection, SqlTransaction, FastSerializableDataSet>((conn, trans) =>
            {
                Guid ConfiguratorID = GetConfiguratorID(ConfiguratorTypes.CPQ, conn, trans);
                FastSerializableDataSet CompleteArchiveInformation = new FastSerializableDataSet();

                // Only rows where BrandPKVersion equals PKVersion are kept, so each brand version
                // appears against its own PK version. Rows come out newest first by
                // BrandPKVersion.
                using (SqlCommand sc = new SqlCommand(
                        "SELECT BV.BrandPKVersion, BV.PublishVersion, V.Archive, V.ReleaseDate FROM BrandVersions BV " +
                        Environment.NewLine + "INNER JOIN Versions V ON BV.PKVersion = V.PKVersion" +
                        Environment.NewLine + "WHERE BV.BrandPKVersion = BV.PKVersion AND BV.BrandID = @BrandID AND V.ConfiguratorID = @ConfiguratorID" +
                        Environment.NewLine + "ORDER BY BV.BrandPKVersion DESC"
                        , conn, trans))
                {
                    sc.Parameters.AddWithValue("@BrandID", BrandID);
                    sc.Parameters.AddWithValue("@ConfiguratorID", ConfiguratorID);

                    sc.CommandTimeout = CommandTimeOut;
                    sc.CommandType = CommandType.Text;

                    using (SqlDataAdapter sda = new SqlDataAdapter(sc))
                    {
                        // AddWithKey carries the table's primary key information into the filled
                        // DataTable, so the returned table has keys set as well as columns.
                        sda.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        // The rows land in a table named BrandVersionData. Callers read that name,
                        // so it has to stay as it is.
                        sda.Fill(CompleteArchiveInformation, "BrandVersionData");
                    }
                }
                return CompleteArchiveInformation;
            }));
        }


        #region PK functions

        /// <summary>
        /// Public entry point that takes the lock and a retry, then runs the connection-taking
        /// overload. Code that already holds a connection calls that overload directly, as
        /// GetUsedPKVersions does.
        /// </summary>
        public override PKBrandDependenciesList GetPKDependencies(int ConfiguratorType, int PKVersion, List<int> BrandsToCheck)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(new Func<SqlConnection, SqlTransaction, PKBrandDependenciesList>( (conn, trans ) =>
                {
                    return GetPKDependencies(ConfiguratorType, PKVersion, BrandsToCheck, conn, trans);
                }));
            }
        }
        /// <summary>
        /// Reads the stored procedure's BrandID and PKDependency rows and groups them by dependency
        /// version, keeping distinct brands. For example, the rows (2,10), (3,10) and (2,10) with
        /// BrandsToCheck [2] give version 10 with brands [2]. With a null filter they give version
        /// 10 with brands [2, 3].
        /// </summary>
        private PKBrandDependenciesList GetPKDependencies(int ConfiguratorType, int PKVersion, List<int> BrandsToCheck, SqlConnection Conn, SqlTransaction Trans)
        {
            PKBrandDependenciesList dependencies = new PKBrandDependenciesList();
            using (SqlCommand sc = new SqlCommand("GetPKDependencies", Conn, Trans))
            {
                sc.CommandType = CommandType.StoredProcedure;
                sc.Parameters.AddWithValue("@ConfiguratorType", ConfiguratorType);
                sc.Parameters.AddWithValue("@PKVersion", PKVersion);

                using (SqlDataReader dr = sc.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        int brandID = Convert.ToInt32(dr["BrandID"]);
                        if ((brandID == 0) || (BrandsToCheck == null) || BrandsToCheck.Contains(brandID))
                        {
                            int depPKVersion = Convert.ToInt32(dr["PKDependency"]);
                            PKBrandDependencies pkdep = dependencies.GetPKBrandDependencies(depPKVersion);
                            if (pkdep == null)
                            {
                                pkdep = new PKBrandDependencies(depPKVersion);
                                dependencies.Add(pkdep);
                            }
                            if (!pkdep.Brands.Contains(brandID))
                            {
                                pkdep.Brands.Add(brandID);
                            }
                        }
                    }
                }
            }
            return dependencies;
        }
        #endregion

        /// <summary>
        /// One fixed configurator ID maps straight to CPQ without touching the database. Any other
        /// ID is read from Configurators, and an ID with no row returns 0 cast to
        /// ConfiguratorTypes.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ConfiguratorTypes GetConfiguratorType(Guid ConfiguratorID)
        {
            if (ConfiguratorID == new Guid("201891C3-47B7-4B32-926F-68FA57E4834F")) // 3dView
                return ConfiguratorTypes.CPQ;
            lock (m_oLockObject)
            {
                // This retry overload passes only a connection, so the query runs outside any
                // transaction.
                return m_oRetry.ExecuteWithRetry<ConfiguratorTypes>((conn) =>
                {
                    ConfiguratorTypes returncode = 0;
                    using (SqlCommand sc = new SqlCommand("Select ConfiguratorType from Configurators where ConfiguratorID = @ConfiguratorID", conn))
                    {
                        sc.CommandType = CommandType.Text;
                        sc.Parameters.AddWithValue("@ConfiguratorID", ConfiguratorID);
                        using (SqlDataReader sr = sc.ExecuteReader())
                        {
                            if (sr.Read())
                            {
                                returncode = (ConfiguratorTypes)sr.GetInt32(0);
                            }
                        }
                    }
                    return returncode;
                });
            }
        }

        /// <summary>
        /// Gets a ConfiguratorStruct
        /// </summary>
        /// <param name="ConfiguratorID">The ID of the configurator to get it's version.</param>
        /// <returns>A struct containing all of the ConfiguratorInformation.</returns>
        public override ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID)
        {
            // Passing null lets the main overload decide the culture, or decide to skip
            // translations altogether.
            return GetNewestVersion(ConfiguratorID, null);
        }
        /// <summary>
        /// The LCID is resolved before the retry starts. When AppConfig exists and
        /// CheckForTranslatedPrefsGlobalChanges is false, translations are forced off with -1.
        /// Otherwise a null LCID becomes the current culture's, for example 1033 under en-US, and
        /// an explicit value is kept as given.
        /// </summary>
        public override ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, int? LCID)
        {
            if (AppConfig != null && !AppConfig.CheckForTranslatedPrefsGlobalChanges)
                LCID = -1;
            else if (!LCID.HasValue)
                LCID = CultureInfo.CurrentCulture.LCID;
            return m_oRetry.ExecuteWithRetry<ConfiguratorStruct>((conn, trans) =>
            {
                ConfiguratorStruct returncode = null;
                string sqlCmd;
                // A value of -1 picks the query without the TranslatedPrefsAndGCs join. @LCID is
                // still added below, but this query text never uses it.
                if (LCID == -1) // don't use translations
                {
                    sqlCmd = "Select Configurators.ConfiguratorID, ConfiguratorName, ConfiguratorType, " +
                            "AssemblyName, ClassName, LastUpdateCheck, " +
                            "TTL, Version, VersionID, Versions.PKVersion, WorkingPath, GlobalChanges, " +
                            " GlobalChangesSeries, Preferences, " +
                            " localdataaccesstype, IncrementalPKType, CompiledPKDLLType " +
                            " FROM Configurators " +
                            " INNER JOIN Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID where Configurators.CurrentVersion = Versions.VersionID " +
                            " order by fldorder";

                }
                else
                {
                    sqlCmd = "SELECT c.ConfiguratorID, c.ConfiguratorName, c.ConfiguratorType, c.AssemblyName, c.ClassName, c.LastUpdateCheck, ";
                    sqlCmd += "c.TTL, v.Version, v.VersionID, v.PKVersion, v.WorkingPath, c.GlobalChanges, tpg.GlobalChanges AS TranslatedGlobalChanges, c.GlobalChangesSeries, c.Preferences, tpg.Preferences AS TranslatedPreferences, ";
                    sqlCmd += "v.localdataaccesstype, v.IncrementalPKType, v.CompiledPKDLLType ";
                    sqlCmd += "FROM Configurators c ";
                    sqlCmd += "INNER JOIN Versions v ";
                    sqlCmd += "ON c.ConfiguratorID = v.ConfiguratorID ";
                    // The LEFT JOIN keeps configurators that have no translation row for this
                    // LCID. For them the translated columns come back as DBNull, and the code
                    // falls back to the base values.
                    sqlCmd += " LEFT JOIN TranslatedPrefsAndGCs tpg ON tpg.ConfiguratorID = c.ConfiguratorID AND tpg.LCID = @LCID ";
                    sqlCmd += "WHERE c.CurrentVersion = v.VersionID ";
                    sqlCmd += "ORDER BY fldorder";
                }
                using (SqlCommand cmd = new SqlCommand(sqlCmd, conn, trans))
                {
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.Parameters.AddWithValue("@LCID", LCID);
                    using (SqlDataReader oReader = cmd.ExecuteReader())
                    {
                        // The query returns every current-version configurator ordered by
                        // fldorder, and the ID is matched in C#. Each matching row replaces
                        // returncode, so the last match read wins, and no match leaves it null.
                        while (oReader.Read())
                        {
                            if ((Guid)oReader["ConfiguratorID"] == ConfiguratorID)
                            {
                                returncode = new ConfiguratorStruct();
                                returncode.AssemblyName = (string)oReader["AssemblyName"];
                                returncode.ClassName = (string)oReader["ClassName"];
                                returncode.ConfiguratorID = (Guid)oReader["ConfiguratorID"];
                                returncode.ConfiguratorName = (string)oReader["ConfiguratorName"];
                                returncode.LastUpdateCheck = (DateTime)oReader["LastUpdateCheck"];
                                returncode.TTL = (int)oReader["TTL"];
                                returncode.VersionNumber = (int)oReader["Version"];
                                returncode.Version = (Guid)oReader["VersionID"];
                                returncode.WorkingPath = (string)oReader["WorkingPath"];
                                // The column names here differ in case from the query's
                                // (PkVersion, LocalDataAccessType). The reader's name lookup falls
                                // back to a case-insensitive match, which is how these columns are
                                // found.
                                returncode.PKVersion = (int)oReader["PkVersion"];
                                returncode.ConfiguratorType = (int)oReader["ConfiguratorType"];
                                // These three version columns are optional. When they are NULL the
                                // corresponding struct fields keep whatever value
                                // ConfiguratorStruct starts with.
                                if (oReader["IncrementalPKType"] != DBNull.Value)
                                {
                                    returncode.IncrementalPKType = (int)oReader["IncrementalPKType"];
                                }
                                if (oReader["CompiledPKDLLType"] != DBNull.Value)
                                {
                                    returncode.CompiledPKDLLType = (int)oReader["CompiledPKDLLType"];
                                }
                                if (oReader["LocalDataAccessType"] != DBNull.Value)
                                {
                                    returncode.LocalDataAccessType = (int)oReader["LocalDataAccessType"];
                                }
                                // The translated text wins only when translations are on and the
                                // value is neither NULL nor empty. Otherwise the base text is
                                // used, and then an empty string. When LCID is -1 the check
                                // short-circuits, so the translated column, which that query
                                // lacks, is never read.
                                if (LCID != -1 && oReader["TranslatedGlobalChanges"] != DBNull.Value && oReader["TranslatedGlobalChanges"].ToString() != "")
                                {
                                    returncode.GlobalChanges = (string)oReader["TranslatedGlobalChanges"];
                                }
                                else if (oReader["GlobalChanges"] != DBNull.Value)
                                {
                                    returncode.GlobalChanges = (string)oReader["GlobalChanges"];
                                }
                                else
                                {
                                    returncode.GlobalChanges = "";
                                }
                                if (LCID != -1 && oReader["TranslatedPreferences"] != DBNull.Value && oReader["TranslatedPreferences"].ToString() != "")
                                {
                                    returncode.Preferences = (string)oReader["TranslatedPreferences"];
                                }
                                else if (oReader["Preferences"] != DBNull.Value)
                                {
                                    returncode.Preferences = (string)oReader["Preferences"];
                                }
                                else
                                {
                                    returncode.Preferences = "";
                                }

                                if (oReader["GlobalChangesSeries"] != DBNull.Value)
                                {
                                    returncode.GlobalChangesSeries = (string)oReader["GlobalChangesSeries"];
                                }
                                else
                                {
                                    returncode.GlobalChangesSeries = string.Empty;
                                }
                            }
                        }
                    }
                }
                // Follow-up lookups run only for a found configurator and use the same connection
                // and transaction. BrandIDs is a new list built from the keys of the brand version
                // information, so it reflects that data at this moment.
                if (returncode != null)
                {
                    returncode.PKVersionXML = GetPKVersionXML(returncode.ConfiguratorType, returncode.PKVersion, conn, trans);
                    returncode.BrandPKVersionInformation = GetBrandPKVersions(returncode.ConfiguratorType, returncode.PKVersion, conn, trans);
                    returncode.BrandIDs = new List<int>(returncode.BrandPKVersionInformation.Keys);
                }
                return returncode;
            });
        }


        /// <summary>
        /// Runs on a connection supplied by the caller, with no retry and no transaction, but under
        /// the lock. A missing row or a NULL value leaves VersionPreHistory.
        /// </summary>
        private QuoteRowSchemaVersions GetQuoteSchemaVersionByLineItemMaster(Guid lineItemMasterID, SqlConnection conn)
        {
            lock (m_oLockObject)
            {
                QuoteRowSchemaVersions result = QuoteRowSchemaVersions.VersionPreHistory;
                using (SqlCommand sc = new SqlCommand("dbo.GetQuoteSchemaVersionByLineItemMaster", conn))
                {
                    sc.CommandType = CommandType.StoredProcedure;
                    sc.CommandTimeout = CommandTimeOut;
                    sc.Parameters.AddWithValue("@LineItemMasterID", lineItemMasterID);
                    using (SqlDataReader dr = sc.ExecuteReader())
                    {
                        if (dr.Read() && !dr.IsDBNull(0))
                        {
                            result = (QuoteRowSchemaVersions)dr.GetInt32(0);
                        }
                        dr.Close();
                    }
                }
                return result;
            }
        }


        /// <summary>
        /// Reads Quotes.RowVersion for one quote inside a retry that uses only a connection. The ID
        /// is passed as a typed UniqueIdentifier parameter.
        /// </summary>
        public override QuoteRowSchemaVersions GetQuoteSchemaVersion(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<QuoteRowSchemaVersions>((conn) =>
                {
                    QuoteRowSchemaVersions returncode = QuoteRowSchemaVersions.VersionPreHistory;
                    using (SqlCommand cmd = new SqlCommand("Select Quotes.RowVersion from Quotes where quotes.quoteid = @QuoteID", conn))
                    {
                        SqlParameter pID = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                        pID.Value = QuoteID;
                        cmd.Parameters.Add(pID);
                        cmd.CommandType = CommandType.Text;
                        cmd.CommandTimeout = CommandTimeOut;
                        using (SqlDataReader oReader = cmd.ExecuteReader())
                        {
                            // A quote that exists but has a NULL RowVersion stays
                            // VersionPreHistory. A missing quote becomes VersionTwo (the current one) only when
                            // there are no settings or SwitchToLatestDBSchemaVersion is on;
                            // otherwise it also stays VersionPreHistory.
                            if (oReader.Read())
                            {
                                if (!oReader.IsDBNull(0))
                                {
                                    returncode = (QuoteRowSchemaVersions)oReader.GetInt32(0);
                                }
                            }
                            else if ((AppConfig == null) || ((AppConfig != null) && AppConfig.SwitchToLatestDBSchemaVersion))
                            {//sets to cart db schema version if or in cart or quote does not exist
                                returncode = QuoteRowSchemaVersions.VersionTwo;
                            }
                        }
                    }
                    return returncode;
                });
            }
        }
        /// <summary>
        /// Gets the QuoteRowSchemaVersions from the database, using the Quote Lookup ID.
        /// </summary>
        /// <param name="QuoteNumber">Teh Quote Lookup ID to get.</param>
        /// <returns>A QuoteRowSchemaVersions</returns>
        public override QuoteRowSchemaVersions GetQuoteSchemaVersion(string QuoteNumber)
        {
            // The quote number is resolved first, in its own retry. An unknown number gives
            // Guid.Empty, which matches no quote, so the missing-quote rule in the ID overload
            // decides the result.
            return GetQuoteSchemaVersion(GetQuoteID(QuoteNumber));
        }

        /// <summary>
        /// Under the lock and a retry, this defers the query to the static helper and passes the
        /// retry's connection and the configured command timeout.
        /// </summary>
        public Guid GetQuoteIDFromLineItemMaster(Guid LineItemMasterID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry(new Func<SqlConnection, Guid>( conn =>
                {
                    return RemoteDataAccessSQLStatic.GetQuoteIDFromLineItemMaster(conn, CommandTimeOut, LineItemMasterID);
                }));
            }
        }

        /// <summary>
        /// Gets a QuoteID based off of a LineItemID
        /// </summary>
        /// <param name="LineItemID">The LineItemID to get the parent quote ID for.</param>
        /// <returns>The QuoteID.</returns>
        public override Guid GetQuoteID(Guid LineItemID, SqlConnection conn, SqlTransaction trans)
        {
            // Walks from the line item through LineItemMaster to its quote and takes the first
            // match. It returns Guid.Empty when the line item is not found, and it runs on the
            // caller's connection and transaction.
            Guid returncode = Guid.Empty;
            using (SqlCommand cmd = new SqlCommand("Select top 1 Quotes.QuoteID from Quotes inner join lineitemmaster on lineitemmaster.quoteid = quotes.quoteid inner join lineitems on lineitemmaster.lineitemmasterid = lineitems.lineitemmasterid where lineitems.lineitemid = @LineItemID", conn, trans))
            {
                cmd.Parameters.AddWithValue("@LineItemID", LineItemID);
                cmd.CommandType = CommandType.Text;
                cmd.CommandTimeout = CommandTimeOut;
                using (SqlDataReader oReader = cmd.ExecuteReader())
                {
                    if (oReader.Read())
                    {
                        returncode = oReader.GetGuid(0);
                    }
                }
            }
            return returncode;
        }
        /// <summary>
        /// Wraps the connection-taking overload in the lock and a transactional retry.
        /// </summary>
        public override Guid GetQuoteID(Guid LineItemID)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<Guid>((conn, trans) =>
                {
                    return GetQuoteID(LineItemID, conn, trans);
                });
            }
        }

        /// <summary>
        /// Looks up the quote ID by QuoteNumber, passed as VarChar(50), on the caller's connection
        /// and transaction. It returns Guid.Empty when there is no match.
        /// </summary>
        public override Guid GetQuoteID(string QuoteNumber, SqlConnection conn, SqlTransaction trans)
        {
            Guid returncode = Guid.Empty;
            using (SqlCommand sc = new SqlCommand("Select QuoteID from Quotes where QuoteNumber = @QuoteNumber", conn, trans))
            {
                SqlParameter pQuoteNumber = new SqlParameter("@QuoteNumber", SqlDbType.VarChar, 50);
                pQuoteNumber.Value = QuoteNumber;
                sc.Parameters.Add(pQuoteNumber);
                sc.CommandType = CommandType.Text;
                sc.CommandTimeout = CommandTimeOut;
                using (SqlDataReader oReader = sc.ExecuteReader())
                {
                    if (oReader.Read())
                    {
                        returncode = oReader.GetGuid(0);
                    }
                }
            }
            return returncode;
        }
        /// <summary>
        /// Wraps the connection-taking overload in the lock and a transactional retry.
        /// </summary>
        public override Guid GetQuoteID(string QuoteNumber)
        {
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<Guid>((conn, trans) =>
                {
                    return GetQuoteID(QuoteNumber, conn, trans);
                });
            }
        }

        /// <summary>
        /// Gets the QuoteID associated with a given IntegrationID
        /// </summary>
        /// <param name="IntegrationID">The IntegrationID</param>
        /// <returns>The QuoteID</returns>
        public override Guid GetQuoteIDByIntegrationID(string IntegrationID)
        {
            // The parameter's SqlDbType comes from GetVarCharType applied to ConnectionString
            // rather than being fixed. The first matching row's QuoteID is returned, or Guid.Empty
            // when none match.
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<Guid>((conn) =>
                {
                    Guid returncode = Guid.Empty;
                    using (SqlCommand cmd = new SqlCommand("Select QuoteID from Quotes where IntegrationID = @IntegrationID", conn))
                    {
                        SqlParameter pIntegrationID = new SqlParameter("@IntegrationID", WeltaRia.DetermineI18NStatus.GetVarCharType(ConnectionString), 50);
                        pIntegrationID.Value = IntegrationID;
                        cmd.Parameters.Add(pIntegrationID);
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        using (SqlDataReader oReader = cmd.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                returncode = oReader.GetGuid(0);
                            }
                        }
                    }
                    return returncode;
                });
            }
        }
        /// <summary>
        /// Check to see if a quote with the given IntegrationID exists.
        /// </summary>
        /// <param name="IntegrationID">The IntegrationID to check.</param>
        /// <returns>True if the Quote exists already, false otherwise</returns>
        public override bool QuoteIntegrationIDExists(string IntegrationID)
        {
            // Runs the same query as GetQuoteIDByIntegrationID, but only checks whether any row
            // comes back.
            lock (m_oLockObject)
            {
                return m_oRetry.ExecuteWithRetry<bool>((conn) =>
                {
                    bool returncode = false;
                    using (SqlCommand cmd = new SqlCommand("Select QuoteID from Quotes where IntegrationID = @IntegrationID", conn))
                    {
                        SqlParameter pIntegrationID = new SqlParameter("@IntegrationID", WeltaRia.DetermineI18NStatus.GetVarCharType(ConnectionString), 50);
                        pIntegrationID.Value = IntegrationID;
                        cmd.Parameters.Add(pIntegrationID);
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        using (SqlDataReader oReader = cmd.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                returncode = true;
                            }
                        }
                    }
                    return returncode;
                });
            }
        }
        /// <summary>
        /// Runs a bare SELECT 1 lookup by QuoteID inside a retry, without taking the lock. It is
        /// true when at least one row is read.
        /// </summary>
        public override bool QuoteExists(Guid quoteID)
        {
            bool returncode = false;

            return m_oRetry.ExecuteWithRetry<bool>((conn) =>
            {
                using (SqlCommand cmd = new SqlCommand("Select 1 from Quotes where QuoteID = @QuoteID", conn))
                {
                    cmd.Parameters.AddWithValue("@QuoteID", quoteID);
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    using (SqlDataReader oReader = cmd.ExecuteReader())
                    {
                        if (oReader.Read())
                        {
                            returncode = true;
                        }
                    }
                }
                return returncode;
            });
        }
        /// <summary>
        /// Checks whether a quote with this number exists, passing the number as VarChar(50). The
        /// result is true when any row comes back.
        /// </summary>
        public override bool QuoteExists(string QuoteNumber)
        {
            bool returncode;
            lock (m_oLockObject)
            {
                returncode = false;

                return m_oRetry.ExecuteWithRetry<bool>((conn) =>
                {
                    using (SqlCommand cmd = new SqlCommand("Select QuoteID from Quotes where QuoteNumber = @QuoteNumber", conn))
                    {
                        SqlParameter pQuoteNumber = new SqlParameter("@QuoteNumber", SqlDbType.VarChar, 50);
                        pQuoteNumber.Value = QuoteNumber;
                        cmd.Parameters.Add(pQuoteNumber);
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        using (SqlDataReader oReader = cmd.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                returncode = true;
                            }
                        }
                    }
                    return returncode;
                });

            }
        }

        /// <summary>
        /// True when the quote already has a LineItemMaster row with this line number. Both values
        /// are sent as typed parameters, UniqueIdentifier and Int.
        /// </summary>
        public override bool QuoteLineNumberExists(Guid quoteID, int lineNumber)
        {
            bool returncode;
            lock (m_oLockObject)
            {
                returncode = false;

                return m_oRetry.ExecuteWithRetry<bool>((conn) =>
                {
                    using (SqlCommand cmd = new SqlCommand("SELECT 1 FROM LineItemMaster LIM WHERE LIM.QuoteID = @QuoteID AND LIM.LineNumber = @LineNumber", conn))
                    {
                        SqlParameter pQuoteNumber = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                        pQuoteNumber.Value = quoteID;
                        cmd.Parameters.Add(pQuoteNumber);

                        SqlParameter pLinenumber = new SqlParameter("@LineNumber", SqlDbType.Int);
                        pLinenumber.Value = lineNumber;
                        cmd.Parameters.Add(pLinenumber);

                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.Text;
                        using (SqlDataReader oReader = cmd.ExecuteReader())
                        {
                            if (oReader.Read())
                            {
                                returncode = true;
                            }
                        }
                    }
                    return returncode;
                });
            }
        }

        /// <summary>
        /// Get all of configurators in the database.
        /// </summary>
        /// <returns>A struct containing information for all the configurators.</returns>
        public override ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators()
        {
            // The overloads all funnel into GetAllConfigurators(bool, int?), with IncludeTestPK
            // defaulting to false and LCID to null.
            return GetAllConfigurators(null);
        }
        /// <summary>
        /// Passes false for IncludeTestPK and keeps the given LCID.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(int? LCID)
        {
            return GetAllConfigurators(false, LCID);
        }
        /// <summary>
        /// Passes a null LCID and keeps the given IncludeTestPK.
        /// </summary>
        public override ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK)
        {
            return GetAllConfigurators(IncludeTestPK, null);
        }
    }
}
