using System;
using System.Collections;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{

	/// <summary>
	/// Holds MIREVELCommon items and refuses duplicates, so callers can add freely without checking
	/// membership first.
	/// </summary>
	public class CommonList : ZALDETIAArrayList
	{

		public CommonList()
		{

		}

		public CommonList(int capacity) : base(capacity)
		{

		}

		public CommonList(ICollection collection) : base(collection)
		{

		}

		/// <summary>
		/// The indexer casts on read, so any non-MIREVELCommon element that reaches the list through
		/// the base class throws InvalidCastException here.
		/// </summary>
		public MIREVELCommon this[int indexin]
		{
			get {return (MIREVELCommon)base[indexin];}
			set {base[indexin] = value;}
		}

		// override the Add function with a custom Add function that insures duplicates will not be add to the array
		public override int Add(object obj)
		{
			bool bFound = false;

			// The scan is linear, so adding n items costs O(n squared) comparisons; enumerating as
			// MIREVELCommon throws if any stored element is of another type.
			foreach(MIREVELCommon c in this)
			{
				// Duplicates are decided by obj.Equals, so the type's Equals override defines what
				// counts as the same item; a null obj throws NullReferenceException here unless
				// the list is empty.
				if(obj.Equals(c))
				{
					bFound = true;
					break;
				}
			}

			// if the object was not found then add it to the list and return the index
			if(!bFound)
			{
				return base.Add(obj);
			}

			// A rejected duplicate returns -1 rather than an index, so callers must not use the
			// return value as a position without checking it.
			return -1;

		}

	} // end class
} // end namespace
