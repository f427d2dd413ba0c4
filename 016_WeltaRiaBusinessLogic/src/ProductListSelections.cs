/*
 * Holds a product list selection and merges per-brand tiles. ProductListSelections keeps the
 * chosen combined tile and answered questions, and GetSelectionParameters turns them back into
 * parameters for one brand. MultiBrandProductListTileList merges each brand's tiles into combined
 * tiles, by backend name when that merge method is used. It also records, per brand, how brand
 * tile ids map to combined ids, which is how search results from brand data access are mapped to
 * combined tiles. AddBrand must be called for every brand before SortAfterAddingBrands.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WeltaRia.Data;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// All the info for the product list selected
    /// </summary>
    public class ProductListSelections
    {
        /// <summary>
        /// inputParameters must not be null, since its backend name and search text are read here.
        /// Those values are taken once, at construction.
        /// </summary>
        public ProductListSelections(MultiBrandProductListTile tile, MultiBrandProductListQuestionList questions, ProductListSelectionParameters inputParameters)
        {
            this.InputParameters = inputParameters;
            this.Tile = tile;
            this.Questions = questions;
            this.ProductListBackendName = inputParameters.ProductListBackendName;
            this.ProductListSearchText = inputParameters.ProductListSearchText;
        }

        public ProductListSelectionParameters InputParameters { get; private set; }

        public string ProductListBackendName { get; private set; }

        public string ProductListSearchText { get; private set; }

        public MultiBrandProductListTile Tile { get; private set; }
        
        public MultiBrandProductListQuestionList Questions { get; private set; }

        /// <summary>
        /// Rebuilds selection parameters for one brand. The tile fields are filled only when Tile
        /// exists and has a sub-tile for currentBrandId; otherwise they stay at their defaults.
        /// Selected answers are read from the questions for that brand.
        /// </summary>
        public ProductListSelectionParameters GetSelectionParameters(int currentBrandId)
        {
            var retVal = new ProductListSelectionParameters();
            retVal.ProductListBackendName = this.ProductListBackendName;
            retVal.ProductListSearchText = this.ProductListSearchText;

            if (Tile != null)
            {
                var brandTile = Tile.GetBrandSubTile(currentBrandId);
                if (brandTile != null)
                {
                    retVal.ProductListTileBackendName = brandTile.BackendName;
                    retVal.ProductListTileDisplayName = brandTile.DisplayName;
                    retVal.ProductListTileBrandID = brandTile.BrandId;
                }
            }

            retVal.SelectedAnswers = Questions.GetSelectedQuestionAnswerNames(currentBrandId);

            return retVal;
        }
    }

    public class MultiBrandProductListTileList : IReadOnlyList<MultiBrandProductListTile>
    {
        private List<MultiBrandProductListTile> _list;
        /// <summary>
        /// Keyed by tile backend name, ignoring case, and filled only when the merge method is
        /// BackendName.
        /// </summary>
        private Dictionary<string, MultiBrandProductListTile> _indexForBackendNameMerging;

        /// <summary>
        /// Maps brand id to a map from that brand's tile ids to combined ids.
        /// </summary>
        private Dictionary<int, IReadOnlyDictionary<int, int>> _brandIdToTileIdToCombinedId;

        public MultiBrandProductListTileList()
        {
            _list = new List<MultiBrandProductListTile>();
            _indexForBackendNameMerging = new Dictionary<string, MultiBrandProductListTile>(StringComparer.InvariantCultureIgnoreCase);
            _brandIdToTileIdToCombinedId = new Dictionary<int, IReadOnlyDictionary<int, int>>();
        }

        /// <summary>
        /// Adds one brand's tiles. Under BackendName merging, a tile whose backend name already
        /// exists joins that combined tile; otherwise a new combined tile is created. The id map is
        /// keyed by the first tile's BrandId. Adding the same brand twice, or a duplicate tile id,
        /// throws from Dictionary.Add. With no tiles, no map entry is made. Example: brand 1 has A
        /// and B, and brand 2 has B and C, merged by name. The combined ids are A=0, B=1, C=2, and
        /// brand 2 maps to 1 and 2.
        /// </summary>
        public void AddBrand(IEnumerable<ProductListTile> tiles, ProductListTileMergeMethods mergeMethod, string brandImagesPath)
        {
            IDictionary<int, int> tileToCOmbinedTileConversion = null;

            foreach (var subTile in tiles)
            {
                MultiBrandProductListTile multiBrandTile;
                if (mergeMethod != ProductListTileMergeMethods.None && mergeMethod == ProductListTileMergeMethods.BackendName)
                {
                    _indexForBackendNameMerging.TryGetValue(subTile.BackendName, out multiBrandTile);
                }
                else
                {
                    multiBrandTile = null;
                }

                if (multiBrandTile == null)
                {
                    // The combined id is the list count at creation, so ids run 0, 1, 2 in
                    // insertion order and are not changed by sorting.
                    multiBrandTile = new MultiBrandProductListTile(_list.Count, subTile, mergeMethod, brandImagesPath);
                    _list.Add(multiBrandTile);

                    if (mergeMethod != ProductListTileMergeMethods.None && mergeMethod == ProductListTileMergeMethods.BackendName)
                    {
                        _indexForBackendNameMerging.Add(subTile.BackendName, multiBrandTile);
                    }
                }
                else
                {
                    multiBrandTile.AddBrand(subTile);
                }

                if (tileToCOmbinedTileConversion == null)
                {
                    var conversion = new Dictionary<int, int>();
                    tileToCOmbinedTileConversion = conversion;
                    _brandIdToTileIdToCombinedId.Add(subTile.BrandId, conversion);
                }
                tileToCOmbinedTileConversion.Add(subTile.Id, multiBrandTile.CombinedId);
            }
        }

        /// <summary>
        /// Orders by list-specific display order, then general display order, then display name
        /// using culture-sensitive comparison. After sorting, a tile's position no longer equals
        /// its CombinedId.
        /// </summary>
        public void SortAfterAddingBrands()
        {
            _list.Sort((x,y) =>
            {
                var retVal = x.ListSpecificDisplayOrder.CompareTo(y.ListSpecificDisplayOrder);
                if (retVal == 0)
                {
                    retVal = x.GeneralDisplayOrder.CompareTo(y.GeneralDisplayOrder);
                }
                if (retVal == 0)
                {
                    retVal = string.Compare(x.DisplayName, y.DisplayName);
                }
                return retVal;
            });
        }

        /// <summary>
        /// Indexes by position in the sorted list, not by combined id.
        /// </summary>
        public MultiBrandProductListTile this[int index] => _list[index];

        public int Count => _list.Count;

        public IEnumerator<MultiBrandProductListTile> GetEnumerator() => _list.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => _list.GetEnumerator();

        public IReadOnlyDictionary<int, IReadOnlyDictionary<int, int>> BrandIdToTileIdToCombinedId => _brandIdToTileIdToCombinedId;
    }
}
