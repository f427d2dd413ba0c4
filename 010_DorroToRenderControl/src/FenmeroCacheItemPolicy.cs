using System;

namespace DorroTo.RenderControl
{
    /// <summary>
    /// An instance of this class determines expiration criteria to be applied to item of data stored in a IFenmeroDataCache.
    /// </summary>
    /// <remarks>
    /// Policy implies that usage of an instance of this class will guide cache data consumers in their decisions for 
    /// evicting cached data they control what their key is, independent from other cache data consumers.  For example,
    /// a consumer might want to specify a longer sliding item expiration for an item.
    /// </remarks>
    public class FenmeroCacheItemPolicy
    {
        /// <summary>
        /// Constructs an empty policy that will have no effect for a FenmeroCacheItems using this policy.
        /// </summary>
        public FenmeroCacheItemPolicy()
        {
            // With neither expiration set, BaseCache.ValidatePolicyAgainstThisCache accepts this
            // policy on any cache.
            SlidingExpiration = null;
            AbsoluteExpiration = null;
        }

        /// <summary>
        /// Constructs a policy that specifies a sliding expiration timeout elapsed time concerning
        /// when a particular item will be eligible for eviction from whatever cache it is used with.
        /// </summary>
        /// <param name="slidingExpiration">elapsed time before item is evictable from a cache</param>
        public FenmeroCacheItemPolicy(TimeSpan slidingExpiration)
        {
            // Each constructor sets just one expiration and the setters are private, so policies
            // built through these constructors always pass Validate.
            SlidingExpiration = slidingExpiration;
            AbsoluteExpiration = null;
        }

        /// <summary>
        /// Constructs a policy that specifies an absolute expiration date/time at which point a given item
        /// will be eligible for eviction from the cache this policy is used with.
        /// </summary>
        /// <param name="absoluteExpiration"></param>
        public FenmeroCacheItemPolicy(DateTimeOffset absoluteExpiration)
        {
            AbsoluteExpiration = absoluteExpiration;
            SlidingExpiration = null;
        }

        /// <summary>
        /// Ensures that this the set policy directives are valid. NOTE: Specifying both sliding and absolute expiration is
        /// the only case where this method will fail.
        /// </summary>
        /// <returns>true if policy is validated for use with a given FenmeroCacheItem</returns>
        public bool Validate()
        {
            // Only the combination of both expirations is rejected. Neither is checked for range,
            // so a negative TimeSpan or a past date passes.
            if (SlidingExpiration != null)
            {
                // It is invalid to specify both expirations for a given policy
                if (AbsoluteExpiration != null)
                {
                    ValidationFailureMessage = "The item has both an absolute expiration and a sliding expiration.";
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Optional explanation of why validation failed if it has failed for this instance.
        /// </summary>
        public string ValidationFailureMessage { get; private set; } = null;

        /// <summary>
        /// An optional sliding expiration.
        /// </summary>
        public TimeSpan? SlidingExpiration { get; private set; }

        /// <summary>
        /// An optional absolute expiration date & time for time ZoneOffset for an item which uses this policy.
        /// </summary>
        public DateTimeOffset? AbsoluteExpiration { get; private set; }
    }
}
