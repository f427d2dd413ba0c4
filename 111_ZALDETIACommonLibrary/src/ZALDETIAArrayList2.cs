/*
 * Presents a list interface over a SortedList keyed by each item's hash code. Items therefore come
 * back ordered by hash code rather than by insertion, and membership, removal and insertion all
 * work through that hash. Positional members such as GetByIndex, RemoveAt and IndexOf use the
 * position in that sorted order. InitializeLifetimeService returns null, so the remoting lease
 * never expires.
 */
using System;
using System.Collections;

namespace ZALDETIA.CommonLibrary
{
	public class ZALDETIAArrayList2 : MarshalByRefObject, ICloneable, IList
	{
		#region protected variables
		protected SortedList m_oArrayList;
		#endregion

		public ZALDETIAArrayList2()
		{
			m_oArrayList = new SortedList();
		}

		public ZALDETIAArrayList2(int capacity)
		{
			m_oArrayList = new SortedList(capacity);
		}

	    public override object InitializeLifetimeService()
		{
			return null;
		}

        public virtual ICollection Keys
        {
            get { return m_oArrayList.Keys; }
        }
		public virtual int Capacity
		{
			get { return m_oArrayList.Capacity; }
			set { m_oArrayList.Capacity = value; }
		}
		public virtual int Count
		{
			get{ return m_oArrayList.Count; }
		}

		public virtual bool IsFixedSize
		{
			get{ return m_oArrayList.IsFixedSize; }
		}

		public virtual bool IsReadOnly
		{
			get{ return m_oArrayList.IsReadOnly; }
		}

		public virtual bool IsSynchronized
		{
			get{ return m_oArrayList.IsSynchronized; }
		}

		public virtual object this[object key]
		{
			get{ return m_oArrayList[key]; }
			set{ m_oArrayList[key] = value; }
		}
        /// <summary>
        /// The int is passed to the SortedList as a key, not a position. This[5] finds the item
        /// whose hash code is 5, while GetByIndex(5) returns the sixth item in sorted order.
        /// </summary>
        public virtual object this[int key]
        {
            get { return m_oArrayList[key]; }
            set { m_oArrayList[key] = value; }
        }
		public virtual object SyncRoot
		{
			get{ return m_oArrayList.SyncRoot; }
		}

		public virtual object GetByIndex(int index)
		{
			return m_oArrayList.GetByIndex(index);
		}

		public virtual void SetByIndex(int index, object o)
		{
			m_oArrayList.SetByIndex(index, o);
		}

		/// <summary>
		/// Two items with the same hash code cannot coexist, because SortedList.Add throws
		/// ArgumentException for the second. The return value is the count after insertion, for
		/// example 1 when adding to an empty list, not the item's position.
		/// </summary>
		public virtual int Add(object o)
		{
			m_oArrayList.Add(o.GetHashCode(), o);
			return m_oArrayList.Count;
		}

        public virtual void Add(object key, object o)
        {
            m_oArrayList.Add(key, o);
        }


        public virtual void AddRange(System.Collections.ICollection c) {}

        public virtual int BinarySearch(object obj) { return -1; }
		public virtual int BinarySearch(object obj, IComparer comparer) { return -1; }
		public virtual int BinarySearch(int index, int count, object obj, IComparer comparer) { return -1; }

		public virtual void Clear()
		{
			m_oArrayList.Clear();
		}

		/// <summary>
		/// MemberwiseClone(false) gives the copy a new remoting identity. The SortedList is cloned
		/// so the copy can add and remove on its own while still sharing the item objects.
		/// </summary>
		public virtual object Clone()
		{
			ZALDETIAArrayList2 clone = (ZALDETIAArrayList2)MemberwiseClone(false);
			clone.m_oArrayList = (SortedList)m_oArrayList.Clone();
			return clone;
		}

		/// <summary>
		/// Any object with an equal hash code counts as present, even if it is a different
		/// instance.
		/// </summary>
		public virtual bool Contains(object item)
		{
			return m_oArrayList.Contains(item.GetHashCode());
		}

		public virtual void CopyTo(Array array) { }
		public virtual void CopyTo(Array array, int arrayIndex) { }
		public virtual void CopyTo(int index, Array array, int arrayIndex, int count) { }

		public override bool Equals(object obj)
		{
			// Equal only to this same instance or to its own inner SortedList, not to another list
			// holding the same items.
			return object.ReferenceEquals(this, obj) || m_oArrayList.Equals(obj);
		}

		public virtual IEnumerator GetEnumerator()
		{
            return m_oArrayList.Values.GetEnumerator();
		}

		public override int GetHashCode()
		{
			return m_oArrayList.GetHashCode();
		}

		public virtual ArrayList GetRange(int index, int count)
		{
			return null;
		}

		public virtual int IndexOf(object obj)
		{
			return m_oArrayList.IndexOfValue(obj);
		}
		
        /// <summary>
        /// The start index and count are ignored; the search always covers the whole list.
        /// </summary>
        public virtual int IndexOf(object obj, int startIndex)
		{
			return m_oArrayList.IndexOfValue(obj);
		}
		public virtual int IndexOf(object obj, int startIndex, int count)
		{
			return m_oArrayList.IndexOfValue(obj);
        }
        /// <summary>
        /// The index argument is ignored; the item lands at the position its hash code sorts to.
        /// </summary>
        public virtual void Insert(int index, object obj)
		{
			m_oArrayList.Add(obj.GetHashCode(), obj);
		}

		public virtual void InsertRange(int index, ICollection c) {}
		
        public virtual int LastIndexOf(object obj)
		{
			return -1;
		}

		public virtual int LastIndexOf(object obj, int startIndex)
		{
			return -1;
		}
		public virtual int LastIndexOf(object obj, int startIndex, int count)
		{
			return -1;
		}

        public virtual void Remove(object obj)
        {
            m_oArrayList.Remove(obj.GetHashCode());
        }


        /// <summary>
        /// Out-of-range positions, including negatives, are ignored instead of throwing.
        /// </summary>
        public virtual void RemoveAt(int index)
		{
			if( index < m_oArrayList.Count && index > -1)
				m_oArrayList.RemoveAt(index);
		}

		public virtual void RemoveRange(int index, int count) {}
		
        public virtual void Reverse() {}

		public virtual void Reverse(int index, int count) {}

		public virtual void SetRange(int index, ICollection c) {}
	
        public virtual void Sort() {}

		public virtual void Sort(IComparer comparer) {}
		
        public virtual void Sort(int index, int count, IComparer comparer) {}

		public virtual object[] ToArray( ) { return null; }
		
        public virtual Array ToArray(Type type) { return null; }

		public virtual void TrimToSize()
		{
			m_oArrayList.TrimToSize();
		}
	}
}
