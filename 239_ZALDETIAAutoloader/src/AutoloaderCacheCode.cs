/*
 * Result codes returned by the cache data access methods, such as IsCacheDataValid.
 */
namespace ZALDETIA.Autoloader
{
    public enum AutoloaderCacheCode
    {
        None, //0
        Success,//1
        NeedReadLock,//2
        NeedWriteLock,//3
        Error//4
    };
}
