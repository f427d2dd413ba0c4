/*
 * Contract for reading a shared global cache: Init takes its location and credentials, then files
 * are fetched in zipped or compressed chunks and the cache checked for validity.
 */
namespace ZALDETIA.Autoloader
{
    public interface IAutoloaderGlobalCacheDataAccess
    {
        void Init(string sGlobalCacheLocation, string sGlobalCacheUser, string sGlobalCachePassword, string sGlobalCacheDomain);

        bool GetFileChunkNZip(ref byte[] fileChunk, string fileName, int chunkSize);

        bool GetFileChunkNCompress(ref byte[] fileChunk, string relativePath, int index, ref int fileZipType);

        bool IsKillFileExist();

        bool IsGlobalDataCacheValid(string filePath, int fileCount, string fileVersion);

        bool DoesCacheExist(string CachePath);
    }
}
