using System.Collections.Generic;

namespace WeltaRia
{
	/// <summary>
	/// class definition that implements the Dictionary(int, GrilleAppCacheInfo) class
	/// </summary>
	public class GrilleAppCacheInfoList : Dictionary<int, GrilleAppCacheInfo>
	{
		/// <summary>
		/// Checks if the Dictionary(int, GrilleAppCacheInfo) contains an AGrilleApp object by ID
		/// </summary>
		/// <param name="ID">ID</param>
		/// <returns>contains AGrilleApp object by ID</returns>
		public bool ContainsClass(int ID)
		{
			// This returns true only when the key exists and a grille application object is
			// attached; entries holding only usage data return false.
			return (ContainsKey(ID) && base[ID].GrilleApp != null) ? true : false;
		}
	}
}
