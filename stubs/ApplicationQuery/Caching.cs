// Stand-in for the maker's ApplicationQuery library (not in the checkout, not served by NuGet): the cache types its
// callers use, called members only. A cache keeps items by key (and optional partition) with an optional absolute or
// sliding expiry; BaseCache leaves the storage to its subclass (SetInternal, Get, TryGetValue, Remove, Clear).
using System;

namespace ApplicationQuery.Caching
{
    public class ApplicationQueryCacheItem<T>
    {
        public string Key { get; private set; }
        public string Partition { get; private set; }
        public T Data { get; private set; }

        public ApplicationQueryCacheItem(string key, string partition, T data)
        {
            Key = key;
            Partition = partition;
            Data = data;
        }
    }

    public class ApplicationQueryCacheItemPolicy
    {
        public DateTimeOffset? AbsoluteExpiration { get; set; }
        public TimeSpan? SlidingExpiration { get; set; }
    }

    /// <summary>A cache item as a broker answers it: where it belongs, its data and how long it may be kept.</summary>
    public class ApplicationQueryCacheItemWithPolicy<T> : ApplicationQueryCacheItem<T>
    {
        public ApplicationQueryCacheItemPolicy Policy { get; private set; }

        public ApplicationQueryCacheItemWithPolicy(string key, string partition, T data)
            : base(key, partition, data)
        {
            Policy = new ApplicationQueryCacheItemPolicy();
        }

        public ApplicationQueryCacheItemWithPolicy(string key, string partition, T data, TimeSpan slidingExpiration)
            : this(key, partition, data)
        {
            Policy.SlidingExpiration = slidingExpiration;
        }

        public ApplicationQueryCacheItemWithPolicy(string key, string partition, T data, DateTimeOffset absoluteExpiration)
            : this(key, partition, data)
        {
            Policy.AbsoluteExpiration = absoluteExpiration;
        }
    }

    public interface IApplicationQueryCache<T> : IDisposable where T : class
    {
        bool TryGetValue(string key, out T data);
        void Set(ApplicationQueryCacheItem<T> item, ApplicationQueryCacheItemPolicy policy);
    }

    public abstract class BaseCache<T> : IApplicationQueryCache<T> where T : class
    {
        public abstract bool SupportsAbsoluteExpiration { get; }
        public abstract bool SupportsPartitioning { get; }
        public abstract bool SupportsSlidingExpiration { get; }

        public abstract void Clear();
        public abstract T Get(string key);
        public abstract T Get(string partition, string key);
        public abstract bool Remove(string key);
        public abstract bool Remove(string partition, string key);
        public abstract bool TryGetValue(string key, out T data);
        public abstract bool TryGetValue(string partition, string key, out T data);

        public void Set(ApplicationQueryCacheItem<T> item, ApplicationQueryCacheItemPolicy policy)
        {
            SetInternal(item, policy ?? new ApplicationQueryCacheItemPolicy());
        }

        protected abstract void SetInternal(ApplicationQueryCacheItem<T> item, ApplicationQueryCacheItemPolicy policy);

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
        }
    }
}
