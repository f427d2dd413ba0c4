using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Caching;
using ApplicationQuery.Caching;

namespace ApplicationQuery.Broker
{
    /// <summary>
    /// Used for external caching to minimize the number of built Context Trees that need to be build
    /// which will result in an overall reduction in the rework required to provide with custom data
    /// </summary>
    public class Net4Cache<T> : BaseCache<T> where T : class
    {
        #region Members
        /// <summary>
        /// Either a private MemoryCache owned here, or a shared cache supplied by the caller.
        /// </summary>
        private ObjectCache _cache;
        /// <summary>
        /// True only when this instance created the cache. This decides whether Clear and Dispose
        /// may touch it.
        /// </summary>
        private bool _canClear;
        #endregion

        #region Constructors
        public Net4Cache()
            : base()
        {
            // Each instance gets its own MemoryCache named "cache"; the name does not make
            // instances share data.
            _cache = new MemoryCache("cache");
            _canClear = true;
        }

        public Net4Cache(ObjectCache cache)
        {
            _cache = cache;
            _canClear = false;
        }
        #endregion

        #region SmartCache Overrides
        #region Members
        /// <summary>
        /// Whether or not the underlying cache supports absolute expiration
        /// </summary>
        public override bool SupportsAbsoluteExpiration { get { return true; } }

        /// <summary>
        /// Whether or not the underlying cache supports regions
        /// </summary>
        public override bool SupportsPartitioning { get { return (_cache.DefaultCacheCapabilities & DefaultCacheCapabilities.CacheRegions) == DefaultCacheCapabilities.CacheRegions; } }

        /// <summary>
        /// Whether or not the underlying cache supports sliding expiration
        /// </summary>
        public override bool SupportsSlidingExpiration { get { return true; } }
        #endregion

        #region Methods
        /// <summary>
        /// Clear out the cache and all content in it
        /// </summary>
        public override void Clear()
        {
            // A shared cache is never cleared here, since that would wipe entries that belong to
            // other users of it.
            if (_canClear)
            {
                var oldCache = _cache as IDisposable;
                if (oldCache != null)
                {
                    // The new cache is set before the old one is disposed, so _cache never points
                    // at a disposed cache.
                    _cache = new MemoryCache("cache");
                    oldCache.Dispose();
                }
            }
        }

        /// <summary>
        /// Gets an item from the cache, if it exists
        /// </summary>
        /// <param name="key">the key of the item</param>
        /// <returns>The item, or null if it could not be found</returns>
        public override T Get(string key)
        {
            return _cache.Get(key) as T;
        }

        /// <summary>
        /// Gets an item from the cache, if it exists
        /// </summary>
        /// <param name="partition">the partition in which to find the item</param>
        /// <param name="key">the key of the item</param>
        /// <returns>The item, or null if it could not be found</returns>
        public override T Get(string partition, string key)
        {
            // MemoryCache throws NotSupportedException when a region name is given, so the
            // partition overloads fail with MemoryCache.Default.
            return _cache.Get(key, partition) as T;
        }


        /// <summary>
        /// Removes an item from the cache, with the key given
        /// </summary>
        /// <param name="key">the key of the item to remove</param>
        /// <returns>true if the item was in the cache, false otherwise</returns>
        public override bool Remove(string key)
        {
            return _cache.Remove(key) != null;
        }

        /// <summary>
        /// Removes an item from the cache, with the key and partition given
        /// </summary>
        /// <param name="partition">the partition of the item to remove</param>
        /// <param name="key">the key of the item to remove</param>
        /// <returns>true if the item was in the cache, false otherwise</returns>
        public override bool Remove(string partition, string key)
        {
            return _cache.Remove(key, partition) != null;
        }


        /// <summary>
        /// Determines whether the cache contains a specified item, by key.
        /// </summary>
        /// <param name="key">the key of the item to find</param>
        /// <returns></returns>
        public override bool TryGetValue(string key, out T data)
        {
            data = null;
            // Contains then Get can race with expiry; the null check on return covers an entry
            // that expired in between.
            if (_cache.Contains(key))
            {
                data = _cache.Get(key) as T;
            }
            return (data != null);
        }

        /// <summary>
        /// Determines whether the cache contains a specified item in a specified partition, by key.
        /// </summary>
        /// <param name="partition">the partition to search for the item</param>
        /// <param name="key">the key of the item to find</param>
        /// <returns></returns>
        public override bool TryGetValue(string partition, string key, out T data)
        {
            data = null;
            if (_cache.Contains(key, partition))
            {
                data = _cache.Get(key, partition) as T;
            }
            return (data != null);
        }

        /// <summary>
        /// Clean up when destroyed
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            // Only an owned cache is disposed. A shared one is left alone.
            if (disposing && _canClear)
            {
                if (_cache is IDisposable)
                {
                    (_cache as IDisposable).Dispose();
                }
                _cache = null;
            }
        }
        #endregion

        #region Internal Methods
        protected override void SetInternal(ApplicationQueryCacheItem<T> item, ApplicationQueryCacheItemPolicy policy)
        {
            var cacheItem = new CacheItem(item.Key, item.Data);
            // A region is set only when a partition is given. MemoryCache rejects regions.
            if (!string.IsNullOrEmpty(item.Partition))
            {
                cacheItem.RegionName = item.Partition;
            }

            var cacheItemPolicy = new CacheItemPolicy();
            // Only one expiration is copied, since MemoryCache throws if both are set in one
            // policy; absolute expiration takes precedence.
            if (policy.AbsoluteExpiration != null)
            {
                cacheItemPolicy.AbsoluteExpiration = (DateTimeOffset)policy.AbsoluteExpiration;
            }
            else if (policy.SlidingExpiration != null)
            {
                cacheItemPolicy.SlidingExpiration = (TimeSpan)policy.SlidingExpiration;
            }

            // Set replaces any existing entry that has the same key.
            _cache.Set(cacheItem, cacheItemPolicy);
        }
        #endregion
        #endregion
    }
}
