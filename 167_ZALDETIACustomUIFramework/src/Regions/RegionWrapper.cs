using ZALDETIA.CustomUIFramework.Events;
using System;

namespace ZALDETIA.CustomUIFramework.Regions
{
    /// <summary>
    /// Client-facing handle on a region that exposes only the region's event aggregator.
    /// </summary>
    internal class RegionWrapper : IRegionWrapper
    {
        /// <summary>
        /// Event bus for passing messages between region and module.
        /// </summary>
        public IEventAggregator RegionEventAggregator { get; set; }

        /// <summary>
        /// Performs an inner class cast upon the IRegion object.
        /// </summary>
        /// <param name="region">The IRegion to cast down to an IRegionWrapper.</param>
        /// <returns>IRegionWrapper</returns>
        /// <seealso cref="IRegionWrapper"/>
        public static IRegionWrapper CastToRegionWrapper(IRegion region)
        {
            if (region == null)
                throw new ArgumentNullException(nameof(region));

            // Each call creates a new wrapper, but all wrappers for one region share that region's
            // aggregator instance.
            return new RegionWrapper { RegionEventAggregator = region.RegionEventAggregator };
        }
    }
}
