using System;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Linq;
using System.Runtime.CompilerServices;
using ZALDETIA.IDataAccess;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Threading;
using System.Xml;
using SCU = ZALDETIA.StockUnitDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.ApplicationConfiguration;
using System.Timers;
using System.Globalization;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;

namespace ZALDETIA.LocalDataAccess
{
	/// <summary>
	/// This class is the LDA object for the Local Data Access Component.  This will retrive value from 
	// a local SQL Server database.
	/// </summary>
    public partial class clsDataAccess : IDataAccess.IDataAccess
    {
        #region LDA Methods

        /// <summary>
        /// Returns the PK versions that PKVersion depends on, grouped so that each dependency PK
        /// version carries the brand IDs linked to it. The ungrouped, unfiltered result is taken
        /// from or stored in the cache. Only then is it narrowed to BrandsToCheck, so one cache
        /// entry serves every BrandsToCheck value. Connection is only used on a cache miss and for
        /// brand access checks.
        /// </summary>
        private ZALDETIA.AutoloaderLib.PKBrandDependenciesList GetPKDependencies(Int32 ConfiguratorType, Int32 PKVersion, List<int> BrandsToCheck, bool RespectUserBrandAccess, DbConnection Connection)
        {
            // The lock is taken only in VendorMode, and the finally block releases it under the
            // same test, so VendorMode must not change while this method runs.
            if (VendorMode)
            {
                Monitor.Enter(m_oLockObject);
            }
            try
            {
                // A user with access to every brand gets no brand filtering, so such users read
                // and write the cache entry for the unfiltered flag.
                RespectUserBrandAccess &= !HasAccessToAllBrands;
                ZALDETIA.AutoloaderLib.PKBrandDependenciesList oResults = null;
                if (m_oDataAccessCache != null)
                {
                    // The cache lookup is keyed by configurator type, PK version, the brand access
                    // flag and VendorMode; a null result means a miss and the database is read
                    // instead.
                    oResults = m_oDataAccessCache.GetPKDependencies(ConfiguratorType, PKVersion, RespectUserBrandAccess, this.VendorMode);
                }
                if (oResults == null)
                {
                    oResults = new ZALDETIA.AutoloaderLib.PKBrandDependenciesList();
                    // Each row links one brand to one dependency PK version; both values are
                    // integers, so the concatenated SQL holds only numbers.
                    using (DbDataReader RecordSet = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT BrandID, PKDependency FROM PKDependencies WHERE ConfiguratorType = " + ConfiguratorType.ToString() + " AND PKVersion = " + PKVersion.ToString(), Connection).ExecuteReader())
                    {
                        while (RecordSet.Read())
                        {
                            Int32 BrandID = Convert.ToInt32(RecordSet["BrandID"]);
                            // Rows for brands the user cannot access are skipped before grouping,
                            // so they never reach the cached list for the filtered flag.
                            if (RespectUserBrandAccess && !this.HasAccessToBrand(BrandID, Connection)) continue;
                            Int32 DependencyPKVersion = Convert.ToInt32(RecordSet["PKDependency"]);
                            // Rows are grouped by dependency version; for example rows (BrandID 5,
                            // PKDependency 100), (7, 100) and (5, 101) give 100 with brands [5, 7]
                            // and 101 with brand [5].
                            ZALDETIA.AutoloaderLib.PKBrandDependencies oDependencies = oResults.GetPKBrandDependencies(DependencyPKVersion);
                            if (oDependencies == null)
                            {
                                oDependencies = new ZALDETIA.AutoloaderLib.PKBrandDependencies(DependencyPKVersion);
                                oResults.Add(oDependencies);
                            }
                            // A brand repeated for the same dependency version is recorded once.
                            if (!oDependencies.Brands.Contains(BrandID))
                            {
                                oDependencies.Brands.Add(BrandID);
                            }
                        }
                    }
                    if (m_oDataAccessCache != null)
                    {
                        // What is stored here is the grouped result before BrandsToCheck
                        // filtering.
                        m_oDataAccessCache.SetPKDependencies(ConfiguratorType, PKVersion, oResults, RespectUserBrandAccess);
                    }
                }
                // The filtering below runs on this new list object, so removing whole entries with
                // RemoveAt does not shorten the list held in the cache.
                oResults = new ZALDETIA.AutoloaderLib.PKBrandDependenciesList(oResults);
                // Remove the brands that aren't within the requested list.
                if (BrandsToCheck != null)
                {
                    // Both loops run backwards so RemoveAt only shifts entries that have already
                    // been visited.
                    for (int i = oResults.Count - 1; i >= 0; i--)
                    {
                        ZALDETIA.AutoloaderLib.PKBrandDependencies oDependency = oResults[i];
                        for (int j = oDependency.Brands.Count - 1; j >= 0; j--)
                        {
                            // Brand 0 is kept whatever BrandsToCheck contains, so an entry holding
                            // brand 0 is never dropped; with BrandsToCheck [7], brands [0, 5, 7]
                            // become [0, 7].
                            if (oDependency.Brands[j] == 0) continue;
                            if (!BrandsToCheck.Contains(oDependency.Brands[j]))
                            {
                                oDependency.Brands.RemoveAt(j);
                            }
                        }
                        // A dependency left with no brands is removed; an empty BrandsToCheck list
                        // therefore removes every entry that has no brand 0.
                        if (oDependency.Brands.Count == 0)
                        {
                            oResults.RemoveAt(i);
                        }
                    }
                }
                return oResults;
            }
            finally
            {
                if (VendorMode)
                {
                    Monitor.Exit(m_oLockObject);
                }
            }
        }

		/// <summary>
        /// Returns a sorted collection of each PKVersion and their brand information that is connected with a PKVersion.
		/// </summary>
        /// <param name="ConfiguratorID">Configurator ID</param>
        /// <param name="PKVersion">starting PKVersion</param>
        /// <param name="NeedRecursion">True or false, does this need to recurse.</param>
        public ZALDETIA.AutoloaderLib.PKBrandDependenciesList GetUsedPKVersions(Guid ConfiguratorID, Int32 PKVersion, out Boolean NeedRecursion, List<int> BrandsToCheck, bool RespectUserBrandAccess)
        {
            // An empty list is returned, with NeedRecursion false, for every configurator type
            // that does not use dependencies.
            ZALDETIA.AutoloaderLib.PKBrandDependenciesList oResults = new ZALDETIA.AutoloaderLib.PKBrandDependenciesList();
            using (DbConnection Connection = this.GetDBConnection())
            {
                // The configurator type decides both whether dependencies apply and which
                // PKDependencies and PK version XML rows are read.
                ConfiguratorTypes ConfiguratorType = this.GetConfiguratorType(ConfiguratorID, true, Connection);
                if (!ConfiguratorTypeUsesDependencies(ConfiguratorType))
                {
                    NeedRecursion = false;
                    return oResults;
                }
                // Normalised here as well because the fallback loop below tests the flag directly
                // against HasAccessToBrand.
                RespectUserBrandAccess &= !HasAccessToAllBrands;
                oResults = GetPKDependencies(Convert.ToInt32(ConfiguratorType), PKVersion, BrandsToCheck, RespectUserBrandAccess, Connection);
                // With no dependency rows, the version's PK DLL XML is read instead and
                // NeedRecursion is set true; a non-empty table result sets it false.
                if (oResults.Count == 0)
                {
                    ZALDETIA.CommonLibrary.PKDLLInfoByVersionList oPKDLLInfoByVersionList = new ZALDETIA.CommonLibrary.PKDLLInfoByVersionList();
                    string PKDLLXML = this.GetPKVersionXML(Convert.ToInt32(ConfiguratorType), PKVersion, Connection);
                    // A null or empty XML string leaves the list empty, but NeedRecursion is still
                    // set true below.
                    if (PKDLLXML != null && PKDLLXML.Length > 0)
                    {
                        oPKDLLInfoByVersionList.LoadSerialization(PKDLLXML);
                        foreach (ZALDETIA.CommonLibrary.PKDLLInfoByVersion oPKDLLInfoByVersion in oPKDLLInfoByVersionList)
                        {
                            Int32 DependencyPKVersion = oPKDLLInfoByVersion.DLLPKVersion;
                            Int32 BrandID = oPKDLLInfoByVersion.BrandID;
                            // An entry passes when its brand is 0, when no BrandsToCheck list is
                            // given, or when the list contains its brand; the access check on the
                            // next line runs only for entries that passed this test.
                            if (BrandID == 0 || BrandsToCheck == null || BrandsToCheck.Contains(BrandID))
                            {
                                if (RespectUserBrandAccess && !this.HasAccessToBrand(BrandID, Connection)) continue;
                                // Entries are grouped by DLLPKVersion in the same way as the table
                                // path, so each dependency version appears once with its distinct
                                // brands.
                                ZALDETIA.AutoloaderLib.PKBrandDependencies oPKBrandDependency = oResults.GetPKBrandDependencies(DependencyPKVersion);
                                if (oPKBrandDependency == null)
                                {
                                    oPKBrandDependency = new ZALDETIA.AutoloaderLib.PKBrandDependencies(DependencyPKVersion);
                                    oResults.Add(oPKBrandDependency);
                                }
                                if (!oPKBrandDependency.Brands.Contains(oPKDLLInfoByVersion.BrandID))
                                {
                                    oPKBrandDependency.Brands.Add(BrandID);
                                }
                            }
                        }
                    }
                    NeedRecursion = true;
                }
                else
                {
                    NeedRecursion = false;
                }
            }
            // The requested version itself is removed from the result; the loop stops right after
            // Remove so the enumeration is not continued over the changed list, and only the first
            // match is removed.
            foreach (ZALDETIA.AutoloaderLib.PKBrandDependencies oDependency in oResults)
            {
                if (oDependency.PKVersion == PKVersion)
                {
                    oResults.Remove(oDependency);
                    break;
                }
            }
            // The result is sorted ascending by PK version; for example 103, 101, 102 become 101,
            // 102, 103.
            oResults.Sort(delegate(ZALDETIA.AutoloaderLib.PKBrandDependencies x, ZALDETIA.AutoloaderLib.PKBrandDependencies y) { return x.PKVersion.CompareTo(y.PKVersion); });
            return oResults;
        }

        /// <summary>
        /// Only ResourceScheduling configurators take part in PK dependency lookups; every other
        /// type returns false.
        /// </summary>
        private static bool ConfiguratorTypeUsesDependencies(ConfiguratorTypes ConfiguratorType)
        {
            return ConfiguratorType == ConfiguratorTypes.ResourceScheduling;
        }

		/// <summary>
        /// Returns a ConfiguratorStruct that consist of the following this.
        /// SecondaryConfiguratorName, ConfiguratorName, ConfiguratorID, ConfiguratorType, AssemblyName, 
		/// ClassName, LastUpdateCheck, Preferences, GlobalChanges, TTL, Version, and PKVersionXML.
		/// </summary>
        /// <param name="ConfiguratorID">This has to be the configurator id of the instance and NOT the name or anything else.
        /// To get the list of configuratorids call the GetAllConfiguratorOptions and look for the Configurator ID column.</param>
        public ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID)
        {
            // A null LCID is resolved in the called overload, to the current culture or to -1.
            return GetNewestVersion(ConfiguratorID, null);
        }

