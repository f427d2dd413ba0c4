/*
 * Partial-class members for product knowledge (PK) data. They fetch PK DLL lists and
 * related-version lists from the update server through m_oDataAccessModule, and they keep the
 * local database's versions, configurators, DLL-list and filtering-rule tables up to date. Server
 * calls share one pattern: create the data access module if it is missing, stop early when the
 * session is invalid, make the call, then log on failure and return false or an empty result.
 * Local database methods open connections from m_eDataProviderType and Connection_String, which
 * UpdateDataProviderType sets. ApplyDBPatches fills each new PK folder's database by patching,
 * copying or linking an earlier PK folder.
 */
#region

using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.DirectoryServices;
using System.IO;
using System.Management;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.AtiDataEntities;
using ZALDETIA.Autoloader;
using ZALDETIA.Autoloader.Shared;
using ZALDETIA.Autoloader.Versioning;
using Xceed.Compression;
using Xceed.Zip;

#endregion

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        /// <summary>
        /// gets the serialized list of product knowledge DLLs for the given configurator and PK version
        /// </summary>
        /// <param name="configuratorID">configurator to get the DLL list for</param>
        /// <param name="pkVersion">PK version number to get the DLL list from</param>
        /// <param name="ConfiguratorVersion">configurator version</param>
        /// <returns>the DLL list, or an empty string</returns>
        public string GetPKDLLList(Guid configuratorID, int pkVersion, int ConfiguratorVersion)
        {
            // The result is the decoded list text on success; otherwise it stays empty. If the
            // server reports success with a null list, null is returned.
            string sPKDLLList = string.Empty;
            int serverVersion;
            // A missing "AutoloaderServices" mapping counts as server version 1, so such clients
            // take the older branch below whenever versioning is enabled.
            if (!ApplicationVersioning.ServerVersionMapping.TryGetValue("AutoloaderServices", out serverVersion))
                serverVersion = 1;
            // For servers below version 3, GetConfiguratorVersionID writes the list into
            // sPKDLLList through its ref argument. Every other value it fills in is thrown away
            // here.
            if (ApplicationVersioning.Enabled && serverVersion < 3)
            {
                Guid versionID = new Guid();
                string workingPath = "";
                int version = 0;
                int PKType = 0;
                int CompiledDLLType = 0;
                PKDLLInfoList PKInfo = new PKDLLInfoList();
                int LocalDataAccessType = 0;
                PKDependencyList PKDependencies = new PKDependencyList();
                GetConfiguratorVersionID(ref versionID, ref workingPath, configuratorID, ConfiguratorVersion, pkVersion, ref version, ref CompiledDLLType, ref PKType,
                                         ref PKInfo, ref sPKDLLList, ref LocalDataAccessType, ref PKDependencies);
            }
            else
            {
                if (m_oDataAccessModule == null)
                    InitDataAccessModule();
                // An invalid session returns an empty string without contacting the server.
                if (!IsSessionIdValid())
                {
                    return string.Empty;
                }
                GetPKDLLListInputParams inputParams = new GetPKDLLListInputParams();
                inputParams.ConfiguratorID = configuratorID;
                inputParams.PKVersion = pkVersion;
                string outputSerialized = string.Empty;
                // The request and the reply travel as serialized parameter objects, and the server
                // address and session go with the call.
                AutoloaderReturnCode ret = m_oDataAccessModule.GetPKDLLList(inputParams.GetSerialization(),
                                                                            ref outputSerialized, UpdateServer, SessionID);
                if (ret == AutoloaderReturnCode.Success_NoErrorInformation)
                {
                    GetPKDLLListOutputParams outputParams = new GetPKDLLListOutputParams();
                    outputParams.LoadSerialization(outputSerialized);
                    sPKDLLList = outputParams.PKDLLList;
                    // The payload is Base64 text of compressed bytes. It is turned back into
                    // bytes, decompressed, then read as text in the system's default code page, so
                    // a non-empty list must arrive in exactly that form or
                    // Convert.FromBase64String throws.
                    if (sPKDLLList != null && sPKDLLList.Length > 0)
                    {
                        // The compression library's licence key is set before QuickCompression is
                        // used.
                        Xceed.Compression.Licenser.LicenseKey = XCEED_LICENSE;
                        byte[] PKbytes = Convert.FromBase64String(sPKDLLList);
                        byte[] lstbytes = QuickCompression.Decompress(PKbytes);
                        sPKDLLList = System.Text.Encoding.Default.GetString(lstbytes);
                    }
                }
                else
                {
                    // Failure is only logged; the caller gets the still-empty string.
                    oLogUtil.PostMessage("Failed to get product knowledge DLL list from server " + UpdateServer,
                                         "AutoloaderLib.GetPKDLLList");
                }

            }
            return sPKDLLList;
        }

        /// <summary>
        /// parses the returned XML from the autoloader service
        /// </summary>
        /// <param name="VersionXML">the XML string returned from the autoloader service</param>
        /// <param name="versionID">version ID</param>
        /// <param name="workingPath">PK working directory, ex PrecisionSelectCore</param>
        /// <param name="ConfiguratorVersion">number indicating latest version</param>
        private void ParseVersionsXML(string VersionXML, ref Guid versionID, ref string workingPath,
                                      ref int LocalDataAccessType, ref int PKType, ref int IncrementalPKType, ref Guid ConfiguratorID, ref int ConfiguratorVersion, ref int PKVersion, ref int CompiledDLLType)
        {
            // LoadXml throws on malformed text, and the exception goes to the caller.
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(VersionXML);

            // Each value is looked up as a direct child of the root element. A missing element
            // leaves the matching ref argument as it was, so the caller's values act as defaults.
            // For example, a root holding only PKVersion 12 sets PKVersion to 12 and changes
            // nothing else.
            XmlNode node = doc.DocumentElement.SelectSingleNode("ConfiguratorID");
            if (node != null)
            {
                // new Guid throws a FormatException when the text is not a GUID, which stops
                // parsing of the remaining elements.
                ConfiguratorID = new Guid(node.InnerText);
            }

            node = doc.DocumentElement.SelectSingleNode("VersionID");
            if (node != null)
            {
                versionID = new Guid(node.InnerText);
            }

            node = doc.DocumentElement.SelectSingleNode("WorkingPath");
            if (node != null)
            {
                workingPath = node.InnerText;
            }

            node = doc.DocumentElement.SelectSingleNode("LocalDataAccessType");
            if (node != null)
            {
                // int.Parse throws on empty or non-numeric text, so any numeric element that is
                // present must hold an integer.
                LocalDataAccessType = int.Parse(node.InnerText);
            }

            node = doc.DocumentElement.SelectSingleNode("PKType");
            if (node != null)
            {
                PKType = int.Parse(node.InnerText);
            }

            node = doc.DocumentElement.SelectSingleNode("IncrementalPKType");
            if (node != null)
            {
                IncrementalPKType = int.Parse(node.InnerText);
            }

            node = doc.DocumentElement.SelectSingleNode("CompiledDLLType");
            if (node != null)
            {
                CompiledDLLType = int.Parse(node.InnerText);
            }

            node = doc.DocumentElement.SelectSingleNode("ConfiguratorVersion");
            if (node != null)
            {
                ConfiguratorVersion = int.Parse(node.InnerText);
            }

            node = doc.DocumentElement.SelectSingleNode("PKVersion");
            if (node != null)
            {
                PKVersion = int.Parse(node.InnerText);
            }
        }

     
        /// <summary>
        /// Patches the local database that exists from the previous version with any changes needed for the new version.
        /// </summary>
        /// <param name="PKVersion">The PK version that is being worked toward</param>
        /// <param name="WorkingPath">The destination path for the new PK version</param>
        /// <returns>true if the patches have be successfully applied, false otherwise</returns>
        public bool ApplyDBPatches(int PKVersion, string WorkingPath, BrandVersionList lBrands, bool RestrictByMissingBrands, IEnumerable<int> MissingBrands)
        {
            // Starts as true, so an empty list of accessible brands reports success without
            // patching anything.
            bool bSuccess = true;
            // Without brands, one unbranded pass runs with a previous version of 0.
            // GetActualSourcePKVersion then picks the source PK from the Versions table.
            if (lBrands == null || lBrands.Count == 0)
                bSuccess = ApplyDBPatches(PKVersion, WorkingPath, string.Empty, 0, 0,0);
            else
            {
                // Brands are patched one at a time. The first failure stops the loop, and later
                // brands are left untouched.
                foreach (BrandVersion bv in GetAccessibleBrandVersions(lBrands, RestrictByMissingBrands, MissingBrands))
                {
                    bSuccess = ApplyDBPatches(PKVersion, WorkingPath, bv.BrandName, bv.BrandID, bv.SourcePKVersion,bv.BrandPKVersion);
                    if (!bSuccess)
                        break;
                }
            }
            return bSuccess;
        }

        /// <summary>
        /// Builds the database of one PK folder, branded or not, from an older PK folder. Returns
        /// false only when patching fails or an exception is caught.
        /// </summary>
        public bool ApplyDBPatches(int PKVersion, string WorkingPath, string sBrandName, int iBrandID, int PreviousBrandVersion, int brandPKVersion)
        {
            bool bSuccess = true;
            string sBrand = string.Empty;
            string sBrandComment = string.Empty;
            // Only a non-empty name without a leading backslash adds a brand subfolder and the
            // brand text used in log messages.
            if (!string.IsNullOrEmpty(sBrandName) && sBrandName.StartsWith("\\") == false )
            {
                sBrand = "\\" + sBrandName;
                sBrandComment = " using brand " + sBrandName;
            }
            try
            {
                //copy the current database
                string DestinationPath = this.RootDirectory + "\\" + WorkingPath + "\\pk" + PKVersion.ToString() + sBrand;
                // With RootDirectory R, WorkingPath W, PKVersion 12 and brand B, the destination
                // is R\W\pk12\B. A Patches subfolder there means the package holds patch zips that
                // must be applied to a copy of the older database.
                bool bPatchRequired = Directory.Exists(DestinationPath + "\\Patches");
                if (!bPatchRequired)
                {
                    // If there are no patches and either database file is already in place,
                    // nothing needs doing.
                    if (File.Exists(DestinationPath + "\\ParadigmPlus.mdb") || File.Exists(DestinationPath + "\\ParadigmPlus.db3"))
                    {
                        oLogUtil.PostMessage("No patching or database copying required for PK " + PKVersion.ToString() + sBrandComment, "AutoloaderLib.ApplyDBPatches");
                        return true;
                    }
                    //else the file is not on the local machine, but the package might still support
                    //the deduplication mechanism without the need for patching.
                }
                // A PreviousBrandVersion of 0 makes this look up the newest local PK below
                // PKVersion. Any other value is used as the source PK directly.
                int actualSourcePKVersion = GetActualSourcePKVersion(PreviousBrandVersion, PKVersion, iBrandID);
                string SourcePath = this.RootDirectory + "\\" + WorkingPath + "\\pk" + actualSourcePKVersion.ToString() + sBrand;
                // Evaluates as (old OS or no brand or brand PK equals PKVersion) ? true :
                // bPatchRequired. A link is therefore tried only for a branded, unpatched folder
                // on Windows major version 6 or later whose brand PK differs. Example: Windows 10,
                // brand B, brandPKVersion 11, PKVersion 12, no Patches folder gives false, so a
                // link is attempted.
                bool bCopyInsteadOfSymbolicLink = Environment.OSVersion.Version.Major < 6 || string.IsNullOrEmpty(sBrandName) || brandPKVersion == PKVersion ? true : bPatchRequired;

                string strStatusMsg;
                if (bPatchRequired)
                {
                    strStatusMsg = "Patching PK " + PKVersion.ToString() + sBrandComment + " from PK " + actualSourcePKVersion.ToString();
                }
                else
                {
                    if (bCopyInsteadOfSymbolicLink)
                        strStatusMsg = "Copy local database for PK " + PKVersion.ToString() + sBrandComment + " from PK " + actualSourcePKVersion.ToString();
                    else
                        strStatusMsg = "Begin create symbolic link of PK " + PKVersion.ToString() + sBrandComment + " from PK " + actualSourcePKVersion.ToString();
                }
                oLogUtil.PostMessage(strStatusMsg, "AutoloaderLib.ApplyDBPatches");

                bool bSourceIsSQLite = false;
                string sDatabaseFileName;
                // The Access .mdb file is chosen over the SQLite .db3 file when both exist. The
                // flag tells DBPatch which format it is patching.
                if (File.Exists(SourcePath + "\\ParadigmPlus.mdb"))
                {
                    sDatabaseFileName = "ParadigmPlus.mdb";
                    bSourceIsSQLite = false;
                }
                else if (File.Exists(SourcePath + "\\ParadigmPlus.db3"))
                {
                    sDatabaseFileName = "ParadigmPlus.db3";
                    bSourceIsSQLite = true;
                }
                else
                {
                    // A missing source database is logged but still returns true, so the PK
                    // download goes on without a local database.
                    oLogUtil.PostMessage("Cannot locate source local database for pk " + actualSourcePKVersion.ToString() + sBrandComment + " in " + SourcePath, "AutoloaderLib.ApplyDBPatches");
                    oLogUtil.PostMessage("Continuing with PK download. This PK may need to be redownloaded in the future.", "AutoloaderLib.ApplyDBPatches");
                    return true;
                }

                if (!bCopyInsteadOfSymbolicLink)
                {
                    // The destination is linked to the source folder. If the link fails, the flag
                    // flips and the copy branch below runs instead.
                    bool bLinkCreated = CreateSymbolicLink(DestinationPath, SourcePath, 1);
                    bCopyInsteadOfSymbolicLink = !bLinkCreated;
                    if (!bLinkCreated)
                    {
                        // The Win32 error code is read right after the failed call, before other
                        // calls can overwrite it.
                        int lastErrorCode = Marshal.GetLastWin32Error();
                        oLogUtil.PostMessage("The symbolic link could not be created from " + DestinationPath + " to " + SourcePath, "AutoloaderLib.ApplyDBPatches");
                        oLogUtil.PostMessage("Create Symbolic Link returned with error code: " + lastErrorCode, "AutoloaderLib.ApplyDBPatches");
                        oLogUtil.PostMessage("Copy local database for PK " + PKVersion.ToString() + sBrandComment + " from PK " + actualSourcePKVersion.ToString(), "AutoloaderLib.ApplyDBPatches");
                    }
                }

                if (bCopyInsteadOfSymbolicLink)
                {
                    // When patching, the destination already exists because it holds the Patches
                    // folder; otherwise it may need creating before File.Copy.
                    if (!bPatchRequired && !Directory.Exists(DestinationPath))
                        Directory.CreateDirectory(DestinationPath);
                    // Copies overwrite existing files, so a retried run replaces a partial
                    // database. PKInfo.dat is copied only when the source has one.
                    File.Copy(SourcePath + "\\" + sDatabaseFileName, DestinationPath + "\\" + sDatabaseFileName, true);
                    if (File.Exists(SourcePath + "\\PKInfo.dat"))
                        File.Copy(SourcePath + "\\PKInfo.dat", DestinationPath + "\\PKInfo.dat", true);
                }

                if (bPatchRequired)
                {
                    // Every zip in Patches goes to DBPatch, which works on the database copy in
                    // the destination folder.
                    string[] patches = Directory.GetFiles(DestinationPath + "\\Patches", "*.zip");
                    DBPatch dbPatcher = new DBPatch(DestinationPath + "\\" + sDatabaseFileName, patches, bSourceIsSQLite);
                    if (dbPatcher.ApplyPatches())
                    {
                        // Patches are removed only after they apply cleanly. After a failure they
                        // stay, so the folder still counts as needing patches on a later run.
                        Directory.Delete(DestinationPath + "\\Patches", true);
                    }
                    else
                    {
                        bSuccess = false;
                        oLogUtil.PostMessage("Patching " + sDatabaseFileName + " for pk " + PKVersion.ToString() + sBrandComment + " failed", "AutoloaderLib.ApplyDBPatches");
                    }
                }
                else if (bCopyInsteadOfSymbolicLink && File.Exists(SourcePath + "\\Inject.dat"))
                {
                    File.Copy(SourcePath + "\\Inject.dat", DestinationPath + "\\Inject.dat", true);
                }

                // The closing log message follows the same precedence as the work: patching, then
                // copying, then linking.
                string sMessage = "Finished ";
                if (bPatchRequired)
                    sMessage += "patching process";
                else if (bCopyInsteadOfSymbolicLink)
                    sMessage += "copy process";
                else if (!bCopyInsteadOfSymbolicLink)
                    sMessage += "create symbolic link";
                oLogUtil.PostMessage(sMessage, "AutoloaderLib.ApplyDBPatches");
            }
            catch (System.Exception ex)
            {
                // Any exception is logged with its message, source and stack trace, and the method
                // returns false. Files copied before the failure stay where they are.
                oLogUtil.PostMessage("Local database update failed: " + ex.Message + ex.Source + ex.StackTrace, "AutoloaderLib.ApplyDBPatches");
                bSuccess = false;
            }
            return bSuccess;
        }


        /// <summary>
        /// Gets the PK version to copy the database from when patches are not available for the current PK version.  Only used by legacy dbpatches ftr
        /// </summary>
        /// <param name="KnownSourcePKVersion">iPreviousPKToApply, if it is known</param>
        /// <param name="CurrentPKVersion">The PK Version being downloaded</param>
        /// <returns>The PK Version to use as the source database</returns>
        /// <remarks>If a previous PK version already exists, use that, otherwise use the most recent PK Version.  Not all PK packages contain all the previous database information, so this method
        /// helps prevent errors with the patching process.
        /// </remarks>
        int GetActualSourcePKVersion(int KnownSourcePKVersion, int CurrentPKVersion, int iBrandID)
        {
            // A nonzero known version is returned unchanged, and the database is not queried.
            int SourcePKVersion = KnownSourcePKVersion;
            if (KnownSourcePKVersion == 0)
            {
                using (DbConnection conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
                {
                    conn.Open();
                    // Picks the highest PKVersion below the current one for this configurator. The
                    // OleDb provider gets "top 1" and the others "top (1)". Example: local rows 9,
                    // 10 and 12 with current 12 yield 10. With no lower row the result stays 0, so
                    // the caller's source path ends in pk0.
                    string sql = string.Format("select top {0} PKVersion from Versions where ConfiguratorID = " + DBFactory.GetGuidSyntax(m_eDataProviderType, ConfiguratorID) +
                                                                       " and PKVersion < " + CurrentPKVersion.ToString() +
                                                                       " order by PKVersion desc",
                                                                       (m_eDataProviderType == DataProviderType.OleDb) ? "1" : "(1)");
                    DbCommand comm = DBFactory.GetCommand(m_eDataProviderType, sql, conn); 
                    comm.CommandType = CommandType.Text;
                    using (DbDataReader drd = comm.ExecuteReader())
                    {
                        if (drd.Read())
                            SourcePKVersion = drd.GetInt32(0);
                    }
                }
            }
            return SourcePKVersion;
        }

        /// <summary>
        /// Fills VersionIDList through the data access module with the versions related to the
        /// given version IDs. It returns true only on Success_NoErrorInformation.
        /// </summary>
        public bool GetAllRelatedVersions(List<Guid> VersionsToProcess, ref List<Guid> VersionIDList)
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();
            // An invalid session returns false and leaves VersionIDList as passed in.
            if (!IsSessionIdValid())
            {
                return false;
            }
            AutoloaderReturnCode ret = m_oDataAccessModule.GetAllRelatedVersions(ref VersionIDList, ConfiguratorID, VersionsToProcess, UpdateServer, SessionID);
            if (ret == AutoloaderReturnCode.Success_NoErrorInformation)
            {
                return true;
            }
            oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetMostRecentPKVer");
            return false;
        }

        /// <summary>
        /// Same flow as the GUID overload, but keyed on a root PK version number and filling a list
        /// of ints.
        /// </summary>
        public bool GetAllRelatedVersions(int RootPKVersionNumber, ref List<int> VersionIDList)
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();
            if (!IsSessionIdValid())
            {
                return false;
            }
            AutoloaderReturnCode ret =
                m_oDataAccessModule.GetAllRelatedVersions(ref VersionIDList, ConfiguratorID, RootPKVersionNumber,
                                                          UpdateServer, SessionID);
            if (ret == AutoloaderReturnCode.Success_NoErrorInformation)
            {
                return true;
            }
            oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetMostRecentPKVer");
            return false;
        }
        /// <summary>
        /// SerializedVersionIDList is set to empty first, so every early return still leaves the
        /// out value assigned.
        /// </summary>
        public bool GetAllRelatedVersions3Serialized(int[] PKVersions, out string SerializedVersionIDList, bool RetrieveVersionIDs)
        {
            SerializedVersionIDList = string.Empty;
            if (m_oDataAccessModule == null)
                InitDataAccessModule();
            if (!IsSessionIdValid())
            {
                return false;
            }
            // RetrieveVersionIDs is passed through to the server call with the PK numbers,
            // configurator, server address and session.
            AutoloaderReturnCode ret = m_oDataAccessModule.GetAllRelatedVersions3(ref SerializedVersionIDList, ConfiguratorID, PKVersions, UpdateServer, SessionID, RetrieveVersionIDs);

            if (ret == AutoloaderReturnCode.Success_NoErrorInformation)
            {
                return true;
            }
            oLogUtil.PostMessage("Failed to get latest product knowledge version from server " + UpdateServer, "AutoloaderLib.GetMostRecentPKVer");
            return false;
        }

        /// <summary>
        /// Wraps the serialized call and deserializes the result. VersionIDList stays null whenever
        /// the call returns false.
        /// </summary>
        public bool GetAllRelatedVersions3(int[] PKVersions, out PKBrandDependenciesList VersionIDList, bool RetrieveVersionIDs)
        {
            VersionIDList = null;
            string SerializedList;
            bool ret = GetAllRelatedVersions3Serialized(PKVersions, out SerializedList, RetrieveVersionIDs);
            if (ret)
            {
                VersionIDList = new PKBrandDependenciesList();
                VersionIDList.LoadSerialization(SerializedList);
            }
            return ret;

        }

        /// <summary>
        /// Adds one row recording a version number for a brand's centralized product filtering
        /// rule. Returns true only after the insert has run.
        /// </summary>
        public bool InsertCenteralizedProductFilteringRule(ZipFileStruct filteringRule)
        {
            bool result = false;
            try
            {
                using (DbConnection conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
                {
                    conn.Open();
                    using (DbCommand comm = DBFactory.GetCommand(
                        m_eDataProviderType,
                        "INSERT INTO CentralizedProductFilterRuleVersions (BrandID, VersionNumber) VALUES (@BrandID, @VersionNumber)",
                        conn))
                    {
                        comm.CommandType = CommandType.Text;

                        // Values go in as command parameters built for the current provider, not
                        // as text joined into the SQL.
                        comm.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@BrandID", filteringRule.BrandID));
                        comm.Parameters.Add(DBFactory.GetParameter(m_eDataProviderType, "@VersionNumber", filteringRule.Version));

                        comm.ExecuteNonQuery();
                        result = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including a connection that cannot open, is logged with the brand
                // ID and reported as false.
                oLogUtil.PostMessage("Failed to insert row for centeralized product filtering rule brandID " + filteringRule.BrandID.ToString() + ": " + ex.Message, "AutoloaderLib.InsertCenteralizedProductFilteringRule");
            }
            return result;
        }

        /// <summary>
        /// Returns the highest stored filtering-rule version for a brand, or 0 when the brand has
        /// none.
        /// </summary>
        public int GetCentralizedFilteringRuleVersionForBrand(int brandID)
        {
            // All brands' versions are read once into centralizedFilteringRuleVerions. The flag is
            // set even when that read failed and returned an empty dictionary.
            if (!versionsLoaded)
            {
                centralizedFilteringRuleVerions = GetCentralizedFilteringRuleVersions();
                versionsLoaded = true;
            }

            return centralizedFilteringRuleVerions.ContainsKey(brandID) ? centralizedFilteringRuleVerions[brandID] : 0;
        }

        /// <summary>
        /// Returns the BrandName of the first BrandVersions row for the brand, or an empty string
        /// when none is found or any error occurs.
        /// </summary>
        public string GetBackendNameFromBrandID(int brandID)
        {
            string result = string.Empty;
            try
            {
                using (DbConnection conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
                {
                    conn.Open();

                    string sql = "SELECT TOP(1) BrandName FROM  BrandVersions WHERE BrandID = " + brandID.ToString();   
                    // The SQL form is chosen by whether the connection string names an .mdb file,
                    // not by m_eDataProviderType.
                    if (conn.ConnectionString.Contains(".mdb")) // MDB can't handle SELECT TOP(1)
                    {
                        sql = "SELECT TOP 1  BrandName FROM BrandVersions WHERE BrandID = " + brandID.ToString();
                    }
                    using (DbCommand comm = DBFactory.GetCommand(m_eDataProviderType,
                                                                 sql, conn))
                    {
                        comm.CommandType = CommandType.Text;
                        using (DbDataReader rdr = comm.ExecuteReader())
                        {
                            if (rdr.Read())
                            {
                                result = rdr.GetString(0);
                            }
                            else
                            {
                                // A missing row is raised as an exception so that it goes through
                                // the same log-and-return-empty path as database errors.
                                throw new Exception("Backend name not found in local database for " + brandID);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage(string.Format("Failed to load the backendName for the brandID {0}: {1}",
                                                   brandID, ex.Message),
                                     "AutoloaderLib.GetBackendNameFromBrandID");
            }
            return result;
        }

        private Dictionary<int, int> GetCentralizedFilteringRuleVersions()
        {
            // Declared outside the try, so a failure partway through returns the brands read
            // before the error.
            Dictionary<int, int> versions = new Dictionary<int, int>();
            try
            {
                using (DbConnection conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
                {
                    conn.Open();
                    // GROUP BY gives one row per brand with its highest VersionNumber, so each key
                    // reaches Dictionary.Add only once.
                    string sql = "SELECT DISTINCT CPFRV.brandid, MAX(CPFRV.VersionNumber) AS maxversion " +

                                 "FROM CentralizedProductFilterRuleVersions CPFRV GROUP BY CPFRV.brandid " +

                                 "ORDER BY CPFRV.brandid ";
                    using (DbCommand comm = DBFactory.GetCommand(m_eDataProviderType, sql, conn))
                    {
                        comm.CommandType = CommandType.Text;
                        using (DbDataReader rdr = comm.ExecuteReader())
                        {
                            while (rdr.Read())
                            {
                                // GetInt32 expects both columns to come back as 32-bit integers.
                                versions.Add(rdr.GetInt32(0), rdr.GetInt32(1));
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                oLogUtil.PostMessage(
                    "Failed to load version numbers for centeralized product filtering rules: " + ex.Message,
                    "AutoloaderLib.GetCentralizedFilteringRuleVersions");
            }
            return versions;
        }

        public bool UpdateConfiguratorPKDLLVersions(PKDLLInfoList PKInfo, int PKVersion)
        {
            return true;
        }
       
        void DeleteFromPKVersions(DbConnection conn, int iConfiguratorType, int PKVersion)
        {
        }

        /// <summary>
        /// Upserts the PKDLLList row for this configurator's type and the given PK version, storing
        /// sVersionsXML in DLLListXML.
        /// </summary>
        public bool UpdateConfiguratorPKDLLList( string sVersionsXML, int PKVersion)
        {
            string sql;
            DbCommand comm;
            DbDataAdapter da;
            DataSet ds;
            DataRow row;
            DbConnection conn = null;
            try
            {
                conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                conn.Open();

                // Rows are keyed by configurator type rather than configurator ID, so
                // configurators of the same type share one row per PK version.
                int ConfiguratorType = GetConfiguratorType(ConfiguratorID);
                sql = "select * from PKDLLList where ConfiguratorType = " + ConfiguratorType.ToString() + " and PKVersion = " + PKVersion.ToString();
                comm = DBFactory.GetCommand(m_eDataProviderType, sql, conn);
                comm.CommandType = CommandType.Text;
                da = DBFactory.GetDataAdapter(m_eDataProviderType, comm);
                // AddWithKey loads the primary key, and the command builder attached to the
                // adapter uses that key to generate the INSERT and UPDATE commands for da.Update.
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                DBFactory.GetCommandBuilder(m_eDataProviderType, da);

                ds = new DataSet();
                
                da.Fill(ds, "PKDLLList");
                if (ds.Tables[0].Rows.Count > 0)
                {
                    row = ds.Tables[0].Rows[0];
                }
                else
                {
                    // A new row needs an explicit ID, taken as one more than the largest existing
                    // ID.
                    row = ds.Tables[0].NewRow();
                    row["ID"] = GetMaxIDForPKDLLList(conn);
                    row["ConfiguratorType"] = ConfiguratorType;
                    row["PKVersion"] = PKVersion;
                }
                row["DLLListXML"] = sVersionsXML;                
                // The new row is added to the table only after all its fields are set, and only
                // when the query found no row.
                if (ds.Tables[0].Rows.Count == 0)
                    ds.Tables[0].Rows.Add(row);
                da.Update(ds, "PKDLLList");
                conn.Close();
                return true;
            }
            catch (Exception Exc)
            {
                // Errors are logged and reported as false rather than thrown.
                conn.Close();
                oLogUtil.PostMessage("Failed to update local database's Configurators table with latest product knowledge version: " + Exc.Message, "AutoloaderLib.UpdateConfiguratorPKDLLList");
                return false;
            }
        }

        /// <summary>
        /// Writes an indented configuratorxml fragment with no XML declaration. AssemblyName,
        /// ClassName, ConfiguratorName and ConfiguratorType are always written empty.
        /// </summary>
        string GetXMLForVersion(Guid versionID, int version, string workingPath, int pkVersion, int LocalDataAccessType)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            XmlWriter writer = XmlWriter.Create(sb, settings);
            writer.WriteStartElement("configuratorxml");
            writer.WriteStartElement("AssemblyName");
            writer.WriteString("");
            writer.WriteEndElement();
            writer.WriteStartElement("ClassName");
            writer.WriteString("");
            writer.WriteEndElement();
            writer.WriteStartElement("ConfiguratorName");
            writer.WriteString("");
            writer.WriteEndElement();
            writer.WriteStartElement("ConfiguratorType");
            writer.WriteString("");
            writer.WriteEndElement();
            writer.WriteStartElement("versionid");
            writer.WriteString(versionID.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("configuratorid");
            writer.WriteString(ConfiguratorID.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("version");
            writer.WriteString(version.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("workingpath");
            writer.WriteString(workingPath);
            writer.WriteEndElement();
            writer.WriteStartElement("pkversion");
            writer.WriteString(pkVersion.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("localdataaccesstype");
            // -100 stands for "no value" and is written as an empty element.
            if (LocalDataAccessType == -100)
                writer.WriteString("");
            else
                writer.WriteString(LocalDataAccessType.ToString());
            writer.WriteEndElement();
            writer.WriteEndElement();
            // The writer must be flushed and closed before reading the StringBuilder, or the
            // closing tags may be missing.
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Uses the caller's open connection. Example: IDs 3 and 5 give 6. An empty table makes MAX
        /// return NULL, which gives 1.
        /// </summary>
        int GetMaxIDForPKDLLList(DbConnection conn)
        {
            int nID = 0;
            DbCommand comm = DBFactory.GetCommand(m_eDataProviderType, "select MAX(ID) from PKDLLList", conn);
            DbDataReader rdr = comm.ExecuteReader();
            if (rdr.Read())
            {
                if (rdr.IsDBNull(0) == false)
                    nID = Convert.ToInt32(rdr[0]) + 1;
                else
                    nID = 1;
            }
            else
                nID = 1;
            return nID;
        }

        public void UpdateDataProviderType(bool createLocalDBIfMissing)
        {
            // An existing SQL CE database takes precedence over an Access database, and the first
            // one found sets both the provider type and DatabaseLocation.
            if (File.Exists(RootDirectory + CENTERPOINT_DB_SQLCE) == true)
            {
                m_eDataProviderType = DataProviderType.SQLCE;
                DatabaseLocation = this.RootDirectory + CENTERPOINT_DB_SQLCE;
            }
            else
                if (File.Exists(RootDirectory + CENTERPOINT_DB_ACCESS) == true)
                {
                    m_eDataProviderType = DataProviderType.OleDb;
                    DatabaseLocation = this.RootDirectory + CENTERPOINT_DB_ACCESS;
                }
                else
                    if (createLocalDBIfMissing && m_bAllowConversionOfCenterpointDatabase)
                    {
                        //CREATE BLANK LOCAL DB HERE
                        PostMessageToLogFile("Local database is missing", "UpdateDataProviderType");
                        // A new database is built only when creation is requested, conversion is
                        // allowed and the blank template exists. Otherwise the provider type and
                        // location keep their previous values.
                        if (File.Exists(RootDirectory + "\\\\BlankCenterpoint.sdf"))
                        {
                            PostMessageToLogFile("Attempting to create new local database", "UpdateDataProviderType");
                            string dbLocalPWD = BLANKCENTERPOINT_DB_PASSWORD;

                            // The work is done on temporary copies of the database and password
                            // file, so the real files are replaced only after the schema
                            // information has been read.
                            if (File.Exists(RootDirectory + "\\\\Centerpoint-temp.sdf"))
                            {
                                File.Delete(RootDirectory + "\\\\Centerpoint-temp.sdf");
                            }
                            File.Copy(RootDirectory + "\\\\BlankCenterpoint.sdf", RootDirectory + "\\\\Centerpoint-temp.sdf", true);
                            LocalDatabaseHelper.SaveCenterpointLocalDBPasswordToFile(RootDirectory + "\\\\Centerpoint-temp.dat", dbLocalPWD);

                            bool bChangesMade = false;
                            // Reads the schema update sets for the temporary database from
                            // DBSchemaUpdater.xml. A null list or no changes leads to the
                            // exception below, and the temporary files are left in place.
                            VersionsSetList lSchemaUpdate = GetCenterpointDatabaseSchemaUpdateInformation(out bChangesMade, RootDirectory + "\\\\Centerpoint-temp.sdf", RootDirectory + "\\DBSchemaUpdater.xml", null);
                            if (lSchemaUpdate != null && bChangesMade != false)
                            {
                                foreach (VersionsSet set in lSchemaUpdate)
                                {
                                    // Only sets numbered 7 or lower get a version entry in the new
                                    // database.
                                    if (set.SetNumber <= 7)
                                        AddCenterpointDatabaseVersionEntry(RootDirectory + "\\\\Centerpoint-temp.sdf", set);
                                }
                                // An existing password file is removed first, because File.Move
                                // fails when the target already exists.
                                if (File.Exists(RootDirectory + "\\\\Centerpoint.dat"))
                                    File.Delete(RootDirectory + "\\\\Centerpoint.dat");
                                File.Move(RootDirectory + "\\\\Centerpoint-temp.dat", RootDirectory + "\\\\Centerpoint.dat");
                                File.Move(RootDirectory + "\\\\Centerpoint-temp.sdf", RootDirectory + "\\\\Centerpoint.sdf");
                                {
                                    string which_db;
                                    // Runs after the new database has its final name. Only then
                                    // does the provider switch to SQL CE.
                                    UpdateCenterpointDB(RootDirectory + "\\\\Centerpoint.sdf", RootDirectory, out which_db);
                                    m_eDataProviderType = DataProviderType.SQLCE;
                                    DatabaseLocation = this.RootDirectory + CENTERPOINT_DB_SQLCE;
                                    PostMessageToLogFile("Created new local database", "UpdateDataProviderType");
                                }
                            }
                            else
                            {
                                throw new Exception("Cannot obtain schema information from the new database.");
                            }
                        }
                    }
            // The connection string is rebuilt on every call from the current provider type and
            // location, including the case where no database file was found.
            Connection_String = DBFactory.GetConnectionString(m_eDataProviderType, DatabaseLocation, DBFactory.GetPassword(m_eDataProviderType, DatabaseLocation));
        }

        /// <summary>
        /// Converts the Access database to SQL CE in a fixed order: back it up, prepare a blank SQL
        /// CE copy, copy the data into it, then move it into place.
        /// </summary>
        public void ConvertCenterpointDatabase(AutoloaderStatusThreadHelper ALThreadHelper, string dbPassword)
        {
            if (File.Exists(RootDirectory + CENTERPOINT_DB_ACCESS_BACKUP))
                File.Delete(RootDirectory + CENTERPOINT_DB_ACCESS_BACKUP);
            // Any old backup is deleted first, then the Access database is zipped into a
            // password-protected backup before anything else changes.
            Zip(RootDirectory + CENTERPOINT_DB_ACCESS, RootDirectory + CENTERPOINT_DB_ACCESS_BACKUP, CENTERPOINT_DB_ACCESS_BACKUP_PASSWORD);

            File.Copy(RootDirectory + CENTERPOINT_DB_SQLCE_BLANK, RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, true);
            // Normal attributes clear read-only or other flags that the copied template may carry,
            // before it is compacted and written to.
            File.SetAttributes(RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, FileAttributes.Normal);
            string CompactedPath = string.Empty;
            // Compacts the temporary database, passing both the blank template's password and
            // dbPassword.
            DBFactory.CompactDatabase(DataProviderType.SQLCE, RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, BLANKCENTERPOINT_DB_PASSWORD, dbPassword, out CompactedPath);
            LocalCenterpointDBCopy copyObj = new LocalCenterpointDBCopy(RootDirectory + CENTERPOINT_DB_ACCESS, RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, oLogUtil, ALThreadHelper, dbPassword);
            // Copies all data from the Access database into the temporary SQL CE file, reporting
            // progress through ALThreadHelper.
            copyObj.CopyData();
            // The converted file takes the final name only after the data copy finishes, so an
            // exception in an earlier step leaves no partly filled SQL CE database under the final
            // name.
            File.Move(RootDirectory + CENTERPOINT_DB_TEMP_SQLCE, RootDirectory + CENTERPOINT_DB_SQLCE);

            if (DeleteObsoleteFiles)
            {
                try
                {
                    // Deleting the old Access file is best-effort, and any error is ignored.
                    File.Delete(RootDirectory + CENTERPOINT_DB_ACCESS);
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// updates the local database's configurator entry with the latest PK version.
        /// This tells us what PK version we have
        /// </summary>
        /// <param name="versionID">the version ID</param>
        /// <returns>true if version was succcessfully updated, false otherwise</returns>
        public bool UpdateConfiguratorPKVersion(Guid versionID)
        {
            string sql;
            DbCommand comm;
            DbDataAdapter da;
            DataSet ds;
            DataRow row;
            DbConnection conn = null;
            try
            {
                conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                conn.Open();

                // The configurator ID is written as a quoted string here, not through
                // DBFactory.GetGuidSyntax.
                sql = "select * from Configurators where ConfiguratorID = '" + ConfiguratorID.ToString() + "'";
                comm = DBFactory.GetCommand(m_eDataProviderType, sql, conn);
                comm.CommandType = CommandType.Text;
                da = DBFactory.GetDataAdapter(m_eDataProviderType, comm);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                DBFactory.GetCommandBuilder(m_eDataProviderType, da);

                ds = new DataSet();
                da.Fill(ds, "Configurators");
                // When no Configurators row matches, nothing is changed and the method still
                // returns true.
                if (ds.Tables[0].Rows.Count > 0)
                {
                    row = ds.Tables[0].Rows[0];
                    row["CurrentVersion"] = versionID;

                }
                // The command builder attached above turns the changed CurrentVersion into an
                // UPDATE through the loaded primary key.
                da.Update(ds, "Configurators");

                conn.Close();
                return true;
            }
            catch (Exception Exc)
            {
                conn.Close();
                oLogUtil.PostMessage("Failed to update local database's Configurators table with latest product knowledge version: " + Exc.Message, "AutoloaderLib.UpdateConfiguratorPKVersion");
                return false;
            }
        }

        /// <summary>
        /// updates the local database with the latest PK version
        /// </summary>
        /// <param name="versionID">the version ID</param>
        /// <param name="version">the version number</param>
        /// <param name="workingPath">the PK working directory, i.e. PrecisionSelectCore</param>
        /// <param name="pkVersion">PK Version number (not version ID)</param>
        /// <returns>true if successfull, false otherwise</returns>
        public bool UpdateLocalDatabaseNewPKVersion(Guid versionID, int version, string workingPath, int pkVersion, 
            int LocalDataAccessType, int PKType, int IncrementalPKType, int CompiledDLLType)
        {
            string sql;
            DbCommand comm;
            DbDataAdapter da;
            DataSet ds;
            DataRow row;
            DbConnection conn = null;
            try
            {
                conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                conn.Open();

                // Upserts the Versions row for versionID. A single match is updated; otherwise a
                // new row is filled in.
                sql = "select * from Versions where VersionID = " + DBFactory.GetGuidSyntax(m_eDataProviderType, versionID);
                comm = DBFactory.GetCommand(m_eDataProviderType, sql, conn);
                comm.CommandType = CommandType.Text;
                da = DBFactory.GetDataAdapter(m_eDataProviderType, comm);
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                DBFactory.GetCommandBuilder(m_eDataProviderType, da);

                ds = new DataSet();
                da.Fill(ds, "Versions");
                if (ds.Tables[0].Rows.Count == 1)
                {
                    row = ds.Tables[0].Rows[0];
                }
                else
                    row = ds.Tables[0].NewRow();
                row["VersionID"] = versionID;
                row["ConfiguratorID"] = ConfiguratorID;
                row["Version"] = version;
                row["WorkingPath"] = workingPath;
                row["PKVersion"] = pkVersion;
                
                    
                // Assigning to a column the table lacks throws, and the empty catch swallows it,
                // so the base fields above still save on schemas without these columns. Because
                // the four assignments share one try, a missing column also skips the assignments
                // after it.
                try
                {
                    row["LocalDataAccessType"] = LocalDataAccessType;                    
                    row["PKType"] = PKType;
                    row["IncrementalPKType"] = IncrementalPKType;
                    row["CompiledPKDLLType"] = CompiledDLLType;
                }
                catch { }
                try
                {
                    // LastAccessed records the date only, with no time of day, and it is likewise
                    // skipped when the column is absent.
                    row["LastAccessed"] = DateTime.Today;
                }
                catch { }
                // The new row joins the table only when the query returned no rows.
                if (ds.Tables[0].Rows.Count == 0)
                    ds.Tables[0].Rows.Add(row);
                da.Update(ds, "Versions");

                conn.Close();
                return true;
            }
            catch (Exception Exc)
            {
                // Errors are logged and reported as false rather than thrown.
                conn.Close();
                oLogUtil.PostMessage("Failed to update local database's Versions table with latest product knowledge version: " + Exc.Message, "AutoloaderLib.UpdateLocalDatabaseNewPKVersion");
                return false;
            }
        }
    }
}
