using System;
using System.Collections;

using ZALDETIA.CommonLibrary;
using ZALDETIA.User;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for WorkCenterList.
	/// </summary>
	public class WorkCenterList : ZALDETIAArrayList
	{
		#region Constructors
		/// <summary>
		/// create list
		/// </summary>
		public WorkCenterList()
		{
		
		}

		/// <summary>
		/// create list with size
		/// </summary>
		/// <param name="capacity"></param>
		public WorkCenterList(int capacity) : base(capacity)
		{}
	
		/// <summary>
		/// create list from collection
		/// </summary>
		/// <param name="collection"></param>
		public WorkCenterList(ICollection collection) : base(collection){}
		#endregion

		/// <summary>
		/// Index helper
		/// </summary>
		public new AWorkCenter this[int indexin]
		{
			// The getter casts, so a non-AWorkCenter entry added through the untyped base list
			// throws InvalidCastException here.
			get { return (AWorkCenter)base[indexin]; }
			set { base[indexin]=value; }
		}
	}
}