        /// <summary>
        /// Unlike the IncludeTestPK overloads, this one takes the version named by
        /// Configurators.CurrentVersion, not the newest valid PK version, and it returns a struct
        /// even when no row matches, with only ConfiguratorID set.
        /// </summary>
        public ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, int? LCID)
        {
            ZALDETIA.CommonLibrary.ConfiguratorStruct oReturn = new ZALDETIA.CommonLibrary.ConfiguratorStruct();
            // LCID -1 means no translation is used; when translation checks are on and no LCID is
            // given, the current culture's LCID is used.
            if (!m_oAppConfig.CheckForTranslatedPrefsGlobalChanges)
                LCID = -1;
            else if (!LCID.HasValue)
                LCID = CultureInfo.CurrentCulture.LCID;
            if (this.VendorMode)
            {
                Monitor.Enter(m_oLockObject);
            }
            try
            {
                oReturn.ConfiguratorID = ConfiguratorID;
                string sSQL = "Select ConfiguratorName, ConfiguratorType, AssemblyName, ClassName, LastUpdateCheck, TTL, Version, VersionID, Versions.PKVersion, Versions.PKType, WorkingPath, Configurators.GlobalChanges, " +
                    "TranslatedPrefsAndGCs.GlobalChanges AS TranslatedGlobalChanges, GlobalChangesSeries, Configurators.Preferences, TranslatedPrefsAndGCs.Preferences AS TranslatedPreferences, localdataaccesstype, IncrementalPKType, CompiledPKDLLType,Configurators.SecondaryClassName, Configurators.SecondaryConfiguratorName, Configurators.ConfiguratorID";
                sSQL = sSQL + " FROM ((Configurators INNER JOIN Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID) ";
                // The LEFT JOIN keeps the configurator row when no translation exists for that
                // LCID; the translated columns then come back as NULL and FillConfiguratorStruct
                // falls back to the base columns.
                sSQL = sSQL + " LEFT JOIN TranslatedPrefsAndGCs ON (TranslatedPrefsAndGCs.ConfiguratorID = Configurators.ConfiguratorID AND LCID = " + LCID.ToString() + "))";
                // Only the first row, in fldorder order, is read below.
                sSQL = sSQL + "WHERE Configurators.CurrentVersion = Versions.VersionID AND Configurators.ConfiguratorID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ConfiguratorID) + " ORDER BY fldorder";

                using (DbConnection Connection = GetDBConnection())
                {
                    using (DbCommand Command = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection))
                    {
                        Command.CommandType = CommandType.Text;
                        using (DbDataReader DbReader = Command.ExecuteReader())
                        {
                            if (DbReader.Read())
                            {
                                // The struct is passed by ref because FillConfiguratorStruct may
                                // replace it with a clone taken from the cache.
                                FillConfiguratorStruct(ref oReturn, DbReader, Connection, LCID);
                            }
                        }
                    }
                }
            }
            finally
            {
                if (this.VendorMode)
                {
                    Monitor.Exit(m_oLockObject);
                }
            }
            return oReturn;
        }

        /// <summary>
        /// Opens a connection that is disposed after the call; LCID is left null and resolved
        /// further down.
        /// </summary>
        public ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, Boolean IncludeTestPK, Boolean RespectUserBrandAccess)
        {
            using (DbConnection Connection = this.GetDBConnection())
            {
                return GetNewestVersion(ConfiguratorID, IncludeTestPK, RespectUserBrandAccess, Connection);
            }
        }
        public ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, Boolean IncludeTestPK, Boolean RespectUserBrandAccess, int? LCID)
        {
            using (DbConnection Connection = this.GetDBConnection())
            {
                return GetNewestVersion(ConfiguratorID, IncludeTestPK, RespectUserBrandAccess, Connection, LCID);
            }
        }
        /// <summary>
        /// Uses the caller's connection and does not dispose it.
        /// </summary>
        public ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, Boolean IncludeTestPK, Boolean RespectUserBrandAccess, DbConnection Connection)
        {
            return GetNewestVersion(ConfiguratorID, IncludeTestPK, RespectUserBrandAccess, Connection, null);
        }
        /// <summary>
        /// Returns the configurator with the newest PKVersion that the current user has access to with the given ConfiguratorID
        /// </summary>
        /// <param name="ConfiguratorID">The ConfiguratorID to request</param>
        /// <param name="IncludeTestPK">Indicates if TestPKs should be included</param>
        /// <param name="RespectUserBrandAccess">Indicates if the current user's brand access should be considererd</param>
        /// <param name="Connection">The connection to use for requests to the configurator database</param>
        /// <returns>The requested configurator struct</returns>
        public ZALDETIA.CommonLibrary.ConfiguratorStruct GetNewestVersion(Guid ConfiguratorID, Boolean IncludeTestPK, Boolean RespectUserBrandAccess, DbConnection Connection, int? LCID)
        {
            // Stays null when no row matches the chosen PK version, so callers must test for null.
            ZALDETIA.CommonLibrary.ConfiguratorStruct oReturn = null;
            if (!m_oAppConfig.CheckForTranslatedPrefsGlobalChanges)
                LCID = -1;
            else if (!LCID.HasValue)
                LCID = CultureInfo.CurrentCulture.LCID;
            if (this.VendorMode)
            {
                Monitor.Enter(m_oLockObject);
            }
            try
            {
                // Returns 0 when no version qualifies; the query below then looks for PkVersion 0,
                // and oReturn stays null if there is no such row.
                int latestPKVersion = GetLatestValidPKVersion(ConfiguratorID, IncludeTestPK, RespectUserBrandAccess, Connection);

                String sSQL;
                // The -1 query has no TranslatedPreferences or TranslatedGlobalChanges columns.
                // FillConfiguratorStruct reads those columns only when LCID is above -1, so both
                // queries must stay in step with that test.
                if (LCID.Value > -1)
                    sSQL = "SELECT ConfiguratorName, AssemblyName, ClassName, LastUpdateCheck, TTL, Configurators.Preferences, TranslatedPrefsAndGCs.Preferences AS TranslatedPreferences, Configurators.GlobalChanges, TranslatedPrefsAndGCs.GlobalChanges AS TranslatedGlobalChanges," +
                        "ConfiguratorType, GlobalChangesSeries, SecondaryConfiguratorName, SecondaryClassName, " +
                        " Versions.ConfiguratorID, VersionID, Version, WorkingPath, PkVersion, Versions.PKType, LocalDataAccessType, IncrementalPKType, CompiledPKDLLType" +
                        " FROM ((Configurators INNER JOIN Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID) " +
                        "LEFT JOIN TranslatedPrefsAndGCs ON (Configurators.ConfiguratorID = TranslatedPrefsAndGCs.ConfiguratorID AND LCID = " + LCID.ToString() + ")) " +
                        " WHERE Versions.PkVersion = " + latestPKVersion.ToString() +
                        " AND Configurators.ConfiguratorID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ConfiguratorID);
                else
                    sSQL = "SELECT ConfiguratorName, AssemblyName, ClassName, LastUpdateCheck, TTL, Configurators.Preferences, Configurators.GlobalChanges," +
                        "ConfiguratorType, GlobalChangesSeries, SecondaryConfiguratorName, SecondaryClassName, " +
                        " Versions.ConfiguratorID, VersionID, Version, WorkingPath, PkVersion, Versions.PKType, LocalDataAccessType, IncrementalPKType, CompiledPKDLLType" +
                        " FROM Configurators INNER JOIN Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID" +
                        " WHERE Versions.PkVersion = " + latestPKVersion.ToString() +
                        " AND Configurators.ConfiguratorID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ConfiguratorID);

                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, sSQL, Connection))
                {
                    cmd.CommandType = CommandType.Text;
                    using (DbDataReader DbReader = cmd.ExecuteReader())
                    {
                        // Only the first row is used; a configurator and PK version pair is
                        // expected to match one version row.
                        if (DbReader.Read())
                        {
                            oReturn = new ZALDETIA.CommonLibrary.ConfiguratorStruct();
                            FillConfiguratorStruct(ref oReturn, DbReader, Connection, LCID);
                        }
                    }
                }
            }
            finally
            {
                if (this.VendorMode)
                {
                    Monitor.Exit(m_oLockObject);
                }
            }
            return oReturn;
        }
        /// <summary>
        /// Fills oConfig from the current reader row, or replaces it with a clone of the cached
        /// entry for the same VersionID. On a miss it also loads the PK version XML and brand data
        /// and stores oConfig itself in the cache.
        /// </summary>
        private void FillConfiguratorStruct(ref ZALDETIA.CommonLibrary.ConfiguratorStruct oConfig, DbDataReader DbReader, DbConnection Connection, int? LCID)
        {
            // Null is treated like -1, so translated columns are ignored.
            if (!LCID.HasValue)
                LCID = -1;
            Guid VersionID = (Guid)DbReader["VersionID"];
            if (m_oDataAccessCache.ConfiguratorVersions.ContainsKey(VersionID))
            {
                // A cached entry is reused only when translation checks are off or the cached
                // culture matches the requested LCID; otherwise the row is read again and the
                // cache entry is replaced.
                if (!m_oAppConfig.CheckForTranslatedPrefsGlobalChanges || m_oDataAccessCache.CachedCulture.LCID == LCID.GetValueOrDefault())
                {
                    // A clone of the cached entry is returned, not the cached object itself; the
                    // rest of the method is skipped, including the extra XML and brand lookups.
                    oConfig = m_oDataAccessCache.ConfiguratorVersions[VersionID].Clone();
                    return;
                }
            }
            oConfig.ConfiguratorID = (Guid)DbReader["ConfiguratorID"];
            oConfig.ConfiguratorName = (string)DbReader["ConfiguratorName"];
            oConfig.ConfiguratorType = Convert.ToInt32(DbReader["ConfiguratorType"]);
            oConfig.AssemblyName = (string)DbReader["AssemblyName"];
            oConfig.ClassName = (string)DbReader["ClassName"];
            oConfig.LastUpdateCheck = (DateTime)DbReader["LastUpdateCheck"];
            oConfig.TTL = Convert.ToInt32(DbReader["TTL"]);
            // The translated value wins only when LCID is above -1 and the column is neither NULL
            // nor empty; otherwise the base column is used, with NULL read as an empty string.
            if (LCID.Value > -1 && DbReader["TranslatedPreferences"] != DBNull.Value && DbReader["TranslatedPreferences"].ToString() != "")
            {
                oConfig.Preferences = DbReader["TranslatedPreferences"].ToString();
            }
            else
            {
                oConfig.Preferences = DbReader["Preferences"] != DBNull.Value ? DbReader["Preferences"].ToString() : String.Empty;
            }
            if (LCID.Value > -1 && DbReader["TranslatedGlobalChanges"] != DBNull.Value && DbReader["TranslatedGlobalChanges"].ToString() != "")
            {
                oConfig.GlobalChanges = DbReader["TranslatedGlobalChanges"].ToString();
            }
            else
            {
                oConfig.GlobalChanges = DbReader["GlobalChanges"] != DBNull.Value ? DbReader["GlobalChanges"].ToString() : String.Empty;
            }
            oConfig.GlobalChangesSeries = DbReader["GlobalChangesSeries"] != DBNull.Value ? DbReader["GlobalChangesSeries"].ToString() : String.Empty;
            // When the secondary columns are NULL, the fields keep whatever value oConfig already
            // had.
            if (DbReader["SecondaryConfiguratorName"] != DBNull.Value)
            {
                oConfig.SecondaryConfiguratorName = (String)DbReader["SecondaryConfiguratorName"];
            }
            if (DbReader["SecondaryClassName"] != DBNull.Value)
            {
                oConfig.SecondaryClassName = (String)DbReader["SecondaryClassName"];
            }
            // Version holds the VersionID Guid, which is also the cache key, while VersionNumber
            // holds the integer Version column.
            oConfig.Version = VersionID;
            oConfig.VersionNumber = Convert.ToInt32(DbReader["Version"]);
            oConfig.WorkingPath = (string)DbReader["WorkingPath"];
            oConfig.PKVersion = Convert.ToInt32(DbReader["PkVersion"]);
            // The optional integer columns below are assigned only when not NULL; otherwise the
            // struct's existing values are kept.
            if (DbReader["PKType"] != DBNull.Value)
            {
                oConfig.PKType = Convert.ToInt32(DbReader["PKType"]);
            }
            if (DbReader["LocalDataAccessType"] != DBNull.Value)
            {
                oConfig.LocalDataAccessType = Convert.ToInt32(DbReader["LocalDataAccessType"]);
            }
            if (DbReader["IncrementalPKType"] != DBNull.Value)
            {
                oConfig.IncrementalPKType = Convert.ToInt32(DbReader["IncrementalPKType"]);
            }
            if (DbReader["CompiledPKDLLType"] != DBNull.Value)
            {
                oConfig.CompiledPKDLLType = Convert.ToInt32(DbReader["CompiledPKDLLType"]);
            }

            // Each cache miss costs two more lookups: the version's PK XML and its per-brand PK
            // version data.
            oConfig.PKVersionXML = this.GetPKVersionXML(oConfig.ConfiguratorType, oConfig.PKVersion, Connection);
            oConfig.BrandPKVersionInformation = this.GetBrandPKVersions(oConfig.ConfiguratorType, oConfig.PKVersion);
            // BrandIDs is built from the keys of the brand PK version data, so it lists exactly
            // the brands that have entries there.
            oConfig.BrandIDs = new List<Int32>(oConfig.BrandPKVersionInformation.Keys);

            // The stored object is the same instance the caller receives, unlike the cache-hit
            // path, which hands back a clone.
            if (!m_oDataAccessCache.ConfiguratorVersions.ContainsKey(oConfig.Version))
            {
                m_oDataAccessCache.ConfiguratorVersions.Add(oConfig.Version, oConfig);
            }
            else
            {
                m_oDataAccessCache.ConfiguratorVersions[oConfig.Version] = oConfig;
            }
            // CachedCulture is one value shared by every cached version and by the
            // AllConfigurators check, so filling a struct for a different LCID makes later lookups
            // for the previous LCID miss.
            if (LCID.Value > -1)
                m_oDataAccessCache.CachedCulture = CultureInfo.GetCultureInfo(LCID.Value);
            else
                m_oDataAccessCache.CachedCulture = CultureInfo.CurrentCulture;
        }

        public int GetLatestValidPKVersion(Guid ConfiguratorID, bool IncludeTestPK, bool RespectUserBrandAccess)
        {
            using (DbConnection Connection = this.GetDBConnection())
            {
                return GetLatestValidPKVersion(ConfiguratorID, IncludeTestPK, RespectUserBrandAccess, Connection);
            }
        }
        /// <summary>
        /// Reads the configurator's PK versions newest first, filtered by PKType according to the
        /// user's rights, and returns the first one that CheckForPKVersion accepts, or 0 if none
        /// does.
        /// </summary>
        public int GetLatestValidPKVersion(Guid ConfiguratorID, bool IncludeTestPK, bool RespectUserBrandAccess, DbConnection Connection)
        {
            int latestPkVersion = 0;
            if (this.VendorMode)
            {
                Monitor.Enter(m_oLockObject);
            }
            try
            {
                String sSQL;
                Boolean bHasAccessToInternalTestPK = false;
                Boolean bHasAccessToInternalPK = false;
                // Security is read only when test versions are requested; otherwise both rights
                // stay false and only the standard PK types are queried.
                if (IncludeTestPK)
                {
                    XmlDocument Security = this.GetUserSecurityXmlDocument(Connection);
                    bHasAccessToInternalTestPK = User.UserSecurityParser.ValidateSecurity(Security, "InternalTestPK", true);
                    bHasAccessToInternalPK = User.UserSecurityParser.ValidateSecurity(Security, "InternalPK", true);
                }
                sSQL = "SELECT PKVersion FROM Versions WHERE ConfiguratorID = " + ZALDETIA.CommonLibrary.SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, ConfiguratorID);

                // A user with both rights gets no PKType filter. Otherwise NULL, 0 and 3 are
                // always allowed, plus 1 with the test right or 2 with the internal right; the
                // else-if never sees both rights true because that case skips this block.
                if (!bHasAccessToInternalTestPK || !bHasAccessToInternalPK)
                {
                    sSQL += " AND (PKType IS NULL OR PKType = 0 OR pktype = 3";
                    if (bHasAccessToInternalTestPK)
                    {
                        sSQL += " OR PKType = 1 ";	// We can see the test versions
                    }
                    else if (bHasAccessToInternalPK)
                    {
                        sSQL += " OR PKType = 2 ";	// We can see the internal versions
                    }
                    sSQL += ") ";
                }
                // Descending order makes the first accepted row the newest valid version; older
                // versions are not checked after it.
                sSQL += "ORDER BY PKVersion DESC";
                using (DbCommand cmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, Connection))
                {
                    cmd.CommandType = CommandType.Text;
                    using (DbDataReader DbReader = cmd.ExecuteReader())
                    {
                        while (DbReader.Read())
                        {
                            int PKVersion = Convert.ToInt32(DbReader["PKVersion"]);
                            ZALDETIA.CommonLibrary.Brands.CPBrandList oCPBrandList;
                            // Each candidate is validated against the user's brand access
                            // according to RespectUserBrandAccess; the brand list it outputs is
                            // not used here.
                            if (this.CheckForPKVersion(ConfiguratorID, PKVersion, false, RespectUserBrandAccess, null, false, out oCPBrandList, Connection))
                            {
                                latestPkVersion = PKVersion;
                                break;
                            }
                        }
                    }
                }
            }
            finally
            {
                if (this.VendorMode)
                {
                    Monitor.Exit(m_oLockObject);
                }
            }
            return latestPkVersion;
        }

        public ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators()
        {
            // These overloads fill in defaults and forward to the four-argument overload, which
            // does all the work.
            return GetAllConfigurators(false, false, null);
        }
        public ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(int? LCID)
        {
            return GetAllConfigurators(false, false, LCID);
        }
        public ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(Boolean IncludeTestPK)
        {
            return GetAllConfigurators(IncludeTestPK, false, true, null);
        }
        public ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(Boolean IncludeTestPK, int? LCID)
        {
            return GetAllConfigurators(IncludeTestPK, false, true, LCID);
        }
        public ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(Boolean IncludeTestPK, Boolean SkipDependencyValidation)
        {
            return GetAllConfigurators(IncludeTestPK, SkipDependencyValidation, true, null);
        }
        public ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(Boolean IncludeTestPK, Boolean SkipDependencyValidation, int? LCID)
        {
            return GetAllConfigurators(IncludeTestPK, SkipDependencyValidation, true, LCID);
        }
        public ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(Boolean IncludeTestPK, Boolean SkipDependencyValidation, Boolean RespectUserBrandAccess)
        {
            return GetAllConfigurators(IncludeTestPK, SkipDependencyValidation, RespectUserBrandAccess, null);
        }

        /// <summary>
        /// Returns one struct per configurator for the current user. The list is cached per UserID,
        /// built with test versions included subject to the user's rights, and then narrowed to the
        /// PKTypes this call may see.
        /// </summary>
        public ZALDETIA.CommonLibrary.ConfiguratorStructList GetAllConfigurators(Boolean IncludeTestPK, Boolean SkipDependencyValidation, Boolean RespectUserBrandAccess, int? LCID)
        {
            if (!m_oAppConfig.CheckForTranslatedPrefsGlobalChanges)
                LCID = -1;
            else if (!LCID.HasValue)
                LCID = CultureInfo.CurrentCulture.LCID;
            ZALDETIA.CommonLibrary.ConfiguratorStructList oReturn = new ZALDETIA.CommonLibrary.ConfiguratorStructList();
            Boolean bHasAccessToInternalTestPK;
            Boolean bHasAccessToInternalPK;

            // The user's rights are read on every call, cache hit or not, because the PKType
            // filtering at the end depends on them and on IncludeTestPK.
            using (DbConnection Connection = GetDBConnection())
            {
                XmlDocument Security = this.GetUserSecurityXmlDocument(Connection);
                bHasAccessToInternalTestPK = IncludeTestPK && User.UserSecurityParser.ValidateSecurity(Security, "InternalTestPK", true);
                bHasAccessToInternalPK = IncludeTestPK && User.UserSecurityParser.ValidateSecurity(Security, "InternalPK", true);
            }
            // The first check runs without the lock; the repeated check under the lock covers a
            // list that another caller built while this one waited.
            if (IsAllConfiguratorsCached(LCID))
            {
                oReturn = m_oDataAccessCache.AllConfigurators[UserID];
            }
            else
            {
                if (this.VendorMode)
                {
                    Monitor.Enter(m_oLockObject);
                }
                try
                {
                    if (IsAllConfiguratorsCached(LCID))
                    {
                        oReturn = m_oDataAccessCache.AllConfigurators[UserID];
                    }
                    else
                    {
                        DbDataReader recreader = null;
                        DbConnection Connection = null;
                        try
                        {
                            Connection = GetDBConnection();
                            this.GetConfiguratorID(ConfiguratorTypes.ResourceScheduling, Connection);
                            // Now Fill the Configurator Struct
                            String sSQL;
                            // As in GetNewestVersion, translated columns are selected only when
                            // LCID is above -1.
                            if (LCID.Value > -1)
                            {
                                sSQL = "SELECT     Configurators.ConfiguratorID, Configurators.ConfiguratorName, Configurators.ConfiguratorType, Configurators.AssemblyName, ";
                                sSQL += "   Configurators.ClassName, Configurators.LastUpdateCheck, Configurators.TTL, Versions.Version, Versions.VersionID, Versions.PKType, Versions.PKVersion, ";
                                sSQL += "   Versions.WorkingPath, Configurators.GlobalChanges, Configurators.Preferences, Configurators.GlobalChangesSeries, ";
                                sSQL += " TranslatedPrefsAndGCs.GlobalChanges AS TranslatedGlobalChanges, TranslatedPrefsAndGCs.Preferences AS TranslatedPreferences,";
                                sSQL += "   Versions.LocalDataAccessType, versions.IncrementalPKType, versions.CompiledPKDLLType ";
                                sSQL += " ,Configurators.SecondaryClassName, Configurators.SecondaryConfiguratorName ";
                                sSQL += " FROM ((Configurators INNER JOIN  Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID) ";
                                sSQL += " LEFT JOIN TranslatedPrefsAndGCs";
                                sSQL += " ON (TranslatedPrefsAndGCs.ConfiguratorID = Configurators.ConfiguratorID AND LCID = " + LCID.ToString() + ")) ";
                                sSQL += " WHERE (Versions.PKVersion IN ";
                            }
                            else
                            {
                                sSQL = "SELECT     Configurators.ConfiguratorID, Configurators.ConfiguratorName, Configurators.ConfiguratorType, Configurators.AssemblyName, ";
                                sSQL += "   Configurators.ClassName, Configurators.LastUpdateCheck, Configurators.TTL, Versions.Version, Versions.VersionID, Versions.PKType, Versions.PKVersion, ";
                                sSQL += "   Versions.WorkingPath, Configurators.GlobalChanges, Configurators.Preferences, Configurators.GlobalChangesSeries, ";
                                sSQL += "   Versions.LocalDataAccessType, versions.IncrementalPKType, versions.CompiledPKDLLType ";
                                sSQL += " ,Configurators.SecondaryClassName, Configurators.SecondaryConfiguratorName ";
                                sSQL += " FROM Configurators INNER JOIN  Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID ";
                                sSQL += " WHERE (Versions.PKVersion IN ";
                            }
                            // The correlated subquery keeps only each configurator's highest
                            // PKVersion row, so each configurator normally gives one row.
                            sSQL += GetSubQueryString();
                            sSQL += ") ORDER BY Configurators.fldOrder";

                            DbCommand rescommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, Connection);
                            rescommand.CommandType = CommandType.Text;
                            recreader = rescommand.ExecuteReader();
                            while (recreader.Read())
                            {
                                ZALDETIA.CommonLibrary.ConfiguratorStruct oConfiguratorStruct;
                                Guid thisConfiguratorID = (Guid)recreader["ConfiguratorID"];
                                int PkVersion = Convert.ToInt32(recreader["PkVersion"]);
                                // Each row is resolved again through GetNewestVersion, which may
                                // pick a lower PK version than the row's maximum when that one
                                // fails the type or brand checks.
                                oConfiguratorStruct = GetNewestVersion(thisConfiguratorID, true, true, Connection, LCID);
                                // Configurators with no usable version come back null and are left
                                // out of the list.
                                if (oConfiguratorStruct != null)
                                {
                                    oReturn.Add(oConfiguratorStruct);
                                }
                            }
                            // The cache update uses m_oCacheLockObject, taken whether or not
                            // VendorMode is set.
                            lock (m_oCacheLockObject)
                            {
                                if (m_oDataAccessCache != null && !m_oDataAccessCache.AllConfigurators.ContainsKey(UserID))
                                {
                                    m_oDataAccessCache.AllConfigurators.Add(UserID, oReturn);
                                }
                                else if (m_oDataAccessCache != null)
                                {
                                    m_oDataAccessCache.AllConfigurators[UserID] = oReturn;
                                    if (LCID.Value > -1)
                                        m_oDataAccessCache.CachedCulture = CultureInfo.GetCultureInfo(LCID.Value);
                                    else
                                        m_oDataAccessCache.CachedCulture = CultureInfo.CurrentCulture;
                                }
                            }
                        }
                        finally
                        {
                            // Reader and connection are released even when the query or a
                            // GetNewestVersion call throws.
                            if (recreader != null)
                            {
                                recreader.Dispose();
                            }
                            CloseDBConnection(Connection);
                        }
                    }
                }
                finally
                {
                    if (this.VendorMode)
                    {
                        Monitor.Exit(m_oLockObject);
                    }
                }
            }
            // Removal runs backwards for index safety. PKType 1 entries are removed without the
            // test right, and PKType 2 entries without the internal right.
            // Work on a new list object, so the removals below do not change the cached list.
            if (!bHasAccessToInternalTestPK || !bHasAccessToInternalPK)
            {
                ZALDETIA.CommonLibrary.ConfiguratorStructList oSource = oReturn;
                oReturn = new ZALDETIA.CommonLibrary.ConfiguratorStructList();
                oReturn.AddRange(oSource);
            }
            // For PKTypes [0, 1, 2, 3], a user with only the internal right keeps [0, 2, 3], and a
            // user with neither right keeps [0, 3].
            if (!bHasAccessToInternalTestPK)
            {
                for (int i = oReturn.Count - 1; i >= 0; i--)
                {
                    if (oReturn[i].PKType == 1) oReturn.RemoveAt(i);
                }
            }
            if (!bHasAccessToInternalPK)
            {
                for (int i = oReturn.Count - 1; i >= 0; i--)
                {
                    if (oReturn[i].PKType == 2) oReturn.RemoveAt(i);
                }
            }
            return oReturn;
        }

        /// <summary>
        /// A cached list counts only if one exists for UserID and, when translation checks are on,
        /// CachedCulture matches the requested LCID; a null LCID never matches, so callers
        /// normalise it first.
        /// </summary>
        private bool IsAllConfiguratorsCached(int? LCID)
        {
            if (m_oDataAccessCache == null || !m_oDataAccessCache.AllConfigurators.ContainsKey(UserID))
            {
                return false;
            }
            return !m_oAppConfig.CheckForTranslatedPrefsGlobalChanges || m_oDataAccessCache.CachedCulture.LCID == LCID;
        }

        /// <summary>
        /// The subquery refers to configurators.ConfiguratorID, so it only works inside a query
        /// whose FROM clause includes Configurators.
        /// </summary>
        private String GetSubQueryString()
        {
            String sQuery = string.Empty;
            sQuery += "      (SELECT     MAX(pkversion) ";
            sQuery += "        FROM          versions ";
            sQuery += " WHERE      versions.configuratorid = configurators.ConfiguratorID ";
            sQuery += ")";
            return sQuery;
        }
        /// <summary>
        /// Forwards to the four-argument AddUser with false as the last argument.
        /// </summary>
        public bool AddUser(ZALDETIA.User.clsUser userin, System.Data.Common.DbConnection Connection, bool isLoginUser)
        {
            return AddUser(userin, Connection, isLoginUser, false);
        }
		#endregion
	}
}
