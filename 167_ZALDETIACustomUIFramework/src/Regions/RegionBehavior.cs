/*
 * Base class for region behaviors. A region is assigned first, then Attach marks the behavior
 * attached and calls the subclass's OnAttach; after that the region can no longer be replaced.
 */
using System;

namespace ZALDETIA.CustomUIFramework.Regions
{
    internal abstract class RegionBehavior : IRegionBehavior
    {
        private IRegion region;

        public bool IsAttached { get; private set; }

        public IRegion Region
        {
            get { return region; }
            set
            {
                if (IsAttached)
                    throw new InvalidOperationException(ZALDETIA.CustomUIFramework.Properties.Resources.RegionBehaviorRegionCannotBeSetAfterAttach);

                region = value;
            }
        }

        public void Attach()
        {
            if (region == null)
                throw new InvalidOperationException(ZALDETIA.CustomUIFramework.Properties.Resources.RegionBehaviorAttachCannotBeCallWithNullRegion);

            // IsAttached is set before OnAttach runs, so the region is already locked while the
            // subclass sets itself up.
            IsAttached = true;

            OnAttach();
        }

        protected abstract void OnAttach();
    }
}
