using System.Collections.Generic;

namespace WeltaRia
{
	/// <summary>
	/// class definition that implements the Dictionary(int, PKLibraryCacheInfoList) class
	/// </summary>
	public class PKLibraryAssemblyCacheInfoList : Dictionary<int, PKLibraryCacheInfoList>
	{
		/// <summary>
		/// Checks if the Dictionary(int, PKLibraryCacheInfoList) contains a PKLibraryCacheInfoList object by ID
		/// and if Dictionary(string, PKLibraryCacheInfo) contains an AVSAPKLibrary object by className
		/// </summary>
		/// <param name="ID">ID</param>
		/// <param name="className">className</param>
		/// <returns>Dictionary(int, PKLibraryCacheInfoList) object by ID and Dictionary(string, PKLibraryCacheInfo) object by ClassName</returns>
		public bool ContainsClass(int ID, string className)
		{
			// The null check guards against an ID mapped to no list. A loaded library is required
			// under that class name, so usage-only entries return false.
			return (ContainsKey(ID) && base[ID] != null && base[ID].ContainsClass(className)) ? true : false;
		}

		/// <summary>
		/// Checks if the Dictionary(int, PKLibraryCacheInfoList) contains a PKLibraryCacheInfoList object by ID
		/// and if Dictionary(string, PKLibraryCacheInfo) contains an entry by className
		/// </summary>
		/// <param name="ID">ID</param>
		/// <param name="className">className</param>
		/// <returns>Dictionary(int, PKLibraryCacheInfoList) object by ID and Dictionary(string, PKLibraryCacheInfo) object by ClassName</returns>
		public bool ContainsKeyPair(int ID, string className)
		{
			// This differs from ContainsClass in checking only that the class-name key exists,
			// whether or not a library object is attached.
			return (ContainsKey(ID) && base[ID] != null && base[ID].ContainsKey(className)) ? true : false;
		}
	}
}
