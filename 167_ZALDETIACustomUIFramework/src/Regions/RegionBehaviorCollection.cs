/*
 * Holds a region's behaviors keyed by name and binds each one as it is added: Add stores the
 * behavior, sets its Region to the owning region, then calls Attach. Enumeration yields
 * key/behavior pairs from the underlying dictionary.
 */
using System.Collections.Generic;

namespace ZALDETIA.CustomUIFramework.Regions
{
    internal class RegionBehaviorCollection :
        IRegionBehaviorCollection,
        IEnumerable<KeyValuePair<string, IRegionBehavior>>
    {
        private readonly IRegion region;

        private readonly Dictionary<string, IRegionBehavior> behaviors =
            new Dictionary<string, IRegionBehavior>();

        public RegionBehaviorCollection(IRegion region)
        {
            this.region = region;
        }

        /// <summary>
        /// Throws KeyNotFoundException for an unknown key; ContainsKey checks first.
        /// </summary>
        public IRegionBehavior this[string key]
        {
            get { return behaviors[key]; }
        }

        public void Add(string key, IRegionBehavior regionBehavior)
        {
            if (key == null)
                throw new System.ArgumentNullException(nameof(key));

            if (regionBehavior == null)
                throw new System.ArgumentNullException(nameof(regionBehavior));

            // Duplicate keys are refused before anything is stored, so an existing behavior is
            // never replaced.
            if (behaviors.ContainsKey(key))
                throw new System.ArgumentException("Could not add duplicate behavior with same key.", "key");

            behaviors.Add(key, regionBehavior);

            // Region must be set before Attach, since RegionBehavior's Attach throws on a null
            // region; if either step throws, the behavior remains stored.
            regionBehavior.Region = region;
            regionBehavior.Attach();
        }

        public bool ContainsKey(string key)
        {
            return behaviors.ContainsKey(key);
        }

        public IEnumerator<KeyValuePair<string, IRegionBehavior>> GetEnumerator()
        {
            return behaviors.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return behaviors.GetEnumerator();
        }
    }
}
