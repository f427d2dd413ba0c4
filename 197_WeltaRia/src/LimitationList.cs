/*
 * Defines an untyped array list whose integer indexer casts elements to Limitations.
 */
using System.Collections;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	public class LimitationList : ZALDETIAArrayList 
	{
		public LimitationList() { }

		public LimitationList(int capacity) : base(capacity) { }

		public LimitationList(ICollection collection) : base(collection) { }

		/// <summary>
		/// Reading an element of another type throws InvalidCastException.
		/// </summary>
		public new Limitations this[int indexin]
		{
			get
			{
				return ((Limitations)base[indexin]);
			}
			set
			{
				base[indexin] = value;
			}
		}
	}
}
