/*
 * Stores MullWindowGroupCache entries in a Hashtable; each entry pairs an untyped object with an
 * integer WrapID.
 */
using System;

namespace WeltaRia.Data
{
	/// <summary>
	/// A collection of MullWindowGroupCache objects.
	/// </summary>
	public class MullWindowGroupCacheList: System.Collections.Hashtable
	{
		#region IDisposable Members

		/// <summary>
		/// Only empties the table. Hashtable does not implement IDisposable, so a using block will
		/// not call this.
		/// </summary>
		public void Dispose()
		{
			this.Clear();
		}

		#endregion
	}


	public class MullWindowGroupCache
	{
		#region private objects

		private Object oMullWindowGroup;
		private int iWrapID;
		#endregion


		#region public properties
		public Object MullWindowGroup
		{
			get{return this.oMullWindowGroup;}
			set{this.oMullWindowGroup = value;}
		}
		
		public int WrapID
		{
			get{return this.iWrapID;}
			set{this.iWrapID = value;}
		}
		#endregion

	}
}
