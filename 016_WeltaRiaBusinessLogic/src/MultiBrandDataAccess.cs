/*
 * Gathers brand data access objects into one dictionary keyed by brand ID, plus an ordered
 * product-selection subset and the brand flagged as the nomenclature brand. The constructors
 * either look the subset up by ID or treat every given brand as a selection brand. Clone
 * deep-copies each brand and rebuilds the subset from its IDs.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace WeltaRia.BusinessLogic {
  /// <summary>
  /// Holds a dictionary of all brand data access objects to support assessing every brand using PSALIES (mostly for PL licenses)
  /// </summary>
  public class MultiBrandDataAccess {
    public MultiBrandDataAccess(Dictionary<int, Data.IAppDataAccess> allBrands, List<int> productSelectionBrandIDs) {
      All = allBrands;
      ProductSelectionBrands = new List<Data.IAppDataAccess>(productSelectionBrandIDs.Count);
      foreach (var b in productSelectionBrandIDs) {
        // Throws KeyNotFoundException if an ID is missing from allBrands; the list keeps the order
        // of the ID list.
        ProductSelectionBrands.Add(allBrands[b]);
      }
      // Stays null when no brand is flagged; if several are flagged, the first in dictionary
      // enumeration order is used.
      NomenclatureBrand = allBrands.Values.FirstOrDefault(x => x.IsNomenclatureBrand);
    }

    public MultiBrandDataAccess(Data.IAppDataAccess onlyBrand)
        : this(new Data.IAppDataAccess[] { onlyBrand }) { }

    public MultiBrandDataAccess(IEnumerable<Data.IAppDataAccess> brands) {
      ProductSelectionBrands = new List<Data.IAppDataAccess>(brands);
      All = new Dictionary<int, Data.IAppDataAccess>();
      foreach (var b in brands) {
        // Add throws on a duplicate CurrentBrandID; if several brands are flagged, the last one
        // wins.
        All.Add(b.CurrentBrandID, b);
        if (b.IsNomenclatureBrand) {
          NomenclatureBrand = b;
        }
      }
    }

    public Data.IAppDataAccess NomenclatureBrand { get; private set; }
    public List<Data.IAppDataAccess> ProductSelectionBrands { get; private set; }
    public Dictionary<int, Data.IAppDataAccess> All { get; private set; }
    public int FirstProductSelectionBrandID {
      get {
        if (ProductSelectionBrands.Count == 0) {
          // 0 is returned when there is no selection brand.
          return 0;
        }
        return ProductSelectionBrands[0].CurrentBrandID;
      }
    }

    public MultiBrandDataAccess Clone() {
      var allBrands = new Dictionary<int, Data.IAppDataAccess>();
      foreach (var brand in All) {
        allBrands.Add(brand.Key, (Data.IAppDataAccess)((ICloneable)brand.Value).Clone());
      }
      // Rebuilding from IDs makes the new selection list point at the cloned objects rather than
      // the originals, e.g. IDs [7, 3] select the clones of 7 and 3 in that order.
      var productSelectionBrandIDs = ProductSelectionBrands.Select(x => x.CurrentBrandID).ToList();
      return new MultiBrandDataAccess(allBrands, productSelectionBrandIDs);
    }
  }
}
