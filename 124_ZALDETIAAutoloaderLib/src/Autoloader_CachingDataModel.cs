/*
 * Defines the contract a cache backend implements for the autoloader's file cache, plus enums for
 * the cache role, cache location kind, download source and download method. The interface only
 * declares members. Validation, file-count and lock requests report an AutoloaderCacheCode and
 * hand their data back through ref parameters, while most of the other members return a bool
 * success flag. GetReadLock and GetWriteLock fill a ref lock string of the kind RemoveLock
 * accepts. AcquireCacheManagerLock gives out the file path that ReleaseCacheManagerLock takes.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using ZALDETIA.AutoloaderLib;
using Ionic.Zip;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// This is an interface for Autoloader File caching.  You will need to implement this interface for your cache.
    /// </summary>
    public interface IAutoloaderCacheDataAccess
    {
        void Init(string AutoLoaderCacheDirectory);
        /// <summary>
        /// Four overloads validate cached data. Two take a single file name, and two take a file
        /// format with an expected count, version and optional chunk size. Each pair differs only
        /// by createFolderIfDoesNotExist. The ref list carries validation messages back to the
        /// caller.
        /// </summary>
        AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref List<string> cacheValidationErrors, bool createFolderIfDoesNotExist);
        AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref List<string> cacheValidationErrors);
        AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders, bool createFolderIfDoesNotExist);
        AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders);
        AutoloaderCacheCode GetFileCount(ref int FileCount, string CachePath, string FileFormat);
        /// <summary>
        /// Takes the same expected count, version, chunk size and subfolder flag as
        /// IsCacheDataValid, and returns the lock through ReadLock.
        /// </summary>
        AutoloaderCacheCode GetReadLock(ref string ReadLock, string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize,ref List<string> cacheValidationErrors, bool includeSubFolders);
        AutoloaderCacheCode GetWriteLock(ref string WriteLock, string sCachePath, bool DeleteOldFiles, string OldFilesFormat);
        bool RemoveLock(string LockFile);
        AutoloaderReturnCode GetPKManifest(out string pkManifest, string filePathName);
        AutoloaderReturnCode GetManualImageManifest(out string manualImageManifest, string filePathName);
        /// <summary>
        /// There are two chunk readers. One sizes a chunk by byte count, and the other picks a
        /// chunk by index and a numeric zip type. Both fill the ref byte array.
        /// </summary>
        bool GetFileChunkNZip(ref byte[] FileChunk, string fileName, long iChunkSize);
        bool GetFileChunkNCompress(ref Byte[] FileChunk, string sRelativePath, int index, int FileZipType);
        /// <summary>
        /// Both overloads address content by a path relative to the cache: one takes raw bytes, the
        /// other text.
        /// </summary>
        bool WriteFileToCache(string sRelativePath, Byte[] Data);
        bool WriteFileToCache(string sRelativeFilePath, string fileData);
        bool UpdateVersionFile(string VersionDirectory, string VersionData);
        bool ClearOldCacheLocks();
        bool CopyFilesFromCache(string CachePath, string DestinationFolder, List<string> FoldersToSkip);
        bool CopyFilesToCache(string CachePath, string DestinationFolder, List<string> FoldersToSkip);
        AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNames);
        /// <summary>
        /// Adds an optional chunk size and a ref list for validation messages to the shorter
        /// overload.
        /// </summary>
        AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNames, long? fileChunkSize, ref List<string> cacheValidationErrors);
        bool CopyFileChunkFromCache(string cacheFile, string destinationFilePath, long fileSize);
        IEnumerable<string> FindDirectoriesInCache(string cachePath, bool checkManualFiles, bool imageFiles);
        /// <summary>
        /// mockDelete defaults to false, so a caller that omits it asks for a real deletion.
        /// </summary>
        bool TryDeletingFilesFoldersInCache(IEnumerable<string> foldersToDelete, IEnumerable<string> filesToDelete, out string message, bool mockDelete = false);
        /// <summary>
        /// lockedUserName, lockedUserID and lockedMachineName describe a lock holder. lockedUserID
        /// is a nullable Guid, so it can be absent.
        /// </summary>
        bool AcquireCacheManagerLock(string cachePath, string userName, Guid userID, out string lockedUserName, out Guid? lockedUserID, out string lockedMachineName, out string message, out string cacheManagerLockFile);
        void ReleaseCacheManagerLock(string cacheManagerLockFile);
    }

    public enum CacheRoles
    {
        UpdateFromServer,
        UpdateFromCacheOnly,
        UpdateFromServerAndPopulateFullCache, //Update from server, but download the full product catalog size (regardless of whether it is in the range) to the cache location.
    };

    public enum CacheTypes
    {
        None,
        Local,
        Network
    };

    /// <summary>
    /// The values are distinct powers of two, so they can be combined as bits. FromCache |
    /// FromGlobalCache is 6, which matches no single member. Without a Flags attribute, ToString
    /// prints such a mix as a number.
    /// </summary>
    public enum DownloadSources
    {
        None = 0,
        FromServer = 1,
        FromCache = 2,
        FromGlobalCache = 4,
    };

    public enum DownloadType
    {
        None,
        Copy,
        Zipped,
        Chunked,
        ChunkedNZipped,
        ChunkedNCompressed,
    };

}
