/*
 * Plain holders for what the server already stores about a quote, a line item master and a line
 * item, plus a token-keyed cache of user, machine and encryption key. The existing-data
 * constructors set only the ID and some defaults, and callers fill the other members.
 * UserAndMachineCache keeps its entries in the process-wide MemoryCache.Default under prefixed
 * keys that expire after 60 seconds. Because of this, every instance sees the same entries.
 */
using System;

using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccessSQL
{
    internal class QuoteExistingData
    {
        public bool QuoteExists { get; set; }
        public Guid QuoteID { get; set; }
        public string QuoteNumber { get; set; }
        public DateTime CreationDate { get; set; }
        /// <summary>
        /// A stub is a quote that exists but whose creation date is still the MinValue default set
        /// by the constructor.
        /// </summary>
        public bool QuoteSeemsLikeStub { get { return QuoteExists && CreationDate == DateTime.MinValue; } }
        public byte[] HistoryXMLComp { get; set; }
        public DateTime LastServerUpdate { get; set; }
        public DateTime ServerTime { get; set; }
        /// <summary>
        /// Drops the time of day: a ServerTime of 14:30 on a given day gives midnight of that day.
        /// An unset ServerTime gives DateTime.MinValue.
        /// </summary>
        public DateTime NewQuoteLastModified { get { return ServerTime.Date; } }
        public DateTime ExistingQuoteLastModified { get; set; }

        /// <summary>
        /// QuoteExists starts false, and QuoteNumber starts empty rather than null.
        /// </summary>
        public QuoteExistingData(Guid quoteID)
        {
            QuoteID = quoteID;
            QuoteNumber = String.Empty;
            CreationDate = DateTime.MinValue;
            LastServerUpdate = DateTime.MinValue;
        }
    }

    internal class LineItemMasterExistingData
    {
        public bool LineExists { get; set; }
        public Guid LineItemMasterID { get; set; }
        public DateTime ServerTime { get; set; }

        public string UnitConfigHashCode { get; set; }
        public int UnitConfigChecksum { get; set; }

        public string UnitDrawingHashCode { get; set; }
        public int UnitDrawingChecksum { get; set; }

        public byte[] HistoryXMLComp { get; set; }

        public LineItemMasterHashCode HashCode { get; set; }

        /// <summary>
        /// ServerTime starts at MinValue; the hash and checksum members keep their type defaults.
        /// </summary>
        public LineItemMasterExistingData(Guid limID)
        {
            LineItemMasterID = limID;
            ServerTime = DateTime.MinValue;
        }
    }

    internal class LineItemExistingData
    {
        public bool LineExists { get; set; }
        public Guid LineItemID { get; set; }
        public long? LineItemIDInt { get; set; }

        public Quotation.CanceledStatus Canceled { get; set; }
        public Scheduling.ScheduledStatus ManufacturingStatus { get; set; }

        public string UnitDrawingHashCode { get; set; }
        public int UnitDrawingHashCodeCheckDigit { get; set; }

        public bool? CreatedByInternalUser { get; set; }

        public LineItemExistingData(Guid lineItemID)
        {
            LineItemID = lineItemID;
        }
    }

    public class UserAndMachineWithEncKey
    {
        public Guid UserID;
        public Guid MachineID;
        public byte[] EncryptionKey;
        public UserAndMachineWithEncKey(Guid u, Guid m, byte[] k)
        {
            UserID = u;
            MachineID = m;
            EncryptionKey = k;
        }
    }

    public class UserAndMachineCache
    {
        //maximum amount of time to hold an entry in the cache
        private const int m_iMaxTimeToLiveInSeconds = 60;
        /// <summary>
        /// The field is static and points at the default cache, so entries outlive any single
        /// instance.
        /// </summary>
        private static System.Runtime.Caching.ObjectCache _cache = System.Runtime.Caching.MemoryCache.Default;

        private const string _cachePrefix = "FENMEROUserMachineCache_";

        public void AddEntry(UserAndMachineWithEncKey um, Int64 Token)
        {
            System.Runtime.Caching.CacheItemPolicy CacheItemPolicy = new System.Runtime.Caching.CacheItemPolicy();
            // The expiry is absolute, not sliding: reading an entry does not extend it, and it
            // ends 60 seconds after the last AddEntry for that token.
            CacheItemPolicy.AbsoluteExpiration = new DateTimeOffset(DateTime.UtcNow.AddSeconds(m_iMaxTimeToLiveInSeconds));
            // Token 42 is stored under the key "FENMEROUserMachineCache_42".
            System.Runtime.Caching.CacheItem item = new System.Runtime.Caching.CacheItem(_cachePrefix + Token.ToString(), um);
            // Set replaces any entry already stored for the token and restarts its expiry.
            _cache.Set(item, CacheItemPolicy);
            return;
        }

        public UserAndMachineWithEncKey GetEntry(Int64 Token)
        {
            UserAndMachineWithEncKey UMWithEncKey = null;

            // The entry can expire between Contains and the indexer. The null check then leaves
            // the result null, as it is for a token that was never added.
            if (_cache.Contains(_cachePrefix + Token.ToString()))
            {
                var TokenItem = _cache[_cachePrefix + Token.ToString()];
                if (TokenItem != null)
                {
                    UMWithEncKey = (UserAndMachineWithEncKey)TokenItem;
                }
            }
            return UMWithEncKey;
        }

        public void RemoveEntry(Int64 Token)
        {
            // Removing a token that is not cached does nothing.
            if (_cache.Contains(_cachePrefix + Token.ToString()))
            {
                _cache.Remove(_cachePrefix + Token.ToString());
            }
        }
    }
}
