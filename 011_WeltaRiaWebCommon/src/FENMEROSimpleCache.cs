using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Caching;
using System.Threading;
using System.Collections.Concurrent;

namespace WeltaRia.WebCommon
{
    /// <summary>
    /// A simple wrapper around the .net MemoryCache framework
    /// </summary>
    public class FENMEROSimpleCache
    {
        /// <summary>
        /// Every instance shares the process-wide MemoryCache.Default, so keys must be unique
        /// across all users of that cache.
        /// </summary>
        static readonly ObjectCache Cache = MemoryCache.Default;

        #region Get
        /// <summary>
        /// Get a value of type T from the cache with the given key, if the value does not exist the acquired value will be cached without an expiration.
        /// The returned CacheReturn indicates whether or not we had a cache hit.
        /// </summary>
        /// <typeparam name="T">TYpe parameter</typeparam>
        /// <param name="key">Key to cache values with</param>
        /// <param name="lockAcquire">thread safe locking approach, temporarily prevents puts to the cache so that if 3 threads try to access the cache at the same time before the first thread has saved new value, only the first thread will have to acquire</param>
        /// <param name="acquire"></param>
        /// <returns>A CacheReturn object indicating if the value was a case hit and what the value was</returns>
        public CacheReturn<T> Get<T>(String key, Boolean lockAcquire, Func<T> acquire)
        {
            return Get<T>(key, lockAcquire, acquire, (cacheKey, acquiredValue) =>
            {
                // A null policy stores the entry with no expiration. It stays until it is removed
                // or evicted under memory pressure.
                Cache.Set(cacheKey, acquiredValue, null);
            });
        }
        /// <summary>
        /// Get a value of type T from the cache with the given key, if the value does not exist the acquired value will be cached with an expiration date given.
        /// The returned CacheReturn indicates whether or not we had a cache hit.
        /// </summary>
        /// <typeparam name="T">TYpe parameter</typeparam>
        /// <param name="key">Key to cache values with</param>
        /// <param name="expirationDate">Date this cached value expires</param>
        /// <param name="lockAcquire">thread safe locking approach, temporarily prevents puts to the cache so that if 3 threads try to access the cache at the same time before the first thread has saved new value, only the first thread will have to acquire</param>
        /// <param name="acquire"></param>
        /// <returns>A CacheReturn object indicating if the value was a case hit and what the value was</returns>
        public CacheReturn<T> Get<T>(String key, DateTime expirationDate, Boolean lockAcquire, Func<T> acquire)
        {
            return Get<T>(key, lockAcquire, acquire, (cacheKey, acquiredValue) =>
            {
                Cache.Set(cacheKey, acquiredValue, expirationDate);
            });
        }

        /// <summary>
        /// Get a value of type T from the cache with the given key, if the value does not exist the acquired value will be cached with a policy given.
        /// The returned CacheReturn indicates whether or not we had a cache hit.
        /// </summary>
        /// <typeparam name="T">TYpe parameter</typeparam>
        /// <param name="key">Key to cache values with</param>
        /// <param name="policy">Supplier for policy of how to cache this value</param>
        /// <param name="lockAcquire">thread safe locking approach, temporarily prevents puts to the cache so that if 3 threads try to access the cache at the same time before the first thread has saved new value, only the first thread will have to acquire</param>
        /// <param name="acquire"></param>
        /// <returns>A CacheReturn object indicating if the value was a case hit and what the value was</returns>
        public CacheReturn<T> Get<T>(String key, Func<CacheItemPolicy> policy, Boolean lockAcquire, Func<T> acquire)
        {
            return Get<T>(key, lockAcquire, acquire, (cacheKey, acquiredValue) =>
            {
                // The policy supplier runs only on a miss, once for each stored value.
                Cache.Set(cacheKey, acquiredValue, policy());
            });
        }
        /// <summary>
        /// Get a value of type T from the cache with the given key, if the value does not exist the acquired value will be cached with a lifespan given.
        /// The returned CacheReturn indicates whether or not we had a cache hit.
        /// </summary>
        /// <typeparam name="T">TYpe parameter</typeparam>
        /// <param name="key">Key to cache values with</param>
        /// <param name="expirationPeriod">Expiration</param>
        /// <param name="lockAcquire">thread safe locking approach, temporarily prevents puts to the cache so that if 3 threads try to access the cache at the same time before the first thread has saved new value, only the first thread will have to acquire</param>
        /// <param name="acquire"></param>
        /// <returns>A CacheReturn object indicating if the value was a case hit and what the value was</returns>
        public CacheReturn<T> Get<T>(String key, TimeSpan expirationPeriod, Boolean lockAcquire, Func<T> acquire)
        {
            return Get<T>(key, lockAcquire, acquire, (cacheKey, acquiredValue) =>
            {
                // The expiry is an absolute time counted from the moment the value is stored. For
                // example, a span of 10 minutes set at 12:00 expires at 12:10.
                Cache.Set(cacheKey, acquiredValue, DateTime.Now.Add(expirationPeriod));
            });
        }


