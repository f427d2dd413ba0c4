/*
 * Joins numbered chunk files into one file (optionally base64-decoding and unzipping it), reads
 * configurator records from the local database and from the server, checks whether a versioned
 * folder and its per-brand database files exist, and applies binary patches or plain copies across
 * a patch folder tree. Many of the server-facing methods first build the data access module
 * through InitDataAccessModule while m_oDataAccessModule is still null, then forward their
 * arguments with UpdateServer and a session ID, and several of them log exceptions instead of
 * rethrowing. The local-database methods open connections from DBFactory with m_eDataProviderType
 * and Connection_String. SetupManifestFiles ties several of these steps together: it reuses a
 * local manifest under a day old or fetches the server one, loads cache options, may clear old
 * cache locks, compares manifests, reports server-side records and writes the new local manifest.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Net;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.AutoloaderLib;
using System.IO;
using System.Threading;
using ZALDETIA.AutoloaderLib.Shared;


namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        //accept a series of file chunks and write to local directory
        //return fullpath of file
        private String GetAllChunk(String fullpath, String destination, bool base64)
        {
            StringBuilder sb = new StringBuilder();

            String sLocalfile = fullpath;
            // fullpath is the first chunk, whose last extension is its number; stripping it gives
            // the base name every later chunk shares. For example, C:\dl\data.zip.txt.1 gives
            // C:\dl\data.zip.txt.
            String sChunkfile = fullpath.Substring(0, fullpath.LastIndexOf("."));
            String sOriginalfilename;

            // Base64 chunks carry one more extension on top of the real file name, so a second one
            // is stripped. With the example above, the result is C:\dl\data.zip; without base64 it
            // stays C:\dl\data.zip.txt.
            if (base64)
            {
                sOriginalfilename = sChunkfile.Substring(0, sChunkfile.LastIndexOf("."));
            }
            else
            {
                sOriginalfilename = sChunkfile;
            }
            // The index of the last backslash is taken from the chunk base name, which starts with
            // the same text as sOriginalfilename, so the substring keeps that backslash and the
            // file name. With destination D:\out, the base64 example gives D:\out\data.zip.
            sOriginalfilename = destination + sOriginalfilename.Substring(sChunkfile.LastIndexOf("\\"));

            FileInfo localFile = new FileInfo(sLocalfile);
            FileInfo preFile = new FileInfo(sOriginalfilename);
            // The destination folder is created when missing so that the Create call below can
            // open the joined file.
            DirectoryInfo preDir = new DirectoryInfo(preFile.DirectoryName);

            if (!preDir.Exists)
                preDir.Create();

            // Create truncates any existing file of that name, and every chunk is appended to this
            // single stream in order.
            using (FileStream preStream = preFile.Create())
            {
                // Starts at 1 because fullpath is taken to be chunk 1; the pre-increment at the
                // bottom of the loop makes the next names tried .2, then .3, and so on.
                int iNameLen = 1;
                byte[] byBin = null;

                // In base64 mode the builder holds the text of only one chunk at a time and is
                // emptied after each decode.
                if (base64)
                    sb = new StringBuilder();

                // Chunks are consumed in numeric order until the first number that has no file;
                // chunks after a gap in the numbering are not joined.
                while (localFile.Exists)
                {
                    if (base64)
                    {
                        // Each chunk's text is decoded on its own, so every chunk has to be valid
                        // base64 by itself rather than one piece of a longer string.
                        sb.Append(File.ReadAllText(sLocalfile));
                        if (sb.Length > 0)
                        {
                            byBin = Convert.FromBase64String(sb.ToString());
                            sb.Length = 0;
                        }
                        preStream.Write(byBin, 0, byBin.Length);
                    }
                    else
                    {
                        // A full chunk is 32MB.
                        // If the chunk is larger than this, read it into a buffer and write out in chunks
                        // otherwise just write it to the file
                        // The reason for this to avoid memory issues.
                        if (localFile.Length <= 33554432L)
                        {
                            // 33554432 is 32 × 1024 × 1024 bytes, so ReadAllBytes never loads more
                            // than 32 MiB for one chunk.
                            byBin = File.ReadAllBytes(sLocalfile);
                            preStream.Write(byBin, 0, byBin.Length);
                        }
                        else
                        {
                            // Larger chunks are copied through a 32 MiB buffer; the last Read
                            // usually returns fewer bytes, which is why only bytesRead bytes are
                            // written each pass.
                            using (FileStream localFileStream = new FileStream(localFile.FullName, FileMode.Open))
                            {
                                byte[] buffer = new byte[33554432];
                                int bytesRead = 0;

                                while ((bytesRead = localFileStream.Read(buffer, 0, buffer.Length)) > 0)
                                    preStream.Write(buffer, 0, bytesRead);
                            }
                        }
                    }

                    // Builds the next chunk name from the shared base, e.g. C:\dl\data.zip.txt.2
                    // after chunk 1.
                    sLocalfile = sChunkfile + "." + (++iNameLen).ToString();
                    localFile = new FileInfo(sLocalfile);
                }
            }
            // The caller gets the joined file's path under destination, not the chunk path it
            // passed in.
            return sOriginalfilename;
        }

        //Unzip and rebase64 if contents is base64 encoded
        private void UnZipUnBase64Chunk(String source, String destination, IAutoloaderThread oAlStatus)
        {
            string fullpath = source;
            // Joins the base64 chunks at source into a zip under destination, makes everything
            // under destination writable, extracts the zip there and finally deletes the zip,
            // logging at the start and on success.
            PostMessageToLogFile(" Start UnZipping " + source, "AutoloaderLib.UnZipUnBase64Chunk", false);
            //get original file        
            fullpath = GetAllChunk(fullpath, destination, true); 

            //make all files loaded to local writable
            RecurseDirectoryMakingAllFilesWritable(destination);

            //UnZip
            UnzipFiles(fullpath, destination);

            //delete .zip                      
            FileInfo info = new FileInfo(fullpath);
            // Only the joined zip is removed; the extracted files and the original chunk files
            // stay where they are.
            if (info.Exists)
                info.Delete();
            info = null;

            PostMessageToLogFile(" UnZipping " + source + " --> Success ", "AutoloaderLib.UnZipUnBase64Chunk", false);

        }

        // This function will populate the alLocalConfigurators Arraylist with info from the local databases.
        // Function returns a boolean value of whether the list could be populated.
        private bool GetLocalConfigurators(ArrayList alLocalConfigurators, int LocalCenterpointVersion)
        {
            // btest turns true only after the query has run, so an empty table still counts as
            // success while a connection or query failure returns false.
            bool btest = false;
            DbCommand oCommand = null;
            DbDataReader oReader = null;
            DbConnection oConnection = null;
            // The two secondary columns are selected only for a local version above 113; at 113 or
            // lower the query stops at PKVersion and both secondary fields are set to empty
            // strings below.
            bool useSecondaryClassFields = (LocalCenterpointVersion > 113);

            try
            {

                oConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String);
                oConnection.Open();

                String SQL = "SELECT Configurators.ConfiguratorID, Configurators.ConfiguratorName, Versions.VersionID, Versions.Version, Versions.WorkingPath, Versions.PKVersion";

                if (useSecondaryClassFields)
                    SQL += ", Configurators.SecondaryConfiguratorName, Configurators.SecondaryClassName";

                // Only the version each configurator currently points at (CurrentVersion =
                // VersionID) is joined in, giving at most one row per configurator for each
                // matching version row.
                SQL += " FROM Configurators INNER JOIN Versions ON Configurators.CurrentVersion = Versions.VersionID";
                using (oCommand = DBFactory.GetCommand(m_eDataProviderType, SQL, oConnection))
                {
                    oCommand.CommandType = CommandType.Text;
                    oReader = oCommand.ExecuteReader();
                    btest = true;
                    while (oReader.Read())
                    {
                        ConfiguratorStruct structConfigurator;
                        structConfigurator = new ConfiguratorStruct();
                        // The nested null checks add a row only when all six leading columns are
                        // non-null; a row with a null in any of columns 0 to 5 is skipped without
                        // logging.
                        if (!oReader.IsDBNull(0))
                        {
                            structConfigurator.ConfiguratorID = oReader.GetGuid(0);
                            if (!oReader.IsDBNull(1))
                            {
                                structConfigurator.ConfiguratorName = oReader.GetString(1);
                                if (!oReader.IsDBNull(2))
                                {
                                    structConfigurator.ConfiguratorVersionID = oReader.GetGuid(2);
                                    if (!oReader.IsDBNull(3))
                                    {
                                        structConfigurator.ConfiguratorVersion = oReader.GetInt32(3);
                                        if (!oReader.IsDBNull(4))
                                        {
                                            structConfigurator.WorkingPath = oReader.GetString(4);
                                            if (!oReader.IsDBNull(5))
                                            {
                                                structConfigurator.PKVersion = oReader.GetInt32(5);

                                                // The secondary columns may be null; they then
                                                // become empty strings, just as when the columns
                                                // were not selected at all.
                                                if (useSecondaryClassFields && !oReader.IsDBNull(6))
                                                    structConfigurator.SecondaryConfiguratorName = oReader.GetString(6);
                                                else
                                                    structConfigurator.SecondaryConfiguratorName = String.Empty;

                                                if (useSecondaryClassFields && !oReader.IsDBNull(7))
                                                    structConfigurator.SecondaryClassName = oReader.GetString(7);
                                                else
                                                    structConfigurator.SecondaryClassName = String.Empty;

                                                alLocalConfigurators.Add(structConfigurator);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch ( Exception e)
            {
                // Rows read before the exception remain in alLocalConfigurators even though false
                // is returned, so callers should not rely on the list after a failure.
                btest = false;
                oLogUtil.PostMessage("Failed to get local Configurators list: " + e.Message, "AutoloaderLib.GetLocalConfigurators", false);
            }
            finally
            {
                oConnection.Close();
            }

            return btest;
        }

        /// <summary>
        /// Fills the list from a flat string array supplied by the data access module, eight
        /// strings per configurator in a fixed order: ID, name, version ID, version, working path,
        /// version number, secondary name and secondary class.
        /// </summary>
        private bool GetServerConfigurators(ArrayList alServerConfigurators, Guid UserID)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            // An invalid session returns false at once, without calling the server and without
            // logging.
            if (!IsSessionIdValid())
                return false;

            string[] strParameters = null;

            if (m_oDataAccessModule.GetServerConfigurators(ref strParameters, UserID, UpdateServer, SessionID) == AutoloaderReturnCode.Success && strParameters != null)
            {
                // Integer division drops any leftover strings: 17 strings give two configurators
                // and the 17th is ignored.
                for (int i = 0; i < strParameters.Length / 8; i++)
                {
                    ConfiguratorStruct structConfigurator;
                    structConfigurator = new ConfiguratorStruct();

                    // Guid and Int32 parsing throw on malformed server strings, and nothing in
                    // this method catches that.
                    structConfigurator.ConfiguratorID = new Guid(strParameters[i * 8]);
                    structConfigurator.ConfiguratorName = strParameters[(i * 8) + 1];
                    structConfigurator.ConfiguratorVersionID = new Guid(strParameters[(i * 8) + 2]);
                    // Server values go into ConfiguratorNewVersion and PKNewVersion, whereas
                    // GetLocalConfigurators fills ConfiguratorVersion and PKVersion.
                    structConfigurator.ConfiguratorNewVersion = Int32.Parse(strParameters[(i * 8) + 3]);
                    structConfigurator.WorkingPath = strParameters[(i * 8) + 4];
                    structConfigurator.PKNewVersion = Int32.Parse(strParameters[(i * 8) + 5]);
                    structConfigurator.SecondaryConfiguratorName = strParameters[(i * 8) + 6];
                    structConfigurator.SecondaryClassName = strParameters[(i * 8) + 7];

                    alServerConfigurators.Add(structConfigurator);
                }

                return true;
            }

            // Reached when the call does not return Success or when it leaves the array null; in
            // both cases the list is left unchanged.
            oLogUtil.PostMessage("Failed to get latest centerpoint database version from server " + UpdateServer, "AutoloaderLib.GetServerConfigurators", true);
            return false;
        }

        private bool GetAutheticationTicket(ref String ticket)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            bool bReturnCode = true;
            // A Success code with a null or empty ticket is still treated as failure; ticket keeps
            // whatever the module wrote into it.
            if (m_oDataAccessModule.GetAuthenticationTicket(ref ticket, UpdateServer, SessionID) != AutoloaderReturnCode.Success || string.IsNullOrEmpty(ticket))
            {
                oLogUtil.PostMessage("Failed to get Authentication Ticket from server " + UpdateServer, "AutoloaderLib.GetAutheticationTicket", true);
                bReturnCode = false;
            }

            return bReturnCode;
        }


        private bool GetAutoloaderFiles()
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            bool bReturnCode = true;

            // AutoloaderFiles is replaced by a new list on every call, so earlier contents never
            // carry over.
            AutoloaderFiles = new List<string>();

            // The arAutoloaderFiles and arAutoloaderFileVersions fields are filled by reference; a
            // null in either one counts as failure.
            if ((m_oDataAccessModule.GetListOfAutoloaderFilesWithVersions(ref arAutoloaderFiles, ref arAutoloaderFileVersions, UpdateServer, SessionID) != AutoloaderReturnCode.Success) ||
                (arAutoloaderFiles == null) ||
                (arAutoloaderFileVersions == null))
            {
                oLogUtil.PostMessage("Failed to get the list of autoloader files and versions from server " + UpdateServer, "AutoloaderLib.GetAutoloaderFiles", true);
                bReturnCode = false;
            }

            // Names that did arrive are added even when the call reported failure; empty entries
            // are dropped and the rest are upper-cased, so lookups in AutoloaderFiles need
            // upper-case names.
            if (arAutoloaderFiles != null)
                for (int i = 0; i < arAutoloaderFiles.Length; i++)
                    if (!String.IsNullOrEmpty(arAutoloaderFiles[i]))
                        AutoloaderFiles.Add(arAutoloaderFiles[i].ToUpper());

            return bReturnCode;
        }

        /// <summary>
        /// Returns the MD5 of the file's contents as lower-case hex; the 16-byte hash always gives
        /// a 32-character string.
        /// </summary>
        public String GenerateHashValue(string FileName)
        {
            String HashValue;
            byte[] hash;

            // step 1, calculate MD5 hash from input
            using (Stream fileStream = File.OpenRead(FileName))
            {
                // The hash is computed from a stream over the file, so the whole file is never
                // held in memory at once; the stream closes when the using block ends.
                hash = m_oMD5.ComputeHash(fileStream);
            }

            // step 2, convert byte array to hex string
            StringBuilder sb = new StringBuilder(hash.Length);
            for (int i = 0; i < hash.Length; i++)
            {
                // "x2" pads every byte to two lower-case hex digits, so 10 becomes "0a" rather
                // than "a".
                sb.Append(hash[i].ToString("x2"));
            }

            HashValue = sb.ToString();

            return HashValue;
        }

        /// <summary>
        /// Returns the culture names listed in the local Localizations table; on any error it logs
        /// and returns the names read so far, which may be none, and never null.
        /// </summary>
        private List<string> GetInstalledLocalizations()
        {
            List<string> listOfInstalledLocalizations = new List<string>();
            try
            {

                using (DbConnection descriptionConnection = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
                {
                    using (DbCommand descriptionCommand = DBFactory.GetCommand(m_eDataProviderType))
                    {
                        descriptionConnection.Open();

                        String SQL = "SELECT CultureName from Localizations";
                        descriptionCommand.Connection = descriptionConnection;
                        descriptionCommand.CommandText = SQL;
                        descriptionCommand.CommandType = CommandType.Text;
                        using (DbDataReader reader = descriptionCommand.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // GetString on a null CultureName throws, which ends the loop and
                                // reaches the catch below.
                                listOfInstalledLocalizations.Add( reader.GetString(0));
                            }  
                        }

                    }
                }
            }

            catch (Exception e)
            {
                oLogUtil.PostMessage("Failed to get installed localizations list: " + e.Message, "AutoloaderLib.GetInstalledLocalizations", false);
            }

            return listOfInstalledLocalizations;
        }

        /// <summary>
        /// Counts the chunk files that sit beside filePath and sums their sizes, leaving both
        /// values at zero when none are found.
        /// </summary>
        private void GetFileChunkInfo(string filePath, out int chunks, out int totalFileSize)
        {
            chunks = 0;
            totalFileSize = 0;
            
            string fileBaseName = Path.GetFileName(filePath);
            FileInfo fileToTransferInfo = new FileInfo(filePath);
            
            foreach (string fileName in Directory.GetFiles(fileToTransferInfo.Directory.ToString()))
            {
                FileInfo file = new FileInfo(fileName);

                // A name and extension match only for a numbered chunk: with filePath
                // C:\dl\data.db3, the files data.db3.1 and data.db3.2 match, while data.db3 itself
                // has the stem "data" and is not counted.
                string checkVersion1_0 = Path.GetFileNameWithoutExtension(file.Name);

                decimal n;

                // base filename check is for the "original" database file where chunk count and size shouldnt 
                // include the original files
                if (fileBaseName.ToLower() == checkVersion1_0.ToLower() && decimal.TryParse(file.Extension, out n))
                {
                    // this is a chunk count
                    chunks++;
                    // The extension tested includes its leading dot, e.g. ".1", and must parse as
                    // a decimal under the current culture, with names compared ignoring case.
                    totalFileSize += Convert.ToInt32(file.Length);

                }
            }
        }

        /// <summary>
        /// Builds a new DataAccessManager, hands it any stored session cookie, initializes it with
        /// the web server list and the cache, security and transport settings, then calls
        /// InitializeVersioning. Callers in this file call it only while m_oDataAccessModule is
        /// null.
        /// </summary>
        private void InitDataAccessModule()
        {
            m_oDataAccessModule = new DataAccessManager();

            // The cookie is assigned before Init, so the module already has it when Init runs.
            if (m_oSessionCookie != null)
                m_oDataAccessModule.SessionCookie = m_oSessionCookie;

            m_oDataAccessModule.Init(
                GetWebServers(), SecureService, m_bDataCacheEnabled, m_sDataCacheDirectory, GlobalDataCacheServerInfo, 
                m_bInternalUser, m_bWCFHttpsViaProxy, m_iWCFMaxMessageSize, m_iWCFTimeOutMinutes);

            InitializeVersioning();
        }

        private List<string> GetWebServers()
        {
            // The list always has exactly one entry, RemoteServer1.
            return new List<string>() { RemoteServer1 };
        }

        /// <summary>
        /// Checks RootDirectory\workingPath\pk&lt;pkVersion&gt; for the database file with either
        /// an .mdb or a .db3 extension; the brands are checked only when that core file exists.
        /// </summary>
        public bool IsPKExist(string workingPath, int pkVersion, BrandVersionList PKBrandVersions, out BrandVersionList MissingBrands, List<int> BrandsToCheck)
        {
            MissingBrands = null;

            // With workingPath "Cfg" and pkVersion 5 the folder is RootDirectory\Cfg\pk5.
            String PKPath = RootDirectory + "\\" + workingPath + "\\" + "pk" + pkVersion.ToString();

            bool pkExists = (File.Exists(PKPath + "\\ParadigmPlus.mdb") || File.Exists(PKPath + "\\ParadigmPlus.db3"));

            if (pkExists)
            {
                // A null BrandsToCheck passes false as the filter flag, so the brand list is then
                // taken without a brand filter.
                foreach (BrandVersion brand in GetAccessibleBrandVersions(PKBrandVersions, BrandsToCheck != null, BrandsToCheck))
                {
                    // Brand 0 is skipped here because the core file was already checked in the
                    // folder itself; every other brand needs the file in a subfolder named after
                    // it.
                    if ((brand.BrandID != 0) &&
                        !File.Exists(PKPath + "\\" + brand.BrandName + "\\ParadigmPlus.mdb") &&
                        !File.Exists(PKPath + "\\" + brand.BrandName + "\\ParadigmPlus.db3"))
                    {
                        // All missing brands are collected rather than stopping at the first one;
                        // MissingBrands stays null when the core file is missing or when every
                        // brand is present.
                        pkExists = false;
                        if (MissingBrands == null)
                            MissingBrands = new BrandVersionList();

                        MissingBrands.Add(brand);
                    }
                }
            }

            return pkExists;
        }

        public bool IsPKExistForBrand(string workingPath, BrandVersion PKBrandVersion, int iPKVersionToCheck)
        {
            bool bExists = false;
            String sPKPath = RootDirectory + "\\" + workingPath + "\\" + "pk" + iPKVersionToCheck.ToString();

            // An empty brand name means the brand's file lives in the version folder itself rather
            // than in a subfolder.
            if (PKBrandVersion.BrandName != String.Empty)
            {
                sPKPath += "\\" + PKBrandVersion.BrandName;
            }

            if ((File.Exists(sPKPath + "\\ParadigmPlus.mdb") || File.Exists(sPKPath + "\\ParadigmPlus.db3")))
                bExists = true;

            return bExists;
        }

        /// <summary>
        /// this function checks to see if the currently installed PK
        /// </summary>
        /// <param name="versionID"></param>
        /// <param name="workingPath"></param>
        /// <param name="pkVersion"></param>
        ///  <param name="MissingBrands"></param>
        /// <returns></returns>
        public bool IsPKExist(Guid versionID, string workingPath, int pkVersion, BrandVersionList PKBrandVersions, out BrandVersionList MissingBrands, List<int> BrandsToCheck)
        {
            // Unlike the other overload, this one also checks the local Versions table and brings
            // the table and the disk back into agreement when exactly one of them records the
            // version.
            MissingBrands = null;

            String PKPath = RootDirectory + "\\" + workingPath + "\\" + "pk" + pkVersion.ToString();

            bool pkDirExists = Directory.Exists(PKPath);

            //version ID should exists in Versions
            String strVersionsSql = "SELECT PKVersion, VersionID FROM Versions WHERE VersionID = '" + versionID.ToString() + "'";
            bool pkVersionExists = false;

            using (DbConnection conn = DBFactory.GetConnection(m_eDataProviderType, Connection_String))
            {
                conn.Open();
                using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eDataProviderType, strVersionsSql, conn))
                {
                    // The command builder, attached to the adapter, lets da.Update generate the
                    // DELETE statement for the row removed below; it is disposed at the end of the
                    // block.
                    using (DBFactory.GetCommandBuilder(m_eDataProviderType, da))
                    {

                        DataSet dsVersions = new DataSet();
                        da.Fill(dsVersions);

                        // The version counts as recorded only when exactly one row matches and its
                        // PKVersion is non-null and equal to pkVersion.
                        if ((dsVersions.Tables[0].Rows.Count == 1) &&
                            (dsVersions.Tables[0].Rows[0][0] != System.DBNull.Value) &&
                            (Convert.ToInt32(dsVersions.Tables[0].Rows[0][0]) == pkVersion))
                            pkVersionExists = true;

                        // If the table records the version but its folder is gone, the row is
                        // deleted from Versions, so that version is no longer listed as installed.
                        if (!pkDirExists && pkVersionExists)
                        {
                            dsVersions.Tables[0].Rows[0].Delete();
                            da.Update(dsVersions);
                        }
                    }
                }
            }

            bool pkExists = false;

            if (pkDirExists && pkVersionExists)
            {
                pkExists = true;

                // Each brand is checked, brand 0 included; an empty brand name maps to the version
                // folder itself through brandNameTerm.
                foreach (BrandVersion brand in GetAccessibleBrandVersions(PKBrandVersions, BrandsToCheck != null, BrandsToCheck))
                {
                    string brandNameTerm = String.IsNullOrEmpty(brand.BrandName) ? string.Empty : "\\" + brand.BrandName;
                    if (!File.Exists(PKPath + brandNameTerm + "\\ParadigmPlus.mdb") && !(File.Exists(PKPath + brandNameTerm + "\\ParadigmPlus.db3")))
                    {
                        // pkExists is cleared together with the creation of MissingBrands on the
                        // first missing brand, so a null MissingBrands means every brand was
                        // found.
                        if (MissingBrands == null)
                        {
                            pkExists = false;
                            MissingBrands = new BrandVersionList();
                        }

                        MissingBrands.Add(brand);
                    }
                }
            }
            //code removes a PK folder that is not recorded in the Versions table
            else if (pkDirExists && !pkVersionExists)
            {
                // The folder and all its contents are deleted recursively.
                try
                {
                    DirectoryInfo pkFolderInfo = new DirectoryInfo(PKPath);
                    pkFolderInfo.Delete(true);
                }
                catch
                {
                    //do nothing - there is a folder that cannot be deleted and autoloader should still attempt to complete
                }

            }

            // False when the folder is missing, when the version is not recorded, or when any
            // brand's database file is missing.
            return pkExists;
        }
   

        public bool UserCanInstallBaseCamp()
        {
            // All four conditions must hold; evaluation stops at the first one that fails, so
            // later checks are not run. User_ID must parse as a Guid, or the Guid constructor
            // throws.
            bool bUserCanInstallBaseCamp = false;

            //if the link is disabled, or the basecamp is installed yet, or the user doesnt have admin rights, cannot install BaseCamp
            if ((!DisableBaseCampLink) &&
                (!IsBaseCampInstalled()) && 
                (!IsUserInternal(new Guid(User_ID))) && 
                (IsAnAdministrator()))
            {
                bUserCanInstallBaseCamp = true;
            }

            return bUserCanInstallBaseCamp;
        }

        public CacheTypes GetCacheType()
        {
            // A null or empty cache directory means no cache.
            if (String.IsNullOrEmpty(DataCacheDirectory))
            {
                return CacheTypes.None;
            }
            // This is a case-sensitive substring test: with RootDirectory C:\App, a cache at
            // C:\App\Cache counts as Local, while c:\app\Cache counts as Network.
            if (DataCacheDirectory.Contains(RootDirectory))
            {
                return CacheTypes.Local;
            }
            return CacheTypes.Network;
        }

		 public void GetThrottleInfo(string sSessionID, ref bool bClientException, ref bool bUsingThrottling, ref bool bMaxThrottleExceeded, ref string sEmail )
        {

            int iThrottleCount = 0;
            string sThrottlingTableProfile="";
             
            // The three flags are reset first, so any early exit or exception leaves them false
            // unless they were set before it.
            bClientException = false;
            bUsingThrottling = false;
            bMaxThrottleExceeded = false;

            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            
            try
            {
               
                // Reads the limit, the notification address, the server's profile name and whether
                // throttling is on; sEmail is passed through to the caller by reference.
                m_oDataAccessModule.GetAutoloaderThrottleSettings(UpdateServer, sSessionID, ref iThrottleCount,
                    ref sEmail, ref sThrottlingTableProfile, ref bUsingThrottling);

                // Throttling applies only when it is on and the server's profile equals
                // m_sAutoloaderThrottlingProfile, compared after converting both to lower case.
                if (bUsingThrottling && sThrottlingTableProfile.ToLower() == m_sAutoloaderThrottlingProfile.ToLower())
                {
                    // A client exception turns off the limit check for this user's clients.
                    bClientException = m_oDataAccessModule.GetAutoloaderThrottleClientExceptions(UpdateServer, SessionID, GetUserClientsList());

                    if ( !bClientException)
                    {
                        // The test is >=, so with a limit of 10 the maximum counts as exceeded
                        // once the server already holds 10 records; the email is sent before the
                        // method returns.
                        if (m_oDataAccessModule.GetAutoloaderThrottleRecordCount(UpdateServer, SessionID) >= iThrottleCount)
                        {
                            bMaxThrottleExceeded = true;

                            SendMailForThrottling(sEmail, "Updates were available but Throttling is enabled for this environment and max throttling count has been exceeded.");
                        }
                    }
                   
                }
            }
            catch (Exception exc)
            {
                PostMessageToLogFile(exc.Message, "AutoloaderLib.SendDownloadInformation", true);
            }

        }

        public void InsertOrUpdateAutoloaderThrottleRecord(string sUpdateServer, string sSessionID, string sMachineID, int Progress)
        {

            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            
            try
            {
                // The progress value is forwarded unchanged; errors are logged and not rethrown,
                // so callers cannot tell whether the record was written.
                m_oDataAccessModule.InsertOrUpdateAutoloaderThrottleRecord(sUpdateServer, sSessionID, sMachineID, Progress);
            }
            catch (Exception exc)
            {
                PostMessageToLogFile(exc.Message, "AutoloaderLib.InsertOrUpdateAutoloaderThrottleRecord", true);
            }

        }

        //send a batch of messages is much more performant then send single transaction.
        public void InsertAutoloaderServerSideRecords(AutoloaderServerSideUpdateRecordList records)
        {
            // The whole list goes to the server in one call as its serialization, using the list's
            // own SessionID rather than a separate argument.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            try
            {
                m_oDataAccessModule.InsertAutoloaderServerSideRecords(UpdateServer, records.SessionID, records.GetSerialization());
            }
            catch (Exception exc)
            {
                PostMessageToLogFile(exc.Message, "AutoloaderLib.InsertAutoloaderServerSideRecords", true);
            }

        }
        public void InsertAutoloaderSession(string UpdateServer, string SessionID, Guid UserID, Guid MachineID, DateTime StartTime)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            try
            {
                // The UpdateServer and SessionID parameters hide the properties of the same names,
                // so the values passed in are the ones sent.
                m_oDataAccessModule.InsertAutoloaderSession(UpdateServer, SessionID, UserID, MachineID, StartTime);
            }
            catch (Exception exc)
            {
                PostMessageToLogFile(exc.Message, "AutoloaderLib.InsertAutoloaderSession", true);
            }

        }

        public void UpdateAutoloaderSession(string UpdateServer, string SessionID, AutoloaderProgressStatusTypes Status, DateTime EndTime)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            try
            {
                // The status is sent as its integer value.
                m_oDataAccessModule.UpdateAutoloaderSession(UpdateServer, SessionID, Convert.ToInt32(Status), EndTime);
            }
            catch (Exception exc)
            {
                PostMessageToLogFile(exc.Message, "AutoloaderLib.UpdateAutoloaderSession", true);
            }

        }

        /// <summary>
        /// Returns the first IPv4 address of the local host's DNS entry, falling back to the first
        /// IPv6 address and then to an empty string; DNS lookup exceptions are not caught here.
        /// </summary>
        public string GetInternalIPAddress()
        {
            string sInternalIP = string.Empty;

            IPHostEntry host;
           host = Dns.GetHostEntry(Dns.GetHostName());

            foreach (System.Net.IPAddress ip in host.AddressList)
            {
                if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork)
                {
                    sInternalIP = ip.ToString();
                    break;
                }
            }
            if (String.IsNullOrEmpty(sInternalIP))
            {
                foreach (System.Net.IPAddress ip in host.AddressList)
                {
                    if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6)
                    {
                        sInternalIP = ip.ToString();
                        break;
                    }
                }
            }

            return sInternalIP;
           
        }

        /// <summary>
        ///  //Get List of allowable PK for post Patch PK 
        /// </summary>
        /// <param name="sSessionID"></param>
        public void GetListOfAllowablePK(string sUpdateServer, string sSessionID, out List<int> lAllowable)
        {
            // Starts as an empty list, so callers get a non-null list even when the module call
            // throws before assigning it.
            lAllowable = new List<int>();

            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }

            //Get List of allowable PK for post Patch PK 
            try
            {
                m_oDataAccessModule.GetListOfAllowablePK(sUpdateServer, sSessionID, out lAllowable);
            }
            catch (Exception exc)
            {
                PostMessageToLogFile(exc.Message, "AutoloaderLib.GetListOfAllowablePK", true);
            }
            
        }
        /// <summary>
        /// Apply Binary patch
        /// </summary>
        /// <param name="PatchFolderName"></param>
        /// <param name="ThisVersionNumber"></param>
        /// <param name="PreviousVersionNumber"></param>
        /// <param name="BrandID"></param>
        /// <param name="BrandVersions"></param>
        /// <param name="PerformanceData"></param>
        /// <param name="isNewPatchFormat"></param>
        /// <param name="FailureReason"></param>
        /// <returns></returns>
        public bool ApplyPKBinaryPatchFiles(string PatchFolderName, int ThisVersionNumber, int PreviousVersionNumber, int BrandID,

            IEnumerable<BrandVersion> BrandVersions, AutoloaderBinaryPatchPerformanceData PerformanceData, bool isNewPatchFormat, ref string FailureReason)
        {
            // Works through one folder level: subfolders first by recursion, then the files.
            // bResult carries the combined result of everything processed so far in this call.
            bool bResult = true;
            int iNativeErrorNumber = 0;

            // A missing folder fails at once with a reason and leaves PerformanceData untouched.
            if (!Directory.Exists(PatchFolderName))
            {
                FailureReason = "The patch folder name, " + PatchFolderName + ", does not exist.";
                return false;
            }

            DirectoryInfo dInfo = new DirectoryInfo(PatchFolderName);

            foreach (DirectoryInfo directory in dInfo.GetDirectories())
            {
                bool bApplyPatch = true;
                //When patching the core PK, brand folders are skipped so that brand values are not overwritten
                //with the core values.
                if (BrandID == 0)
                {
                    foreach (BrandVersion brand in BrandVersions)
                    {
                        if (brand.BrandID != 0 && directory.Name == brand.BrandName)
                        {
                            bApplyPatch = false;
                            break;
                        }
                    }
                }

                if (bApplyPatch)
                {
                    // The recursive call shares FailureReason, so the reason left at the end comes
                    // from the last failure recorded anywhere in the tree.
                    bResult &= ApplyPKBinaryPatchFiles(directory.FullName, ThisVersionNumber, PreviousVersionNumber,
                                BrandID, BrandVersions, PerformanceData, isNewPatchFormat, ref FailureReason);
                }
            }

            foreach (FileInfo fileInfo in dInfo.GetFiles())
            {
                // Once any earlier subfolder or file has failed, bApplyPatch is false for the
                // remaining files, so they are skipped without counting.
                bool bApplyPatch = bResult;
                bool bPatchApplied = false;
                // Only a .patch extension, in any case, is sent to the patcher; every other file
                // is copied.
                bool bPatch = (fileInfo.Extension.ToLower() == ".patch");
                string desFile, prevFileOfPatch, prevVersionNumber, patchVersionNumber, prevPath, newPath, newVersionNumber, patchFileName, localDirectory;

                // Every ".patch" in the full path is removed, including from folder names, so the
                // target sits in the matching folder without that suffix.
                if (bPatch)
                    desFile = fileInfo.FullName.Replace(".patch", "");
                else
                {
                    localDirectory = fileInfo.DirectoryName.Replace(".patch", "");
                    desFile = localDirectory + "\\" + fileInfo.Name;
                }

                if (bApplyPatch)
                {
                    if(bPatch)
                    {
                        prevVersionNumber = "." + PreviousVersionNumber.ToString() + ".";
                        patchVersionNumber = "." + ThisVersionNumber.ToString() + ".";
                        // With ThisVersionNumber 6, PreviousVersionNumber 5 and a file
                        // R\W\pk6.patch\a.6.dll.patch, these steps give R\W\pk6\a.5.dll and then
                        // R\W\pk5\a.5.dll as the previous file, while desFile is R\W\pk6\a.6.dll.
                        prevFileOfPatch = fileInfo.FullName.Replace(patchVersionNumber, prevVersionNumber); //Get previous version
                        prevFileOfPatch = prevFileOfPatch.Replace(".patch", ""); // Rip of the .patch

                        prevPath = "pk" + PreviousVersionNumber.ToString();
                        newPath = "pk" + ThisVersionNumber.ToString();
                        prevFileOfPatch = prevFileOfPatch.Replace(newPath, prevPath);

                        newVersionNumber = newPath.Replace(".patch", "");

                        localDirectory = fileInfo.DirectoryName.Replace(".patch", "");
 
                        // The target folder is created before patching so the patcher can write
                        // desFile.
                        if (!Directory.Exists(localDirectory))
                        {
                            Directory.CreateDirectory(localDirectory);
                        }

                        patchFileName = fileInfo.FullName.Replace(newPath, newVersionNumber);

                        // When the previous file is missing, no patch is attempted; bPatchApplied
                        // stays false, so the file counts as a failure without a new
                        // FailureReason.
                        if (File.Exists(prevFileOfPatch))
                        {
                            try
                            {
                                // The arguments go in the order previous file, new file, patch
                                // file; ApplyBinaryPatch reorders them as each patcher needs.
                                bPatchApplied = ApplyBinaryPatch(prevFileOfPatch, desFile, patchFileName, isNewPatchFormat, out iNativeErrorNumber, out string errorMessage);

                                if (!bPatchApplied)
                                {
                                    // The reason is chosen in order: the patcher's own message;
                                    // then, when no native error number was set but a reason
                                    // already exists, a message naming the previous file;
                                    // otherwise the error number is put in front of the existing
                                    // reason.
                                    if (!string.IsNullOrEmpty(errorMessage))
                                        FailureReason = errorMessage;
                                    else if (iNativeErrorNumber == 0 && !string.IsNullOrEmpty(FailureReason))
                                        FailureReason = "File " + prevFileOfPatch + " does not exist.";
                                    else
                                        FailureReason = "Error Number: " + iNativeErrorNumber.ToString() + ". " + FailureReason;
                                }

                            }
                            catch (Exception ex)
                            {
                                // An exception counts as a failed patch and its full text becomes
                                // the reason, so processing of the other files continues.
                                bPatchApplied = false;

                                FailureReason = "Exception happened within ApplyPatch: " + ex.ToString();
                            }
                        }
                    }
                    else //Copy ordinary file
                    {
                        // Ordinary files are copied into the same relative folder with ".patch"
                        // removed from the path, overwriting any file already there.
                        string strFinalDirectory = fileInfo.DirectoryName.Replace(".patch", "");
                        string strFinalName = strFinalDirectory + "\\" + fileInfo.Name;
                        // A file named BinaryPatch.BinaryPatchFileName, in any case, is never
                        // copied and counts as a successful copy.
                        bool bIsPatchFile = Path.GetFileName(fileInfo.FullName).Equals(BinaryPatch.BinaryPatchFileName, StringComparison.InvariantCultureIgnoreCase);
  
                        if (!bIsPatchFile)
                        {
                            if (!Directory.Exists(strFinalDirectory))
                            {
                                Directory.CreateDirectory(strFinalDirectory);
                            }

                            fileInfo.CopyTo(strFinalName, true);

                            // Success is judged only by whether the destination file exists after
                            // the copy.
                            bPatchApplied = File.Exists(strFinalName);

                            if (!bPatchApplied)
                            {
                                FailureReason = "Non-patch file " + strFinalName + " does not exist.";
                            }
                        }
                        else
                        {
                            bPatchApplied = true;
                        }
                    }    
                }//if (bApplyPatch)

                // last statement will be true if ApplyPatch is not attempted (that's why it's not part of assertion
                // as we don't want to store success result for non applied patch

                // keep track of success and failure count for info for Support
                // will be reported at the end of results (after callback)
                // update binary patch file performance info
                bool dbUpdated = (desFile.ToLower().EndsWith("paradigmplus.db3") || desFile.ToLower().EndsWith("paradigmplus.mdb"));
                // Database targets are marked NotAttempted first; the value changes below only
                // when the file was actually processed.
                if (dbUpdated) 
                {
                    PerformanceData.BinaryPatchDBResult = AutoloaderBaseCampBinaryPatchResult.NotAttempted;
                }
                
                if (bApplyPatch) 
                {
                    // report the values only if patch was actually attempted.
                    // needed to restore success (from behind all wires) if CAB apply failed
                if (dbUpdated) 
                    {
                        PerformanceData.BinaryPatchDBResult = bResult 
                            ? AutoloaderBaseCampBinaryPatchResult.Successful 
                            : AutoloaderBaseCampBinaryPatchResult.Unsuccessful;
                    }
                    // Patches and copies are counted separately, and only for files that were
                    // attempted.
                    if (bPatch)
                    {
                        if (bPatchApplied)
                            PerformanceData.DLLPatchSuccessCount++;
                        else PerformanceData.DLLPatchFailureCount++;
                    }
                    else {
                        if (bPatchApplied)
                            PerformanceData.DLLCopySuccessCount++;
                        else PerformanceData.DLLCopyFailureCount++;
                    }

                    bResult &= bPatchApplied;
                }
            }//foreach
            
            return bResult;
        }

        /// <summary>
        /// Applies one patch using either format and reports failure through the return value, an
        /// error number and a message.
        /// </summary>
        private bool ApplyBinaryPatch(string sPreviousVersionFile, string sNewName, string sPatchFileName,
            bool isNewPatchFormat, out int ErrorNumber, out string errorMessage)
        {
            ErrorNumber = 0;
            errorMessage = string.Empty;
            bool bResult;

            // The newer format returns its own message and leaves ErrorNumber at 0.
            if (isNewPatchFormat)
            {
                BinaryPatchResult r = BinaryPatch.ApplyPatch(sPreviousVersionFile, sNewName, sPatchFileName);
                errorMessage = r.ErrorMessage;
                return r.Success;
            }

            // The older patcher takes the patch file before the new file, the opposite of the
            // newer call above; only this path supplies an error number.
            ZALDETIABinaryDiff.MSDelta oMSDelta = new ZALDETIABinaryDiff.MSDelta();
            bResult = oMSDelta.ApplyPatch(sPreviousVersionFile, sPatchFileName, sNewName);

            if (!bResult)
            {
                ErrorNumber = oMSDelta.ErrorNumber;
            }

            return bResult;
        }

        /// <summary>
        /// Decides whether a relative file name is on the exception list, either exactly or by
        /// pattern; null or empty names always give false.
        /// </summary>
        private bool IsSccmExceptionFile(string fileName)
        {
            bool toReturn = false;

            if (!String.IsNullOrEmpty(fileName))
            {
                // Leading and trailing backslashes are trimmed, so "\bin\a.dll\" is tested as
                // "bin\a.dll".
                fileName = fileName.Trim('\\');

                if (SccmExceptionFiles != null && SccmExceptionFiles.Count > 0)
                {
                    // The exact-name check uses the lower-cased name; the patterns below are tried
                    // only when it does not match, and the first pattern that matches, ignoring
                    // case, settles the result.
                    toReturn = SccmExceptionFiles.Contains(fileName.ToLower());
                }

                if (!toReturn && SccmExceptionFilePatterns != null && SccmExceptionFilePatterns.Count > 0)
                {
                    foreach (string pattern in SccmExceptionFilePatterns)
                    {
                        if (System.Text.RegularExpressions.Regex.IsMatch(fileName, pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase))
                        {
                            toReturn = true;
                            break;
                        }
                    }
                }
            }

            return toReturn;
        }
        #region Data caching section

        /// <summary>
        /// Forwards to the data access module; any exception is logged with its full text and
        /// turned into false.
        /// </summary>
        public bool CopyFileChunkFromCache(string cacheFile, string destinationFilePath, long fileSize)
        {
            if (m_oDataAccessModule == null)
                InitDataAccessModule();

            try
            {
                return m_oDataAccessModule.CopyFileChunkFromCache(cacheFile, destinationFilePath, fileSize);
            }
            catch (Exception ex)
            {
                PostMessageToLogFile(ex.ToString(), "AutoloaderLib.CopyFileChunkFromCache", true);
                return false;
            }
        }

        #endregion

        public AutoloaderReturnCode SaveAutoLoaderUpdateLogging(AutoLoaderUpdateLogList records)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            try
            {
                // The module's return code is passed through; an exception is logged and becomes
                // ServerError.
                return m_oDataAccessModule.SaveAutoLoaderUpdateLogging(UpdateServer, records.SessionID, records.GetSerialization());
            }
            catch (Exception exc)
            {
                PostMessageToLogFile(exc.ToString(), "AutoloaderLib.SaveAutoLoaderUpdateLogging", true);
                return AutoloaderReturnCode.ServerError;
            }
        }

	

        /// <summary>
        /// Extracts every entry of the zip under Destination, replacing existing files; a null or
        /// empty Destination means the current directory.
        /// </summary>
        public static void UnzipFiles(string ZipFile, String Destination)
        {
            // The root is made absolute and given a trailing separator, so that the prefix test
            // below cannot accept a sibling folder such as D:\outside for D:\out.
            string destinationRoot = Path.GetFullPath(String.IsNullOrEmpty(Destination) ? "." : Destination);
            if (!destinationRoot.EndsWith(Path.DirectorySeparatorChar.ToString()))
                destinationRoot += Path.DirectorySeparatorChar;

            using (Ionic.Zip.ZipFile zip = Ionic.Zip.ZipFile.Read(ZipFile))
            {
                zip.UseZip64WhenSaving = Ionic.Zip.Zip64Option.AsNecessary;
                foreach (Ionic.Zip.ZipEntry e in zip)
                {
                    // GetFullPath resolves ".." segments in the entry name, so the prefix test
                    // checks where the entry would really land.
                    string entryPath = Path.GetFullPath(System.IO.Path.Combine(destinationRoot, e.FileName));

                    // Only entries that resolve to a location under the destination folder are extracted
                    if (!entryPath.StartsWith(destinationRoot, StringComparison.OrdinalIgnoreCase))
                        continue;

                    // Existing files are deleted before extraction; folder entries are left in
                    // place.
                    if (!e.IsDirectory)
                    {
                        // Delete the file if it exists
                        if (File.Exists(entryPath))
                        {
                            File.Delete(entryPath);
                        }
                    }

                    // Entries are extracted relative to the Destination argument as given, with
                    // overwrite turned on.
                    e.Extract(Destination, Ionic.Zip.ExtractExistingFileAction.OverwriteSilently);
                }
            }
        }


        public bool SetupManifestFiles(bool ForceNewManifest, bool SkipAutoloaderUpdater, ref int ExitCode, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections)
        {
            // Passes null Parameters, so this overload never clears cache locks or shows the
            // status dialog.
            return SetupManifestFiles(ForceNewManifest, SkipAutoloaderUpdater, ref ExitCode, ref ErrorMessages, ref FailedSections, null);
        }

        public bool SetupManifestFiles(bool ForceNewManifest, bool SkipAutoloaderUpdater, ref int ExitCode, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, object Parameters)
        {
            bool bResult = false;
            bool Unavailable = false;
            string LocalManifestXml = "";
            string ServerManifestXml = "";
            string LocalManifestPath = RootDirectory + "\\AutoloaderManifest.xml";
            // UserID and MachineID must parse as Guids, or the constructor throws before any other
            // work is done.
            Guid localUserID = new Guid(UserID);
            Guid localMachineID = new Guid(MachineID);
            // Unless forced, a local manifest created within the last 24 hours is reused without
            // contacting the server. Because the file is deleted and created again when it is
            // written below, its creation time marks the last write.
            if (!ForceNewManifest && File.Exists(LocalManifestPath) && File.GetCreationTime(LocalManifestPath) >= DateTime.Now.AddDays(-1))
            {
                // Just assume for now that this means that the manifest looks good.
                bResult = true;
            }
            else if (GetServerManifest(ref ServerManifestXml, localUserID, ref Unavailable))
            {
                // Store Clients.DataCacheDirectory in the autoLoader object.
                if (!m_bForCacheManager)
                {
                    // Cache options are loaded only when not working for the cache manager, which
                    // fills DataCacheDirectory for the checks below.
                    LoadDataCacheOptions(localUserID, localMachineID, RunningFromService);

                    // A missing cache folder ends the run with exit code 7 only when running as a
                    // service; otherwise the run goes on without clearing locks.
                    if (String.IsNullOrEmpty(DataCacheDirectory) || !Directory.Exists(DataCacheDirectory))
                    {
                        if (this.RunningFromService)
                        {
                            ExitCode = 7;
                            return false;
                        }
                    }
                    else if (Parameters != null)
                    {
                        // This method clears old locks when it finds them.
                        // On server startup when the locks belong to stopped/failed instances of the updater, we want that method to block.
                        // We need to block the startup of the updater until the "clean-up" under this method is finished, so we know the obsolete locks don't exist,
                        // so we know for sure the updater only blocks on locks(that still exist) created by the updater instance that is executed now, not the ones
                        // that were abandoned.
                        // If you already tried to set "Cache\Local" directory, but hit "yes, use network instead" message, 
                        // the DataCacheDirectory will already be loaded with "Cache\Network" and this method won't be able to clear locks
                        // since it will open the wrong directory. In that case let autoloaderErrorForm handle this (when locks are released)
                        object[] aParameters = (object[])Parameters;
                        // Parameters is an object array: element 0 is the status dialog and
                        // element 2 a flag; when the flag is false, lock clearing runs on a thread
                        // pool thread while the dialog is shown modally, otherwise it runs on this
                        // thread.
                        AutoloaderStatus oStatusDialog = aParameters[0] as AutoloaderStatus;
                        if (!(bool)aParameters[2])
                        {
                            ThreadPool.QueueUserWorkItem(ClearOldCacheLocks, aParameters);
                            oStatusDialog.ShowDialog();
                        }
                        else
                            ClearOldCacheLocks(aParameters);
                    }
                }

                AutoloaderServerSideUpdateRecordList oSSErrors = new AutoloaderServerSideUpdateRecordList(SessionID);
                AutoloaderServerSideUpdateRecordList oWarnings = new AutoloaderServerSideUpdateRecordList(SessionID);
                // The comparison fills the error and warning lists and returns the new local
                // manifest text; its out value is discarded.
                LocalManifestXml = CompareAllManifests(ServerManifestXml, RootDirectory, SkipAutoloaderUpdater,
                    false, this, out _, ref ErrorMessages, ref FailedSections, 
                    ref oSSErrors, ref oWarnings, false);

                // Server-side errors are written to the local log one by one, then sent to the
                // server as one batch and cleared.
                if (oSSErrors.Count > 0)
                {
                    foreach (AutoloaderServerSideUpdateRecord rec in oSSErrors)
                    {
                        PostMessageToLogFile(rec.Error.Trim(), "Autoloader.CacheValidationError", true);
                    }

                    InsertAutoloaderServerSideRecords(oSSErrors);
                    oSSErrors.Clear();
                }
                // Warnings are sent to the server without being written to the local log.
                if (oWarnings.Count > 0)
                {
                    InsertAutoloaderServerSideRecords(oWarnings);
                    oWarnings.Clear();
                }

                // An empty comparison result writes no manifest and leaves bResult false.
                if (LocalManifestXml != "")
                {
                    bResult = true;
                    // The old manifest is deleted before a new one is created, which resets the
                    // creation time used by the one-day check above.
                    FileInfo magicConfiguratorFile = new FileInfo(LocalManifestPath);
                    if (magicConfiguratorFile.Exists)
                        magicConfiguratorFile.Delete();
                    StreamWriter fileWriter = magicConfiguratorFile.CreateText();
                    fileWriter.Write(LocalManifestXml);
                    fileWriter.Close();
                }
            }
            else
            {
                bResult = false;
                PostMessageToLogFile("Cannot get ServerManifest.xml from the server.", "Autoloader.StartAutoloaderManually", true);

                // Exit code 9 is set only when no server manifest text arrived and the server was
                // reported unavailable; in any other failure ExitCode keeps its incoming value.
                if (string.IsNullOrEmpty(ServerManifestXml) && Unavailable)
                {
                    ExitCode = 9;
                }
            }

            return bResult;
        }
    }
}
