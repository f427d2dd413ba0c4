/*
 * Caches arbitrary objects in the process-wide MemoryCache.Default under string keys that combine
 * a fixed marker, a version and brand prefix, an item type and a caller key. Get looks the key up,
 * and on a miss calls the caller's acquire delegate and stores the result through a set delegate
 * picked by the public overload: no policy, an absolute date, a policy factory, or a period turned
 * into an absolute time. When lockAcquire is true, misses on the same key are serialized through a
 * per-key semaphore, so only the first waiter runs acquire. Purge and Enumeratate see entries from
 * every instance, while Clear and Remove stay within one instance's prefix. CacheReturn reports
 * whether the value came from the cache.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Caching;
using System.Threading;

namespace WeltaRia.Data.Cache
{
    internal class FENMEROCacheLock : IDisposable
    {
        /// <summary>
        /// One semaphore per distinct cache key, shared by every lock object in the process and
        /// kept in this static map once added.
        /// </summary>
        private static readonly ConcurrentDictionary<string, SemaphoreSlim> _locks = new ConcurrentDictionary<string, SemaphoreSlim>();
        private readonly SemaphoreSlim _lock;
        private bool _haveLock = false;

        private FENMEROCacheLock(string uniqueKey)
        {
            // If another thread already added a semaphore for this key, TryAdd leaves it in place
            // and the indexer below returns that shared one, so racing callers still wait on the
            // same semaphore.
            _locks.TryAdd(uniqueKey, new SemaphoreSlim(initialCount: 1, maxCount: 1));
            _lock = _locks[uniqueKey];
        }

        public static FENMEROCacheLock Lock(string uniqueKey)
        {
            var rv = new FENMEROCacheLock(uniqueKey);
            // Blocks until the key's single slot is free; the slot stays held until Dispose.
            rv.Wait();
            return rv;
        }

        private void Wait()
        {
            _lock.Wait();
            _haveLock = true;
        }

        #region IDisposable Support

        private bool disposedValue = false;

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                // Only releases after a successful Wait, and disposedValue makes a second Dispose
                // do nothing, so the count never goes past its maximum of 1.
                if (disposing && _lock != null && _haveLock)
                {
                    _lock.Release();
                    _haveLock = false;
                }

                disposedValue = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
        }

        #endregion IDisposable Support
    }
    
    internal class FENMEROObjectCache
    {
        private static readonly ObjectCache _cache = MemoryCache.Default;

        private readonly string _cachePrefixKey;
        private readonly FENMEROObjectCacheKeyGenerator _cacheKeyGenerator;

        public static void Purge()
        {
            // ToList takes a snapshot first, so entries are removed after the cache enumeration is
            // finished rather than during it.
            var items = _cache.Where(entry => FENMEROObjectCacheKeyGenerator.IsFENMEROCacheKey(entry.Key))
                              .ToList();
            
            items.ForEach(item => _cache.Remove(item.Key));
        }

        public static IEnumerable<KeyValuePair<string, object>> Enumeratate()
        {
            // Returns a lazy query, so the matching entries are read when the caller enumerates,
            // not when this is called.
            return _cache.Where(entry => FENMEROObjectCacheKeyGenerator.IsFENMEROCacheKey(entry.Key));
        }

        public FENMEROObjectCache(int pkversion, int brandID)
        {
            // Version 3 and brand 7 give the prefix "3|7".
            _cachePrefixKey = String.Join("|", pkversion, brandID);
            _cacheKeyGenerator = new FENMEROObjectCacheKeyGenerator(_cachePrefixKey);
        }

        public CacheReturn<T> Get<T>(string itemType, string key,  bool lockAcquire, Func<T> acquire)
        {
            return Get<T>(itemType, key, lockAcquire, acquire, (cacheKey, acquiredValue) => _cache.Set(cacheKey, acquiredValue, (CacheItemPolicy)null));
        }

        public CacheReturn<T> Get<T>(string itemType, string key, DateTime expirationDate, bool lockAcquire, Func<T> acquire)
        {
            return Get<T>(itemType, key, lockAcquire, acquire, (cacheKey, acquiredValue) => _cache.Set(cacheKey, acquiredValue, expirationDate));
        }

        public CacheReturn<T> Get<T>(string itemType, string key, Func<CacheItemPolicy> policy, bool lockAcquire, Func<T> acquire)
        {
            return Get<T>(itemType, key, lockAcquire, acquire, (cacheKey, acquiredValue) => _cache.Set(cacheKey, acquiredValue, policy()));
        }

        public CacheReturn<T> Get<T>(string itemType, string key, TimeSpan expirationPeriod, bool lockAcquire, Func<T> acquire)
        {
            // The period is added to the current local time when the value is stored, so it
            // becomes a fixed absolute expiry, not a sliding one.
            return Get<T>(itemType, key, lockAcquire, acquire, (cacheKey, acquiredValue) => _cache.Set(cacheKey, acquiredValue, DateTime.Now.Add(expirationPeriod)));
        }

        public void Remove<T>(string itemType, string key)
        {
            var cacheKey = _cacheKeyGenerator.GenerateCacheKey(itemType, key);

            _cache.Remove(cacheKey);
        }

        public void Clear<T>(string itemType)
        {
            // Matches every key with this instance's prefix and the given type, whatever the
            // caller key.
            var items = _cache.Where(entry => _cacheKeyGenerator.IsGeneratedCacheKey(itemType, entry.Key))
                              .ToList();

            items.ForEach(item => _cache.Remove(item.Key));
        }

        /// <summary>
        /// This is a double-checked lookup. A hit returns right away. On a miss with lockAcquire
        /// true, a second lookup inside the per-key lock catches a value stored while this thread
        /// waited. Without the lock, concurrent misses each run acquire, and the last set wins.
        /// </summary>
        private CacheReturn<T> Get<T>(string itemType, string key, bool lockAcquire, Func<T> acquire, Action<string, object> set)
        {
            var cache = _cache;
            string cacheKey = _cacheKeyGenerator.GenerateCacheKey(itemType, key);

            var cached = cache.GetCacheItem(cacheKey);

            if (cached != null)
            {
                // The cast throws if the same key was stored with a value of an incompatible type.
                return new CacheReturn<T>(true, (T)cached.Value);
            }

            if (lockAcquire)
            {
                //multiple thread lock
                using (FENMEROCacheLock.Lock(cacheKey))
                {
                    cached = cache.GetCacheItem(cacheKey);

                    if (cached != null)
                    {
                        return new CacheReturn<T>(true, (T)cached.Value);
                    }
                    else
                    {
                        return new CacheReturn<T>(false, PerformAcquire<T>(cacheKey, acquire, set));
                    }
                }
            }
            else
            {
                //multiple thread acquire
                return new CacheReturn<T>(false, PerformAcquire<T>(cacheKey, acquire, set));
            }
        }

        private T PerformAcquire<T>(string cacheKey, Func<T> acquire, Action<string, object> set)
        {
            // If acquire throws, nothing is stored, and the exception reaches the caller after the
            // using block has released the lock.
            T acquiredValue = acquire();

            set(cacheKey, acquiredValue);

            return acquiredValue;
        }
    }

    /// <summary>
    /// Pairs a value with a flag that is true only when it was read from the cache rather than
    /// freshly acquired.
    /// </summary>
    public class CacheReturn<T> 
    {
        public CacheReturn(bool cacheHit, T value)
        {
            CacheHit = cacheHit;
            Value = value;
        }

        public bool CacheHit { get; private set; }

        public T Value { get; private set; }
    }

    internal class FENMEROObjectCacheKeyGenerator
    {
        private const string _fenmeroCachePrefix = "FENMERO.Cache[[[";

        private readonly string _formatedKeyPrefix;

        public FENMEROObjectCacheKeyGenerator(string keyPrefix)
        {
            _formatedKeyPrefix = _fenmeroCachePrefix + keyPrefix + "]";
        }

        public string GenerateCacheKey(string itemType, string key)
        {
            // Example: version 3, brand 7, type "Item", key "42" give
            // "FENMERO.Cache[[[3|7][Item]]42]".
            return _formatedKeyPrefix + "[" + itemType + "]]" + key + "]";
        }

        public bool IsGeneratedCacheKey(string itemType, string cacheKey)
        {
            // The trailing "]]" keeps type "Item" from matching keys of type "Items".
            string typeKey = _formatedKeyPrefix + "[" + itemType + "]]";

            return cacheKey.StartsWith(typeKey);
        }

        public static bool IsFENMEROCacheKey(string cacheKey)
        {
            // Checks only the fixed marker, so it matches keys from any version and brand.
            return cacheKey.StartsWith(_fenmeroCachePrefix);
        }
    }
}
