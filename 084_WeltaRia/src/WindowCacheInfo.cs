using System.Reflection;

namespace WeltaRia
{
    /// <summary>
    /// class definition that implements the CachedObjectMRUAssembly class
    /// </summary>
    public class WindowCacheInfo : CachedObjectMRUAssembly
    {
        /// <summary>
        /// WindowCacheInfo definition
        /// </summary>
        /// <param name="window">AWindow object</param>
        /// <param name="assembly">Assembly object</param>
        /// <param name="mru">CachedObjectMRU object</param>
        public WindowCacheInfo(AWindow window, Assembly assembly, CachedObjectMRU mru)
        {
            Window = window;
            Assembly = assembly;

            // Only the ID, brand and usage order are copied from mru; the window and assembly come
            // from the arguments. A null mru throws here.
            ID = mru.ID;
            BrandID = mru.BrandID;
            MRUNumber = mru.MRUNumber;
        }

        /// <summary>
        /// WindowCacheInfo definition
        /// </summary>
        /// <param name="mru">CachedObjectMRU object</param>
        public WindowCacheInfo(CachedObjectMRU mru)
        {
            // This constructor leaves Window and Assembly unset, so the entry records usage order
            // only until a window is attached.
            ID = mru.ID;
            BrandID = mru.BrandID;
            MRUNumber = mru.MRUNumber;
        }

        /// <summary>
        /// WindowCacheInfo definition
        /// </summary>
        /// <param name="window">AWindow object</param>
        /// <param name="assembly">Assembly object</param>
        /// <param name="mruNumber">MRUNumber</param>
        /// <param name="id">ID</param>
        /// <param name="brandID">BrandID</param>
        public WindowCacheInfo(AWindow window, Assembly assembly, int mruNumber, int id, int brandID)
        {
            this.Window = window;
            this.Assembly = assembly;

            // The argument order is mruNumber, id, brandID, not the order of these assignments, so
            // swapped ints compile but mix up the keys.
            this.ID = id;
            this.BrandID = brandID;
            this.MRUNumber = mruNumber;
        }

        /// <summary>
        /// Window object
        /// </summary>
        public AWindow Window
        {
            get;
            set;
        }
    }
}
