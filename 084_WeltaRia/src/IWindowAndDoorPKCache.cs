namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// The window-and-door PK cache as the application object sees it: saved at exit, and its
    /// hits and misses read for the performance log.
    /// </summary>
    public interface IWindowAndDoorPKCache
    {
        void Save(string filePath);
        int GetPKCacheHits(LimitedCachingObjectType objectType);
        int GetPKCacheMisses(LimitedCachingObjectType objectType);
        void ClearCacheHitsAndMisses();
    }
}
