using System.Collections.Generic;

namespace WeltaRia
{
	/// <summary>
	/// class definition that implements the Dictionary(int, GrillePatternCacheInfo) class
	/// </summary>
	public class GrillePatternCacheInfoList : Dictionary<int, GrillePatternCacheInfo>
	{
		/// <summary>
		/// Checks if the Dictionary(int, GrillePatternCacheInfo) contains an AGrillePattern object by ID
		/// </summary>
		/// <param name="ID">ID</param>
		/// <returns>contains AGrillePattern object by ID</returns>
		public bool ContainsClass(int ID)
		{
			// A key whose GrillePattern is still null returns false, so an entry with only its
			// usage order counts as absent.
			return (ContainsKey(ID) && base[ID].GrillePattern != null) ? true : false;
		}
	}
}
