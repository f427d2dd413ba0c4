using System.Collections.Generic;
using System.Reflection;

namespace WeltaRia
{
	/// <summary>
	/// class definition that implements the Dictionary(string, PKLibraryCacheInfo) class
	/// </summary>
	public class PKLibraryCacheInfoList : Dictionary<string, PKLibraryCacheInfo>
	{
		/// <summary>
		/// One assembly is shared by every library entry in this list, kept apart from each entry's
		/// own Assembly.
		/// </summary>
		private Assembly _assembly;

		#region Accessors

		/// <summary>
		/// Assembly object
		/// </summary>
		public Assembly Assembly
		{
			get
			{
				return _assembly;
			}
			set
			{
				_assembly = value;
			}
		}
		#endregion

		/// <summary>
		/// PKLibraryCacheInfoList definition
		/// </summary>
		/// <param name="assembly">Assembly object</param>
		public PKLibraryCacheInfoList(Assembly assembly)
		{
			// A null assembly is stored as given.
			this.Assembly = assembly;
		}

		/// <summary>
		/// Checks if the Dictionary(string, PKLibraryCacheInfo) contains an AVSAPKLibrary object by className
		/// </summary>
		/// <param name="className">className</param>
		/// <returns>contains AVSAPKLibrary object by className</returns>
		public bool ContainsClass(string className)
		{
			// This requires a loaded library; use ContainsKey to test only for the class name. A
			// null className makes ContainsKey throw.
			return (ContainsKey(className) && base[className].PKLibrary != null) ? true : false;
		}
	}
}
