using System;

namespace DorroTo.RenderControl
{
    /// <summary>
    /// This base class provides common functions and maintains behavioral test conditions that 
    /// concrete cache implementations need.
    /// </summary>
    public abstract class BaseCache : IFenmeroDataCache, IDisposable
    {
        protected bool m_bDisposed;

        /// <summary>
        /// Cache supports sliding expiration
        /// </summary>
        public abstract bool SupportsSlidingExpiration { get; }

        /// <summary>
        /// Cache supports absolute expiration
        /// </summary>
        public abstract bool SupportsAbsoluteExpiration { get; }

        /// <summary>
        /// Cache supports data item partitions
        /// </summary>
        public abstract bool SupportsPartitioning { get; }

        /// <summary>
        /// Allow usage simply by key including default policy
        /// </summary>
        /// <param name="item">cache item with valid key and data to set</param>
        public void Set(FenmeroCacheItem item)
        {
            // The default policy has no expiration, so it passes the policy checks on every cache
            // and only the item can cause a rejection.
            Set(item, new FenmeroCacheItemPolicy());
        }

        /// <summary>
        /// Calls the internal method to set cached data.  Always builds in base validation. 
        /// </summary>
        /// <param name="item">cache item with valid key and data to set</param>
        public void Set(FenmeroCacheItem item, FenmeroCacheItemPolicy policy)
        {
            // Validation runs first so SetInternal only ever receives checked arguments. On
            // failure an ArgumentException is thrown and nothing is stored.
            ValidateInternal(item, policy);

            SetInternal(item, policy);
        }

        /// <summary>
        /// Retrieves cached serialized instance data retrieved by key..
        /// </summary>
        /// <param name="key"></param>
        /// <returns>Cached data corresponding to key or null</returns>
        public abstract IWTSRenderControlBinarySerialization Get(string key);

        /// <summary>
        /// Retrieves cached serialized instance data retrieved by the combination of key plus unique alias.
        /// </summary>
        /// <remarks>NOTE:This method should only be called when partitioning is supported.</remarks>
        /// <param name="partition">the alias belonging to a cached partition</param>
        /// <param name="key">key used to save data in partition</param>
        /// <returns></returns>
        public abstract IWTSRenderControlBinarySerialization Get(string partition, string key);

        /// <summary>
        /// Removes cached serialized instance data by key.
        /// </summary>
        /// <param name="key"></param>
        /// <returns></returns>
        public abstract bool Remove(string key);

        /// <summary>
        /// Removes cached serialized instance data by the combination of key plus unique alias.
        /// </summary>
        /// <remarks>NOTE:This method should only be called when partitioning is supported.</remarks>
        /// <param name="partition">the alias belonging to a cached partition</param>
        /// <param name="key">key used to save data</param>
        /// <returns>true if the specified data is in cache</returns>
        public abstract bool Remove(string partition, string key);

        /// <summary>
        /// Allocates space and loads the item data and its designated key. Also sets cache eviction policy according to the cache
        /// eviction policy option specified in the Options parameter.
        /// </summary>
        /// <remarks>NOTE: impl must set/associate policy values should this item be removed from the cache &/or invalidated</remarks>
        /// <param name="item">this will always be a validated item</param>
        /// <param name="policy">this will always be a validated policy that works with this concrete instance</param>
        protected abstract void SetInternal(FenmeroCacheItem item, FenmeroCacheItemPolicy policy);

        /// <summary>
        /// Performs whatever internal functions are required to place a cache in a functionally empty state.
        /// </summary>
        public abstract void Clear();

        /// <summary>
        /// Try to retrieve instance data from a cache.  This impl relies on IFenmeroSlcCache.Get to perform the actual cache lookup.
        /// </summary>
        /// <param name="key">cache lookup key</param>
        /// <param name="data">data object set to null or a valid data if found in cache</param>
        /// <returns>true only if data was found in cache</returns>
        public abstract bool TryGetValue(string key, out IWTSRenderControlBinarySerialization data);

        /// <summary>
        /// Try to retrieve instance data from a cache.  This impl relies on IFenmeroSlcCache.Get to perform the actual cache lookup.
        /// </summary>
        /// <param name="partition">partition alias to a cache partition holding the desired data</param>
        /// <param name="key">cache lookup key</param>
        /// <param name="data">data object set to null or a valid data if found in cache</param>
        /// <returns>true only if data was found in cache</returns>
        public abstract bool TryGetValue(string partition, string key, out IWTSRenderControlBinarySerialization data);

        /// <summary>
        /// Helper method used to validate a cache items, policy, and requested options.
        /// </summary>
        /// <param name="item"></param>
        /// <param name="policy"></param>
        protected void ValidateInternal(FenmeroCacheItem item, FenmeroCacheItemPolicy policy)
        {
            // Null checks come first so the Validate calls below never run on null. Only the first
            // failing check is reported, and nulls raise ArgumentException, not
            // ArgumentNullException.
            if (item == null)
            {
                throw new ArgumentException("Parameter item cannot be null.", "item");
            }
            else if (policy == null)
            {
                throw new ArgumentException("Parameter policy cannot be null.", "policy");
            }
            else if (!item.Validate())
            {
                throw new ArgumentException(item.ValidationFailureMessage, "item");
            }
            else if (!policy.Validate())
            {
                throw new ArgumentException(policy.ValidationFailureMessage, "policy");
            }
            else if (!ValidateItemAgainstThisCache(item))
            {
                throw new ArgumentException("The item is not valid for this cache.", "item");
            }
            else if (!ValidatePolicyAgainstThisCache(policy))
            {
                throw new ArgumentException("The cache policy is not valid for this cache.", "policy");
            }
        }

        /// <summary>
        /// Derived classes may override this function to achieve further validation of an item.
        /// </summary>
        /// <param name="item">a validated FenmeroCacheItem</param>
        /// <returns>true only if specified items are supported directives in this impl</returns>
        protected virtual bool ValidateItemAgainstThisCache(FenmeroCacheItem item)
        {
            // Unpartitioned items are accepted by every cache. Partitioned items are accepted only
            // where partitioning is supported.
            return string.IsNullOrEmpty(item.Partition) || SupportsPartitioning;
        }

        /// <summary>
        /// Derived classes may override this function to achieve further validation of a policy.
        /// </summary>
        /// <param name="policy">a validated policy</param>
        /// <returns>true only if the specified policy directives are supported in this impl</returns>
        protected virtual bool ValidatePolicyAgainstThisCache(FenmeroCacheItemPolicy policy)
        {
            // An absolute expiration that this cache supports is accepted outright. Otherwise a
            // supported sliding expiration is required. For example, an absolute-only policy on a
            // cache without absolute support fails, because its sliding value is null.
            if (policy.AbsoluteExpiration != null || policy.SlidingExpiration != null)
            {
                // Unless a supported absolute directive is specified, a supported sliding directive is required.
                if (policy.AbsoluteExpiration == null || !SupportsAbsoluteExpiration)
                {
                    // Validate has already rejected policies with both expirations set, so here at
                    // most one of them is non-null.
                    return policy.SlidingExpiration != null && SupportsSlidingExpiration;
                }
            }
            return true;
        }

        #region IDisposable Support
        /// <summary>
        /// Cleans up data internal to a concrete cache instance.
        /// </summary>
        /// <param name="disposing"></param>
        protected virtual void Dispose(bool disposing)
        {
        }

        /// <summary>
        /// Cleans up class data.
        /// </summary>
        public void Dispose()
        {
            // No finalizer is declared in this class, so this class itself never calls
            // Dispose(false).
            Dispose(true);
        }
        #endregion
    }
}
