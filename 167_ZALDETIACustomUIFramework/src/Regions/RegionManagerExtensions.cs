/*
 * Adds a view to a given region through an IRegionManager extension call: after null checks on the
 * manager, region and view, it hands the view to region.Add, whose returned manager is discarded.
 */
using System;

namespace ZALDETIA.CustomUIFramework.Regions
{
    internal static class RegionManagerExtensions
    {
        internal static void AddToRegion(this IRegionManager regionManager,
            IRegion region, IViewWrapper view)
        {
            if (regionManager == null)
                throw new ArgumentNullException(nameof(regionManager));

            if (region == null)
                throw new ArgumentNullException(nameof(region));

            if (view == null)
                throw new ArgumentNullException(nameof(view));

            region.Add(view);
        }
    }
}
