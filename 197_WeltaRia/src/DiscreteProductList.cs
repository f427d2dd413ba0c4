/*
 * Defines an untyped array list whose integer indexer casts each element to DiscreteProduct.
 */
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;


namespace WeltaRia
{
	/// <summary>
	/// Summary description for DiscreteProductList.
	/// </summary>
	public class DiscreteProductList : ZALDETIAArrayList
	{
		public DiscreteProductList() { }

		public DiscreteProductList(int capacity) : base(capacity) { }

		public DiscreteProductList(ICollection collection) : base(collection) { }

		/// <summary>
		/// Hides the base indexer, so reading an element that is not a DiscreteProduct throws
		/// InvalidCastException.
		/// </summary>
		public new DiscreteProduct this[int indexin]
		{
			get
			{
				return ((DiscreteProduct)base[indexin]);
			}
			set
			{
				base[indexin] = value;
			}
		}		
	}
}
