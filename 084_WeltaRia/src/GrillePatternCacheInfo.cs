using System.Reflection;

namespace WeltaRia
{
	/// <summary>
	/// class definition that implements the CachedObjectMRUAssembly class
	/// </summary>
	public class GrillePatternCacheInfo : CachedObjectMRUAssembly
	{
		/// <summary>
		/// GrillePatternCacheInfo definition
		/// </summary>
		/// <param name="grillePattern">AGrillePattern object</param>
		/// <param name="assembly">Assembly object</param>
		/// <param name="mru">CachedObjectMRU object</param>
		public GrillePatternCacheInfo(AGrillePattern grillePattern, Assembly assembly, CachedObjectMRU mru)
		{
			GrillePattern = grillePattern;
			Assembly = assembly;

			// Pattern and assembly come from the arguments; ID, brand and usage order are copied
			// from mru, which must not be null.
			ID = mru.ID;
			BrandID = mru.BrandID;
			MRUNumber = mru.MRUNumber;
		}

		/// <summary>
		/// GrillePatternCacheInfo definition
		/// </summary>
		/// <param name="mru">CachedObjectMRU object</param>
		public GrillePatternCacheInfo(CachedObjectMRU mru)
		{
			// GrillePattern stays null here, so the list's ContainsClass treats this entry as not
			// loaded.
			ID = mru.ID;
			BrandID = mru.BrandID;
			MRUNumber = mru.MRUNumber;
		}

		/// <summary>
		/// GrillePatternCacheInfo definition
		/// </summary>
		/// <param name="grillePattern">AGrillePattern object</param>
		/// <param name="assembly">Assembly object</param>
		/// <param name="mruNumber">MRUNumber</param>
		/// <param name="id">ID</param>
		/// <param name="brandID">BrandID</param>
		public GrillePatternCacheInfo(AGrillePattern grillePattern, Assembly assembly, int mruNumber, int id, int brandID)
		{
			GrillePattern = grillePattern;
			Assembly = assembly;

			// The mruNumber comes first among the int parameters; a swap with id or brandID is not
			// caught.
			ID = id;
			BrandID = brandID;
			MRUNumber = mruNumber;
		}

		/// <summary>
		/// GrillePattern object
		/// </summary>
		public AGrillePattern GrillePattern
		{
			get;
			set;
		}
	}
}
