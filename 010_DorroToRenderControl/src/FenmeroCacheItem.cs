namespace DorroTo.RenderControl
{
    /// <summary>
    /// A FENMERO cache item is the basic unit for data in a FENMERO data cache implementation.
    /// </summary>
    /// <remarks>
    /// NOTE: FenmeroCacheItem's may optionally also specify a data partition.  Some FenmeroDataCache 
    /// implementations may support partitions within the data cache. A partition is an additional
    /// key value that ensures the cached data specified by the partition and the primary lookup key
    /// exists in its own exclusive partition within the cache container.  Cache accesses do require
    /// that the partition be known to look up any items that belong to a partition. This can be 
    /// thought of as a cache workspace.
    /// </remarks>
    public class FenmeroCacheItem
    {
        /// <summary>
        /// Constructs a FenmeroCacheItem with the specified key and data.
        /// </summary>
        /// <param name="key">the key (not empty or null) for item</param>
        /// <param name="data">the valid item data</param>
        public FenmeroCacheItem(string key, IWTSRenderControlBinarySerialization data)
            : this(null, key, data)
        {
        }

        /// <summary>
        /// Constructs a FenmeroCacheItem with the specified partition, key, and data.
        /// </summary>
        /// <remarks>
        /// If the partition is not null or empty the constructed item will be in 
        /// its own exclusive partition within the cache.
        /// </remarks>
        /// <param name="partition">the non null or empty partition alias for the item</param>
        /// <param name="key">the key (not empty or null) for item</param>
        /// <param name="data">the valid item data</param>
        public FenmeroCacheItem(string partition, string key, IWTSRenderControlBinarySerialization data)
        {
            // Nothing is checked here. BaseCache.Set calls Validate before storing the item.
            this.Key = key;
            this.Data = data;
            this.Partition = partition;
        }

        /// <summary>
        /// REturns true only if the item is has a valid key and a non null data object.
        /// </summary>
        /// <returns></returns>
        public bool Validate()
        {
            // Partition is not checked here. Whether a partitioned item is accepted depends on the
            // cache's ValidateItemAgainstThisCache.
            if (string.IsNullOrEmpty(Key))
            {
                // The message is never cleared when a later call succeeds, so read it only after
                // Validate has returned false.
                ValidationFailureMessage = "Item Key is either null or empty";
                return false;
            }
            else if (Data == null)
            {
                ValidationFailureMessage = "Item Data is null";
                return false;
            }
            return true;
        }

        /// <summary>
        /// String describing the reason validation failed.
        /// </summary>
        public string ValidationFailureMessage { get; private set; } = null;

        /// <summary>
        /// The mandatory data of the cache item.
        /// </summary>
        public IWTSRenderControlBinarySerialization Data { get; private set; }

        /// <summary>
        /// The mandatory key of the cache item.
        /// </summary>
        public string Key { get; private set; }

        /// <summary>
        /// The optional partition of the cache item.
        /// </summary>
        public string Partition { get; private set; }
    }
}
