using ZALDETIA.CustomUIFramework.Properties;
using System;

namespace ZALDETIA.CustomUIFramework.Regions
{
    /// <summary>
    /// In this region every view counts as active: ActiveViews is the whole Views collection, and
    /// Deactivate always throws.
    /// </summary>
    internal class AllActiveRegion : Region
    {
        public AllActiveRegion(IRegionManager regionManager)
            : base(regionManager) { }

        /// <summary>
        /// Gets the <see cref="IViewsCollection"/> of the currently active views in the <see cref="IRegion"/>.
        /// </summary>
        /// <value>The collection of active views in the region.</value>
        public override IViewsCollection ActiveViews
        {
            get { return Views; }
        }

        /// <summary>
        /// Deactivates a <paramref name="view"/> if it's active in the <see cref="IRegion"/>.
        /// </summary>
        /// <param name="view">The view to deactivate.</param>
        public override void Deactivate(object view)
        {
            throw new InvalidOperationException(Resources.DeactiveNotPossibleException);
        }
    }
}
