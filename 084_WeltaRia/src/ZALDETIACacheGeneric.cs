using System;
using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// class that implements a fixed-size cache that drops its oldest entry when full
    /// </summary>
    /// <typeparam name="TKey">Type parameter for cache lookups</typeparam>
    /// <typeparam name="TValue">Type parameter for cache data</typeparam>
    public class ZALDETIACacheGeneric<TKey, TValue>
    {
        #region Variable Declarations

        //variable to define the maximum number of cache data items in the list
        private const int DEFAULT_MAX = 10;

        //variable to define the maximum of cache data 
        private int m_iMaxCache;

        //variable to define the list of cache data
        private List<CacheData> m_Cache;

        #region CacheData

        /// <summary>
        /// This class holds one key/value pair. Position in m_Cache, not a timestamp, records age,
        /// with index 0 newest.
        /// </summary>
        private class CacheData
        {

            #region Variable Declarations
            //Variable to store used as cache data lookup
            public TKey Key;

            //Variable to store cached data
            public TValue Value;

            #endregion

            /// <summary>
            /// CacheData constructor
            /// </summary>
            /// <param name="key">Used as cache data lookup</param>
            /// <param name="value">Cached data</param>
            public CacheData(TKey key, TValue value)
            {
                Key = key;
                Value = value;
            }
        }
        #endregion

        #endregion

        /// <summary>
        /// ZALDETIACacheGeneric constructor.
        /// </summary>
        public ZALDETIACacheGeneric()
            : this(DEFAULT_MAX)
        {
        }

        /// <summary>
        ///  ZALDETIACacheGeneric constructor.
        /// </summary>
        /// <param name="source">ZALDETIACacheGeneric object used to create a new instance</param>
        public ZALDETIACacheGeneric(ZALDETIACacheGeneric<TKey, TValue> source)
            : this(source.m_iMaxCache)
        {
            // This copies the references to the CacheData entries in the same order, so the new
            // cache starts with the source's contents and capacity.
            m_Cache.AddRange(source.m_Cache);
        }

        /// <summary>
        /// ZALDETIACacheGeneric constructor.
        /// </summary>
        /// <param name="MaxCapacity">maximum number of cache data items in the Cache array</param>
        public ZALDETIACacheGeneric(int MaxCapacity)
        {
            // MaxCapacity is only a capacity hint and the eviction limit. A negative value makes
            // the List constructor throw.
            m_Cache = new List<CacheData>(MaxCapacity);
            m_iMaxCache = MaxCapacity;
        }

        /// <summary>
        /// Method for clearing the cache data.
        /// </summary>
        public void Dispose()
        {
            //clear the cache data
            m_Cache.Clear();
        }

        #region Accessors
        /// <summary>
        /// Number of cache data items in the Cache list.
        /// </summary>
        public int Count
        {
            get { return m_Cache.Count; }
        }
        #endregion

        #region Public Functions
        /// <summary>
        /// Adds a cache data item to the Cache list
        /// </summary>
        /// <param name="data">Cached data</param>
        /// <param name="key">Used as cache data lookup</param>
        public void AddData(TValue data, TKey key)
        {
            CacheData cData = new CacheData(key, data);
            // The equality test assumes Count never exceeds the limit. With a capacity of 0
            // nothing is removed and the list grows by one on each add.
            if (m_Cache.Count == m_iMaxCache)
            {
                // The last item is the oldest, because new items always go in at index 0. For
                // example, with a capacity of 3 and contents C, B, A, adding D leaves D, C, B.
                m_Cache.RemoveAt(m_Cache.Count - 1);
            }
            // Keys are not checked for duplicates, so re-adding a key keeps the older copy further
            // down, and GetData finds the newer one first.
            m_Cache.Insert(0, cData);
        }

        /// <summary>
        /// Retrieves the cache data for a given key
        /// </summary>
        /// <param name="key">Used as cache data lookup</param>
        /// <returns>cached data for the given key, or the default value if none is found</returns>
        public TValue GetData(TKey key)
        {
            TValue dataReturned = default(TValue);
            {
                // This is a linear scan from newest to oldest, so the most recent match for a key
                // wins. It costs O(n), which is fine at the default size of 10.
                foreach (CacheData cData in m_Cache)
                {
                    // Equals is called on the stored key, so a null key stored in the cache throws
                    // here. On a miss, default(TValue) is returned, which for value types cannot
                    // be told apart from stored defaults.
                    if (cData.Key.Equals(key))
                    {
                        dataReturned = cData.Value;
                        break;
                    }
                }
            }
            return dataReturned;
        }
        #endregion
    }
}
