/*
 * Keeps a per-quote file cache on disk and coordinates access to it across sessions through lock
 * files. Update selects and prepares the cache root, and each quote then gets its own folder under
 * it holding the data file, a version file with a timestamp, and any lock files. The Lock...
 * methods follow one pattern: count the other sessions' locks, write their own lock file, then
 * count again so that a competing session that slipped in between is noticed. Counting also
 * deletes locks older than a time window, and the ignore-list settings can make other sessions'
 * write locks go uncounted. Every delete goes through DeleteFile, which retries and can fall back
 * to CustomDeleteAction.
 */
#region Directives
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.LocalDataAccess;
using WeltaRia.Log;
using Ionic.Zip;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Xml;
using FileSystemHelper = ZALDETIA.CommonLibrary.UI.FileSystemHelper;
#endregion

namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// One instance acts as one session: its lock GUID is fixed at construction, and
    /// UnLockQuoteDirectory removes only files carrying that GUID, so locks written by another
    /// instance are left alone.
    /// </summary>
    public class QuoteCacheOptions
    {
        #region Private Members
        /// <summary>
        /// Set by VerifyCacheDirectory and cleared by Update; VerifyQuoteCacheData does nothing
        /// while it is false.
        /// </summary>
        private bool m_bEnabled;
        /// <summary>
        /// Cache root; after a successful VerifyCacheDirectory it ends with SAVE_FOLDER, and
        /// GetQuoteCacheDirectory builds every per-quote folder beneath it.
        /// </summary>
        private string m_sCacheDirectory;
        /// <summary>
        /// Created once per instance, so every lock file this session writes shares one base name,
        /// which lets LockCount tell its own write lock apart from those of other sessions.
        /// </summary>
        private Guid m_gLockID;
        private LogUtility m_oLog;
        /// <summary>
        /// Two characters long; FindQuoteIDByDesignNameFromCache strips exactly two characters from
        /// a folder name before adding SEARCH_SUFFIX, so the two must stay the same length.
        /// </summary>
        private const string m_sDirectorySufix = "-D";
        private const int CACHE_THREAD_INTERVAL = 30000;
        /// <summary>
        /// The lock extensions also serve as search patterns ("*" plus the extension), so any file
        /// in a quote folder with one of these extensions counts as a lock of that type, whoever
        /// wrote it.
        /// </summary>
        private const string WRITE_LOCK_EXT = ".wlk";
        private const string READ_LOCK_EXT = ".rlk";
        /// <summary>
        /// Holds a single timestamp in yyyy-MM-dd HH:mm:ss form, written by UpdateQuoteCacheVersion
        /// and parsed with that exact pattern by its readers.
        /// </summary>
        private const string VERSION_FILE = "File.ver";
        /// <summary>
        /// Wrapped in separators so that appending it to a root such as X:\Cache gives
        /// X:\Cache\Save\.
        /// </summary>
        private const string SAVE_FOLDER = "\\Save\\";
        private const string SEARCH_SUFFIX = "-s";
        private const string OPEN_LOCK_EXT = ".olk";
        #endregion

        #region Constructor(s)
        /// <summary>
        /// After construction the cache is disabled and the root is empty until Update runs.
        /// FenmeroUserName and CacheWriteLocksToIgnore start as null, and
        /// DeleteOldCacheLockTimeInHours starts at 0.
        /// </summary>
        public QuoteCacheOptions()
        {
            //Initialize the members
            m_bEnabled = false;
            m_sCacheDirectory = string.Empty;
            m_gLockID = Guid.NewGuid();
            SaveAndOpenQuoteFromCache = false;
            QuotationName = string.Empty;
            UserFirstName = string.Empty;
            UserID = string.Empty;
            IsNetworkAvailable = false;
            MachineName = string.Empty;
            // The log file is placed beside the assembly holding clsDataAccess: its folder, without a
            // trailing separator.
            string location = System.IO.Path.GetDirectoryName(typeof(clsDataAccess).Assembly.Location);
            // Every PostMessage in this class writes to the QuoteCache.log file created here.
            m_oLog = new LogUtility(location, "QuoteCache.log", false, 14);
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// True only when the last Update had caching enabled and one of its directories verified;
        /// it does not react to the directory vanishing later.
        /// </summary>
        public bool Enabled { get { return (m_bEnabled); } }

        /// <summary>
        /// Gets the cache directory
        /// </summary>
        /// <value>The cache directory.</value>
        public string CacheDirectory { get { return (m_sCacheDirectory); } }

        /// <summary>
        /// Gets the cache quote thread interval (in milliseconds).
        /// </summary>
        /// <value>The cache quote thread interval.</value>
        public int CacheQuoteThreadInterval
        {
            get
            {
                return (QuoteCacheOptions.CACHE_THREAD_INTERVAL); //Every 30 seconds
            }
        }

        /// <summary>
        /// Gets the name of the write lock.
        /// </summary>
        /// <value>The name of the write lock.</value>
        public string WriteLock
        {
            get
            {
                // Only a file name, the lock GUID followed by .wlk; the lock methods join it to a
                // quote folder with a backslash.
                return (m_gLockID.ToString() + WRITE_LOCK_EXT);
            }
        }
		
        /// <summary>
        /// Only this class needs its own open-lock name; open locks held by other sessions are
        /// found by extension instead.
        /// </summary>
        private string OpenLock
        {
            get
            {
                return (m_gLockID.ToString() + OPEN_LOCK_EXT);
            }
        }

        /// <summary>
        /// Gets the name of the read lock.
        /// </summary>
        /// <value>The name of the read lock.</value>
        public string ReadLock
        {
            get
            {
                return (m_gLockID.ToString() + READ_LOCK_EXT);
            }
        }

        /// <summary>
        /// Gets the log.
        /// </summary>
        /// <value>The log.</value>
        public LogUtility Log { get { return (m_oLog); } }

        /// <summary>
        /// Updates the specified options.
        /// </summary>
        /// <param name="oOptions">The options.</param>
        public void Update(DataCacheOptions oOptions)
        {
            // Cleared first so that a disabled or failed update leaves the cache off with no root,
            // rather than keeping the previous directory.
            m_sCacheDirectory = string.Empty;
            m_bEnabled = false;
            // The primary path is tried first; only if it fails is the UNC path tried, and that
            // result is written back into the options. For example, enabled with a missing primary
            // folder: VerifyCacheDirectory returns false, the UNC attempt runs, and
            // QuoteCacheEnabled becomes its outcome. When caching is disabled, neither path is
            // checked.
            if (oOptions.QuoteCacheEnabled && !VerifyCacheDirectory(oOptions.QuoteCacheEnabled, oOptions.CacheDirectory))
            {
                //Try the UNC path
                oOptions.QuoteCacheEnabled = VerifyCacheDirectory(oOptions.QuoteCacheEnabled, oOptions.CacheDirectoryUNC);
            }
        }

        /// <summary>
        /// Gets or the current logged on user ID
        /// </summary>
        /// <value>The user ID.</value>
        public string UserID { get; set; }

        /// <summary>
        /// Gets or sets FENMERO user name.
        /// </summary>
        public string FenmeroUserName { get; set; }

        /// <summary>
        /// Last resort used by DeleteFile after three failed standard deletes. It receives the file
        /// and FenmeroUserName, and success is judged only by whether the file is gone afterwards.
        /// </summary>
        public Action<FileInfo, string> CustomDeleteAction { get; set; }

        /// <summary>
        /// Gets or sets the name of the quotation.
        /// </summary>
        /// <value>The name of the quotation.</value>
        public string QuotationName { get; set; }

        /// <summary>
        /// Gets or sets the user first name.
        /// </summary>
        /// <value>The user first name.</value>
        public string UserFirstName { get; set; }

        /// <summary>
        /// Gets or sets the name of the machine.
        /// </summary>
        /// <value>The name of the machine.</value>
        public string MachineName { get; set; }

        /// <summary>
        /// Gets a value indicating whether is saving and opening a quote from file is enabled.
        /// </summary>
        public bool SaveAndOpenQuoteFromCache { get; internal set; } = false;

        public bool IsNetworkAvailable { get; internal set; } = false;

        /// <summary>
        /// Age window used by AccessLockQuoteOnCache in every case, and by LockCount only while
        /// SaveAndOpenQuoteFromCache is set. At its default of 0, any lock created before the
        /// current moment already falls outside the window.
        /// </summary>
        public int DeleteOldCacheLockTimeInHours { get; internal set; }


        /// <summary>
        /// When true, LockCount skips write locks written by other sessions, records their names in
        /// CacheWriteLocksToIgnore and sets AllowCacheAccessToCurrentQuote.
        /// </summary>
        public bool AllowUserToIgnoreCacheWriteLocks { get; set; }

        /// <summary>
        /// Must hold a list before AllowUserToIgnoreCacheWriteLocks is turned on, because LockCount
        /// calls Contains, Add and Remove on it in that mode.
        /// </summary>
        public List<string> CacheWriteLocksToIgnore { get; set; }

        /// <summary>
        /// Set to true by LockCount when it skips another session's write lock; nothing in this
        /// class sets it back to false.
        /// </summary>
        public bool AllowCacheAccessToCurrentQuote { get; set; }

        /// <summary>
        /// Gets the name of the machine that has cache locks for the quote ID.
        /// </summary>
        /// <param name="QuoteID">The quote ID.</param>
        /// <returns></returns>
        public string GetMachineName(Guid QuoteID)
        {
            // Looks in open locks first, then read locks, then write locks, and returns the first
            // non-empty value. Each step reads only the first lock file of that type, whichever
            // session wrote it, and returns an empty string when none is found.
            string sUserID = GetSingleTextLineFromLock(QuoteID, CacheLockInfo.MachineName, CacheLockFileType.OpenLock);
            if (string.IsNullOrEmpty(sUserID))
            {
                sUserID = GetSingleTextLineFromLock(QuoteID, CacheLockInfo.MachineName, CacheLockFileType.ReadLock);
            }

            if (string.IsNullOrEmpty(sUserID))
            {
                sUserID = GetSingleTextLineFromLock(QuoteID, CacheLockInfo.MachineName, CacheLockFileType.WriteLock);
            }

            return sUserID;
        }

        /// <summary>
        /// Gets the name of the user that has a cache lock for the quote ID.
        /// </summary>
        /// <param name="QuoteID">The quote ID.</param>
        /// <returns></returns>
        public string GetUserFirstName(Guid QuoteID)
        {
            // Same open, read, write order as GetMachineName, but reads the user first name line.
            string sUserID = GetSingleTextLineFromLock(QuoteID, CacheLockInfo.UserFirstName, CacheLockFileType.OpenLock);
            if (string.IsNullOrEmpty(sUserID))
            {
                sUserID = GetSingleTextLineFromLock(QuoteID, CacheLockInfo.UserFirstName, CacheLockFileType.ReadLock);
            }

            if (string.IsNullOrEmpty(sUserID))
            {
                sUserID = GetSingleTextLineFromLock(QuoteID, CacheLockInfo.UserFirstName, CacheLockFileType.WriteLock);
            }

            return sUserID;
        }

        /// <summary>
        /// Gets the quotation name stored in a cache lock for the quote ID.
        /// </summary>
        /// <param name="QuoteID">The quote ID.</param>
        /// <returns></returns>
        public string GetQuotationName(Guid QuoteID)
        {
            // Same lookup order again, reading the quotation name line.
            string sUserID = GetSingleTextLineFromLock(QuoteID, CacheLockInfo.QuotationName, CacheLockFileType.OpenLock);
            if (string.IsNullOrEmpty(sUserID))
            {
                sUserID = GetSingleTextLineFromLock(QuoteID, CacheLockInfo.QuotationName, CacheLockFileType.ReadLock);
            }

            if (string.IsNullOrEmpty(sUserID))
            {
                sUserID = GetSingleTextLineFromLock(QuoteID, CacheLockInfo.QuotationName, CacheLockFileType.WriteLock);
            }

            return sUserID;
        }

        // If we're saving and opening from cache, we don't want to delete any lock from today.
        // We want to preserve the locks written by other users.
        //
        // Only pass in this value if we're saving and opening from cache.
        // Otherwise, any other situation should pass in null, and old locks on the quote
        // can be deleted regardless of the time of day.
        private DateTime? DeleteOldCacheLockDateTime
        {
            get
            {
                // Returning midnight today means a lock created today survives even when it is
                // older than the hour window. For example, a lock created at 08:00 today is kept
                // at 15:00, while one created at 23:00 yesterday can be deleted.
                if (SaveAndOpenQuoteFromCache)
                {
                    return DateTime.Today;
                }
                return null;
            }
        }

        /// <summary>
        /// obtains a lock for the quote on cache.
        /// </summary>
        /// <param name="QuoteID">The quote ID.</param>
        public bool AccessLockQuoteOnCache(Guid QuoteID)
        {
            // Returns false when the quote folder is missing. Returns true when the folder has no
            // open locks, or when any open lock belongs to UserID or was old enough to delete.
            // Because bLock is never reset, one such file is enough even if another session's
            // recent open lock is also present.
            bool bLock = false;
            bool bOpenLocksFound = false;
            string cacheDirectory = GetQuoteCacheDirectory(QuoteID);
            if (Directory.Exists(cacheDirectory))
            {
                DirectoryInfo directory = new DirectoryInfo(cacheDirectory);
                foreach (FileInfo file in directory.GetFiles("*" + OPEN_LOCK_EXT))
                {
                    bOpenLocksFound = true;

                    // GetLockFileUserID reads the line whose index is the integer value of
                    // CacheLockInfo.UserID.
                    if (UserID == GetLockFileUserID(file, CacheLockInfo.UserID))
                    {
                        //My lock, so proceed
                        bLock = true;
                    }
                    else if (ShouldLockFileBeDeleted(file, DeleteOldCacheLockTimeInHours, DeleteOldCacheLockDateTime))
                    {
                        // Uses the configured DeleteOldCacheLockTimeInHours window and not
                        // LockCount's one-hour default. If DeleteFile gives up it throws, and this
                        // method passes the exception on to its caller.
                        DeleteFile(file);
                        bLock = true;
                    }
                }

                // No open locks
                if (!bOpenLocksFound)
                {
                    bLock = true;
                }
            }
            return (bLock);
        }

        /// <summary>
        /// Quote exists on cache.
        /// </summary>
        /// <param name="QuoteID">The quote ID.</param>
        /// <returns></returns>
        public bool QuoteExistOnCache(Guid QuoteID)
        {
            bool bExist = false;
            string QuoteCacheDirectory = GetQuoteCacheDirectory(QuoteID);
            // The data file carries the bare quote GUID as its name inside the quote folder, for
            // example root\Save\{guid}-D\{guid}.
            string filePath = Path.Combine(QuoteCacheDirectory, QuoteID.ToString());

            if (Directory.Exists(QuoteCacheDirectory) && File.Exists(filePath))
            {
                bExist = true;
            }
            return (bExist);
        }

        /// <summary>
        /// Gets the cache last updated time by reading the version file.
        /// </summary>
        /// <param name="QuoteID">The quote ID.</param>
        /// <returns></returns>
        public DateTime GetCacheLastUpdateTime(Guid QuoteID)
        {
            // Returns DateTime.MinValue when the folder or version file is missing, or when the
            // text does not match the pattern exactly, because TryParseExact sets its out value to
            // MinValue on failure.
            IFormatProvider p_culture = CultureInfo.InvariantCulture;
            DateTime dtLastUpdate = DateTime.MinValue;
            string QuoteCacheDirectory = GetQuoteCacheDirectory(QuoteID);
            FileInfo versionFileInfo = new FileInfo(Path.Combine(QuoteCacheDirectory, VERSION_FILE));

            if (Directory.Exists(QuoteCacheDirectory) && versionFileInfo.Exists)
            {
                StreamReader streamReader = null;
                using (streamReader = versionFileInfo.OpenText())
                {
                    string sVersion = streamReader.ReadToEnd();
                    streamReader.Close();

                    // ReadToEnd keeps every character, so a version file ending in a line break
                    // would fail to parse; UpdateQuoteCacheVersion writes with Write, which adds
                    // none.
                    DateTime.TryParseExact(sVersion, "yyyy-MM-dd HH:mm:ss", p_culture, DateTimeStyles.None, out dtLastUpdate);
                }
            }
            return (dtLastUpdate);
        }

        /// <summary>
        /// Finds the quote ID by design name from cache.
        /// </summary>
        /// <param name="DesignName">The design name.</param>
        /// <returns></returns>
        public Guid FindQuoteIDByDesignNameFromCache(string DesignName)
        {
            // Scans every folder under the root, reads its search file, and returns the id of the
            // first quote whose lot attribute equals DesignName. Returns Guid.Empty when nothing
            // matches or the root is missing.
            bool blnQuoteFound = false;
            Guid quoteID = Guid.Empty;

            if (Directory.Exists(m_sCacheDirectory))
            {
                DirectoryInfo searchDirectory = new DirectoryInfo(m_sCacheDirectory);
                foreach (DirectoryInfo quoteDirectory in searchDirectory.GetDirectories())
                {
                    try
                    {
                        // For a folder named {guid}-D this gives {folder}\{guid}-D; dropping the
                        // last two characters and adding "-s" gives {folder}\{guid}-s. Any folder
                        // is trimmed the same way, whatever its name ends with.
                        string quoteSearchFilePath = quoteDirectory.FullName + "\\" + quoteDirectory.Name;
                        quoteSearchFilePath = quoteSearchFilePath.Remove(quoteSearchFilePath.Length - 2);
                        quoteSearchFilePath += SEARCH_SUFFIX;

                        if (File.Exists(quoteSearchFilePath))
                        {
                            string xmlString = File.ReadAllText(quoteSearchFilePath);

                            if (xmlString != string.Empty)
                            {
                                var quoteIDString = string.Empty;
                                var xmlDoc = new XmlDocument();
                                xmlDoc.LoadXml(xmlString);

                                // Evaluated from the document node, this selects the root element
                                // only if it is named quote, so the inner loop sees at most that
                                // one node.
                                var quoteNodes = xmlDoc.SelectNodes("quote");
                                if (!blnQuoteFound && quoteNodes != null)
                                {
                                    foreach (XmlNode quoteNode in quoteNodes)
                                    {
                                        var designNameNode = quoteNode.SelectSingleNode("lot");
                                        // Only the first attribute of the lot element is compared,
                                        // whatever its name. An element with no attributes makes
                                        // Item(0) throw, which the per-folder catch logs before
                                        // moving to the next folder.
                                        if (designNameNode != null && DesignName == designNameNode.Attributes.Item(0).Value.ToString())
                                        {
                                            var quoteIDNode = quoteNode.SelectSingleNode("id");
                                            if (quoteIDNode != null)
                                            {
                                                quoteIDString = quoteIDNode.Attributes.Item(0).Value.ToString();
                                                // A value that is not a GUID makes this constructor
                                                // throw; the catch logs it, and the scan goes on
                                                // with the remaining folders.
                                                quoteID = new Guid(quoteIDString);
                                                blnQuoteFound = true;
                                                break;
                                            }
                                        }
                                    }
                                }

                                //If quote ID was found, exit the file search.
                                if (blnQuoteFound)
                                {
                                    // Ends the folder scan at the first match, so with duplicate
                                    // design names the folder enumeration order decides which id
                                    // is returned.
                                    break;
                                }
                            }
                            else
                            {
                                m_oLog.PostMessage("The quote search file is empty. " + quoteSearchFilePath);
                            }
                        }
                        else
                        {
                            m_oLog.PostMessage("The quote search file does not exist. " + quoteSearchFilePath);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Catching per folder keeps one unreadable or malformed search file from
                        // aborting the whole search.
                        m_oLog.PostMessage("There is an issue with the cache directory: " + quoteDirectory + " ErrorMessage: " + ex.Message + ex.StackTrace);
                    }
                }
            }

            return quoteID;
        }

        public bool OpenLockExist(Guid QuoteID)
        {
            // Any open lock counts here, including stale ones and this session's own, because
            // nothing is deleted or filtered before the check.
            bool bLockExist = false;
            string cacheDirectory = GetQuoteCacheDirectory(QuoteID);
            if (Directory.Exists(cacheDirectory))
            {
                DirectoryInfo directory = new DirectoryInfo(cacheDirectory);
                foreach (FileInfo file in directory.GetFiles("*" + OPEN_LOCK_EXT))
                {
                    bLockExist = true;
                    break;
                }
            }

            return (bLockExist);
        }

        public bool WriteLockExist(Guid QuoteID)
        {
            // Like OpenLockExist: any write lock counts, with no age check, no owner check and no
            // ignore list.
            bool bLockExist = false;
            string cacheDirectory = GetQuoteCacheDirectory(QuoteID);
            if (Directory.Exists(cacheDirectory))
            {
                DirectoryInfo directory = new DirectoryInfo(cacheDirectory);
                foreach (FileInfo file in directory.GetFiles("*" + WRITE_LOCK_EXT))
                {
                    bLockExist = true;
                    break;
                }
            }
            return (bLockExist);
        }
        #endregion

        #region Private Methods
        private string GetQuoteCacheDirectory(Guid QuoteID)
        {
            // For example, root X:\Cache\Save\ and a quote GUID give X:\Cache\Save\{guid}-D. With
            // the empty root set at construction, the result is just the relative name {guid}-D.
            return (Path.Combine(m_sCacheDirectory, (QuoteID.ToString() + m_sDirectorySufix)));
        }

        private bool VerifyCacheDirectory(bool CacheEnabled, string CacheDirectory)
        {
            // Recorded before anything else, so with caching disabled the method returns false and
            // leaves the root as Update cleared it.
            m_bEnabled = CacheEnabled;
            if (!m_bEnabled)
            {
                return false;
            }
            bool bResult = true;

            // Assigned before the existence check, so after a failure m_sCacheDirectory still
            // holds the attempted path while m_bEnabled is false.
            m_sCacheDirectory = CacheDirectory; //Make sure we can access the cache directory

            if (FileSystemHelper.FullDirectoryPathExists(m_sCacheDirectory))
            {
                if (!m_sCacheDirectory.EndsWith(SAVE_FOLDER))
                {
                    m_sCacheDirectory += SAVE_FOLDER;
                }

                // The root must already exist; only the Save subfolder under it may be created
                // here.
                if (!Directory.Exists(m_sCacheDirectory))
                {
                    try
                    {
                        Directory.CreateDirectory(m_sCacheDirectory);
                    }
                    catch
                    {
                        // A failure to create the subfolder disables the cache instead of
                        // throwing, so Update can go on to try the UNC path.
                        m_bEnabled = false;
                        bResult = false;
                    }
                }
            }
            else
            {
                m_bEnabled = false;
                bResult = false;
            }
            return (bResult);
        }

        /// <summary>
        /// Verifies that the quote cache data exists and is the latest version.
        /// </summary>
        /// <param name="oQuote">The quotation.</param>
        /// <returns></returns>
        internal bool VerifyQuoteCacheData(clsQuotation oQuote)
        {
            // Returns true only when caching is enabled, the quote folder and data file exist, and
            // VerifyQuoteCacheVersion accepts the version for reading.
            bool bLatest = false;
            if (m_bEnabled)
            {
                //We need to check out version file
                string QuoteCacheDirectory = GetQuoteCacheDirectory(oQuote.QuotationID);
                string filePath = Path.Combine(QuoteCacheDirectory, oQuote.QuotationID.ToString());
                string versionPath = Path.Combine(QuoteCacheDirectory, VERSION_FILE);
                //First make sure the directory and the file exists
                if (Directory.Exists(QuoteCacheDirectory) && File.Exists(filePath))
                {
                    //Now make sure the cache is the latest version
                    if (VerifyQuoteCacheVersion(oQuote, true))
                    {
                        bLatest = true;
                    }
                    else
                    {
                        m_oLog.PostMessage("Cache data for quote " + oQuote.UserQuoteNumber + " is not the latest version.");
                    }
                }
                else
                {
                    m_oLog.PostMessage("There is no cache data for quote " + oQuote.UserQuoteNumber + ".");
                }
            }
            return (bLatest);
        }

        /// <summary>
        /// Verifies the quote cache version against the quote's last server update date and time.
        /// </summary>
        /// <param name="oQuote">The quotation.</param>
        /// <param name="bForReading">Verify cache version is for reading.  If false, then for writing.</param>
        /// <returns></returns>
        internal bool VerifyQuoteCacheVersion(clsQuotation oQuote, bool bForReading)
        {
            // The three alternatives are joined by ||, with && binding tighter. A match happens
            // when SaveAndOpenQuoteFromCache holds and LastServerUpdate is not later than the file
            // time, or when reading and the two are equal, or when writing and the file time is
            // earlier. For example, with a server time of 10:00:00 and a file time of 09:00:00,
            // reading fails and writing passes; with a file time of 10:00:00, reading passes.
            IFormatProvider p_culture = CultureInfo.InvariantCulture;
            bool bLatest = false;
            bool bFound = false;
            string QuoteCacheDirectory = GetQuoteCacheDirectory(oQuote.QuotationID);
            if (Directory.Exists(QuoteCacheDirectory))
            {
                FileInfo versionFileInfo = new FileInfo(Path.Combine(QuoteCacheDirectory, VERSION_FILE));
                if (versionFileInfo.Exists)
                {
                    bFound = true;
                    DateTime dtVersion = DateTime.MinValue;
                    StreamReader streamReader = null;
                    using (streamReader = versionFileInfo.OpenText())
                    {
                        string sVersion = streamReader.ReadToEnd();
                        streamReader.Close();
                        if (DateTime.TryParseExact(sVersion, "yyyy-MM-dd HH:mm:ss", p_culture, DateTimeStyles.None, out dtVersion))
                        {
                            if (SaveAndOpenQuoteFromCache && oQuote.LastServerUpdate <= dtVersion || 
                                bForReading && oQuote.LastServerUpdate == dtVersion ||
                                !bForReading && dtVersion < oQuote.LastServerUpdate)
                            {
                                bLatest = true;
                            }
                        }
                    }
                }
            }

            //If we were verifing quote cache for reading...
            if (bForReading & bLatest)
            {
                return true;
            }
            //If we were verifying quote cache for writing...
            else if (!bForReading && !bFound || bLatest)
            {
                // Writing also succeeds when no version file was found, which includes a missing
                // quote folder. For reading, this branch only repeats bLatest, which is already
                // false at this point.
                return true;
            }

            // Reached only for a read without a match, or a write where a version file exists but
            // did not match.
            return false;
        }

        /// <summary>
        /// Updates the quote cache version with the last server update date and time.
        /// </summary>
        /// <param name="oQuote">The quotation.</param>
        internal bool UpdateQuoteCacheVersion(clsQuotation oQuote)
        {
            // Replaces the version file, writing the current local time when
            // SaveAndOpenQuoteFromCache is set and the quote's LastServerUpdate otherwise. Returns
            // false when the folder is missing or any step throws.
            IFormatProvider p_culture = CultureInfo.InvariantCulture;
            bool bUpdated = false;
            FileStream stream = null;
            StreamWriter streamWriter = null;
            try
            {
                string QuoteCacheDirectory = GetQuoteCacheDirectory(oQuote.QuotationID);
                if (Directory.Exists(QuoteCacheDirectory))
                {
                    FileInfo versionFileInfo = new FileInfo(Path.Combine(QuoteCacheDirectory, VERSION_FILE));
                    if (versionFileInfo.Exists)
                    {
                        // DeleteFile throws once its retries run out; the catch below turns that
                        // into a false result.
                        DeleteFile(versionFileInfo);
                    }

                    stream = versionFileInfo.Create();
                    streamWriter = new StreamWriter(stream);
                    if (SaveAndOpenQuoteFromCache)
                    {
                        // With the current time stored, a later read check passes under
                        // SaveAndOpenQuoteFromCache as long as LastServerUpdate is not later than
                        // this moment.
                        DateTime now = DateTime.Now;
                        streamWriter.Write(now.ToString("yyyy-MM-dd HH:mm:ss", p_culture));
                    }
                    else
                    {
                        streamWriter.Write(oQuote.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", p_culture));
                    }
                    streamWriter.Flush();
                    streamWriter.Close();
                    stream.Close();
                    bUpdated = true;
                }
                else
                {
                    m_oLog.PostMessage("The version file for quote " + oQuote.UserQuoteNumber + " could not be updated because there was no directory.");
                }
            }
            catch (Exception e)
            {
                // Closing here releases the handle when a write fails, so a later attempt can
                // delete or recreate the version file.
                if (streamWriter != null)
                {
                    streamWriter.Close();
                }
                if (stream != null)
                {
                    stream.Close();
                }
                m_oLog.PostMessage("There was an error updating the version file for quote " + oQuote.UserQuoteNumber + ".");
                m_oLog.PostMessage(e);
                bUpdated = false;
            }
            return (bUpdated);
        }

        /// <summary>
        /// Gets the count for the number of locks in the cache directory.
        /// </summary>
        /// <param name="CachePath">The cache path.</param>
        /// <returns></returns>
        private int LockCount(string CachePath, CacheLockFileType LockFileType)
        {
            // Counts the locks of one type in a quote folder, first deleting the stale ones. In
            // ignore mode, other sessions' write locks are skipped instead of counted. The caller
            // must make sure CachePath exists, because GetFiles on a missing folder throws.
            int nLockCount = 0;
            int timeInHours = 1; //Default to 1 hour
            // Without SaveAndOpenQuoteFromCache the window is one hour and no date floor applies.
            // For example, a lock created 90 minutes ago is deleted and not counted, while one
            // created 30 minutes ago is counted.
            if (SaveAndOpenQuoteFromCache)
            {
                timeInHours = DeleteOldCacheLockTimeInHours;
            }

            string locks = string.Empty;
            if (LockFileType == CacheLockFileType.WriteLock)
            {
                locks = WRITE_LOCK_EXT;
            }
            else if (LockFileType == CacheLockFileType.ReadLock)
            {
                locks = READ_LOCK_EXT;
            }
            else
            { 
                locks = OPEN_LOCK_EXT;
            }
            DirectoryInfo directory = new DirectoryInfo(CachePath);
            foreach (FileInfo file in directory.GetFiles("*" + locks))
            {
                if (ShouldLockFileBeDeleted(file, timeInHours, DeleteOldCacheLockDateTime))
                {
                    // If DeleteFile runs out of attempts it throws, and the exception reaches the
                    // Lock... method that called this, whose catch reports failure.
                    bool lockFileDeleted = DeleteFile(file);

                    // Assuming this user allowed this feature, remove this issue that required the user to decide out of the collection
                    // if this is write lock file.
                    if (lockFileDeleted 
                        && this.AllowUserToIgnoreCacheWriteLocks 
                        && LockFileType == CacheLockFileType.WriteLock
                        && this.CacheWriteLocksToIgnore.Contains(file.Name))
                    {
                        // Once the stale write lock is gone, its name no longer needs to stay on
                        // the ignore list.
                        this.CacheWriteLocksToIgnore.Remove(file.Name);
                    }

                    continue;
                }

                // This session's own write lock does not match this test and falls through to be
                // counted. That is why LockQuoteDirectoryForWriting expects a count of exactly one
                // after writing its lock, even in ignore mode.
                if (this.AllowUserToIgnoreCacheWriteLocks 
                    && LockFileType == CacheLockFileType.WriteLock
                    && file.Name != this.WriteLock)
                {
                    // Record the write locks other users would be bothered about.
                    if (!this.CacheWriteLocksToIgnore.Contains(file.Name))
                    {
                        this.CacheWriteLocksToIgnore.Add(file.Name);
                    }

                    this.AllowCacheAccessToCurrentQuote = true;
                    continue;
                }

                // Reached by read and open locks that are not stale, and by write locks when
                // ignore mode is off or when the lock is this session's own.
                nLockCount++;
            }

            return (nLockCount);
        }

        /// <summary>
        /// If is previous day then delete. If not previous day then check till deleteOldCacheLockTimeInHours.
        /// </summary>
        /// <param name="file"> the lock file.</param>
        /// <param name="deleteOldCacheLockTimeInHours">Number of hours.</param>
        private bool ShouldLockFileBeDeleted(FileInfo file, int deleteOldCacheLockTimeInHours, DateTime? deleteOldCacheLockDateTime)
        {
            // Deletes only when the file is older than the hour window and, if a date is given,
            // was not created after that date. For example, at 14:00 with a one-hour window, a
            // lock from 13:30 is kept; a lock from 12:00 is deleted when the date is null, but
            // kept when the date is today's midnight. All times are local.
            DateTime dtCreation = file.CreationTime;
            DateTime now = DateTime.Now;

            if (dtCreation > now.AddHours(-1 * deleteOldCacheLockTimeInHours))
            {
                return false;
            }

            if (deleteOldCacheLockDateTime != null)
            {
                if (file.CreationTime > deleteOldCacheLockDateTime)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Gets the lock file user ID.
        /// </summary>
        /// <param name="File">The file.</param>
        /// <returns></returns>
        private string GetLockFileUserID(FileInfo File, CacheLockInfo LockInfo)
        {
            return (GetLockText(File, LockInfo));
        }

        /// <summary>
        /// Gets the text from the lock including the index in the lock.
        /// </summary>
        /// <param name="File">The file.</param>
        /// <param name="LockInfo">The lock info.</param>
        /// <returns></returns>
        private string GetLockText(FileInfo File, CacheLockInfo LockInfo)
        {
            string sText = string.Empty;
            // ReadAllLines throws if the file disappears or cannot be read. The caller either lets
            // that propagate or catches it.
            string[] TextInFile = System.IO.File.ReadAllLines(File.FullName);
            int nLockInfo = (int)LockInfo;
            if (TextInFile != null && TextInFile.Length > nLockInfo)
            {
                // The enum's integer value is used as a line index, and a file with too few lines
                // yields an empty string.
                sText = TextInFile[nLockInfo];
            }
            return (sText);
        }

        /// <summary>
        /// Writes the lock file.
        /// </summary>
        /// <param name="LockFile">The lock file.</param>
        private void WriteLockFile(string LockFile)
        {
            //Build the lock file string
            string[] textToWrite = { UserID, UserFirstName, QuotationName, MachineName };

            // Writes the four lines in the order UserID, UserFirstName, QuotationName,
            // MachineName, replacing any file of the same name. GetLockText later reads them back
            // by index.
            File.WriteAllLines(LockFile, textToWrite);
        }

        /// <summary>
        /// Gets the single text line from the lock.
        /// </summary>
        /// <param name="QuoteID">The quote ID.</param>
        /// <param name="LockInfo">The lock info.</param>
        /// <param name="LockFileType">Type of the lock file.</param>
        /// <returns></returns>
        private string GetSingleTextLineFromLock(Guid QuoteID, CacheLockInfo LockInfo, CacheLockFileType LockFileType = CacheLockFileType.OpenLock)
        {
            // Returns the requested line from the first lock file of the given type, with no age
            // or owner check. Returns an empty string when the folder or the lock is missing.
            string sText = string.Empty;

            string cacheDirectory = GetQuoteCacheDirectory(QuoteID);

            //Obtain a list of files that need to be check
            string locks = string.Empty;
            if (LockFileType == CacheLockFileType.WriteLock)
            {
                locks = WRITE_LOCK_EXT;
            }
            else if (LockFileType == CacheLockFileType.ReadLock)
            {
                locks = READ_LOCK_EXT;
            }
            else
            {
                locks = OPEN_LOCK_EXT;
            }

            if (Directory.Exists(cacheDirectory))
            {
                DirectoryInfo directory = new DirectoryInfo(cacheDirectory);
                // GetFiles does not guarantee any order, so with several locks of one type the
                // file that gets read is not fixed.
                foreach (FileInfo file in directory.GetFiles("*" + locks))
                {
                    sText = GetLockText(file, LockInfo);
                    break;
                }
            }

            return (sText);
        }

        /// <summary>
        /// Lock the quote's directory from being opened for reading or writing.  Should only be used when deleting the quote.
        /// </summary>
        /// <param name="oQuote">The quotation.</param>
        /// <returns></returns>
        internal bool LockQuoteDirectoryFromOpen(clsQuotation oQuote)
        {
            // Succeeds only if the quote folder exists and no counted write lock is present; the
            // open-lock check is the next step. Exceptions, including those from DeleteFile, are
            // logged and turned into false.
            bool bLocked = false;
            try
            {
                string QuoteCacheDirectory = GetQuoteCacheDirectory(oQuote.QuotationID);
                if (Directory.Exists(QuoteCacheDirectory))
                {
                    if (LockCount(QuoteCacheDirectory, CacheLockFileType.WriteLock) == 0)
                    {
                        if (!OpenLockExist(oQuote.QuotationID))
                        {
                            // Written before the second write-lock count, so a writer that appears
                            // in between is seen here. That writer in turn sees this open lock
                            // through its own open-lock check.
                            string newLock = QuoteCacheDirectory + "\\" + OpenLock;

                            WriteLockFile(newLock);

                            if (File.Exists(newLock))
                            {
                                // Counting again after writing catches a write lock created
                                // between the first check and this lock; when one is found, the
                                // new open lock is removed again.
                                if (LockCount(QuoteCacheDirectory, CacheLockFileType.WriteLock) == 0)
                                {
                                    bLocked = true;
                                }
                                else
                                {
                                    m_oLog.PostMessage("Quote " + oQuote.UserQuoteNumber + "'s folder is being written to.");
                                    DeleteFile(new FileInfo(newLock));
                                }
                            }
                            else
                            {
                                m_oLog.PostMessage("A open lock could not be obtained for quote " + oQuote.UserQuoteNumber + ".");
                            }
                        }
                        else
                        {
                            // No lock file of this session's own is written in this branch:
                            // success relies on an existing own open lock, on the removal of stale
                            // ones, or on one of them alone being enough.
                            if (AccessLockQuoteOnCache(oQuote.QuotationID))
                            {
                                bLocked = true;
                            }
                            else
                            {
                                m_oLog.PostMessage("A open lock already exist for quote " + oQuote.UserQuoteNumber + ".");
                            }
                        }
                    }
                    else
                    {
                        m_oLog.PostMessage("Quote " + oQuote.UserQuoteNumber + "'s folder is being written to.");
                    }
                }
                else
                {
                    m_oLog.PostMessage("There is no cache data for quote " + oQuote.UserQuoteNumber + ".");
                }
            }
            catch (Exception e)
            {
                m_oLog.PostMessage("There was an error obtaining a open lock for quote " + oQuote.UserQuoteNumber + ".");
                m_oLog.PostMessage(e);
                bLocked = false;
            }
            return (bLocked);
        }

        /// <summary>
        /// Locks the quote's directory for reading.
        /// </summary>
        /// <param name="oQuote">The quotation.</param>
        internal bool LockQuoteDirectoryForReading(clsQuotation oQuote)
        {
            // Blocks only on write locks; other sessions' read and open locks do not prevent
            // reading. Uses the same write, recount, withdraw pattern as the other lock methods.
            bool bLocked = false;
            try
            {
                string QuoteCacheDirectory = GetQuoteCacheDirectory(oQuote.QuotationID);
                if (Directory.Exists(QuoteCacheDirectory))
                {
                    if (LockCount(QuoteCacheDirectory, CacheLockFileType.WriteLock) == 0)
                    {
                        string newReadLock = QuoteCacheDirectory + "\\" + ReadLock;

                        WriteLockFile(newReadLock);

                        if (File.Exists(newReadLock))
                        {
                            // When a write lock appears after this read lock was written, the read
                            // lock is removed, leaving the folder to the writer.
                            if (LockCount(QuoteCacheDirectory, CacheLockFileType.WriteLock) == 0)
                            {
                                bLocked = true;
                            }
                            else
                            {
                                m_oLog.PostMessage("Quote " + oQuote.UserQuoteNumber + "'s folder is being written to.");
                                DeleteFile(new FileInfo(newReadLock));
                            }
                        }
                        else
                        {
                            m_oLog.PostMessage("A read lock could not be obtained for quote " + oQuote.UserQuoteNumber + ".");
                        }
                    }
                    else
                    {
                        m_oLog.PostMessage("Quote " + oQuote.UserQuoteNumber + "'s folder is being written to.");
                    }
                }
                else
                {
                    m_oLog.PostMessage("There is no cache data for quote " + oQuote.UserQuoteNumber + ".");
                }
            }
            catch (Exception e)
            {
                m_oLog.PostMessage("There was an error obtaining a read lock for quote " + oQuote.UserQuoteNumber + ".");
                m_oLog.PostMessage(e);
                bLocked = false;
            }
            return (bLocked);
        }

        /// <summary>
        /// Locks the quote's directory for writing.
        /// </summary>
        /// <param name="oQuote">The o quote.</param>
        internal bool LockQuoteDirectoryForWriting(clsQuotation oQuote)
        {
            // Requires no counted write or read locks, and either no open locks or an open lock
            // this session may pass through AccessLockQuoteOnCache. The check is repeated after
            // writing its own lock file, and the file is removed if the second check fails.
            bool bLocked = false;
            try
            {
                string cacheDirectory = GetQuoteCacheDirectory(oQuote.QuotationID);
                // Unlike the read and open locks, writing may start on a quote that has no folder
                // yet.
                if (!Directory.Exists(cacheDirectory))
                {
                    Directory.CreateDirectory(cacheDirectory);
                }
                if (LockCount(cacheDirectory, CacheLockFileType.WriteLock) == 0 && 
                    LockCount(cacheDirectory, CacheLockFileType.ReadLock) == 0)
                {
                    if (LockCount(cacheDirectory, CacheLockFileType.OpenLock) == 0 || AccessLockQuoteOnCache(oQuote.QuotationID))
                    {
                        string newWriteLock = cacheDirectory + "\\" + WriteLock;

                        WriteLockFile(newWriteLock);

                        if (File.Exists(newWriteLock))
                        {
                            // The count of one is this session's own new lock; a second write lock
                            // written at the same time raises it to two, and this session then
                            // deletes its file and reports failure.
                            if (LockCount(cacheDirectory, CacheLockFileType.WriteLock) == 1 && 
                                LockCount(cacheDirectory, CacheLockFileType.ReadLock) == 0)
                            {
                                if (LockCount(cacheDirectory, CacheLockFileType.OpenLock) == 0 || AccessLockQuoteOnCache(oQuote.QuotationID))
                                {
                                    bLocked = true;
                                }
                                else
                                {
                                    m_oLog.PostMessage("Quote " + oQuote.UserQuoteNumber + "'s folder is locked by someone else.");
                                    DeleteFile(new FileInfo(newWriteLock));
                                }
                            }
                            else
                            {
                                m_oLog.PostMessage("Quote " + oQuote.UserQuoteNumber + "'s folder is locked by someone else.");
                                DeleteFile(new FileInfo(newWriteLock));
                            }
                        }
                        else
                        {
                            m_oLog.PostMessage("A write lock could not be obtained for quote " + oQuote.UserQuoteNumber + ".");
                        }
                    }
                    else
                    {
                        m_oLog.PostMessage("Quote " + oQuote.UserQuoteNumber + "'s folder is locked by someone else.");
                    }
                }
                else
                {
                    m_oLog.PostMessage("Quote " + oQuote.UserQuoteNumber + "'s folder is locked by someone else.");
                }
            }
            catch (Exception e)
            {
                m_oLog.PostMessage("There was an error obtaining a write lock for quote " + oQuote.UserQuoteNumber + ".");
                m_oLog.PostMessage(e);
                bLocked = false;
            }
            return (bLocked);
        }

        /// <summary>
        /// Unlocks the quote's directory.
        /// </summary>
        /// <param name="oQuote">The o quote.</param>
        /// <param name="LockFileType">Type of the lock file.</param>
        internal bool UnLockQuoteDirectory(clsQuotation oQuote, CacheLockFileType LockFileType)
        {
            // Removes only this session's lock of the requested type. A missing folder or file
            // still counts as success, and false is returned only when an exception occurs.
            bool bResult = true;
            try
            {
                string QuoteCacheDirectory = GetQuoteCacheDirectory(oQuote.QuotationID);
                if (Directory.Exists(QuoteCacheDirectory))
                {
                    string lockPath = string.Empty;
                    if (LockFileType == CacheLockFileType.WriteLock)
                    {
                        lockPath = QuoteCacheDirectory + "\\" + WriteLock;
                    }
                    else if (LockFileType == CacheLockFileType.ReadLock)
                    {
                        lockPath = QuoteCacheDirectory + "\\" + ReadLock;
                    }
                    else
                    {
                        lockPath = QuoteCacheDirectory + "\\" + OpenLock;
                    }
                    FileInfo fileToDelete = new FileInfo(lockPath);
                    if (fileToDelete.Exists)
                    {
                        DeleteFile(fileToDelete);
                    }
                }
            }
            catch (Exception e)
            {
                m_oLog.PostMessage("There was an error unlocking quote " + oQuote.UserQuoteNumber + ".");
                m_oLog.PostMessage(e);
                bResult = false;
            }
            return (bResult);
        }

        /// <summary>
        /// Deletes the specified full directory path.
        /// </summary>
        /// <param name="FullFilePath">The full file path.</param>
        internal bool DeleteDirectory(string FullFilePath)
        {
            // Deletes files first, then subfolders recursively, then the folder itself, stopping
            // at the first subfolder that fails. A throwing DeleteFile or a final rethrow lands in
            // the outer catch and gives false, leaving the remaining files in place.
            bool bResult = true;
            try
            {
                DirectoryInfo directory = new DirectoryInfo(FullFilePath);
                if (directory.Exists)
                {
                    FileInfo[] files = directory.GetFiles();
                    foreach (FileInfo file in files)
                    {
                        DeleteFile(file);
                    }

                    DirectoryInfo[] directories = directory.GetDirectories();
                    foreach (DirectoryInfo subDirectory in directories)
                    {
                        bResult = DeleteDirectory(subDirectory.FullName);
                        if (!bResult)
                        {
                            Log.PostMessage("Unable to delete dirctory " + subDirectory.FullName);
                            break;
                        }
                    }

                    if (bResult)
                    {
                        int retryCount = 0;
                        bool bDirDeleted = false;

                        while (!bDirDeleted)
                        {
                            try
                            {
                                // Clearing the attributes first lets a read-only folder be
                                // deleted.
                                directory.Attributes = FileAttributes.Normal;
                                directory.Delete();
                                bDirDeleted = true;
                            }
                            catch (Exception ex)
                            {
                                // The check comes before the increment, so failures with counts 0
                                // through 3 retry and the fifth failure rethrows: five attempts in
                                // all, with four one-second pauses.
                                if (retryCount > 3) // already done 3 attempts to delete
                                {
                                    this.Log.PostMessage("An error occured when trying to delete " + directory.FullName);
                                    this.Log.PostMessage(ex);
                                    throw;
                                }
                                else // don't give up just yet
                                {
                                    this.Log.PostMessage(String.Format("An error occurred on attempt {0} to delete the directory at {1}", retryCount + 1, directory.FullName));
                                    this.Log.PostMessage(ex);
                                    Thread.Sleep(1000);
                                    retryCount++;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
                m_oLog.PostMessage("There was an error deleting the cache directory located at + " + FullFilePath);
                m_oLog.PostMessage(e);
                bResult = false;
            }
            return (bResult);
        }

        /// <summary>
        /// Delete the specified file.
        /// </summary>
        /// <param name="file">The file.</param>
        internal bool DeleteFile(FileInfo file)
        {
            // Whenever it returns, the result is true; every failure surfaces as a rethrown
            // exception instead. A file that is already missing counts as deleted straight away.
            var fileDeleted = false;
            var retryCount = 0;

            if (!file.Exists)
            {
                fileDeleted = true;
            }
            else
            {
                while (!fileDeleted)
                {
                    try
                    {
                        // Clearing the attributes first lets read-only files be deleted.
                        file.Attributes = FileAttributes.Normal;
                        file.Delete();
                        fileDeleted = true;
                    }
                    catch (Exception ex)
                    {
                        retryCount++;
                        // The count is raised before the test, so attempts one and two pause for a
                        // second and retry, and the third failure ends the standard deletes.
                        if (retryCount == 3) // already done 3 attempts, done trying!
                        {
                            if (this.CustomDeleteAction != null)
                            {
                                // Any exception thrown by the custom action passes straight out of
                                // this method. Success is judged only by the file path no longer
                                // existing afterwards.
                                this.CustomDeleteAction(file, this.FenmeroUserName);
                                if (System.IO.File.Exists(file.FullName))
                                {
                                    this.Log.PostMessage("An error occured when trying to delete " + file.FullName);
                                    this.Log.PostMessage(ex);
                                    this.Log.PostMessage(String.Format(@"Failed to delete file {0} in both standard and custom way.", file.FullName));
                                    // Rethrows the last standard-delete exception, not anything
                                    // raised by the custom action.
                                    throw;
                                }
                                else
                                {
                                    this.Log.PostMessage(String.Format(@"For {0}, standard delete did not work, but custom way did.", file.FullName));
                                    fileDeleted = true;
                                    break;
                                }
                            }
                            else
                            {
                                this.Log.PostMessage("An error occured when trying to delete " + file.FullName);
                                this.Log.PostMessage(ex);
                                throw;
                            }
                        }
                        else // don't give up just yet
                        {
                            this.Log.PostMessage(String.Format("An error occurred on attempt {0} to delete the file at {1}", retryCount, file.FullName));
                            this.Log.PostMessage(ex);
                            Thread.Sleep(1000);
                        }
                    }
                }
            }

            return fileDeleted;
        }
        #endregion
    }
}
