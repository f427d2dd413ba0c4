using System.Collections.Generic;

namespace ZALDETIA.Autoloader
{
    /// <summary>
    /// Contract for the local shared file cache: validating cached files, taking and releasing lock
    /// files, and copying and writing files.
    /// </summary>
    public interface IAutoloaderCacheDataAccess
    {

        /// <summary>
        /// Takes the cache root directory; the other members receive cache paths as arguments.
        /// </summary>
        void Init(string AutoLoaderCacheDirectory);

        /// <summary>
        /// cacheValidationErrors is passed by ref so the method can add to or replace the caller's
        /// list.
        /// </summary>
        AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref List<string> cacheValidationErrors, bool createFolderIfDoesNotExist);

        /// <summary>
        /// Same check without the createFolderIfDoesNotExist flag.
        /// </summary>
        AutoloaderCacheCode IsCacheDataValid(string cachePath, string fileName, ref List<string> cacheValidationErrors);

        /// <summary>
        /// fileChunkSize is nullable, so callers may omit a chunk size.
        /// </summary>
        AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders, bool createFolderIfDoesNotExist);

        /// <summary>
        /// Same check without the createFolderIfDoesNotExist flag.
        /// </summary>
        AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders);

        AutoloaderCacheCode GetFileCount(ref int FileCount, string CachePath, string FileFormat);
        /// <summary>
        /// On success the lock identifier comes back through ReadLock. It takes the same validation
        /// inputs as IsCacheDataValid, so the result can also be NeedReadLock or NeedWriteLock
        /// instead of Success.
        /// </summary>
        AutoloaderCacheCode GetReadLock(ref string ReadLock, string CachePath, string FileFormat, int FileCount, string FileVersion, long? fileChunkSize, ref List<string> cacheValidationErrors, bool includeSubFolders);
        /// <summary>
        /// DeleteOldFiles and OldFilesFormat let the writer clear files matching a pattern while it
        /// holds the lock.
        /// </summary>
        AutoloaderCacheCode GetWriteLock(ref string WriteLock, string sCachePath, bool DeleteOldFiles, string OldFilesFormat);
        /// <summary>
        /// Takes the string returned by GetReadLock or GetWriteLock.
        /// </summary>
        bool RemoveLock(string LockFile);
        AutoloaderReturnCode GetPKManifest(out string pkManifest, string filePathName);
        AutoloaderReturnCode GetManualImageManifest(out string manualImageManifest, string filePathName);

        // for PK DLL and image file upload, just get the file from the zippath given.
        bool GetFileChunkNZip(ref byte[] FileChunk, string fileName, int iChunkSize);
        /// <summary>
        /// FileZipType is passed by value here, while the global cache and server versions return
        /// it by ref.
        /// </summary>
        bool GetFileChunkNCompress(ref byte[] FileChunk, string sRelativePath, int index, int FileZipType);

        // Write a zipped file to the cache on demand.	
        bool WriteFileToCache(string sRelativePath, byte[] Data);

        /// <summary>
        /// Overload that takes text instead of bytes.
        /// </summary>
        bool WriteFileToCache(string sRelativeFilePath, string fileData);

        bool UpdateVersionFile(string VersionDirectory, string VersionData);

        /// <summary>
        /// Returns only a bool, so callers cannot tell which locks were removed.
        /// </summary>
        bool ClearOldCacheLocks();

        /// <summary>
        /// Both copy methods share a signature; direction is given only by the method name.
        /// </summary>
        bool CopyFilesFromCache(string CachePath, string DestinationFolder, List<string> FoldersToSkip);
        bool CopyFilesToCache(string CachePath, string DestinationFolder, List<string> FoldersToSkip);

        //used by the cache transfer manager to determine if the unzipped files in the cache are valid and therefore don't
        //need to be updated by the autoloader
        AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNames);

        /// <summary>
        /// Overload that also checks chunk size and reports errors through the ref list.
        /// </summary>
        AutoloaderCacheCode IsUnzippedCacheDataValid(string CachePath, int FileCount, List<string> BrandNames, long? fileChunkSize, ref List<string> cacheValidationErrors);

        /// <summary>
        /// This method is used by the Autoloader's cache transfer thread to copy the zipped files from the temporary download location to the shares cache.
        /// It does this in chunks so that it can 1 - have better performance and 2 - so that it can update how much has been copied to be able to show the splash progress
        /// </summary>
        /// <returns>true if successfull</returns>
        bool CopyFileChunkFromCache(string cacheFile, string destinationFilePath, int fileSize);
    }
}
