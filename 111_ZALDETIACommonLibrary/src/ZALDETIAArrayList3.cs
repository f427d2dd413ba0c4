/*
 * Wraps an ArrayList with an optional dictionary that maps a string key for each item to the item,
 * so subclasses can look items up by key. The key comes from GetKey, which is ToString by default,
 * and keys are compared with the comparer given at construction or the default string comparer.
 * The dictionary stays null until the first GetValueForKey call builds it. From then on, Add,
 * Insert, Clear, the indexer setter and the remove methods update it alongside the list, while
 * SetRange discards it to be rebuilt.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.Remoting.Lifetime;

namespace ZALDETIA.CommonLibrary
{
    public class ZALDETIAArrayList3 : MarshalByRefObject, IList, ICloneable
    {
        #region protected variables
        protected ArrayList m_oArrayList;
        /// <summary>
        /// Null until the first key lookup builds it; each member that updates it first checks that
        /// it is not null.
        /// </summary>
        protected Dictionary<string, object> m_oHashtable;
        /// <summary>
        /// Switch to the appropraite comparer (IEqualityComparer) here
        /// </summary>
        private IEqualityComparer<string> m_oComparer;
        #endregion

        public ZALDETIAArrayList3()
        {
            m_oArrayList = new ArrayList();
            m_oComparer = EqualityComparer<string>.Default;
        }

        public ZALDETIAArrayList3(int capacity)
        {
            m_oArrayList = new ArrayList(capacity);
            m_oComparer = EqualityComparer<string>.Default;
        }

        /// <summary>
        /// AddRange runs before any index exists, so the items are only appended to the list.
        /// </summary>
        public ZALDETIAArrayList3(ICollection collection)
        {
            m_oArrayList = new ArrayList(collection.Count);
            m_oComparer = EqualityComparer<string>.Default;
            AddRange(collection);
        }

        /// <param name="comparer">The desired string comparer (e.g. StringComparer.CurrentCulture)</param>
        public ZALDETIAArrayList3(StringComparer comparer)
        {
            m_oArrayList = new ArrayList();
            m_oComparer = comparer;
        }

        /// <param name="comparer">The desired string comparer (e.g. StringComparer.CurrentCulture)</param>
        public ZALDETIAArrayList3(int capacity, StringComparer comparer)
        {
            m_oArrayList = new ArrayList(capacity);
            m_oComparer = comparer;
        }

        /// <param name="comparer">The desired string comparer (e.g. StringComparer.CurrentCulture)</param>
        public ZALDETIAArrayList3(ICollection collection, StringComparer comparer)
        {
            m_oArrayList = new ArrayList(collection.Count);
            m_oComparer = comparer;
            AddRange(collection);
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }

        /// <summary>
        /// Walking from the last item to the first lets earlier items overwrite later ones that
        /// share a key. For items a, b, a at positions 0, 1 and 2, the pass first maps a to the
        /// item at position 2, then replaces it with the item at position 0, so a lookup of a
        /// returns the first. The dictionary is sized to the list's capacity.
        /// </summary>
        private void BuildIndex()
        {
            m_oHashtable = new Dictionary<string, object>(m_oArrayList.Capacity, m_oComparer);
            for (int i = m_oArrayList.Count - 1; i >= 0; i--)
            {
                object item = m_oArrayList[i];
                m_oHashtable[GetKey(item)] = item;
            }
        }

        /// <summary>
        /// Subclasses override this to choose the lookup key. With the default, an item's ToString
        /// text is its key, and a null item throws once the index is in use.
        /// </summary>
        protected virtual string GetKey(object target)
        {
            return target.ToString();
        }

        public virtual int Capacity
        {
            get { return m_oArrayList.Capacity; }
            set { m_oArrayList.Capacity = value; }
        }
        public virtual int Count
        {
            get { return m_oArrayList.Count; }
        }

        public virtual bool IsFixedSize
        {
            get { return m_oArrayList.IsFixedSize; }
        }

        public virtual bool IsReadOnly
        {
            get { return m_oArrayList.IsReadOnly; }
        }

        public virtual bool IsSynchronized
        {
            get { return m_oArrayList.IsSynchronized; }
        }

        public virtual object this[int index]
        {
            get { return m_oArrayList[index]; }
            // Despite their names, oldKey holds the key of the incoming value and newKey holds the
            // key of the item being replaced. When they differ, the replaced item's key is
            // dropped. The incoming key is then pointed at the new value, overwriting any entry
            // another item had under it.
            set
            {
                if (m_oHashtable != null)
                {
                    string oldKey = GetKey(value);
                    string newKey = GetKey(m_oArrayList[index]);
                    if (!m_oHashtable.Comparer.Equals(oldKey, newKey))
                    {
                        m_oHashtable.Remove(newKey);
                    }


                    m_oHashtable[oldKey] = value;
                }
                m_oArrayList[index] = value;
            }
        }

        /// <summary>
        /// A null key returns null before the dictionary is touched, because its lookup would
        /// reject null. A key with no match also returns null through TryGetValue. The first call
        /// pays for BuildIndex, and later calls are dictionary lookups.
        /// </summary>
        protected object GetValueForKey(string key)
        {
            if (key == null)
            {
                return null;
            }

            if (m_oHashtable == null)
            {
                BuildIndex();
            }

            object returnValue = null;
            m_oHashtable.TryGetValue(key, out returnValue);
            return returnValue;

        }


        /// <summary>
        /// Scans the list with the comparer and replaces only the first item whose key matches. It
        /// goes through the indexer so the index follows the change; if nothing matches, nothing is
        /// added.
        /// </summary>
        protected void SetValueForKey(string key, object value)
        {
            for (int i = 0; i < Count; i++)
            {
                if (m_oComparer.Equals(GetKey(this[i]), key))
                {
                    this[i] = value;
                    return;
                }
            }
        }


        public virtual object SyncRoot
        {
            get { return m_oArrayList.SyncRoot; }
        }

        /// <summary>
        /// When a key is already indexed, the new item is still appended to the list, but the index
        /// keeps pointing at the earlier item, which matches the order BuildIndex produces.
        /// </summary>
        public virtual int Add(object o)
        {
            if (m_oHashtable != null)
            {
                string key = GetKey(o);
                if (!m_oHashtable.ContainsKey(key))
                {
                    m_oHashtable.Add(key, o);
                }
            }
            return m_oArrayList.Add(o);
        }

        public virtual void AddRange(ICollection c)
        {
            foreach (object obj in c)
            {
                Add(obj);
            }
        }

        public virtual int BinarySearch(object obj) { return m_oArrayList.BinarySearch(obj); }
        public virtual int BinarySearch(object obj, IComparer comparer) { return m_oArrayList.BinarySearch(obj, comparer); }
        public virtual int BinarySearch(int index, int count, object obj, IComparer comparer) { return m_oArrayList.BinarySearch(index, count, obj, comparer); }

        public virtual void Clear()
        {
            if (m_oHashtable != null)
            {
                m_oHashtable.Clear();
            }
            m_oArrayList.Clear();
        }

        /// <summary>
        /// Returns a shallow copy of the inner ArrayList as a plain ArrayList, not a
        /// ZALDETIAArrayList3, so the copy has no key index or comparer.
        /// </summary>
        public virtual object Clone()
        {
            return m_oArrayList.Clone();
        }

        /// <summary>
        /// Membership and IndexOf use the ArrayList's object equality, not the key comparer.
        /// </summary>
        public virtual bool Contains(object item)
        {
            return m_oArrayList.Contains(item);
        }

        public virtual void CopyTo(Array array) { m_oArrayList.CopyTo(array); }
        public virtual void CopyTo(Array array, int arrayIndex) { m_oArrayList.CopyTo(array, arrayIndex); }
        public virtual void CopyTo(int index, Array array, int arrayIndex, int count) { m_oArrayList.CopyTo(index, array, arrayIndex, count); }

        public virtual IEnumerator GetEnumerator()
        {
            return m_oArrayList.GetEnumerator();
        }
        public virtual IEnumerator GetEnumerator(int index, int count)
        {
            return m_oArrayList.GetEnumerator(index, count);
        }

        public override int GetHashCode()
        {
            return m_oArrayList.GetHashCode();
        }

        public virtual ArrayList GetRange(int index, int count)
        {
            return m_oArrayList.GetRange(index, count);
        }

        public virtual int IndexOf(object obj)
        {
            return m_oArrayList.IndexOf(obj);
        }

        public virtual int IndexOf(object obj, int startIndex)
        {
            return m_oArrayList.IndexOf(obj, startIndex);
        }
        public virtual int IndexOf(object obj, int startIndex, int count)
        {
            return m_oArrayList.IndexOf(obj, startIndex, count);
        }
        public virtual void Insert(int index, object obj)
        {
            if (m_oHashtable != null)
            {
                string key = GetKey(obj);
                if (!m_oHashtable.ContainsKey(key))
                {
                    m_oHashtable.Add(key, obj);
                }
            }

            m_oArrayList.Insert(index, obj);
        }

        /// <summary>
        /// Keys that are already indexed keep their existing item. The whole collection is then
        /// inserted into the list at the given position.
        /// </summary>
        public virtual void InsertRange(int index, ICollection c)
        {
            if (m_oHashtable != null)
            {
                foreach (object obj in c)
                {
                    string key = GetKey(obj);
                    if (!m_oHashtable.ContainsKey(key))
                    {
                        m_oHashtable.Add(key, obj);
                    }
                }
            }

            m_oArrayList.InsertRange(index, c);
        }

        public virtual int LastIndexOf(object obj) { return m_oArrayList.LastIndexOf(obj); }
        public virtual int LastIndexOf(object obj, int startIndex) { return m_oArrayList.LastIndexOf(obj, startIndex); }
        public virtual int LastIndexOf(object obj, int startIndex, int count) { return m_oArrayList.LastIndexOf(obj, startIndex, count); }

        public virtual void Remove(object obj)
        {
            if (m_oHashtable != null)
            {
                m_oHashtable.Remove(GetKey(obj));
            }
            m_oArrayList.Remove(obj);
        }

        /// <summary>
        /// An out-of-range position is ignored. Otherwise the item's key is removed from the index
        /// before the item leaves the list.
        /// </summary>
        public virtual void RemoveAt(int index)
        {
            if (index < m_oArrayList.Count && index > -1)
            {
                if (m_oHashtable != null)
                {
                    m_oHashtable.Remove(GetKey(m_oArrayList[index]));
                }
                m_oArrayList.RemoveAt(index);
            }

        }

        /// <summary>
        /// Keys are read from the list before RemoveRange runs, since afterwards the items at those
        /// positions are gone. For example, index 2 with count 3 drops the keys of positions 2, 3
        /// and 4.
        /// </summary>
        public virtual void RemoveRange(int index, int count)
        {
            if (m_oHashtable != null)
            {
                for (int i = index; i < (index + count); i++)
                {
                    m_oHashtable.Remove(GetKey(m_oArrayList[i]));
                }
            }
            m_oArrayList.RemoveRange(index, count);
        }

        public virtual void Reverse() { m_oArrayList.Reverse(); }
        public virtual void Reverse(int index, int count) { m_oArrayList.Reverse(index, count); }

        /// <summary>
        /// Sort and Reverse skip the index; SetRange drops it so the next key lookup rebuilds it.
        /// </summary>
        public virtual void SetRange(int index, ICollection c) { m_oArrayList.SetRange(index, c); m_oHashtable = null; }

        public virtual void Sort() { m_oArrayList.Sort(); }
        public virtual void Sort(IComparer comparer) { m_oArrayList.Sort(comparer); }
        public virtual void Sort(int index, int count, IComparer comparer) { m_oArrayList.Sort(index, count, comparer); }

        public virtual object[] ToArray() { return m_oArrayList.ToArray(); }
        public virtual Array ToArray(Type type) { return m_oArrayList.ToArray(type); }

        public virtual void TrimToSize()
        {
            m_oArrayList.TrimToSize();
        }
    }
}
