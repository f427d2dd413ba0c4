namespace WeltaRia.BusinessLogic {
    using WeltaRia.Data;
    using System;
    using System.Collections.Generic;
    using System.Linq;

    /// <summary>
    /// Describes one product-tree session. Always create it through the static factories, which set
    /// State together with the matching brand and mulling fields.
    /// </summary>
    public class ProductTreeInfo {
        // In multi-brand Configurator we sometimes have to compute images for each brand up front and then conditionally show them later.
        // The key is the tuple of (brandId, treeId)
        Dictionary<Tuple<int, int>, IProductTreeImage[]> _cachedWindowsetsAndQuickCodes = new Dictionary<Tuple<int, int>, IProductTreeImage[]>();

        private ProductTreeInfo() {
        }

        //State = InitialProductSelection
        public static ProductTreeInfo CreateForInitialProductSelection(TreeNodeList productTree, Dictionary<int, HashSet<int>> restrictToWindowsets) {
            return new ProductTreeInfo() {
                ProductTree = productTree,
                RestrictToWindowsets = restrictToWindowsets,
                State = ProductTreeInfo.ProductTreeStates.InitialProductSelection
            };
        }

        //State = DEC
        public static ProductTreeInfo CreateForMainConfiguratorDecMode(TreeNodeList productTree, Dictionary<int, HashSet<int>> restrictToWindowsets) {
            return new ProductTreeInfo() {
                ProductTree = productTree,
                RestrictToWindowsets = restrictToWindowsets,
                State = ProductTreeInfo.ProductTreeStates.DEC
            };
        }

        //State = DEC
        public static ProductTreeInfo CreateForUnitConfiguratorDecMode(TreeNodeList productTree, Dictionary<int, HashSet<int>> restrictToWindowsets, int configurationBrandID) {
            return new ProductTreeInfo() {
                ProductTree = productTree,
                RestrictToWindowsets = restrictToWindowsets,
                State = ProductTreeInfo.ProductTreeStates.DEC,
                RequiredBrandID = configurationBrandID
            };
        }

        //State = DEC
        public static ProductTreeInfo CopyDecModeForUnitConfigurator(ProductTreeInfo mainConfiguratorInfo, int configurationBrandID) {
            // Only a DEC-state session has a cache that fits the unit configurator.
            if (mainConfiguratorInfo.State != ProductTreeInfo.ProductTreeStates.DEC) { throw new ArgumentException(); }

            var unitConfiguratorInfo = ProductTreeInfo.CreateForUnitConfiguratorDecMode(mainConfiguratorInfo.ProductTree, mainConfiguratorInfo.RestrictToWindowsets, configurationBrandID);
            // Because the reference is shared, ClearCachedWindowsetsAndQuickCodes on either object
            // clears both.
            unitConfiguratorInfo._cachedWindowsetsAndQuickCodes = mainConfiguratorInfo._cachedWindowsetsAndQuickCodes;  //NOTE: this object reference is copied, not a copy of the collection, so caches added during UnitConfigurator are added to the parent
            return unitConfiguratorInfo;
        }

        //StateToUse = MullUnit
        public static ProductTreeInfo CreateForStandardStacking(TreeNodeList productTree, Dictionary<int, HashSet<int>> restrictToWindowsets, AWindowset lowerWindowset) {
            // lowerWindowset must be non-null because its brand is read here.
            return new ProductTreeInfo() {
                ProductTree = productTree,
                RestrictToWindowsets = restrictToWindowsets,
                State = ProductTreeInfo.ProductTreeStates.MullUnit,
                LowerWindowset = lowerWindowset,
                RequiredBrandID = lowerWindowset.DataAccess.CurrentBrandID,
                MullingWorkflow = MullingWorkflows.StandardStacking
            };
        }

        //StateToUse = MullUnit
        public static ProductTreeInfo CreateForAddingSideBySide(TreeNodeList productTree, Dictionary<int, HashSet<int>> restrictToWindowsets, MullingSiteList selectedMullingSites) {
            // The first mulling site decides the required brand, so an empty list has no brand to
            // take.
            if (selectedMullingSites == null || selectedMullingSites.Count == 0) { throw new ArgumentException(); }

            return new ProductTreeInfo() {
                ProductTree = productTree,
                RestrictToWindowsets = restrictToWindowsets,
                State = ProductTreeInfo.ProductTreeStates.MullUnit,
                SelectedMullingSites = selectedMullingSites,
                RequiredBrandID = selectedMullingSites.First().WindowSet.DataAccess.CurrentBrandID, //Have to require that the brand that owns the new WindowSet must be the same as the one that owns the adjacent WindowSet(s) 
                MullingWorkflow = MullingWorkflows.AddSideBySide
            };
        }

        //State = ReplaceSingleWindowset
        public static ProductTreeInfo CreateForReplacingBottomWindowset(TreeNodeList productTree, Dictionary<int, HashSet<int>> restrictToWindowsets, AWindowset windowsetBeingReplaced) {
            return new ProductTreeInfo() {
                ProductTree = productTree,
                RestrictToWindowsets = restrictToWindowsets,
                State = ProductTreeInfo.ProductTreeStates.ReplaceSingleWindowset,
                RequiredBrandID = windowsetBeingReplaced.DataAccess.CurrentBrandID, 
                MullingWorkflow = MullingWorkflows.SingleFrame,
                WindowsetBeingReplaced = windowsetBeingReplaced
            };
        }

        //State = ReplaceSingleWindowset
        public static ProductTreeInfo CreateForReplacingUpperWindowset(TreeNodeList productTree, Dictionary<int, HashSet<int>> restrictToWindowsets, AWindowset windowsetBeingReplaced, AWindowset lowerWindowset) {
            return new ProductTreeInfo() {
                ProductTree = productTree,
                RestrictToWindowsets = restrictToWindowsets,
                State = ProductTreeInfo.ProductTreeStates.ReplaceSingleWindowset,
                LowerWindowset = lowerWindowset,
                RequiredBrandID = windowsetBeingReplaced.DataAccess.CurrentBrandID, //Have to require that the brand that owns the windowsetBeingReplaced must be the same as the one that owns the adjacent one (lowerWindowset)
                MullingWorkflow = MullingWorkflows.StandardStacking,
                WindowsetBeingReplaced = windowsetBeingReplaced
            };
        }

        //StateToUse = ReplaceSingleWindowset
        public static ProductTreeInfo CreateForReplacingSideBySideMulledWindowset(TreeNodeList productTree, Dictionary<int, HashSet<int>> restrictToWindowsets, AWindowset windowsetBeingReplaced, MullingSiteList selectedMullingSites) {
            if (selectedMullingSites == null || selectedMullingSites.Count == 0) { throw new ArgumentException(); }

            return new ProductTreeInfo() {
                ProductTree = productTree,
                RestrictToWindowsets = restrictToWindowsets,
                State = ProductTreeInfo.ProductTreeStates.ReplaceSingleWindowset,
                SelectedMullingSites = selectedMullingSites,
                RequiredBrandID = selectedMullingSites.First().WindowSet.DataAccess.CurrentBrandID, //Have to require that the brand that owns the new WindowSet must be the same as the one that owns the adjacent WindowSet(s) 
                MullingWorkflow = MullingWorkflows.AddSideBySide,
                WindowsetBeingReplaced = windowsetBeingReplaced
            };
        }

        public TreeNodeList ProductTree { get; private set; }
        public Dictionary<int, HashSet<int>> RestrictToWindowsets { get; private set; } //NOTE: In both this and MullingSites, "Restrict" means "Matching" and "Prohibit" means "Not Matching" (even though the internal backing variables store it as if it were the opposite)
        public MullingSiteList SelectedMullingSites { get; private set; }
        public MullingWorkflows MullingWorkflow { get; private set; }
        public AWindowset LowerWindowset { get; private set; }              // Needed for filter function in ProductTreeOrWindowsetContainer that restricts to Windowsets that have the same BuckThickness shared by upper and lower
        public AWindowset WindowsetBeingReplaced { get; private set; }      // Used by MullLineupCheck.Check() to ignore windowsets that are overlapping windowsets but WILL be replaced by the selection of the current tree
        /// <summary>
        /// A null value means no brand is required. Only the initial-selection and
        /// main-configurator DEC factories leave it null.
        /// </summary>
        public int? RequiredBrandID { get; private set; }                   // These used to be in the separate classes  CurrentBrandMullingSiteList, CurrentBrandTreeNodeList, and CurrentBrandRestrictToWindowsets; this gives them a consolidated type to reside in
        public ProductTreeStates State { get; private set; }                // To help simplify the switch in ProductTreeOrWindowsetContainer.UpdateImages() 


        //NOTE: See the enum definitions in Data.cs: "FinalTreeAndWindowAssignmentStates" is ONLY for the Main Configurator, not for other "visual sizing" trees
        public enum ProductTreeStates {
            InitialProductSelection, //Each brand has a unique default tree and the first subtile is selected for each, along with its paired window
            DEC,                     //In multi-mode, each sub-unit uses this duing both aggregated and adjusted (unit) configurator
            ReplaceSingleWindowset,  //Triggers filtering by matching highlights against WindowSet.ExtendedData, RestrictToWindowsets, MullingWorkflow = SingleFrame, *and* replacing objects
            MullUnit,                //Triggers filtering by matching highlights against WindowSet.ExtendedData, RestrictToWindowsets, and one of StandardStack or SideBySide ("standard stacking" or "adding a new S-X-S after one already exists")
        }

        /// <summary>
        /// For InitialProductSelection and DEC, MullingWorkflow keeps its default enum value.
        /// Whether this throws then depends on that default.
        /// </summary>
        public bool IsFilteredByNeighboringWindowset {
            get {
                switch (MullingWorkflow) {
                    case MullingWorkflows.SingleFrame:
                        return false;
                    case MullingWorkflows.StandardStacking:
                    case MullingWorkflows.AddSideBySide:
                        return true;
                    default:
                        throw new NotImplementedException();
                }
            }
        }


        /// <summary>
        /// Returns null on a cache miss, which is different from an empty list. The returned list
        /// is new, but the image objects in it are the cached instances, and their streams are
        /// rewound to 0 before use.
        /// </summary>
        public List<IProductTreeImage> GetCachedWindowsetsAndQuickCodes(int brandID, int treeID) {
            var key = new Tuple<int, int>(brandID, treeID);
            IProductTreeImage[] images;
            if (_cachedWindowsetsAndQuickCodes.TryGetValue(key, out images)) {
                var result = new List<IProductTreeImage>(images);
                foreach (var item in result) {
                    ResetCachedTreeImage(item);
                }
                return result;
            }
            return null;
        }

        public void ClearCachedWindowsetsAndQuickCodes() {
            _cachedWindowsetsAndQuickCodes.Clear();
        }

        //NOTE: These two pieces are always enumerated, so caches all use an array to make more efficient (re: https://stackoverflow.com/a/5980037)
        public void CacheWindowsetsAndQuickCodes(int brandID, int treeID, IEnumerable<IProductTreeImage> images) {
            if (images == null) { throw new ArgumentNullException(); }

            var key = new Tuple<int, int>(brandID, treeID);
                // Overwrites any earlier entry with the same key. ToArray takes a snapshot, so a
                // lazy sequence is evaluated only once, here.
                _cachedWindowsetsAndQuickCodes[key] = images.ToArray();
        }

        public static void ResetCachedTreeImage(IProductTreeImage item) {
            // Null items, items with no stream and streams that cannot seek are left as they are.
            if (item == null || item.ImageStream == null || !item.ImageStream.CanSeek) { return; }

            //NOTE: The cached copy may have been put through DisposableImage.Dispose, which moved .Position to the end of the stream.
            //The best hook we have it that it won't close stream, so seeking to 0 should be all that is needed
            try {
                // Setting Position on a closed stream throws, and the empty catch ignores that.
                item.ImageStream.Position = 0;
            }
            catch { }
        }
    }
}
