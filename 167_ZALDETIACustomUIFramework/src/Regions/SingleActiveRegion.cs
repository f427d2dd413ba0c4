using System.Linq;

namespace ZALDETIA.CustomUIFramework.Regions
{

    /// <summary>
    /// Custom region class only allows one active region at a time. All others are marked as inactive if
    /// a new region is created.
    /// </summary>
    internal class SingleActiveRegion : Region
    {
        /// <summary>
        /// Class constructor.
        /// </summary>
        public SingleActiveRegion(IRegionManager iRegionManager) : base(iRegionManager) { }

        public override void Activate(object view)
        {
            // Deactivates the first active view, if it is a different reference and is still in
            // Views, before activating the requested view.
            object currentlyActive = ActiveViews.FirstOrDefault();

            if (currentlyActive != null && currentlyActive != view)
            {
                if (Views.Contains(currentlyActive))
                    base.Deactivate(currentlyActive);
            }

            base.Activate(view);
        }
    }
}
