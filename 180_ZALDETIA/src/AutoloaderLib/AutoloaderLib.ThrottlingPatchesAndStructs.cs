/*
 * Provides throttling checks, session and record logging, a recursive PK patch applier and the
 * data types that describe downloaded files, zips, databases and cached PK versions. Most
 * data-access wrappers create the module on first use when m_oDataAccessModule is null, forward
 * the call to it, and log exceptions through PostMessageToLogFile instead of rethrowing.
 * ApplyPKPatchFiles walks a folder tree depth-first, handling subfolders before files, and turns
 * each ".patch" file into a full file through ApplyPatch. FileStruct and FileStructList provide
 * member-wise Clone methods, and CachePKVersionList filters, checks and summarises PK versions by
 * brand.
 */
using System;
using System.Collections;
using System.Net;
using System.Windows.Forms;
using System.IO;
using Xceed.Zip;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;

namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        /// <summary>
        /// UpdateAutoloaderSession stores these values as integers through Convert.ToInt32, so
        /// renumbering them changes what gets recorded.
        /// </summary>
        public enum AutoloaderProgressStatusTypes
        {
            InProgress = 0,
            Successful = 1,
            Unsuccessful = 2
        }
        /// <summary>
        /// The numeric values are passed as integers, for example CacheValidation (16) in
        /// AreAllCacheVersionsLocated, so they must keep their numbers.
        /// </summary>
        public enum UpdateTypes
        {
            PK = 1,
            Configurator = 2,
            CenterpointDB = 3,
            ReportingDB = 4,
            Databases = 5,
            DotNetFramework = 6,
            SqlToAccessDatabases = 7,
            BrandedDatabases = 8,
            Application = 9,
            ConvertCenterpointDB = 10,
            ChangeCenterpointDBPassword = 11,
            ZipFile = 12,
            AdditionalFile = 13,
            AdditionalBrandedDatabases = 14,
            CentralizedProductFilteringRules = 15,
            CacheValidation = 16,
            ObtainCenterpointPassword = 17
        }

        public enum PKManifestFileType
        {
            ZipFiles = 0,
            PatchFiles = 1,
            UnzippedFiles = 2,
            Manual = 3,
            PatchManual = 4
        }

        /// <summary>
        /// Field order and types follow the Windows reparse-point header and must stay as they are
        /// for marshaling; the 16-byte header plus the 16368-byte PathBuffer gives 16384 bytes in
        /// all.
        /// </summary>
        private struct REPARSE_GUID_DATA_BUFFER
        {
            public uint ReparseTag;
            public ushort ReparseDataLength;
            public ushort Reserved;
            public ushort SubstituteNameOffset;
            public ushort SubstituteNameLength;
            public ushort PrintNameOffset;
            public ushort PrintNameLength;
            [MarshalAs(UnmanagedType.ByValArray, SizeConst = 16368)]
            public byte[] PathBuffer;
        }

        /// <summary>
        /// Returns true only when all four checks pass; &amp;&amp; short-circuits left to right, so
        /// User_ID is parsed as a Guid only after the link and install checks pass, and it must
        /// then be a valid GUID string.
        /// </summary>
        public bool UserCanInstallBaseCamp()
        {
            bool bCanInstall = false;
            if (!DisableBaseCampLink && !IsBaseCampInstalled() && !IsUserInternal(new Guid(User_ID)) && IsAnAdministrator())
            {
                bCanInstall = true;
            }

            return bCanInstall;
        }

        /// <summary>
        /// Null or empty gives None; a case-sensitive substring match on RootDirectory anywhere in
        /// the path gives Local; anything else is Network. For example, with RootDirectory
        /// "C:\App", "C:\App\Cache" is Local and "\\srv\cache" is Network.
        /// </summary>
        public CacheTypes GetCacheType()
        {
            if (string.IsNullOrEmpty(DataCacheDirectory))
            {
                return CacheTypes.None;
            }
            if (DataCacheDirectory.Contains(RootDirectory))
            {
                return CacheTypes.Local;
            }

            return CacheTypes.Network;
        }

        /// <summary>
        /// Returns "" when anything fails, including InitDataAccessModule, because both calls sit
        /// inside the try and the catch neither logs nor rethrows.
        /// </summary>
        public string GetClientsForUser(string sSessionID, Guid gUserID)
        {
            string sIDs = "";
            try
            {
                if (m_oDataAccessModule == null)
                {
                    InitDataAccessModule();
                }
                sIDs = m_oDataAccessModule.GetClientsForUser(UpdateServer, sSessionID, gUserID);
            }
            catch
            {
                //eat this because ultimately we don't really care if it fails (we may be kind of SOL though if it 
                //turns out they need it so who knows.
            }
            return sIDs;

        }
        /// <summary>
        /// The three flags are reset to false before any lookup, but sEmail keeps whatever the
        /// caller passed until the settings call fills it. InitDataAccessModule runs outside the
        /// try, so its exceptions reach the caller.
        /// </summary>
        public void GetThrottleInfo(string sSessionID, string sClientIds, ref bool bClientException, ref bool bUsingThrottling, ref bool bMaxThrottleExceeded, ref string sEmail)
        {
            int iMaxClientThrottling = 0;
            string sProfileName = "";
            bClientException = false;
            bUsingThrottling = false;
            bMaxThrottleExceeded = false;
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            try
            {
                m_oDataAccessModule.GetAutoloaderThrottleSettings(UpdateServer, sSessionID, ref iMaxClientThrottling, ref sEmail, ref sProfileName, ref bUsingThrottling);
                // Throttling applies only when it is enabled and the profile name matches
                // m_sAutoloaderThrottlingProfile, compared without regard to case; otherwise all
                // three flags stay false.
                if (bUsingThrottling && sProfileName.ToLower() == m_sAutoloaderThrottlingProfile.ToLower())
                {
                    bClientException = m_oDataAccessModule.GetAutoloaderThrottleClientExceptions(UpdateServer, SessionID, sClientIds);
                    if (!bClientException)
                    {
                        int iClientCount = 0;
                        iClientCount = m_oDataAccessModule.GetAutoloaderThrottleRecordCount(UpdateServer, SessionID);
                        // The check is >=, so with a maximum of 10 a count of 10 already counts as
                        // exceeded; if the settings call leaves the maximum at 0, any count
                        // exceeds it.
                        if (iClientCount >= iMaxClientThrottling)
                        {
                            bMaxThrottleExceeded = true;
                            // A mail goes out on every call that finds the limit exceeded, not
                            // just the first.
                            this.SendMailForThrottling(sEmail, "Updates were available but Throttling is enabled for this environment and max throttling count has been exceeded.");
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // After an exception the flags keep the values set so far, so bUsingThrottling can
                // be true while bMaxThrottleExceeded stays false.
                PostMessageToLogFile(ex.Message, "AutoloaderLib.SendDownloadInformation");
            }

        }

        /// <summary>
        /// Uses the sUpdateServer argument rather than the UpdateServer member, and passes Progress
        /// through unchanged.
        /// </summary>
        public void InsertOrUpdateAutoloaderThrottleRecord(string sUpdateServer, string sSessionID, string sMachineID, int Progress)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            try
            {
                m_oDataAccessModule.InsertOrUpdateAutoloaderThrottleRecord(sUpdateServer, sSessionID, sMachineID, Progress);
            }
            catch (Exception ex)
            {
                PostMessageToLogFile(ex.Message, "AutoloaderLib.InsertOrUpdateAutoloaderThrottleRecord");
            }

        }

        /// <summary>
        /// Sends the list's own SessionID together with its serialized form; any failure, including
        /// a null list, is logged and swallowed.
        /// </summary>
        public void InsertAutoloaderServerSideRecords(Autoloader.Shared.AutoloaderServerSideUpdateRecordList records)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            try
            {
                m_oDataAccessModule.InsertAutoloaderServerSideRecords(UpdateServer, records.SessionID, records.GetSerialization());
            }
            catch (Exception err)
            {
                PostMessageToLogFile(err.Message, "AutoloaderLib.InsertAutoloaderServerSideRecords");
            }
        }

        /// <summary>
        /// The parameters hide the UpdateServer and SessionID members of the same names, so the
        /// values passed in are the ones used.
        /// </summary>
        public void InsertAutoloaderSession(string UpdateServer, string SessionID, Guid UserID, Guid MachineID, DateTime StartTime)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            try
            {
                m_oDataAccessModule.InsertAutoloaderSession(UpdateServer, SessionID, UserID, MachineID, StartTime);
            }
            catch (Exception err)
            {
                PostMessageToLogFile(err.Message, "AutoloaderLib.InsertAutoloaderSession");
            }
        }

        /// <summary>
        /// Status reaches the module as 0, 1 or 2 through Convert.ToInt32.
        /// </summary>
        public void UpdateAutoloaderSession(string UpdateServer, string SessionID, AutoloaderProgressStatusTypes Status, DateTime EndTime)
        {
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            try
            {
                m_oDataAccessModule.UpdateAutoloaderSession(UpdateServer, SessionID, Convert.ToInt32(Status), EndTime);
            }
            catch (Exception err)
            {
                PostMessageToLogFile(err.Message, "AutoloaderLib.UpdateAutoloaderSession");
            }
        }

        /// <summary>
        /// Takes the first IPv4 address in the host's AddressList, falls back to the first IPv6
        /// address, and returns an empty string if neither exists. DNS exceptions are not caught.
        /// </summary>
        public string GetInternalIPAddress()
        {
            String localIP = string.Empty;
            IPHostEntry host = Dns.GetHostEntry(Dns.GetHostName());
            foreach (IPAddress ip in host.AddressList)
            {
                if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork)
                {
                    localIP = ip.ToString();
                    break;
                }
            }
            if (string.IsNullOrEmpty(localIP))
            {
                foreach (IPAddress ip in host.AddressList)
                {
                    if (ip.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6)
                    {
                        localIP = ip.ToString();
                        break;
                    }
                }
            }
            return localIP;
        }

        /// <summary>
        /// Returns a list of accessible PK numbers for this environment.
        /// </summary>
        /// <param name="sUpdateServer"></param>
        /// <param name="sSessionID"></param>
        /// <param name="lAllowable"></param>
        public void GetListOfAllowablePK(string sUpdateServer, string sSessionID, out List<int> lAllowable)
        {
            // The list is created before any call that can fail, so the caller always gets a
            // non-null list, which is empty when the module throws. The module fills it by ref.
            lAllowable = new List<int>();
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            try
            {
                m_oDataAccessModule.GetListOfAllowablePK(sUpdateServer, sSessionID, ref lAllowable);
            }
            catch (Exception err)
            {
                PostMessageToLogFile(err.Message, "AutoloaderLib.GetListOfAllowablePK");
            }
        }

        /// <summary>
        /// Returns false at once if the folder is missing. Subfolders are handled first through
        /// recursion, and the first failing subfolder ends the whole call with false. Files are
        /// handled next: ".patch" files are rebuilt from their previous version, and any other file
        /// is copied into the same folder path with ".patch" removed.
        /// </summary>
        public bool ApplyPKPatchFiles(string PatchFolderName, int ThisVersionNumber, int PreviousVersionNumber, int BrandID, IEnumerable<BrandVersion> BrandVersions)
        {
            bool bSuccess = true;
            int iErrorNumber = 0;
            string NewVersionSearch;
            string OldVersionReplace;
            string sPreviousVersion;
            string sNewName;
            string sPatchFileName;
            string LocalizationFilePatchFolder;
            string sUnpatchedFolder;
            string sUnpatchedFile;
            bool bFileSuccessfullyPatched;
            if (!Directory.Exists(PatchFolderName))
            {
                return false;
            }

            DirectoryInfo d = new DirectoryInfo(PatchFolderName);
            foreach (DirectoryInfo dir in d.GetDirectories())
            {
                bool PkBrandExists = true;
                // With BrandID 0, a subfolder named after any non-zero brand is skipped. For
                // example, if BrandVersions holds BrandID 7 named "BrandX", the folder "BrandX" is
                // not patched.
                if (BrandID == 0)
                {
                    foreach (BrandVersion bv in BrandVersions)
                    {
                        if (bv.BrandID != 0 && dir.Name == bv.BrandName)
                        {
                            PkBrandExists = false;
                            break;
                        }
                    }
                }
                if (PkBrandExists)
                {
                    bSuccess = this.ApplyPKPatchFiles(dir.FullName, ThisVersionNumber, PreviousVersionNumber, BrandID, BrandVersions);
                    if (!bSuccess)
                    {
                        return false;
                    }
                }
            }

            // Always true at this point, because every failure above has already returned.
            if (bSuccess)
            {
                foreach (FileInfo fi in d.GetFiles())
                {
                    // The extension check ignores case, but the Replace calls below are
                    // case-sensitive and only match a lower-case ".patch".
                    if (fi.Extension.ToLower() == ".patch")
                    {
                        bFileSuccessfullyPatched = false;
                        // Derives the previous version's path. For example, with This=12 and
                        // Previous=11, "C:\pk12.patch\Data\report.12.dll.patch" becomes
                        // "...\report.11.dll.patch", then loses every ".patch" to give
                        // "C:\pk12\Data\report.11.dll", then "pk12" becomes "pk11", giving
                        // "C:\pk11\Data\report.11.dll".
                        NewVersionSearch = "." + PreviousVersionNumber.ToString() + ".";
                        OldVersionReplace = "." + ThisVersionNumber.ToString() + ".";

                        sPreviousVersion = fi.FullName.Replace(OldVersionReplace, NewVersionSearch);
                        sPreviousVersion = sPreviousVersion.Replace(".patch", "");

                        NewVersionSearch = "pk" + PreviousVersionNumber.ToString();
                        OldVersionReplace = "pk" + ThisVersionNumber.ToString();
                        sPreviousVersion = sPreviousVersion.Replace(OldVersionReplace, NewVersionSearch);

                        //PatchFileName
                        LocalizationFilePatchFolder = OldVersionReplace.Replace(".patch", "");

                        // The output folder is the current folder with ".patch" removed, for
                        // example "C:\pk12.patch\Data" becomes "C:\pk12\Data". It is created here
                        // so the patched file has somewhere to go.
                        sUnpatchedFolder = fi.DirectoryName.Replace(".patch", "");
                        if (!Directory.Exists(sUnpatchedFolder))
                        {
                            Directory.CreateDirectory(sUnpatchedFolder);
                        }

                        sPatchFileName = fi.FullName.Replace(OldVersionReplace, LocalizationFilePatchFolder);

                        // Removing every ".patch" puts the new file in that output folder, for
                        // example "C:\pk12\Data\report.12.dll".
                        sNewName = fi.FullName.Replace(".patch", "");

                        // If the previous version is missing, no patch is tried,
                        // bFileSuccessfullyPatched stays false and the method returns false.
                        if (File.Exists(sPreviousVersion))
                        {
                            try
                            {
                                // An exception from patching counts as a failure; iErrorNumber is
                                // not read afterwards.
                                bFileSuccessfullyPatched = this.ApplyPatch(sPreviousVersion, sNewName, sPatchFileName, out iErrorNumber);
                            }
                            catch
                            {
                                bFileSuccessfullyPatched = false;
                            }
                        }

                        if (!bFileSuccessfullyPatched)
                        {
                            return false;
                        }
                        else
                        {
                            bSuccess = true;
                        }
                    }
                    else
                    {
                        // Files that are not patches are copied, overwriting any existing file,
                        // into the folder without ".patch", and their presence is checked
                        // afterwards.
                        sUnpatchedFolder = fi.DirectoryName.Replace(".patch", "");
                        if (!Directory.Exists(sUnpatchedFolder))
                        {
                            Directory.CreateDirectory(sUnpatchedFolder);
                        }
                        sUnpatchedFile = sUnpatchedFolder + "\\" + fi.Name;
                        fi.CopyTo(sUnpatchedFile, true);
                        if (!File.Exists(sUnpatchedFile))
                        {
                            return false;
                        }
                    }
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// MSDelta.ApplyPatch takes the source, then the patch, then the target, which is a
        /// different order from this method's parameters. ErrorNumber is taken from it only on
        /// failure and stays 0 on success.
        /// </summary>
        private bool ApplyPatch(string sPreviousVersionFile, string sNewName, string sPatchFileName, out int ErrorNumber)
        {
            ErrorNumber = 0;
            bool bSuccess = false;
            ZALDETIABinaryDiff.MSDelta delta1 = new ZALDETIABinaryDiff.MSDelta();
            bSuccess = delta1.ApplyPatch(sPreviousVersionFile, sPatchFileName, sNewName);
            if (!bSuccess)
            {
                ErrorNumber = delta1.ErrorNumber;
            }
            return bSuccess;
        }

        /// <summary>
        /// Null or empty names give false. Leading and trailing backslashes are trimmed, then the
        /// lower-cased name is looked up exactly in SccmExceptionFiles, so those entries must be
        /// lower case to match. Only then are the patterns tried without regard to case, stopping
        /// at the first match. For example, "\Bin\App.exe\" is looked up as "bin\app.exe".
        /// </summary>
        private bool IsSccmExceptionFile(string fileName)
        {
            bool isSccmExceptionFile = false;
            if (!string.IsNullOrEmpty(fileName))
            {
                fileName = fileName.Trim(new char[] { '\\' });

                // Check if the file is in the exceptions list
                if (SccmExceptionFiles != null && SccmExceptionFiles.Count > 0)
                {
                    isSccmExceptionFile = SccmExceptionFiles.Contains(fileName.ToLower());
                }
                if (!isSccmExceptionFile)
                {
                    // Check the exception regular expressions for a match with the file
                    if (SccmExceptionFilePatterns != null && SccmExceptionFilePatterns.Count > 0)
                    {
                        foreach (string regEx in SccmExceptionFilePatterns)
                        {
                            if (Regex.IsMatch(fileName, regEx, RegexOptions.IgnoreCase))
                            {
                                isSccmExceptionFile = true;
                                break;
                            }
                        }
                    }
                }
            }
            return isSccmExceptionFile;
        }

        /// <summary>
        /// Copy a DAT file chunk from the server cache setup to the correct location.
        /// </summary>
        public bool CopyFileChunkFromCache(string cacheFile, string destinationFilePath, int fileSize)
        {
            // Exceptions are logged with their full ToString text, including the stack trace, and
            // reported as false.
            if (m_oDataAccessModule == null)
            {
                InitDataAccessModule();
            }
            try
            {
                return m_oDataAccessModule.CopyFileChunkFromCache(cacheFile, destinationFilePath, fileSize);                
            }
            catch (Exception err)
            {
                PostMessageToLogFile(err.ToString(), "AutoloaderLib.CopyFileChunkFromCache");
                return false;
            }
        }

        /// <summary>
        /// The sort key is the file name followed by the version padded to six digits, so versions
        /// of one file sort numerically. For example, "a" version 9 gives "a000009", which sorts
        /// before "a000010"; the padding keeps this order only for versions 0 through 999999.
        /// </summary>
        static int SortBy_FilenameVersion(ZipFileStruct x, ZipFileStruct y)
        {
            string sXString = x.FileName + x.Version.ToString("000000");
            string sYString = y.FileName + y.Version.ToString("000000");
            return sXString.CompareTo(sYString);
        }
    }

    #region structs ************************************************************

    /// <summary>
    /// FileStruct is a value type, so plain assignment already copies its fields; its string
    /// members are immutable.
    /// </summary>
    public struct FileStruct
    {
        public string FileName;
        public string BasePath;
        public int FileSize;
        public int FileChunk;
        public long? FileChunkSize;
        public string Version;
        public ZipTypes ZipType;
        public bool UnversionedFile;
        public bool FileExistsOnLocalMachine;

        /// <summary>
        /// Copies all nine fields one by one, so any field added to the struct must also be added
        /// here.
        /// </summary>
        public FileStruct Clone()
        {
            FileStruct clone = new FileStruct();
            clone.FileChunk = FileChunk;
            clone.FileName = FileName;
            clone.FileChunkSize = FileChunkSize;
            clone.BasePath = BasePath;
            clone.FileSize = FileSize;
            clone.Version = Version;
            clone.ZipType = ZipType;
            clone.UnversionedFile = UnversionedFile;
            clone.FileExistsOnLocalMachine = FileExistsOnLocalMachine;
            return clone;
        }
    }

    public struct ZipFileStruct
    {
        public string FileName;
        public string BasePath;
        public int FileSize;
        public int FileChunk;
        public int Version;
        public int BrandID;
        public bool AddVersionToBasePath;
        public bool SkipRuleUpdate;
        public bool FullRelease;
        public bool CurrentUserHasAccessToBrand;
        public bool Open { get; set; }
    }

    public struct DBStruct
    {
        public string DBName;
        public string DBPath;
        public string DBVersion;
        public int TotalSize;
        /// <summary>
        /// Worked out on every read from DBPath through DBFactory, not stored, so it follows any
        /// change to DBPath.
        /// </summary>
        public DataProviderType DatabaseType
        {
            get
            {
                return DBFactory.GetDataProviderType(DBPath);
            }
        }
        public bool DownloadNewDB;
        public ArrayList alTables;
        public string SupportManifestName;
        public bool ForCachePopulation;
        public string Password;
        public string PasswordAccessKey;
        public Dictionary<string, TableLevelData> AllTableLevelData;
    }

    /// <summary>
    /// Both flags default to false, meaning a table adds no parent or vendor clients unless set.
    /// </summary>
    public class TableLevelData
    {
        public bool IncludeParentClients = false;
        public bool IncludeVendorClients = false;
    }

    public struct DBTable
    {
        public string TableName;
        public int NewVersion;
        public string CurrentVersion;
        public ArrayList alXMLFiles;
        public Guid GUID;
        public string SubTableData;
        /// <summary>
        /// "UserClients" and "UserOrVendorClient" map to Client and "ClientGroupings" maps to
        /// ClientGrouping, using exact, case-sensitive matches; null, empty or any other value
        /// gives None.
        /// </summary>
        public SQLToAccessFilterType FilterType
        {
            get
            {
                SQLToAccessFilterType type = SQLToAccessFilterType.None;
                // NOTE: There are multiple tables with their SubTableData - i.e., tableName.subTableData.xml....
                // But as it stands, since only the custom or user filter tables need special processing, we only need to support those styles
                if (!string.IsNullOrEmpty(SubTableData))
                {
                    if (SubTableData == "UserClients" || SubTableData == "UserOrVendorClient")
                    {
                        type = SQLToAccessFilterType.Client;
                    }
                    else if (SubTableData == "ClientGroupings")
                    {
                        type = SQLToAccessFilterType.ClientGrouping;
                    }
                }
                return type;
            }
        }
    }

    /// <summary>
    /// A list of FileStruct that also carries the location and manifest metadata shared by all its
    /// entries.
    /// </summary>
    public class FileStructList : List<FileStruct>
    {
        public string AppPath;
        public string UnzipDestination;
        public string ListName; //this is so that it is easier to debug when we have multiple lists
        public DownloadType DownloadType;
        public string ManifestFileName;
        public int Version;
        public FileStructList()
        {
            Initialize();
        }
        public FileStructList(int capacity)
            : base(capacity)
        {
            Initialize();
        }
        public FileStructList(IEnumerable<FileStruct> collection)
            : base(collection)
        {
            Initialize();
        }
        /// <summary>
        /// Called by every constructor, so these defaults hold whichever one is used; Version is
        /// not set here and keeps its default of 0.
        /// </summary>
        private void Initialize()
        {
            ListName = string.Empty;
            UnzipDestination = string.Empty;
            DownloadType = ZALDETIA.AutoloaderLib.DownloadType.None;
            ManifestFileName = null;
            AppPath = @"\Centerpoint";
        }

        public FileStructList Clone()
        {
            FileStructList cloneList = new FileStructList();
            cloneList.AppPath = AppPath;
            cloneList.DownloadType = DownloadType;
            cloneList.ListName = ListName;
            cloneList.ManifestFileName = ManifestFileName;
            cloneList.UnzipDestination = UnzipDestination;
            // Each element goes through FileStruct.Clone, so the clone holds its own copies of the
            // entries.
            foreach (FileStruct fs in this)
            {
                FileStruct cloneFs = fs.Clone();
                cloneList.Add(cloneFs);
            }

            return cloneList;
        }
    }

    /// <summary>
    /// Pairs a process type with its restart status; both are set by the constructor and can change
    /// later.
    /// </summary>
    public class RestartProcess
    {
        public RestartStatus RestartStatus { get; set; }
        public ProcessType ProcessType { get; set; }
        public RestartProcess(ProcessType processType, RestartStatus restartStatus)
        {
            ProcessType = processType;
            RestartStatus = restartStatus;
        }
    }

    /// <summary>
    /// The message is always "UpdateAutoloader", whichever way the exception is raised.
    /// </summary>
    public class AutoloaderUpdateNeededException : Exception
    {
        public AutoloaderUpdateNeededException()
            : base("UpdateAutoloader")
        {
        }
    }

    public class CachePKVersion
    {
        public BrandVersion BrandVersionInfo { get; set; }
        public PKCacheLocationType PKLocation { get; set; }

        /// <summary>
        /// BrandVersionInfo is never null after construction, so the list methods read its BrandID
        /// and PKVersion without null checks.
        /// </summary>
        public CachePKVersion()
        {
            Init();
        }
        private void Init()
        {
            BrandVersionInfo = new BrandVersion();
            PKLocation = PKCacheLocationType.None;
        }
    }

    public class CachePKVersionList : List<CachePKVersion>
    {
        /// <summary>
        /// Returns a new list, in the original order, that holds the same CachePKVersion objects
        /// rather than copies.
        /// </summary>
        public CachePKVersionList GetCachePKVersionListForBrand(int BrandID)
        {
            CachePKVersionList result = new CachePKVersionList();
            foreach (CachePKVersion pkVersion in this)
            {
                if (pkVersion.BrandVersionInfo.BrandID == BrandID)
                {
                    result.Add(pkVersion);
                }
            }
            return result;
        }
        /// <summary>
        /// Returns the first entry matching both brand and version, or null when none matches.
        /// </summary>
        public CachePKVersion GetCachePKVersion(int BrandID, int PKVersion)
        {
            CachePKVersion result = null;
            foreach (CachePKVersion pkVersion in this)
            {
                if (pkVersion.BrandVersionInfo.BrandID == BrandID && pkVersion.BrandVersionInfo.PKVersion == PKVersion)
                {
                    result = pkVersion;
                    break;
                }
            }
            return result;
        }
        /// <summary>
        /// Checks every entry instead of stopping at the first miss, adding one CacheValidation
        /// error for each entry whose location is None; returns false if any was missing.
        /// cacheValidationErrors must not be null.
        /// </summary>
        public bool AreAllCacheVersionsLocated(ref Autoloader.Shared.AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool valid = true;
            foreach (CachePKVersion pkVersion in this)
            {
                if (pkVersion.PKLocation == PKCacheLocationType.None)
                {
                    valid = false;
                    Autoloader.Shared.AutoloaderServerSideUpdateRecord errRecord = cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(AutoloaderLib.UpdateTypes.CacheValidation));
                    errRecord.PKVersion = pkVersion.BrandVersionInfo.PKVersion;
                    errRecord.PKBrands = pkVersion.BrandVersionInfo.BrandName;
                    cacheValidationErrors.RecordUpdateError(errRecord, "The required PK version " + errRecord.PKVersion.ToString() + " is not in the cache.");
                }
            }
            return valid;
        }
        /// <summary>
        /// Collects each PK version once and sorts the result in ascending order, for example 5, 3,
        /// 5 gives 3, 5.
        /// </summary>
        public List<int> GetPKVersionList()
        {
            List<int> verList = new List<int>();
            foreach (CachePKVersion pkVersion in this)
            {
                if (!verList.Contains(pkVersion.BrandVersionInfo.PKVersion))
                {
                    verList.Add(pkVersion.BrandVersionInfo.PKVersion);
                }
            }
            verList.Sort();
            return verList;
        }
    }
    #endregion structs ************************************************************
}
