using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using System.Runtime.Caching;
using ApplicationQuery.Caching;

namespace ApplicationQuery.Broker
{
    /// <summary>
    /// Wraps BraberenQueryBroker and adds cache lifetimes. Plain answers live 30 minutes; Custom
    /// answers use the timeout type the plug-in returns.
    /// </summary>
    public class CachingBraberenQueryBroker : ACachingBroker
    {
        private BraberenQueryBroker m_oBroker;

        /// <summary>
        /// Both caches share MemoryCache.Default, so entries outlive this broker and are visible to
        /// every broker in the process.
        /// </summary>
        public CachingBraberenQueryBroker(clsApplicationObject appObject, clsQuotation quote, AProgrammingPoints programmingPoints)
            : base(new Net4Cache<QueryFieldValue>(MemoryCache.Default) as IApplicationQueryCache<QueryFieldValue>, new Net4Cache<ContextQueryResultTree>(MemoryCache.Default) as IApplicationQueryCache<ContextQueryResultTree>)
        {
            m_oBroker = new BraberenQueryBroker(appObject, quote, programmingPoints);
        }

        /// <summary>
        /// Lets callers supply their own ObjectCache. Net4Cache never clears or disposes a cache it
        /// was handed.
        /// </summary>
        public CachingBraberenQueryBroker(clsApplicationObject appObject, clsQuotation quote, AProgrammingPoints programmingPoints, ObjectCache cache)
            : base(new Net4Cache<QueryFieldValue>(cache) as IApplicationQueryCache<QueryFieldValue>, new Net4Cache<ContextQueryResultTree>(cache) as IApplicationQueryCache<ContextQueryResultTree>)
        {
            m_oBroker = new BraberenQueryBroker(appObject, quote, programmingPoints);
        }

        #region Broker specific methods
        /// <summary>
        /// Provides with listing of the domains that will be utilized and queried by this broker.
        /// </summary>
        /// <returns></returns>
        public override IEnumerable<string> GetDataDomains()
        {
            return m_oBroker.GetDataDomains();
        }
        #endregion

        #region Overridden methods
        /// <summary>
        /// Provide with logic on how to handle fetching single value request queries.
        /// </summary>
        /// <param name="request"></param>
        /// <returns></returns>
        protected override ApplicationQueryCacheItemWithPolicy<QueryFieldValue> GetData(SingleValueQuery request, ContextQueryResultTree contextTree)
        {
            if (request.Domain == "Custom")
            {
                var result = m_oBroker.HandleCustomRequests(request, contextTree);
                switch (result.TimeoutType)
                {
                    case CustomDataRequestResults.CacheTimeoutType.None:
                        // The Custom case passes Property then Domain, while the default path
                        // passes Domain then GetKey(), so the two paths build their cache items in
                        // different argument order.
                        return new ApplicationQueryCacheItemWithPolicy<QueryFieldValue>(request.Property, request.Domain, result.Value);
                    case CustomDataRequestResults.CacheTimeoutType.Sliding:
                        // A null CacheTimeout falls back to half an hour, and each read pushes the
                        // expiry back.
                        return new ApplicationQueryCacheItemWithPolicy<QueryFieldValue>(request.Property, request.Domain, result.Value, (result.CacheTimeout ?? TimeSpan.FromHours(.5)));
                    case CustomDataRequestResults.CacheTimeoutType.Absolute:
                        //This one is a little tricky. Net4Cache uses DateTimeOffset for it's cache expiration.
                        //We have the timespan from Now available to us.
                        //For this reason we can add the custom timespan to DateTime.Now.
                        //Expires at (Absolute) Now + Timespan == Expiration
                        return new ApplicationQueryCacheItemWithPolicy<QueryFieldValue>(request.Property, request.Domain, result.Value, (DateTimeOffset)(DateTime.Now + (result.CacheTimeout ?? TimeSpan.FromHours(.5))));
                }
            }

            //The default expiration for this caching strategy is 30 minutes
            return new ApplicationQueryCacheItemWithPolicy<QueryFieldValue>(request.Domain, request.GetKey(), m_oBroker.RequestData(request), TimeSpan.FromHours(.5));
        }

        /// <summary>
        /// Context version of the rules above. It is keyed by the context's key and domain and uses
        /// the same timeout rules.
        /// </summary>
        protected override ApplicationQueryCacheItemWithPolicy<ContextQueryResultTree> GetData(ContextQuery request, ContextQueryResultTree contextTree)
        {
            if (request.Context.Domain == "Custom")
            {
                var result = m_oBroker.HandleCustomRequests(request, contextTree);
                switch (result.TimeoutType)
                {
                    case CustomDataRequestResults.CacheTimeoutType.None:
                        return new ApplicationQueryCacheItemWithPolicy<ContextQueryResultTree>(request.Context.GetKey(), request.Context.Domain, result.ContextQueryResults);
                    case CustomDataRequestResults.CacheTimeoutType.Sliding:
                        return new ApplicationQueryCacheItemWithPolicy<ContextQueryResultTree>(request.Context.GetKey(), request.Context.Domain, result.ContextQueryResults, (result.CacheTimeout ?? TimeSpan.FromHours(.5)));
                    case CustomDataRequestResults.CacheTimeoutType.Absolute:
                        //This one is a little tricky. Net4Cache uses DateTimeOffset for it's cache expiration.
                        //We have the timespan from Now available to us.
                        //For this reason we can add the custom timespan to DateTime.Now.
                        //Expires at (Absolute) Now + Timespan == Expiration
                        return new ApplicationQueryCacheItemWithPolicy<ContextQueryResultTree>(request.Context.GetKey(), request.Context.Domain, result.ContextQueryResults, (DateTimeOffset)(DateTime.Now + (result.CacheTimeout ?? TimeSpan.FromHours(.5))));
                }
            }

            //The default expiration for this caching strategy is 30 minutes
            return new ApplicationQueryCacheItemWithPolicy<ContextQueryResultTree>(request.Context.GetKey(), request.Context.Domain, m_oBroker.RequestData(request), TimeSpan.FromHours(.5));
        }
        #endregion
    }
}
