/*
 * Typed list of wrappings whose Add refuses items already present.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	public class WrappingList : ZALDETIAArrayList
	{
	

		#region constructors
		public WrappingList():base()
		{
		
		}
 
		public WrappingList(int capacity):base(capacity)
		{

		}

		public WrappingList(System.Collections.ICollection collection):base(collection)
		{
		}
		#endregion


		#region indexer


		public MIREVELWrapping this[int indexin] 
		{
			get { return (MIREVELWrapping)base[indexin]; }
			set { base[indexin] = value; }
		}
		#endregion
	
		#region methods

		/// <summary>
		/// Compares obj against every item with Equals, so a null obj throws once the list is
		/// non-empty; a duplicate leaves the list unchanged and returns -1 instead of an index.
		/// </summary>
		public override int Add(object obj)
		{
			bool exist = false;
			foreach(MIREVELWrapping oq in this)
			{
				if((obj).Equals(oq))
				{
					exist = true;
					break;
				}
			}
			if(exist)
			{
			return -1;
			}
			else
			{
				return base.Add (obj);
			} 
		}
		#endregion methods

	

	

	}
}