        /// <summary>
        /// Shared path for all overloads. The value is checked first, then, on a miss, acquire runs
        /// and the set delegate stores the result.
        /// </summary>
        private CacheReturn<T> Get<T>(String key, Boolean lockAcquire, Func<T> acquire, Action<String, object> set)
        {

            var cacheItem = Cache.GetCacheItem(key);
            if (cacheItem != null)
            {
                // The cast throws InvalidCastException if the key holds a value of another type.
                return new CacheReturn<T>(true, (T)cacheItem.Value);
            }
            else if(lockAcquire)
            {
                // we lock our acquire calls using a semaphore map
                using (FENMEROSimpleCacheLock.Lock(key))
                {
                    // reget the cache now that we are in the semaphore
                    // maybe we were queued up and one of the waiting threads did the acquisition
                    cacheItem = Cache.GetCacheItem(key);
                    // This second lookup inside the lock lets threads that waited behind the first
                    // acquirer use its value, instead of calling acquire again.
                    if (cacheItem != null)
                    {
                        return new CacheReturn<T>(true, (T)cacheItem.Value);
                    }
                    else
                    {
                        return new CacheReturn<T>(false, Set<T>(key, acquire, set));
                    }
                }
            }
            else
            {
                // With no lock, threads that miss at the same time each call acquire, and the last
                // store wins.
                return new CacheReturn<T>(false, Set<T>(key, acquire, set));
            }
        }

        private T Set<T>(String cacheKey, Func<T> acquire, Action<String, object> set)
        {
            // If acquire throws, nothing is stored and the exception reaches the caller. Under the
            // lock, the using block still releases it.
            var newEntry = acquire();
            set(cacheKey, newEntry);
            return newEntry;
        }

        #endregion
    }

    /// <summary>
    /// Result of a lookup. CacheHit is false when the value was just acquired.
    /// </summary>
    public class CacheReturn<T>
    {
        public CacheReturn(bool cacheHit, T value)
        {
            this.CacheHit = cacheHit;
            this.Value = value;
        }

        public bool CacheHit { get; private set; }
        public T Value { get; private set; }
    }

    /// <summary>
    /// Per-key mutual exclusion, so different keys never block each other. Semaphores are never
    /// removed from the map, so it grows by one entry for each distinct key ever locked.
    /// </summary>
    internal class FENMEROSimpleCacheLock : IDisposable
    {
        static readonly ConcurrentDictionary<string, SemaphoreSlim> _locks = new ConcurrentDictionary<string, SemaphoreSlim>();
        readonly SemaphoreSlim _lock;
        bool _haveLock;

        FENMEROSimpleCacheLock(String uniqueKey)
        {
            // TryAdd keeps the first semaphore when threads race, and reading the map back gives
            // every thread that same instance.
            _locks.TryAdd(uniqueKey, new SemaphoreSlim(1, 1));
            this._lock = _locks[uniqueKey];
        }

        public static FENMEROSimpleCacheLock Lock(String uniqueKey)
        {
            var sl = new FENMEROSimpleCacheLock(uniqueKey);
            // Blocks without a timeout until the key's current holder disposes its lock.
            sl.Wait();
            return sl;
        }

        void Wait()
        {
            _lock.Wait();
            _haveLock = true;
        }

        bool disposedValue = false; // To detect redundant calls

        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    // _haveLock makes sure a semaphore is released only if this instance took it,
                    // so the count never goes above one.
                    if (this._lock != null && _haveLock)
                    {
                        _lock.Release();
                        _haveLock = false;
                    }
                }

                disposedValue = true;
            }
        }

        // This code added to correctly implement the disposable pattern.
        public void Dispose()
        {
            // Do not change this code. Put cleanup code in Dispose(bool disposing) above.
            Dispose(true);
        }
    }
}
