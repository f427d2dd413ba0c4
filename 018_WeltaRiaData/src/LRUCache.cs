using System.Collections.Generic;

namespace WeltaRia.Data
{
    // This is a very simple LRU dictionary cache
    // where the keys are strings, and the values are the result loaded and parsed from a RaptorDB key.
    // The idea is to avoid the binary deserialization of the large values from RaptorDB when they are repeatedly asked for.
    internal class LRUCache<T>
    {
        /// <summary>
        /// The dictionary gives lookup by key and the list keeps usage order, with the most recent
        /// first and the eviction candidate last.
        /// </summary>
        Dictionary<string,LinkedListNode<KeyValuePair<string,T>>> Dict;
        LinkedList<KeyValuePair<string, T>> LRUList;
        int MaxItems;

        /// <summary>
        /// A Max of zero or less still lets Count reach one, because eviction runs only on a
        /// non-empty list.
        /// </summary>
        public LRUCache(int Max)
        {
            Dict = new Dictionary<string,LinkedListNode<KeyValuePair<string,T>>>();
            LRUList = new LinkedList<KeyValuePair<string,T>>();
            MaxItems = Max;
        }

        public LRUCache(LRUCache<T> source)
            : this(source.MaxItems)
        {
            // Copies from oldest to newest, so each AddFirst rebuilds the same recency order in
            // the new cache.
            LinkedListNode<KeyValuePair<string,T>> next = source.LRUList.Last;
            while (next != null)
            {
                Add(next.Value.Key, next.Value.Value);
                next = next.Previous;
            }
        }

        public bool Lookup(string Key, out T Result)
        {
            Result = default(T);

            LinkedListNode<KeyValuePair<string, T>> node = null;
            // A hit moves the node to the front so it is evicted last.
            bool found = Dict.TryGetValue(Key, out node);
            if (node != null)
            {
                // move the item to the front of the list
                LRUList.Remove(node);
                LRUList.AddFirst(node);

                Result = node.Value.Value;
            }

            return found;
        }

        public void Add(string Key, T Value)
        {
            // A key that already exists keeps its old value and is not promoted.
            if (!Dict.ContainsKey(Key))
            {
                LinkedListNode<KeyValuePair<string, T>> item;

                // if we're beyond our bounds, kick the last one
                if (LRUList.Count >= MaxItems && LRUList.Count > 0)
                {
                    // Evicts the least recently used entry before inserting, holding Count at
                    // MaxItems.
                    string KickKey = LRUList.Last.Value.Key;
                    LRUList.RemoveLast();
                    Dict.Remove(KickKey);
                }

                // now add / enlist the new item
                item = new LinkedListNode<KeyValuePair<string, T>>(new KeyValuePair<string, T>(Key, Value));
                Dict.Add(Key, item);
                LRUList.AddFirst(item);
            }
        }

        public int Count
        {
            get
            {
                return LRUList.Count;
            }
        }
    }
}
