using System.Collections.Generic;

namespace WeltaRia
{
	/// <summary>
	/// Class definition that implements IComparer(PKLibraryCacheInfo)
	/// </summary>
	public class PKLibraryCacheInfoComparer : IComparer<PKLibraryCacheInfo>
	{
		#region IComparer(PKLibraryCacheInfo) Members
		/// <summary>
		/// Compares 2 PKLibraryCacheInfo objects
		/// </summary>
		/// <param name="x">PKLibraryCacheInfo object</param>
		/// <param name="y">PKLibraryCacheInfo object</param>
		/// <returns>compares 2 PKLibraryCacheInfo objects based on their MRUNumber in descending order</returns>
		public int Compare(PKLibraryCacheInfo x, PKLibraryCacheInfo y)
		{
			// A higher MRUNumber sorts first, giving most-recent-first order. For example, 7 and 3
			// sort as 7, 3.
			if (x.MRUNumber < y.MRUNumber)
			{
				return 1;
			}

			// Equal numbers compare as 0, so their relative order after List.Sort is not
			// guaranteed.
			if (x.MRUNumber == y.MRUNumber)
			{
				return 0;
			}

			return -1;
		}
		#endregion
	}
}
