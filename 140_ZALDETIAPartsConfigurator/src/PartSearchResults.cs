using System.Collections.Generic;

namespace ZALDETIA.PartsConfigurator
{
    /// <summary>
    /// Collection of search results
    /// </summary>
    public class PartSearchResults : List<PartSearchResult>
    {
        /// <summary>
        /// Default constructor
        /// </summary>
        public PartSearchResults() : base()
        {
            
        }

        /// <summary>
        /// Constructor that takes the initial capacity stipulated.
        /// </summary>
        /// <param name="capacity"></param>
        public PartSearchResults(int capacity) : base(capacity)
        {
        }
    }
}
