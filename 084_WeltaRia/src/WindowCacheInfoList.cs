using System.Collections.Generic;

namespace WeltaRia
{
    /// <summary>
    /// class definition that implements the Dictionary(int, WindowCacheInfo) class
    /// </summary>
    public class WindowCacheInfoList : Dictionary<int, WindowCacheInfo>
    {
        /// <summary>
        /// Checks if the Dictionary(int, WindowCacheInfo) contains an AWindow object by ID
        /// </summary>
        /// <param name="ID">ID</param>
        /// <returns>contains AWindow object by ID</returns>
        public bool ContainsClass(int ID)
        {
            // An entry whose Window is still null counts as absent, so a key that only holds usage
            // data returns false.
            return (ContainsKey(ID) && base[ID].Window != null) ? true : false;
        }
    }
}
