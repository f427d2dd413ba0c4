using System.Reflection;

namespace WeltaRia
{
    /// <summary>
    /// class definition that implements the CachedObjectMRUAssembly class
    /// </summary>
    public class GrilleAppCacheInfo : CachedObjectMRUAssembly
    {
        /// <summary>
        /// GrilleAppCacheInfo definition
        /// </summary>
        /// <param name="grilleApp">AGrilleApp object</param>
        /// <param name="assembly">Assembly object</param>
        /// <param name="mru">CachedObjectMRU object</param>
        public GrilleAppCacheInfo(AGrilleApp grilleApp, Assembly assembly, CachedObjectMRU mru)
        {
            GrilleApp = grilleApp;
            Assembly = assembly;

            // The ID, brand and usage order are copied from mru, while the grille application and
            // assembly come from the arguments. A null mru throws.
            ID = mru.ID;
            BrandID = mru.BrandID;
            MRUNumber = mru.MRUNumber;
        }

        /// <summary>
        /// GrilleAppCacheInfo definition
        /// </summary>
        /// <param name="mru">CachedObjectMRU object</param>
        public GrilleAppCacheInfo(CachedObjectMRU mru)
        {
            // With no grille application or assembly set, ContainsClass on the owning list reports
            // false for this entry even though its ID is present.
            ID = mru.ID;
            BrandID = mru.BrandID;
            MRUNumber = mru.MRUNumber;
        }

        /// <summary>
        /// GrilleAppCacheInfo definition
        /// </summary>
        /// <param name="grilleApp">AGrilleApp object</param>
        /// <param name="assembly">Assembly object</param>
        /// <param name="mruNumber">MRUNumber</param>
        /// <param name="id">ID</param>
        /// <param name="brandID">BrandID</param>
        public GrilleAppCacheInfo(AGrilleApp grilleApp, Assembly assembly, int mruNumber, int id, int brandID)
        {
            this.GrilleApp = grilleApp;
            this.Assembly = assembly;

            // The parameter order is mruNumber, id, brandID. Callers passing ints positionally
            // must keep that order, since the compiler cannot catch a swap.
            this.ID = id;
            this.BrandID = brandID;
            this.MRUNumber = mruNumber;
        }

        /// <summary>
        /// GrilleApp object
        /// </summary>
        public AGrilleApp GrilleApp
        {
            get;
            set;
        }
    }
}
