/*
 * Keeps ASGPiece items in a ZALDETIAArrayList, with constructors that pass to the base and an
 * indexer that casts each element it reads.
 */
using System;
using System.Collections;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	public class SGImageList : ZALDETIAArrayList
	{
		public SGImageList()
		{
		}
		public SGImageList(Int32 capacity) : base(capacity)
		{
		}
		public SGImageList(ICollection collection) : base(collection)
		{
		}
		/// <summary>
		/// Hides the base indexer, so reads cast to ASGPiece and an element of another type throws
		/// InvalidCastException.
		/// </summary>
		new public ASGPiece this[Int32 indexin]
		{
			get { return (ASGPiece)base[indexin]; }
			set { base[indexin] = value; }
		}
	}
}
