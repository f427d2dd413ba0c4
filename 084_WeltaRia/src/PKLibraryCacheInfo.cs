using System;
using System.Reflection;

namespace WeltaRia
{
	/// <summary>
	/// class definition that implements the CachedObjectMRUAssembly class
	/// </summary>
	public class PKLibraryCacheInfo : CachedObjectMRUAssembly
	{
		/// <summary>
		/// PKLibraryCacheInfo definition
		/// </summary>
		/// <param name="pkLibrary">AVSAPKLibrary Object</param>
		/// <param name="assembly">Assembly object</param>
		/// <param name="mru">CachedObjectMRU object</param>
		public PKLibraryCacheInfo(AVSAPKLibrary pkLibrary, Assembly assembly, CachedObjectMRU mru)
		{
			PKLibrary = pkLibrary;
			Assembly = assembly;

			// Unlike the other entry kinds, ClassName is also copied, because library entries are
			// keyed by class name.
			ID = mru.ID;
			ClassName = mru.ClassName;
			BrandID = mru.BrandID;
			MRUNumber = mru.MRUNumber;
		}

		/// <summary>
		/// PKLibraryCacheInfo definition
		/// </summary>
		/// <param name="mru">CachedObjectMRU object</param>
		public PKLibraryCacheInfo(CachedObjectMRU mru)
		{
			// With PKLibrary left null, the list's ContainsClass reports false for this class name
			// although the key exists.
			ID = mru.ID;
			ClassName = mru.ClassName;
			BrandID = mru.BrandID;
			MRUNumber = mru.MRUNumber;
		}

		/// <summary>
		/// PKLibraryCacheInfo definition
		/// </summary>
		/// <param name="pkLibrary">AVSAPKLibrary Object</param>
		/// <param name="assembly">Assembly object</param>
		/// <param name="mruNumber">MRUNumber</param>
		/// <param name="id">ID</param>
		/// <param name="className">ClassName</param>
		/// <param name="brandID">BrandID</param>
		public PKLibraryCacheInfo(AVSAPKLibrary pkLibrary, Assembly assembly, int mruNumber, int id, string className, int brandID)
		{
			this.PKLibrary = pkLibrary;
			this.Assembly = assembly;

			// The parameter order is mruNumber, id, className, brandID, so keep positional calls
			// in step with it.
			this.ID = id;
			this.ClassName = className;
			this.BrandID = brandID;
			this.MRUNumber = mruNumber;
		}

		/// <summary>
		/// PKLibrary object
		/// </summary>
		public AVSAPKLibrary PKLibrary
		{
			get;
			set;
		}
	}
}
