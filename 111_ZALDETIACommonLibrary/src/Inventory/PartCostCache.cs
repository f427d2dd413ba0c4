using System;
using System.Runtime.Caching;
using CommonLibraryResources;

namespace ZALDETIA.CommonLibrary.Inventory
{
    /// <summary>
    /// Short-lived part costs held in the process-wide default MemoryCache.
    /// </summary>
    public static class PartCostCache
    {
        #region Private Fields

        private static readonly MemoryCache _cache;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes the <see cref="PartCostCache"/> class.
        /// </summary>
        static PartCostCache()
        {
            // MemoryCache.Default is shared across the process, which is why keys carry the
            // "PartCost_" prefix.
            _cache = MemoryCache.Default;
        }

        #endregion

        #region Public Methods

        public static PartCost GetCachedItem(string key)
        {
            // A null or empty key, as used for special order parts, always misses the cache.
            if (String.IsNullOrEmpty(key))
            {
                return null;
            }

            var cachedItem = _cache.Get(key);

            if (cachedItem == null)
            {
                return null;
            }

            return (PartCost)cachedItem;
        }

        /// <summary>
        /// Items default to a 5 minute expiry, the cache does not go much longer than that in normal use,
        /// several order entry windows using parts being changed should be able to get some value from this.
        /// </summary>
        /// <param name="key"></param>
        /// <param name="partCost"></param>
        public static void SetCachedItem(String key, PartCost partCost)
        {
            // The expiry is absolute, so reading an item does not extend its life.
            SetCachedItem(key, partCost, DateTime.Now.AddMinutes(5));
        }

        public static void SetCachedItem(string key, PartCost partCost, DateTimeOffset absoluteExpiration)
        {
            _cache.Set(key, partCost, absoluteExpiration);
        }

        #endregion
    }
}
