/*
 * Manages a shared on-disk cache folder tree: it checks whether cached content is complete,
 * coordinates readers and writers through small marker files, and reads, writes, copies and
 * deletes files under the cache root. Init sets the root, and ValidateCachePath resolves every
 * other path against it, so nearly every method fails until Init has run with an existing
 * directory. Lock markers are named "<guid>.wlk" for writers and "<guid>.rlk" for readers and hold
 * the machine name, or "user:guid:machine" for cache-manager locks. The validation methods return
 * an AutoloaderCacheCode saying whether the caller should take a read or a write lock. File I/O
 * helpers retry failed operations, and all messages go through PostMessage to the optional Log.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Holds no in-process synchronization; processes and machines sharing the cache coordinate
    /// only through the lock files on disk, and the instance state is limited to the fields below.
    /// </summary>
    internal class AutoloaderCacheDataAccess : IAutoloaderCacheDataAccess
    {
        #region data
        /// <summary>
        /// Absolute cache root set by Init. While it is empty or points at a missing directory,
        /// Directory.Exists fails, ValidateCachePath rejects every path, and ClearOldCacheLocks
        /// returns true without doing anything.
        /// </summary>
        string m_sAutoLoaderCacheDirectory = string.Empty;
        /// <summary>
        /// Attempt count shared by the retry loops in CacheDirectoryExists, GetWriteLock,
        /// DeleteFile, ValidateVersionFile and CreateFile. With 5, an operation that keeps throwing
        /// is tried five times with four 500 ms sleeps between tries (about 2 s) before the loop
        /// gives up.
        /// </summary>
        int m_iLoopCounter = 5;
        /// <summary>
        /// Must be true, together with a non-null Log, for PostMessage to forward anything.
        /// </summary>
        bool m_bAllowLogging = true;

        /// <summary>
        /// Any file with this extension in a cache folder's top level counts as a write lock for
        /// WriteLockExists.
        /// </summary>
        const string WRITE_LOCK_EXT = ".wlk";
        /// <summary>
        /// Read lock files use this extension; ReadLockExists and ClearOldCacheLocks look for it.
        /// </summary>
        const string READ_LOCK_EXT = ".rlk";
        /// <summary>
        /// Version marker kept in each validated cache folder; UpdateVersionFile writes it and
        /// ValidateVersionFile reads it.
        /// </summary>
        const string VERSION_FILE = "File.ver";
        /// <summary>
        /// Prefix written ahead of the version data. ValidateVersionFile accepts a marker only if
        /// its text starts with this prefix, so content written without it always reads as out of
        /// date.
        /// </summary>
        const string VERSION_FILE_VERSION = "v2:";
        #endregion

        #region IAutoloaderCacheDataAccess Member

        private DataAccessLogUtility m_oLog;
        /// <summary>
        /// Optional log sink; while it is null every PostMessage call is a no-op.
        /// </summary>
        public DataAccessLogUtility Log
        {
            get { return m_oLog; }
            set { m_oLog = value; }
        }

        /// <summary>
        /// Stores the root as given, without checking it; ValidateCachePath later compares paths
        /// against its upper-cased form as a prefix, so the exact spelling here decides which paths
        /// are accepted.
        /// </summary>
        public void Init(string AutoLoaderCacheDirectory)
        {
            m_sAutoLoaderCacheDirectory = AutoLoaderCacheDirectory;
        }

        /// <summary>
        /// Same check as the overload below, but a missing folder is left uncreated.
        /// </summary>
        public AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref System.Collections.Generic.List<string> cacheValidationErrors)
        {
            return IsCacheDataValid(cachePath, fileName, ref cacheValidationErrors, false);
        }

        /// <summary>
        /// Single-file check that consults no lock files. It returns NeedReadLock when the folder
        /// exists and fileName is present in it, NeedWriteLock when the folder is missing (created
        /// first if asked) or the file is absent or fileName is empty, and Error when the path
        /// resolves outside the root or the directory probe keeps failing.
        /// </summary>
        public AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref System.Collections.Generic.List<string> cacheValidationErrors, bool createFolderIfDoesNotExist)
        {
            AutoloaderCacheCode iValid = AutoloaderCacheCode.Error;
            string sCachePath = cachePath;

            // ValidateCachePath rewrites sCachePath in place to an absolute path under the root;
            // the caller's cachePath keeps its original form for the error text.
            if (ValidateCachePath(ref sCachePath))
            {
                // CacheDirectoryExists yields Success for an existing folder, NeedWriteLock for a
                // missing one, even if it has just been created, and Error only after all retries
                // threw.
                iValid = CacheDirectoryExists(sCachePath, createFolderIfDoesNotExist);
                //Don't need locks here.
                if (iValid == AutoloaderCacheCode.NeedWriteLock)
                {
                    return iValid;
                }
                else if (iValid == AutoloaderCacheCode.Error)
                {
                    if (cacheValidationErrors != null)
                    {
                        cacheValidationErrors.Add("The cache directory does not exist for " + cachePath);
                    }
                }
                else
                {
                    // An empty or null fileName skips the File.Exists probe and falls into the
                    // NeedWriteLock branch even when the folder exists.
                    if (!string.IsNullOrEmpty(fileName) && File.Exists(sCachePath + System.IO.Path.DirectorySeparatorChar + fileName))
                    {
                        iValid = AutoloaderCacheCode.NeedReadLock;
                    }
                    else
                    {
                        iValid = AutoloaderCacheCode.NeedWriteLock;
                    }
                }
            }
            
            return iValid;
            
        }

        /// <summary>
        /// Overload that creates a missing cache folder, so a first request for a new folder
        /// returns NeedWriteLock instead of Error.
        /// </summary>
        public AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders)
        {
            return IsCacheDataValid(CachePath, FileFormat, FileCount, FileVersion, fileChunkSize, ref cacheValidationErrors, includeSubFolders, true);
        }

        /// <summary>
        /// The checks run in a fixed order: path resolution, folder existence, the File.ver marker,
        /// the count of files matching FileFormat, an optional total-size check, and finally a
        /// write-lock override. Each early exit returns before any later check, so a size mismatch
        /// is only reported for a folder whose version and count already passed.
        /// </summary>
        public AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders, bool createFolderIfDoesNotExist)
        {
            //This will return one of three possible results
            // Error - The cache is in an error state (or NeedWriteLock state) so
            //      a valid write lock does not exist.
            // NeedWriteLock - The cache is not valid so a write lock needs to be obtained.
            // NeedReadLock - The cache is valid and is currently locked.
            AutoloaderCacheCode iValid = AutoloaderCacheCode.Error;
            string sCachePath = CachePath;

            // A path outside the root, or a missing root, skips every check and ends in the else
            // branch with Error.
            if (ValidateCachePath(ref sCachePath))
            {
                iValid = CacheDirectoryExists(sCachePath, createFolderIfDoesNotExist);
                //Don't need locks here.
                if (iValid == AutoloaderCacheCode.NeedWriteLock)
                {
                    return iValid;
                }
                else if (iValid == AutoloaderCacheCode.Error)
                {
                    if (cacheValidationErrors != null)
                    {
                        cacheValidationErrors.Add("The cache directory does not exist for " + CachePath);
                    }
                    return iValid;
                }

                DirectoryInfo diCachePath = new DirectoryInfo(sCachePath);
                // Returns Success at once when FileVersion is null, empty or "-1"; otherwise
                // Success only if File.ver matches, NeedWriteLock if it is missing or different,
                // and Error if reading it kept throwing.
                iValid = ValidateVersionFile(diCachePath, FileVersion);
                // Both non-success outcomes end validation here, adding the marker error when a
                // list is supplied; only a Success result continues to the file checks.
                if (iValid == AutoloaderCacheCode.Error || iValid == AutoloaderCacheCode.NeedWriteLock)
                {
                    if (cacheValidationErrors != null)
                    {
                        cacheValidationErrors.Add("The File.ver file is missing or corrupt for " + diCachePath + @"\" + FileFormat);
                    }
                    return iValid;
                }

                if (iValid == AutoloaderCacheCode.NeedWriteLock)
                {
                    //Locks may be created while File.ver is being written.  We know we aren't
                    //writing the File.ver file if we are here.  If there is a write lock...that
                    //is why we have a missing File.ver, don't overwrite it.
                    if (WriteLockExists(sCachePath))
                    {
                        return AutoloaderCacheCode.NeedReadLock;
                    }
                    else
                    {
                        if (cacheValidationErrors != null)
                        {
                            cacheValidationErrors.Add("The File.ver file is missing or corrupt for " + diCachePath + @"\" + FileFormat);
                        }
                        return iValid;
                    }
                }

                // Counts files whose names contain FileFormat (see UpdateFileFormatForSearch),
                // recursing when includeSubFolders is set; a FileCount of zero or less accepts any
                // non-zero count.
                if (ValidateCacheFileCount(diCachePath, FileFormat, FileCount, ref cacheValidationErrors, includeSubFolders))
                {
                    iValid = AutoloaderCacheCode.NeedReadLock;
                    // The size check runs only when a chunk size is given and an error list was
                    // passed; with a null list the count result stands alone.
                    if (fileChunkSize.HasValue && cacheValidationErrors != null)
                    {
                        // Sums the lengths of the same matching files and requires exact equality,
                        // for example three chunks of 1,000 bytes each against a fileChunkSize of
                        // 3000.
                        if (ValidateCacheFileSize(diCachePath, FileFormat, fileChunkSize, ref cacheValidationErrors, includeSubFolders))
                        {
                            iValid = AutoloaderCacheCode.NeedReadLock;
                        }
                        else
                        {
                            iValid = AutoloaderCacheCode.NeedWriteLock;
                        }
                    }	
                }
                else
                {
                    iValid = AutoloaderCacheCode.NeedWriteLock;
                }

                //Locks may be created while the cache is being validated.  If there is a
                //write lock we are currently writing to the cache (but can read from it
                //because the validation passed).
                if (iValid == AutoloaderCacheCode.NeedWriteLock)
                {
                    // WriteLockExists first deletes write locks created a day or more ago, so only
                    // a recent lock turns an incomplete cache into NeedReadLock here.
                    if (WriteLockExists(sCachePath))
                    {
                        iValid = AutoloaderCacheCode.NeedReadLock;
                    }
                }					
            }
            else
            {
				// iValid is still Error here; only the message records why.
				if (cacheValidationErrors != null)
				{
					cacheValidationErrors.Add("The cache path does not exist. " + sCachePath);
				}
            }

            return iValid;
        }

        /// <summary>
        /// Convenience overload: no size check is made because the error list is null, and no
        /// messages are collected.
        /// </summary>
        public AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNamesToSkip)
        {
            long? fileChunkSize = null;
            List<string> cacheValidationErrors = null;
            return IsUnzippedCacheDataValid(CachePath, FileCount, BrandNamesToSkip, fileChunkSize, ref cacheValidationErrors);
        }

        /// <summary>
        /// Validates an extracted folder by counting every file recursively minus those under
        /// BrandNamesToSkip. Unlike the format-based overloads it reads no File.ver marker, and it
        /// always creates a missing folder, which then reports NeedWriteLock.
        /// </summary>
        public AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNamesToSkip, long? fileChunkSize, ref List<string> cacheValidationErrors)
        {
            //This will return one of three possible results
            // Error - The cache is in an error state (or NeedWriteLock state) so
            //      a valid write lock does not exist.
            // NeedWriteLock - The cache is not valid so a write lock needs to be obtained.
            // NeedReadLock - The cache is valid and is currently locked.
            AutoloaderCacheCode iValid = AutoloaderCacheCode.Error;
            string sCachePath = CachePath;

            if (ValidateCachePath(ref sCachePath))
            {
                // The one-argument CacheDirectoryExists passes true, so the folder is created when
                // absent.
                iValid = CacheDirectoryExists(sCachePath);
                //Don't need locks here.
                if (iValid == AutoloaderCacheCode.NeedWriteLock)
                {
                    return iValid;
                }
                else if (iValid == AutoloaderCacheCode.Error)
                {
                    if (cacheValidationErrors != null)
                    {
                        cacheValidationErrors.Add("The cache directory does not exist for " + sCachePath);
                    }
                    return iValid;
                }

                DirectoryInfo diCachePath = new DirectoryInfo(sCachePath);
                // With FileCount 10 and a tree of 12 files of which 2 sit under a skipped brand
                // folder, 12 - 2 = 10 matches and the cache counts as complete.
                if (ValidateUnzippedCacheFileCount(diCachePath, FileCount, BrandNamesToSkip, ref cacheValidationErrors))
                {
                    iValid = AutoloaderCacheCode.NeedReadLock;
                    // As in the format-based path, the size total is compared only when both a
                    // chunk size and an error list are supplied.
                    if (fileChunkSize.HasValue && cacheValidationErrors != null)
                    {
                        if (ValidateUnzippedCacheFileSize(diCachePath, BrandNamesToSkip, fileChunkSize, ref cacheValidationErrors))
                        {
                            iValid = AutoloaderCacheCode.NeedReadLock;
                        }
                        else
                        {
                            iValid = AutoloaderCacheCode.NeedWriteLock;
                        }
                    }	
                }
                else
                {
                    iValid = AutoloaderCacheCode.NeedWriteLock;
                }

                //Locks may be created while the cache is being validated.  If there is a
                //write lock we are currently writing to the cache (but can read from it
                //because the validation passed).
                if (iValid == AutoloaderCacheCode.NeedWriteLock)
                {
                    // A recent write lock means another writer is filling the folder, so the
                    // caller is told to read instead of starting a second write.
                    if (WriteLockExists(sCachePath))
                    {
                        iValid = AutoloaderCacheCode.NeedReadLock;
                    }
                }			
            }
            else
            {
				if (cacheValidationErrors != null)
				{
					cacheValidationErrors.Add("The cache path does not exist. " + sCachePath);
				}
            }

            return iValid;
        }
        
        /// <summary>
        /// Counts only the top-level files matching "*FileFormat*"; FileCount is assigned only on
        /// Success and is left untouched when the path is invalid or the folder is missing. The
        /// folder is never created here.
        /// </summary>
        public AutoloaderCacheCode GetFileCount(ref int FileCount, string CachePath, string FileFormat)
        {
            AutoloaderCacheCode iValid = AutoloaderCacheCode.Error;
            string sCachePath = CachePath;

            if (ValidateCachePath(ref sCachePath))
            {
                DirectoryInfo diCachePath = new DirectoryInfo(sCachePath);
                // A missing folder leaves the result at Error.
                if(diCachePath.Exists)
                {
                    FileCount = GetFileCount(diCachePath, FileFormat);
                    iValid = AutoloaderCacheCode.Success;
                }
            }

            return iValid;
        }

        /// <summary>
        /// Creates a read lock only after checking that no writer is active and that the folder
        /// still passes the version and file-count checks. Success puts the full lock path in
        /// ReadLock; NeedReadLock means no lock was taken because a writer holds the folder or the
        /// lock file could not be written; Error means the cache no longer validates or a withdrawn
        /// lock could not be removed.
        /// </summary>
        public AutoloaderCacheCode GetReadLock(ref string ReadLock, string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders)
        {
            AutoloaderCacheCode iCode = AutoloaderCacheCode.Error;

            if (ValidateCachePath(ref CachePath))
            {
                // A new GUID per call gives each reader its own lock file, so any number of
                // readers can hold locks on one folder at once.
                Guid gLockGuid = Guid.NewGuid();
                int iTempLoopCounter = m_iLoopCounter;
                iCode = AutoloaderCacheCode.None;
                // Every branch inside assigns a code other than None, so each call makes a single
                // pass.
                while (iCode == AutoloaderCacheCode.None)
                {
                    if (WriteLockExists(CachePath))
                    {
                        iCode = AutoloaderCacheCode.NeedReadLock;
                    }
                    else
                    {
                        string sLockFileName = gLockGuid.ToString() + READ_LOCK_EXT;
                        FileInfo fiReadLockFile = new FileInfo(CachePath + System.IO.Path.DirectorySeparatorChar + sLockFileName);
                        if (!fiReadLockFile.Directory.Exists)
                        {
                            iCode = AutoloaderCacheCode.Error;
                            PostMessage("Error: The cache directory is no longer available.", "GetReadLock");
                        }

                        // Checks are repeated at lock time because the cache can change between
                        // IsCacheDataValid and this call; the error list may gain count messages
                        // here.
                        if (ValidateVersionFile(fiReadLockFile.Directory, FileVersion) != AutoloaderCacheCode.Success)
                        {
                            iCode = AutoloaderCacheCode.Error;
                            PostMessage("Error: The version file is no longer valid.", "GetReadLock");
                        }
                        else if (!ValidateCacheFileCount(fiReadLockFile.Directory, FileFormat, FileCount, ref cacheValidationErrors, includeSubFolders))
                        {
                            iCode = AutoloaderCacheCode.Error;
                            PostMessage("Error: The cache files have been altered.", "GetReadLock");
                        }
                        else
                        {
                            // A leftover file of the same name is cleared so CreateFile starts
                            // from nothing.
                            if (fiReadLockFile.Exists)
                            {
                                fiReadLockFile.Delete();
                            }
                            // The lock's content is the machine name; ClearOldCacheLocks compares
                            // exactly this text to decide which locks belong to this machine.
                            if (CreateFile(fiReadLockFile.FullName, Environment.MachineName))
                            {
                                // Re-checked after the file exists: a writer that appeared between
                                // the first check and the creation wins, and this read lock is
                                // withdrawn.
                                if (!WriteLockExists(fiReadLockFile.DirectoryName))
                                {
                                    ReadLock = fiReadLockFile.FullName;
                                    iCode = AutoloaderCacheCode.Success;
                                }
                                else
                                {
                                    //We recently created the read lock, but then grabbed the write lock.
                                    if (DeleteFile(fiReadLockFile))
                                    {
                                        // The read lock was withdrawn cleanly, so the caller is
                                        // told a writer is active.
                                        iCode = AutoloaderCacheCode.NeedReadLock;
                                    }
                                    else
                                    {
                                        iCode = AutoloaderCacheCode.Error;
                                        PostMessage("Error: A write lock was created as the read lock was being created.", "GetReadLock");
                                    }
                                }
                            }
                            else
                            {
                                // CreateFile exhausted its attempts and returned false.
                                iCode = AutoloaderCacheCode.NeedReadLock;
                            }
                        }
                    }
                }
            }

            return iCode;
        }

        /// <summary>
        /// Creates "&lt;guid&gt;.wlk" holding the machine name, then counts all write locks in the
        /// folder; only when the count is exactly one, its own file, does the call succeed and
        /// return the lock path in WriteLock. The loop repeats only when an exception escapes the
        /// body and attempts remain. With DeleteOldFiles set, every other top-level file in the
        /// folder is removed once the lock is held.
        /// </summary>
        public AutoloaderCacheCode GetWriteLock(ref string WriteLock, string sCachePath, bool DeleteOldFiles, string OldFilesFormat)
        {
            AutoloaderCacheCode returnValue = AutoloaderCacheCode.Error;

            if (ValidateCachePath(ref sCachePath))
            {
                Guid lockGuid = Guid.NewGuid();
                int tempLoopCounter = m_iLoopCounter;
                returnValue = AutoloaderCacheCode.None;
                while (returnValue == AutoloaderCacheCode.None)
                {
                    try
                    {
                        // An existing recent writer means no lock is attempted; NeedReadLock tells
                        // the caller to back off.
                        if (WriteLockExists(sCachePath))
                        {
                            returnValue = AutoloaderCacheCode.NeedReadLock;
                        }
                        else
                        {
                            // The same GUID is reused on retries, so a later attempt overwrites
                            // any file left by a failed one rather than adding a second lock.
                            string sLockFileName = lockGuid.ToString() + WRITE_LOCK_EXT;
                            string sLockFile = sCachePath + System.IO.Path.DirectorySeparatorChar + sLockFileName;

                            if (CreateFile(sLockFile, Environment.MachineName))
                            {
                                FileInfo fiLockFile = new FileInfo(sLockFile);
                                if (fiLockFile.Exists)
                                {
                                    int iLockCount = 0;
                                    // The count includes the file just created, and
                                    // WriteLockExists purges write locks aged a day or more before
                                    // counting.
                                    bool bExists = WriteLockExists(fiLockFile.DirectoryName, ref iLockCount);
                                    if (bExists)
                                    {
                                        // If two processes both pass the check above and both
                                        // create locks, each sees a count of 2 and removes its own
                                        // file, so both return NeedReadLock and neither writes.
                                        if (iLockCount > 1)
                                        {
                                            //After we created the lock and checked to see if there was another lock
                                            //there is another lock.  Remove the write lock we created and try again.
                                            //Dunno...may never happen with this logic...but happens in production.
                                            //How did this happen???  Because of Windows not file system??
                                            if (DeleteFile(fiLockFile))
                                            {
                                                returnValue = AutoloaderCacheCode.NeedReadLock;
                                            }
                                            else
                                            {
                                                returnValue = AutoloaderCacheCode.Error;
                                                PostMessage("Error: Another write lock was created to the cache.", "GetWriteLock");
                                            }
                                        }
                                        else
                                        {
                                            // Removes every top-level file except this lock,
                                            // including File.ver and any read locks of other
                                            // processes; subfolders and their files are left
                                            // alone.
                                            if (DeleteOldFiles)
                                            {
                                                foreach (FileInfo fiFile in fiLockFile.Directory.GetFiles())
                                                {
                                                    if (fiFile.Name != fiLockFile.Name)
                                                    {
                                                        DeleteFile(fiFile);
                                                    }
                                                }
                                            }
                                            // The lock file stays on disk until RemoveLock or a
                                            // recursive folder delete removes it.
                                            WriteLock = fiLockFile.FullName;
                                            returnValue = AutoloaderCacheCode.Success;
                                        }
                                    }
                                    else
                                    {
                                        // The file existed a moment ago but no write lock is
                                        // counted now, so it was deleted by someone else in
                                        // between.
                                        returnValue = AutoloaderCacheCode.Error;
                                        PostMessage("Error: The write lock was improperly removed..", "GetWriteLock");
                                    }
                                }
                            }
                            else
                            {
                                if (WriteLockExists(sLockFile))
                                {
                                    returnValue = AutoloaderCacheCode.NeedReadLock;
                                }
                                else
                                {
                                    returnValue = AutoloaderCacheCode.Error;
                                    PostMessage("Error: A write lock could not be created.", "GetWriteLock");
                                }
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        // Only thrown exceptions consume attempts; after the last one the call
                        // ends with Error.
                        tempLoopCounter--;
                        if (tempLoopCounter == 0)
                        {
                            returnValue = AutoloaderCacheCode.Error;
                            PostMessage("Error: A write lock could not be created.", "GetWriteLock");
                        }
                        else
                        {
                            Thread.Sleep(500);
                            PostMessage("Error obtaining write lock...trying again.", "GetWriteLock");
                            PostMessage(e);
                        }
                    }
                }
            }

            return returnValue;
        }

        /// <summary>
        /// Takes a write lock whose content is "userName:userID:machine" so other cache-manager
        /// users can see who holds the cache. Returns true with cacheManagerLockFile set only when
        /// the new file is the only write lock. When another lock exists, returns false and fills
        /// the locked* outputs from a lock file; a simultaneous lock leaves the details empty and
        /// sets message instead.
        /// </summary>
        public bool AcquireCacheManagerLock(string cachePath, string userName, Guid userID, out string lockedUserName, 
            out Guid? lockedUserID, out string lockedMachineName, out string message, out string cacheManagerLockFile)
        {
            bool acquired = false;
            int lockCount = 0;
            lockedUserName = string.Empty;
            // Guid.Empty, not null, is the "no holder known" value for lockedUserID.
            lockedUserID = Guid.Empty;
            lockedMachineName = string.Empty;
            cacheManagerLockFile = string.Empty;
            message = string.Empty;

            try
            {
                //Ensure the cache path is valid.
                if (ValidateCachePath(ref cachePath))
                {
                    //Get the write lock to perform the copy
                    if (WriteLockExists(cachePath))
                    {
                        // Another writer already holds the folder; its identity is read from the
                        // first .wlk file found.
                        ReadCacheManagerLockFile(cachePath, out lockedUserName, out lockedUserID, out lockedMachineName);
                    }
                    else
                    {
                        // Example content: a user "ops" with some GUID on machine "HOST1" gives
                        // "ops:<guid>:HOST1", which ReadCacheManagerLockFile splits back into
                        // three parts.
                        string fileContentData = userName + ":" + userID.ToString() + ":" + Environment.MachineName;
                        string lockFile = cachePath + System.IO.Path.DirectorySeparatorChar + Guid.NewGuid() + WRITE_LOCK_EXT;

                        //If another process snuck in and took the write lock before we grabbed it,
                        //that is OK.  We can work without it since whoever has it will end up doing
                        //the same actions we are going to do here.
                        if (WriteLockExists(cachePath))
                        {
                            ReadCacheManagerLockFile(cachePath, out lockedUserName, out lockedUserID, out lockedMachineName);
                        }
                        else
                        {
                            // Written directly, without CreateFile's retries; any I/O exception
                            // goes to the catch below and is rethrown.
                            File.WriteAllText(lockFile, fileContentData);
                            // The count includes the file just written, so one means no competing
                            // lock appeared.
                            WriteLockExists(cachePath, ref lockCount);
                            
                            if (lockCount == 1)
                            {
                                acquired = true;
                                cacheManagerLockFile = lockFile;
                            }
                            else
                            {
                                // Two locks mean a competitor wrote at the same moment; this one
                                // is removed so the other process keeps the cache.
                                File.Delete(lockFile);
                                message = "Cache is already locked by a different CacheManager. Problems were encounted while getting details of the user who has it locked. Please contact your administrator for further assistance.";
                            }
                        }
                    }
                }
            }
            catch (Exception error)
            {
                #region Log the error
                // The text is captured into message before the exception is rethrown to the
                // caller.
                message = error.Message;
                throw;
                #endregion
            }

            return acquired;
        }

        /// <summary>
        /// Deletes the given file path directly; unlike RemoveLock it does not require a lock
        /// extension or a path under the root. A file already gone is not an error.
        /// </summary>
        public void ReleaseCacheManagerLock(string cacheManagerLockFile)
        {
            if (string.IsNullOrEmpty(cacheManagerLockFile))
            {
                throw new ArgumentNullException("cacheManagerLockFile");
            }

            if(File.Exists(cacheManagerLockFile))
            {
                File.Delete(cacheManagerLockFile);
            }
        }

        /// <summary>
        /// Reads the cache manager lock file to be able to return the name and machine name of the user that has the cache locked.
        /// </summary>
        /// <param name="cachePath"></param>
        /// <param name="lockedUserName"></param>
        /// <param name="lockedMachineName"></param>
        private static void ReadCacheManagerLockFile(string cachePath, out string lockedUserName, out Guid? lockedUserID, out string lockedMachineName)
        {
            //Read if the cache is already locked by a user using CacheManager.
            DirectoryInfo cacheDirectory = new DirectoryInfo(cachePath);
            //Read the lock file that contains the name of the user and machine who has the cache locked.
            string[] userGuid = File.ReadAllText(cacheDirectory.GetFiles(@"*" + WRITE_LOCK_EXT).FirstOrDefault().FullName).Split(new char[] { ':' });
            // A regular GetWriteLock file holds only a machine name and splits into one part, so
            // it takes this branch with an empty user; content with exactly one colon also lands
            // here and keeps only its first part as the machine name.
            if (userGuid.Length < 3)
            {
                //Regular write locks only contain the machine name.
                lockedUserName = string.Empty;
                lockedUserID = Guid.Empty;
                lockedMachineName = userGuid[0];
                return;
            }
            lockedUserName = userGuid[0];
            // The middle part must parse as a GUID; otherwise the Guid constructor throws
            // FormatException to the caller.
            lockedUserID = new Guid(userGuid[1]);
            lockedMachineName = userGuid[2];
        }

        /// <summary>
        /// Accepts only paths ending in ".wlk" or ".rlk" that resolve under the root, and returns
        /// DeleteFile's result, which is true also when the file had already vanished.
        /// </summary>
        public bool RemoveLock(string LockFile)
        {
            bool bRemoved = false;

            // The extension test runs on the path as passed, before it is resolved.
            if (LockFile.EndsWith(WRITE_LOCK_EXT) || LockFile.EndsWith(READ_LOCK_EXT))
            {
                if(ValidateCachePath(ref LockFile))
                {
                    FileInfo fiLockFile = new FileInfo(LockFile);
                    bRemoved = DeleteFile(fiLockFile);
                }
            }

            return bRemoved;
        }
       
        public AutoloaderReturnCode GetPKManifest(out string pkManifest, string filePathName)
        {
            if(GetPKOrImageManifest(out pkManifest, filePathName))
                return AutoloaderReturnCode.Success;
            else
                return AutoloaderReturnCode.FileNotFound;
        }

        /// <summary>
        /// Joins the root and the relative name with exactly one backslash: "\pk\m.txt" and
        /// "pk\m.txt" both become root + "\pk\m.txt". On failure manifest is empty and the caller
        /// sees false.
        /// </summary>
        private bool GetPKOrImageManifest(out string manifest, string filePathName)
        {
            bool bRetrievedManifest = false;
            // This join does not go through ValidateCachePath, so a rooted filePathName is
            // appended to the root text as is.
            string filePath = m_sAutoLoaderCacheDirectory + (filePathName.StartsWith(@"\") ? filePathName : @"\" + filePathName);

            if (Directory.Exists(m_sAutoLoaderCacheDirectory) && File.Exists(filePath))
            {
                manifest = File.ReadAllText(filePath);
                bRetrievedManifest = true;
            }
            else
            {
                manifest = string.Empty;
                PostMessage("Error: File " + filePath + " does not exist in the cache.", "GetPKOrImageManifest");
            }

            return bRetrievedManifest;
        }
        
        public AutoloaderReturnCode GetManualImageManifest(out string manualImageManifest, string filePathName)
        {
            if (GetPKOrImageManifest(out manualImageManifest, filePathName))
                return AutoloaderReturnCode.Success;
            else
                return AutoloaderReturnCode.FileNotFound;
        }

        /// <summary>
        /// Reads the whole cache file into FileChunk. A positive iChunkSize must equal the byte
        /// length exactly; on a mismatch FileChunk already holds the read bytes but false is
        /// returned. When the file is missing, FileChunk is left as the caller passed it.
        /// </summary>
        public bool GetFileChunkNZip(ref byte[] FileChunk, string fileName, long iChunkSize)
        {
            bool bRetrievedFile = false;

            string sFilePath = m_sAutoLoaderCacheDirectory + (fileName.StartsWith(@"\") ? fileName : @"\" + fileName);

            if (Directory.Exists(m_sAutoLoaderCacheDirectory) && File.Exists(sFilePath))
            {
                FileChunk = File.ReadAllBytes(sFilePath);
                // Zero or negative iChunkSize skips the size check.
                if (iChunkSize > 0)
                {
                    if (FileChunk.Length == iChunkSize)
                    {
                        bRetrievedFile = true;
                    }
                    else
                    {
                        PostMessage("Error: File " + sFilePath + " is not the correct size.", "GetFileChunkNZip");
                    }
                }
                else
                {
                    bRetrievedFile = true;
                }
            }
            else
            {
                PostMessage("Error: File " + sFilePath + " does not exist in the cache.", "GetFileChunkNZip");
            }

            return bRetrievedFile;
        }

        /// <summary>
        /// Builds a chunk file name from the relative path, a type-specific extension and the
        /// index, then reads it whole. Example: "\pk\data", index 3, type 0 gives "\data.zip.3" and
        /// reads root + "\pk\data\data.zip.3". With the "|" form, "\pk\data|sub\name" keeps
        /// "\pk\data" as the folder and uses "\name", reading root + "\pk\data\name.zip.3".
        /// </summary>
        public bool GetFileChunkNCompress(ref byte[] FileChunk, string sRelativePath, int index, int FileZipType)
        {
            bool bRetrievedFile = false;

            if (Directory.Exists(m_sAutoLoaderCacheDirectory))
            {
                string sFileName = string.Empty;
                string sCustomFileNameSyntax = "|";

                //If the relative path contains the custom file name syntax then we need to strip of the
                //part of the path that comes after the symtax and remove the relative path off the 
                //path returned.
                if (sRelativePath.Contains(sCustomFileNameSyntax))
                {
                    // Only the first two parts around "|" are used; text after a second "|" is
                    // ignored.
                    char[] separator = { '|' };
                    string[] pathsToBreakUp = sRelativePath.Split(separator);
                    sRelativePath = pathsToBreakUp[0];

                    int iLastSlash = pathsToBreakUp[1].LastIndexOf(@"\");
                    if (iLastSlash >= 0)
                    {
                        sFileName = pathsToBreakUp[1].Substring(iLastSlash);
                    }
                    else
                    {
                        sFileName = @"\" + pathsToBreakUp[1];
                    }
                }
                else
                {
                    // Without "|", the last segment of the path becomes the file name; a path with
                    // no backslash makes LastIndexOf return -1 and Substring throw
                    // ArgumentOutOfRangeException, which is not caught here.
                    sFileName = sRelativePath.Substring(sRelativePath.LastIndexOf(@"\"));
                }

                // Any FileZipType other than 0, 1 or 2 adds no suffix, so the bare name is looked
                // up.
                switch (FileZipType)
                {
                    case 0:
                        sFileName = sFileName + ".zip." + index.ToString();
                        break;
                    case 1:
                        sFileName = sFileName + ".cmp." + index.ToString();
                        break;
                    case 2:
                        sFileName = sFileName + ".gz." + index.ToString();
                        break;
                }

                // The root and relative path are concatenated directly, so sRelativePath needs its
                // own leading backslash to form a valid path.
                string accessFile = m_sAutoLoaderCacheDirectory + sRelativePath + sFileName;
                if (File.Exists(accessFile))
                {
                    FileChunk = File.ReadAllBytes(accessFile);
                    bRetrievedFile = true;
                }
                else
                {
                    PostMessage("Error: File " + sFileName + " does not exist in the cache.", "GetFileChunkNCompress");
                }
            }
            else
            {
                PostMessage("Error: Directory " + m_sAutoLoaderCacheDirectory + " does not exist in the cache.", "GetFileChunkNCompress");
            }

            return bRetrievedFile;
        }		
        
        /// <summary>
        /// Resolves the target under the root, creates its folder when needed and writes the bytes
        /// through CreateFile's retries. Returns false when the path is rejected, the write gives
        /// up, or an exception occurs.
        /// </summary>
        public bool WriteFileToCache(string sRelativePath, byte[] Data)
        {
            bool bRetVal = false;
            FileInfo fiPath = null;
            string sPath = sRelativePath;
            
            if (ValidateCachePath(ref sPath))
            {
                fiPath = new FileInfo(sPath);
                try
                {
                    if (!fiPath.Directory.Exists)
                    {
                        fiPath.Directory.Create();
                    }
                    // CreateFile overwrites an existing file of the same name.
                    bRetVal = CreateFile(fiPath.FullName, Data);
                }
                catch (Exception)
                {
                    bRetVal = false;
                }
                finally
                {
                    // Runs after success or failure: a folder left with no files and no subfolders
                    // is removed, so a failed write does not leave an empty folder behind; after a
                    // successful write the folder is never empty and stays.
                    if (fiPath.Directory.GetFiles().Length == 0 &&
                        fiPath.Directory.GetDirectories().Length == 0)
                    {
                        fiPath.Directory.Delete();
                    }
                }
            }
            
            return bRetVal;
        }

        /// <summary>
        /// String version of the byte overload, with the same path resolution and empty-folder
        /// cleanup.
        /// </summary>
        public bool WriteFileToCache(string sRelativePath, string sFileData)
        {
            bool bRetVal = false;
            FileInfo fiPath = null;
            string sPath = sRelativePath;
            
            if (ValidateCachePath(ref sPath))
            {
                fiPath = new FileInfo(sPath);
                try
                {
                    if (!fiPath.Directory.Exists)
                    {
                        fiPath.Directory.Create();
                    }
                    // An empty or null sFileData makes CreateFile write nothing yet return true,
                    // after which the cleanup below can remove a folder it created.
                    bRetVal = CreateFile(fiPath.FullName, sFileData);
                }
                catch (Exception)
                {
                    bRetVal = false;
                }
                finally
                {
                    if (fiPath.Directory.GetFiles().Length == 0 &&
                        fiPath.Directory.GetDirectories().Length == 0)
                    {
                        fiPath.Directory.Delete();
                    }
                }
            }
            
            return bRetVal;
        }

        /// <summary>
        /// Copies a cache folder tree to DestinationFolder unless a write lock is present. Returns
        /// true when the source folder does not exist (nothing is copied), false when a writer
        /// holds it or copying fails.
        /// </summary>
        public bool CopyFilesFromCache(string CachePath, string DestinationFolder, List<string> FoldersToSkip)
        {
            bool bRetVal = true;
            // CachePath is appended to the root without ValidateCachePath, so "\pk\abc" maps to
            // root + "\pk\abc".
            string sCachePath = m_sAutoLoaderCacheDirectory + CachePath;
            DirectoryInfo diCachePath = new DirectoryInfo(sCachePath);
            if (diCachePath.Exists)
            {
                try
                {
                    //Check for write locks...update goes much faster if there is no copying
                    //involved bug on a locked cache.
                    if (!WriteLockExists(sCachePath))
                    {
                        // Only the folder's top-level write locks are checked; locks in subfolders
                        // do not stop the copy.
                        bRetVal = CopyDirectory(sCachePath, DestinationFolder, FoldersToSkip);
                    }
                    else
                    {
                        bRetVal = false;
                    }
                }
                catch
                {
                    bRetVal = false;
                }
            }

            return bRetVal;
        }
        
        /// <summary>
        /// Creates the destination under the root and copies the source tree into it. No lock files
        /// are checked or created here; any exception, including one from creating the folder,
        /// yields false.
        /// </summary>
        public bool CopyFilesToCache(string SourcePKFolder, string DestCachePath, List<string> FoldersToSkip)
        {
            bool bRetVal = false;
            string sDestCachePath = m_sAutoLoaderCacheDirectory + DestCachePath;

            try
            {
                DirectoryInfo diDestCachePath = new DirectoryInfo(sDestCachePath);
                if (!diDestCachePath.Exists)
                {
                    diDestCachePath.Create();
                }

                bRetVal = CopyDirectory(SourcePKFolder, sDestCachePath, FoldersToSkip);
            }
            catch
            {
                bRetVal = false;
            }

            return bRetVal;
        }

        /// <summary>
        /// Recursively copies files and subfolders. Files already present at the destination are
        /// kept, never overwritten, so re-running a copy only adds missing files. The first failing
        /// subfolder ends the copy with false, leaving whatever was already copied.
        /// </summary>
        private bool CopyDirectory(string sourcePath, string destPath, List<string> FoldersToSkip)
        {
            bool bSuccess = true;

            try
            {
                //Windows Vista/7 - Hidden Folder "Application Data"
                DirectoryInfo sourceDirectory = new DirectoryInfo(sourcePath);
                // A reparse-point source, such as a junction, is reported as copied without being
                // entered, so linked folders are not followed.
                if ((sourceDirectory.Attributes & FileAttributes.ReparsePoint) != 0)
                {
                    return true;
                }

                if (!Directory.Exists(destPath))
                {
                    Directory.CreateDirectory(destPath);
                }

                //Copy the files.
                //Just using CopyTo does not throw an error if the file gets copied
                //to the autoloader cache twice...just overwrites it...which is not
                //what we want because it can screw the file chunking method that
                //we are using.  If the file is the same it must not have been
                //updated at the file level.
                string[] files = Directory.GetFiles(sourcePath);
                foreach (string file in files)
                {
                    string name = System.IO.Path.GetFileName(file);
                    string dest = System.IO.Path.Combine(destPath, name);
                    
                    // File.Copy without overwrite would throw for an existing target; skipping
                    // existing names keeps the existing file and the copy going.
                    if (!File.Exists(dest))
                    {                        
                        File.Copy(file, dest);
                    }
                }

                //Loop through all the directories and copy them recursively.
                string[] folders = Directory.GetDirectories(sourcePath);
                foreach (string folder in folders)
                {
                    bool bSkip = false;
                    if (FoldersToSkip != null)
                    {
                        foreach (string sFolderToSkip in FoldersToSkip)
                        {
                            // Matching is by suffix of the full path, so an entry "img" skips both
                            // "...\img" and "...\oldimg".
                            if (folder.EndsWith(sFolderToSkip))
                            {
                                bSkip = true;
                                break;
                            }
                        }
                    }

                    if (!bSkip)
                    {
                        string name = System.IO.Path.GetFileName(folder);
                        string dest = System.IO.Path.Combine(destPath, name);
                        // Recursion carries the same skip list, so a skipped name is excluded at
                        // every depth.
                        bSuccess = CopyDirectory(folder, dest, FoldersToSkip);
                        if (!bSuccess)
                        {
                            return false;
                        }
                    }
                }
            }
            catch
            {
                bSuccess = false;
            }

            return bSuccess;
        }
		
        /// <summary>
        /// Writes "v2:" plus VersionData to File.ver in the resolved folder, replacing any earlier
        /// content. For example "1.4" is stored as "v2:1.4", which ValidateVersionFile then accepts
        /// for version "1.4". Returns false if the path is rejected or the write gives up.
        /// </summary>
        public bool UpdateVersionFile(string VersionDirectory, string VersionData)
        {
            bool bUpdated = false;
            string sVersionDirectory = VersionDirectory;
            if (ValidateCachePath(ref sVersionDirectory))
            {
                // Even an empty VersionData still produces "v2:" because the prefix is never
                // empty, so the marker file is always written.
                bUpdated = CreateFile(sVersionDirectory + System.IO.Path.DirectorySeparatorChar + VERSION_FILE, VERSION_FILE_VERSION + VersionData);
            }

            return bUpdated;
        }

        /// <summary>
        /// Walks the whole cache tree for read and write lock files and deletes those whose content
        /// equals this machine's name, ignoring case, or every lock when bRunningInCache is set.
        /// Cache-manager locks hold "user:guid:machine", which never equals a bare machine name, so
        /// the content test keeps them. Returns false after the first exception, with earlier
        /// deletions already done.
        /// </summary>
        public bool ClearOldCacheLocks()
        {
            try
            {
                // No root configured means there are no locks to clear.
                if (string.IsNullOrEmpty(m_sAutoLoaderCacheDirectory))
                {
                    return true;
                }

                DirectoryInfo dirCache = new DirectoryInfo(m_sAutoLoaderCacheDirectory);
                if (dirCache.Exists)
                {
                    //Get the machine name - this is what is stored in the lock files.
                    string sMachineName = Environment.MachineName;

                    //Check to see if the application is running off the cache...if so just
                    //remove all the lock files as they are not valid.  We can do this because
                    //the application should not be running off the cache unless it is being
                    //loaded by AutoLoaderClient.  This will keep an application from hanging
                    //if someone is being bad and running it directly off the cache.
                    bool bRunningInCache = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location).StartsWith(dirCache.Root.ToString(), StringComparison.OrdinalIgnoreCase);

                    // The "?" matches exactly one character, so "*.?lk" finds both ".wlk" and
                    // ".rlk" files in every subfolder.
                    FileInfo[] arrLockFiles = dirCache.GetFiles("*.?lk", SearchOption.AllDirectories);
                    // ReadTextFile throws if a lock cannot be opened, which aborts the remaining
                    // deletions through the catch below.
                    foreach (FileInfo fiLock in arrLockFiles)
                    {
                        //Only remove locks that were created by this machine; locks of other
                        //machines are left alone.
                        if (bRunningInCache || sMachineName.Equals(ReadTextFile(fiLock), StringComparison.OrdinalIgnoreCase))
                            fiLock.Delete();
                    }
                }
            }
            catch (Exception e)
            {
                PostMessage(e);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Copies one cached chunk to a destination, overwriting it. A positive fileSize must equal
        /// the cached file's length or nothing is copied. Empty arguments, a missing root or file,
        /// and exceptions all return false after logging.
        /// </summary>
        public bool CopyFileChunkFromCache(string cacheFile, string destinationFilePath, long fileSize)
        {
            bool bRetrievedFile = false;
            if (string.IsNullOrEmpty(cacheFile) || string.IsNullOrEmpty(destinationFilePath))
            {
                PostMessage("Invalid Arguments", "CopyFileChunkFromCache");
                return false;
            }

            try
            {
                string sFilePath = m_sAutoLoaderCacheDirectory + (cacheFile.StartsWith(@"\") ? cacheFile : 
                    @"\" + cacheFile);

                if (Directory.Exists(m_sAutoLoaderCacheDirectory))
                {
                    if (File.Exists(sFilePath))
                    {
                        //Check that the file chuck size matches
                        if (fileSize > 0)
                        {
                            // Only the length is compared; the content is not checked.
                            FileInfo fileInfo = new FileInfo(sFilePath);
                            if (!fileSize.Equals(fileInfo.Length))
                            {
                                PostMessage("Error: File " + sFilePath + " is not the correct size.", "CopyFileChunkFromCache");
                                return false;
                            }
                        }
                        // The third argument allows an existing destination file to be replaced.
                        File.Copy(sFilePath, destinationFilePath, true);
                        bRetrievedFile = true;
                    }
                    else
                    {
                        PostMessage("Error: File " + sFilePath + " does not exist in the cache.", "CopyFileChunkFromCache");
                    }
                }
                else
                {
                    PostMessage("Error: Directory " + m_sAutoLoaderCacheDirectory + " does not exist.", "CopyFileChunkFromCache");
                }
            }
            catch (Exception err)
            {
                PostMessage(err.ToString(), "CopyFileChunkFromCache");
            }

            return bRetrievedFile;
        }

        /// <summary>
        /// Lists subfolders of a resolved cache path. Manual image folders must end in ".manual"
        /// and start with a digit ("123.manual"); regular image folders start with a digit and do
        /// not end in ".manual" ("123", "42a"); the PK case returns every subfolder. An invalid
        /// path yields an empty list.
        /// </summary>
        public IEnumerable<string> FindDirectoriesInCache(string cachePath, bool checkManualFiles, bool imageFiles)
        {
            IEnumerable<string> directoriesFound = new List<string>();

            if (ValidateCachePath(ref cachePath))
            {
                // GetDirectories throws DirectoryNotFoundException when the resolved path does not
                // exist; the Where filters are evaluated lazily when the result is enumerated.
                if (imageFiles)
                {
                    if (checkManualFiles)
                    {
                        //Manual Image files
                        directoriesFound = Directory.GetDirectories(cachePath, "*.manual")
                                                    .Where(directory => Regex.IsMatch(Path.GetFileName(directory), @"^[0-9]+"));
                    }
                    else
                    {
                        //Regular Image files
                        directoriesFound = Directory.GetDirectories(cachePath)
                                                    .Where(directory => Regex.IsMatch(Path.GetFileName(directory), @"^[0-9]+") && 
                                                        !directory.EndsWith(".manual"));
                    }
                }
                else
                {
                    //PK Files
                    directoriesFound = Directory.GetDirectories(cachePath);
                }
            }
            
            return directoriesFound;
        }

        /// <summary>
        /// Deletes the given folders and files and reports each outcome as a line in message. A
        /// folder is skipped if it holds any read or write lock; otherwise a write lock is taken
        /// first and the folder is deleted with its contents. Files are deleted without lock
        /// checks. The result is true if at least one item was deleted, or would have been in mock
        /// mode.
        /// </summary>
        public bool TryDeletingFilesFoldersInCache(IEnumerable<string> foldersToDelete, 
            IEnumerable<string> filesToDelete, out string message, bool mockDelete = false)
        {
            StringBuilder sb = new StringBuilder();
            bool success = false;

            foreach (string folderPath in foldersToDelete)
            {
                //Deletes the directory
                string currentFolderPath = folderPath;
                if (ValidateCachePath(ref currentFolderPath))
                {
                    // Passing false means a missing folder is reported, not created.
                    if (CacheDirectoryExists(currentFolderPath, false).Equals(AutoloaderCacheCode.Success))
                    {
                        // Both checks first purge locks a day or more old, so only recent locks
                        // keep a folder.
                        if (WriteLockExists(currentFolderPath) || ReadLockExists(currentFolderPath))
                        {
                            sb.AppendLine(string.Format("Lock found in folder: {0}. This folder will not be deleted.",
                                currentFolderPath));
                        }
                        else
                        {
                            if (CacheDirectoryExists(currentFolderPath, false).Equals(AutoloaderCacheCode.Success))
                            {
                                //Get write lock because we're going to do destructive modifications to this folder
                                try
                                {
                                    string lockFile = string.Empty;
                                    // DeleteOldFiles is false, so the folder contents are
                                    // untouched until the delete below; any result other than
                                    // Success skips the folder without a message line.
                                    if (GetWriteLock(ref lockFile, currentFolderPath, false, string.Empty).Equals(AutoloaderCacheCode.Success))
                                    {
                                        DirectoryInfo folderInfo = new DirectoryInfo(currentFolderPath);
                                        if (mockDelete)
                                        {
                                            sb.AppendLine(string.Format("[MOCK] Successfully deleted {0}",
                                                folderInfo.FullName));

                                            // Mock mode deletes nothing but its own lock, leaving
                                            // the folder as it was.
                                            new FileInfo(lockFile).Delete();
                                        }
                                        else
                                        {
                                            // Recursive delete removes the folder together with
                                            // the write lock created inside it.
                                            folderInfo.Delete(true);
                                            sb.AppendLine(string.Format("Successfully deleted {0}",
                                                folderInfo.FullName));
                                        }

                                        //Flag that at least one file got deleted.
                                        success = true;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    sb.AppendLine(ex.Message);
                                }
                            }
                            else
                            {
                                sb.AppendLine("Directory not found: " + currentFolderPath);
                            }
                        }
                    }
                    else
                    {
                        sb.AppendLine("Directory not found: " + currentFolderPath);
                    }
                }
            }

            // Paths that resolve outside the root are skipped without any message.
            foreach (string fileName in filesToDelete)
            {
                //Deletes the corresponding ZIP or manual file
                string currentFileName = fileName;
                if (ValidateCachePath(ref currentFileName))
                {
                    FileInfo fileInfo = new FileInfo(currentFileName);
                    if (fileInfo.Exists)
                    {
                        try
                        {
                            if (mockDelete)
                            {
                                sb.AppendLine(string.Format("[MOCK] Successfully deleted {0}",
                                    fileInfo.FullName));
                            }
                            else
                            {
                                fileInfo.Delete();
                                sb.AppendLine(string.Format("Successfully deleted {0}",
                                    fileInfo.FullName));
                            }

                            //Flag that at least one file got deleted.
                            success = true;
                        }
                        catch (Exception ex)
                        {
                            sb.AppendLine(ex.Message);
                        }
                    }
                    else
                    {
                        sb.AppendLine("File not found: " + fileInfo.FullName);
                    }
                }
            }

            //Make sure we are returning exactly 1 row per folder/file we are deleting.
            message = sb.ToString();
            return success;
        }

        #endregion

        #region IAutoloaderCacheDataAccess Private Helper Member
        /// <summary>
        /// Overload that creates a missing folder.
        /// </summary>
        private AutoloaderCacheCode CacheDirectoryExists(string sCachePath)
        {
            return CacheDirectoryExists(sCachePath, true);
        }

        /// <summary>
        /// Probes a folder with retries on exceptions. A missing folder gives NeedWriteLock whether
        /// or not it was created, so a fresh folder is treated as needing content; Error comes only
        /// after all attempts threw.
        /// </summary>
        private AutoloaderCacheCode CacheDirectoryExists(string sCachePath, bool createFolderIfDoesNotExist)
        {
            int iTempLoop = m_iLoopCounter;
            AutoloaderCacheCode cacheCode = AutoloaderCacheCode.None;
            while(cacheCode == AutoloaderCacheCode.None)
            {
                try
                {
                    // The path is lower-cased and trimmed first, so a folder created here gets a
                    // lower-case name; on a case-insensitive file system an existing folder in any
                    // case is still found.
                    sCachePath = sCachePath.ToLower().Trim();
                    DirectoryInfo diCachePath = new DirectoryInfo(sCachePath);
                    if (!diCachePath.Exists)
                    {
                        if (createFolderIfDoesNotExist)
                        {
                            diCachePath.Create();
                        }

                        cacheCode = AutoloaderCacheCode.NeedWriteLock;
                    }
                    else
                    {
                        cacheCode = AutoloaderCacheCode.Success;
                    }
                }
                catch (Exception exc)
                {
                    PostMessage("There was an error creating/validating the cache directory (" + sCachePath + ").", "CacheDirectoryExists");
                    PostMessage(exc);
                    iTempLoop--;
                    if (iTempLoop == 0)
                    {
                        cacheCode = AutoloaderCacheCode.Error;
                    }
                    else
                        Thread.Sleep(500);
                }
            }

            return cacheCode;
        }

        /// <summary>
        /// Normalizes a path under the root and checks it lies there. With root "D:\cache": "\pk\a"
        /// becomes "D:\cache\pk\a"; "pk" becomes "D:\cache\pk"; a rooted "E:\x" or a UNC "\\srv\x"
        /// is kept as is and then fails the prefix test. Returns false, without rewriting, when the
        /// root directory does not exist.
        /// </summary>
        private bool ValidateCachePath(ref string CachePath)
        {
            //Always make the cache path the cache if there is a cache...
            //This will help us debug problems where who knows what directory
            //we are being set to.
            bool bValid = false;
            if (Directory.Exists(m_sAutoLoaderCacheDirectory))
            {
                // A single leading backslash marks a root-relative path; a double one is a UNC
                // path and is left for the rooted case.
                if (CachePath.StartsWith(@"\") && !CachePath.Remove(0, 1).StartsWith(@"\"))
                {
                    CachePath = m_sAutoLoaderCacheDirectory + CachePath;
                }
                else if (!System.IO.Path.IsPathRooted(CachePath))
                {
                    CachePath = m_sAutoLoaderCacheDirectory + System.IO.Path.DirectorySeparatorChar + CachePath;
                }
                // The comparison is a case-insensitive prefix test on the text of the path.
                if (CachePath.ToUpper().StartsWith(m_sAutoLoaderCacheDirectory.ToUpper()))
                {
                    bValid = true;
                }
                else
                {
                    PostMessage("The cache path(" + CachePath + ") is not in the correct format.",
                        "ValidateCachePath");
                }
            }

            return bValid;
        }

        /// <summary>
        /// With a positive FileCount the counts must match exactly; with zero or less any folder
        /// holding at least one counted file passes. Errors are added only when a list is supplied.
        /// </summary>
        private bool ValidateUnzippedCacheFileCount(DirectoryInfo diCachePath, int FileCount, List<string> BrandNamesToSkip, ref List<string> cacheValidationErrors)
        {
            bool bValidated = false;
            int iFilesFound = GetFileCount(diCachePath, BrandNamesToSkip);
            if (FileCount > 0)
            {
                if (FileCount == iFilesFound)
                {
                    bValidated = true;
                }
                else if (cacheValidationErrors != null)
                {
                    cacheValidationErrors.Add("File count mismatch error for " + diCachePath);
                }
            }
            else
            {
                if (iFilesFound > 0)
                {
                    bValidated = true;
                }
                else if (cacheValidationErrors != null)
                {
                    cacheValidationErrors.Add("File count mismatch error for " + diCachePath);
                }
            }
            return bValidated;
        }

        /// <summary>
        /// Both call sites check HasValue before calling, so Value is always set here.
        /// </summary>
        private bool ValidateUnzippedCacheFileSize(DirectoryInfo cachePath, List<string> brandNamesToSkip, long? fileChunkSize, ref List<string> cacheValidationErrors)
        {
            bool bValidated = false;
            long totalSize = 0;
            totalSize = GetTotalFileSize(cachePath, brandNamesToSkip);
            // Total bytes of all files outside the skipped folders must equal the expected size
            // exactly.
            if (fileChunkSize.Value.Equals(totalSize))
            {
                bValidated = true;
            }
            else if (cacheValidationErrors != null)
            {
                cacheValidationErrors.Add("File chunk sizes do not match for " + cachePath);
            }

            return bValidated;
        }

        /// <summary>
        /// Same count rule as ValidateUnzippedCacheFileCount, applied to files matching
        /// "*FileFormat*".
        /// </summary>
        private bool ValidateCacheFileCount(DirectoryInfo diCachePath, string FileFormat, int FileCount, ref List<string> cacheValidationErrors, bool includeSubFolders)
        {
            bool bValidated = false;
            int iFilesFound = (GetFileArray(diCachePath, FileFormat, includeSubFolders)).Length;
            if (FileCount > 0)
            {
                if (FileCount == iFilesFound)
                {
                    bValidated = true;
                }
                else if (cacheValidationErrors != null)
                {
                    cacheValidationErrors.Add("File count mismatch error for " + diCachePath + @"\" + FileFormat);
                }
            }
            else
            {
                if (iFilesFound > 0)
                {
                    bValidated = true;
                }
                else if (cacheValidationErrors != null)
                {
                    cacheValidationErrors.Add("File count mismatch error for " + diCachePath + @"\" + FileFormat);
                }
            }
            return bValidated;
        }

        private bool ValidateCacheFileSize(DirectoryInfo diCachePath, string FileFormat, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders)
        {
            bool bValidated = false;
            FileInfo[] arrFiles = GetFileArray(diCachePath, FileFormat, includeSubFolders);
            long fileSize = 0;
            foreach (FileInfo file in arrFiles)
            {
                fileSize += file.Length;
            }
            if (fileChunkSize.Value.Equals(fileSize))
            {
                bValidated = true;
            }
            else if (cacheValidationErrors != null)
            {
                cacheValidationErrors.Add("File chunk sizes do not match for " + diCachePath + @"\" + FileFormat);
            }

            return bValidated;
        }
        
        /// <summary>
        /// Turns a format into a "contains" wildcard: leading and trailing backslashes and
        /// asterisks are stripped and the rest is wrapped in "*". For example "\*.zip*" becomes
        /// "*.zip*", which also matches chunk names like "data.zip.3"; null or empty gives "*".
        /// </summary>
        private string UpdateFileFormatForSearch(string FileFormat)
        {
            string sFormat = "*";
            if (FileFormat != null && FileFormat.Length > 0)
            {
                // Only the ends are trimmed; wildcards inside the format stay as they are.
                sFormat = sFormat + FileFormat.TrimStart(new char[] { '\\', '*' }).TrimEnd(new char[] { '\\', '*' }) + "*";
            }
            return sFormat;
        }

        /// <summary>
        /// Counts all files below diCache recursively, then subtracts the recursive count of each
        /// skip folder found directly below it. Example: 10 files in total and a skip folder "b"
        /// holding 3 give 7. Names that do not exist are ignored, and a name listed twice is
        /// subtracted twice.
        /// </summary>
        private int GetFileCount(DirectoryInfo diCache, List<string> FoldersToSkip)
        {
            int iRet = 0;
                        
            // Searching for and calculating the count of all the files,
            // including the files of the sub-directories.
            iRet = diCache.GetFiles("*", SearchOption.AllDirectories).Length;

            // Removing the count of all the files belonging 
            // to the folders that needs to be skipped. 
            if (FoldersToSkip != null)
            {
                foreach (string sFolder in FoldersToSkip)
                {
                    // Calculating the count of the files in each of the folders
                    // that need to be skipped. 
                    DirectoryInfo diFolderToSkip 
                            = new DirectoryInfo(diCache.FullName + @"\" + sFolder);
                    // Only a folder directly under diCache matches; a same-named folder deeper
                    // down is still counted.
                    if (diFolderToSkip.Exists)
                    {
                        iRet = iRet - diFolderToSkip.GetFiles("*", SearchOption.AllDirectories).Length;
                    }
                }
            }
            
            return iRet;
        }

		/// <summary>
		/// Byte-size counterpart of the count above: total length of all files minus the lengths
		/// under each existing skip folder.
		/// </summary>
		private long GetTotalFileSize(DirectoryInfo diCache, List<string> FoldersToSkip)
        {
            long lRet = 0;
                        
            // Searching for and calculating the size of all the files,
            // including the files of the sub-directories.
            foreach (FileInfo file in diCache.GetFiles("*", SearchOption.AllDirectories))
            {
                lRet += file.Length;
            }

            // Removing the size of all the files belonging 
            // to the folders that needs to be skipped. 
            if (FoldersToSkip != null)
            {
                foreach (string sFolder in FoldersToSkip)
                {
                    // Calculating the size of the files in each of the folders
                    // that need to be skipped. 
                    DirectoryInfo diFolderToSkip 
                            = new DirectoryInfo(diCache.FullName + @"\" + sFolder);
                    if (diFolderToSkip.Exists)
                    {
                        FileInfo[] arrFilesSkipped = diFolderToSkip.GetFiles("*", SearchOption.AllDirectories);
                        foreach (FileInfo file in arrFilesSkipped)
                        {
                            lRet -= file.Length;
                        }
                    }
                }
            }
            
            return lRet;
        }

        /// <summary>
        /// Top-level files only, matched with the "*FileFormat*" pattern.
        /// </summary>
        private int GetFileCount(DirectoryInfo diCache, string FileFormat)
        {
          string sFormat = UpdateFileFormatForSearch(FileFormat);

          return diCache.GetFiles(sFormat).Length;
        }

        /// <summary>
        /// Recurses into subfolders only when includeSubFolders is set.
        /// </summary>
        private FileInfo[] GetFileArray(DirectoryInfo diCache, string FileFormat, bool includeSubFolders)
        {
            string sFormat = UpdateFileFormatForSearch(FileFormat);

            SearchOption soSearchOptions = (includeSubFolders) ? SearchOption.AllDirectories 
                                                                : SearchOption.TopDirectoryOnly;
            return diCache.GetFiles(sFormat, soSearchOptions);
        }

        /// <summary>
        /// Deletes a file with retries. A file that no longer exists counts as deleted; a null
        /// argument returns false. After the last failed attempt the error is logged and false
        /// returned.
        /// </summary>
        private bool DeleteFile(FileInfo fiFileToDelete)
        {
            bool bDeleted = false;
            int iTempLoop = m_iLoopCounter;

            if (fiFileToDelete == null)
            {
                return false;
            }

            bool bKeepTrying = true;
            while (bKeepTrying)
            {
                try
                {
                    // The existence check keeps a file removed by another process from being
                    // counted as a failure.
                    if (fiFileToDelete.Exists)
                        fiFileToDelete.Delete();
                    bKeepTrying = false;
                    bDeleted = true;
                }
                catch (Exception exc)
                {
                    iTempLoop--;
                    if (iTempLoop == 0)
                    {
                        bKeepTrying = false;
                        PostMessage("Could not delete file " + fiFileToDelete.Name + "...exiting.", "DeleteFile");
                        PostMessage(exc);
                    }
                    else
                    {
                        System.Threading.Thread.Sleep(500);
                        PostMessage("Could not delete file " + fiFileToDelete.Name + "...trying again.", "DeleteFile");
                        PostMessage(exc);
                    }
                }
            }

            return bDeleted;
        }

        /// <summary>
        /// Checks File.ver against an expected version, retrying only when reading throws. Null,
        /// empty or "-1" skip the check entirely and return Success.
        /// </summary>
        private AutoloaderCacheCode ValidateVersionFile(DirectoryInfo diPath, string FileVersion)
        {
            AutoloaderCacheCode acc = AutoloaderCacheCode.Error;
            //File version of null means invalid.  Version
            //of -1 or "" mean don't bother with validation.
            if (FileVersion == null || FileVersion.Length == 0 || FileVersion == "-1")
            {
                return AutoloaderCacheCode.Success;
            }

            int iTempLoop = m_iLoopCounter;
            acc = AutoloaderCacheCode.None;
            while (acc == AutoloaderCacheCode.None)
            {
                try
                {
					// The file is read fresh on each attempt, so a marker being rewritten by
					// another process can succeed on a later try.
					FileInfo fiVersionFile = new FileInfo(diPath.FullName + @"//" + VERSION_FILE);
                    if (fiVersionFile.Exists)
                    {
                        string sVersion = ReadTextFile(fiVersionFile);
                        // Content "v2:1.4" matches version "1.4"; "v2:1.5" or a marker without the
                        // "v2:" prefix gives NeedWriteLock, telling the caller to rewrite it.
                        if (!string.IsNullOrEmpty(sVersion) 
                            && sVersion.StartsWith(VERSION_FILE_VERSION)
                            && sVersion.EndsWith(FileVersion))
                        {
                            acc = AutoloaderCacheCode.Success;
                        }
                        else
                        {
                            //The version file is out of date and the we should be able to update it!
                            acc = AutoloaderCacheCode.NeedWriteLock; 
                        }
                    }
                    else
                    {
                        //We should be able to create, so return NeedWriteLock.
                        acc = AutoloaderCacheCode.NeedWriteLock; 
                    }
                }
                catch (Exception exc)
                {
                    iTempLoop--;
                    if (iTempLoop == 0)
                    {
                        acc = AutoloaderCacheCode.Error;
                        PostMessage("Error reading version file...exiting.", "CheckVersionFile");
                        PostMessage(exc);
                    }
                    else
                    {
                        System.Threading.Thread.Sleep(500);
                        PostMessage("Error reading version file...trying again.", "CheckVersionFile");
                        PostMessage(exc);
                    }
                }
            }

            return acc;
        }
        
        /// <summary>
        /// Convenience form that discards the lock count.
        /// </summary>
        private bool WriteLockExists(string CachePath)
        {
            int numLock = 0;
            return WriteLockExists(CachePath, ref numLock);
        }

        /// <summary>
        /// Reports whether a folder's top level holds any write lock, deleting locks whose creation
        /// time is a day or more old before the final count. Example: two locks, one created 25
        /// hours ago, leave NumberOfLocks at 1 and return true. A missing folder returns false and
        /// leaves NumberOfLocks as the caller passed it.
        /// </summary>
        private bool WriteLockExists(string CachePath, ref int NumberOfLocks)
        {
            bool bRet = false;
            DirectoryInfo diCachePath = new DirectoryInfo(CachePath);

            //If the cache directory no longer exists then return
            //quickly because no write lock is going to exist.
            if (!diCachePath.Exists)
            {
                // GetFiles would throw on a missing folder, so the check avoids that.
                return false;
            }

            // Only the top level is searched; locks in subfolders are not seen.
            FileInfo[] fiFiles = diCachePath.GetFiles("*" + WRITE_LOCK_EXT);
            NumberOfLocks = fiFiles.Length;
            if (NumberOfLocks > 0)
            {
                //Delete any old write lock files.  They should have only existed
                //for a few seconds/minutes so they must be old.
                DateTime dCheck = DateTime.Now;
                // Age is measured from local creation time, so a lock dated at or before this
                // moment one day ago counts as stale.
                DateTime dExpire = dCheck.AddDays(-1);
                foreach (FileInfo fi in fiFiles)
                {
                    if (fi.CreationTime <= dExpire)
                    {
                        DeleteFile(fi);
                    }
                }

                //After cleanup recount write locks.
                NumberOfLocks = diCachePath.GetFiles("*" + WRITE_LOCK_EXT).Length;
                if (NumberOfLocks > 0)
                {
                    bRet = true;
                }
            }

            return bRet;
        }

        /// <summary>
        /// Byte overload; the string argument passed on is null.
        /// </summary>
        private bool CreateFile(string FileName, byte[] FileData)
        {
            return CreateFile(FileName, null, FileData);
        }

        private bool CreateFile(string FileName, string sFileData)
        {
            return CreateFile(FileName, sFileData, null);
        }

        /// <summary>
        /// Writes bytes when FileData is set, otherwise the text when it is non-empty, creating the
        /// parent folder as needed and overwriting any existing file. When both are empty nothing
        /// is written but true is still returned. Each exception costs one attempt, with a 500 ms
        /// pause between attempts.
        /// </summary>
        private bool CreateFile(string FileName, string sFileData, byte[] FileData)
        {
            FileInfo fiFile = new FileInfo(FileName);
            int iTempLoop = m_iLoopCounter;
            bool bRet = false;
            bool bKeepTrying = false;
            // The loop runs while bKeepTrying is false; it is set true after a successful write or
            // when attempts run out.
            while (!bKeepTrying)
            {
                try
                {
                    if (!fiFile.Directory.Exists)
                    {
                        fiFile.Directory.Create();
                    }
                    // Byte data takes precedence when both kinds are supplied.
                    if (FileData != null)
                    {
                        File.WriteAllBytes(fiFile.FullName, FileData);
                    }
                    else if (!string.IsNullOrEmpty(sFileData))
                    {
                        File.WriteAllText(fiFile.FullName, sFileData);
                    }
                    bRet = true;
                    bKeepTrying = true;
                }
                catch (Exception exc)
                {
                    iTempLoop--;
                    if (iTempLoop == 0)
                    {
                        bKeepTrying = true;
                        PostMessage("ERROR: Could not create file " + fiFile.Name + "...exiting.", "CreateFile");
                        PostMessage(exc);
                    }
                    else
                    {
                        System.Threading.Thread.Sleep(500);
                        PostMessage("Could not create file " + fiFile.Name + "...trying again.", "CreateFile");
                        PostMessage(exc);
                    }
                }
            }

            return bRet;
        }

        /// <summary>
        /// Returns the whole file as text; exceptions from opening or reading go to the caller,
        /// whose retry or catch handles them.
        /// </summary>
        private string ReadTextFile(FileInfo TextFile)
        {
            string txt = string.Empty;
            using (StreamReader sr = TextFile.OpenText())
            {
                txt = sr.ReadToEnd();
            }

            return txt;
        }

        /// <summary>
        /// Read-lock counterpart of WriteLockExists with the same one-day cleanup and recount.
        /// </summary>
        private bool ReadLockExists(string CachePath)
        {
            bool bRet = false;
            DirectoryInfo diCachePath = new DirectoryInfo(CachePath);
            // There is no existence check here, so a missing folder makes GetFiles throw
            // DirectoryNotFoundException; the shown caller only gets here after confirming the
            // folder exists.
            FileInfo[] fiFiles = diCachePath.GetFiles("*" + READ_LOCK_EXT);
            if (fiFiles.Length > 0)
            {
                //Delete any old read lock files.  They should have only existed
                //for a few seconds so they must be old.
                DateTime dCheck = DateTime.Now;
                DateTime dExpire = dCheck.AddDays(-1);
                foreach (FileInfo fi in fiFiles)
                {
                    if (fi.CreationTime <= dExpire)
                    {
                        DeleteFile(fi);
                    }
                }

                if (diCachePath.GetFiles("*" + READ_LOCK_EXT).Length > 0)
                {
                    bRet = true;
                }
            }

            return bRet;
        }
        #endregion

        #region Debug/Logging Methods
        /// <summary>
        /// Forwards the exception's message, source and stack trace.
        /// </summary>
        private void PostMessage(Exception e)
        {
            PostMessage(e.Message, e.Source, e.StackTrace);
        }

        private void PostMessage(string Message)
        {
            PostMessage(Message, string.Empty, string.Empty);
        }

        private void PostMessage(string Message, string Source)
        {
            PostMessage(Message, Source, string.Empty);
        }

        /// <summary>
        /// Every overload ends here; the message is dropped when Log is null or logging is
        /// disabled.
        /// </summary>
        private void PostMessage(string Message, string Source, string StackTrace)
        {
            // Exceptions raised by the log are swallowed, so a failing log never changes the
            // result of a cache operation.
            try
            {
                if (m_oLog != null && m_bAllowLogging)
                {
                    m_oLog.PostMessage(Message, Source, StackTrace);
                }
            }
            catch 
            {
            }
        }
        #endregion
    }
}
