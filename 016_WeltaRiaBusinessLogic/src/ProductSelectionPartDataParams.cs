/*
 * Bundles the inputs for loading product options: part tree nodes grouped by additional database
 * ID, whether parts may be added, and the parts data access object. The constructor sets all three
 * together and stores them exactly as given.
 */
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.PartsConfigurator.Data;

namespace WeltaRia.BusinessLogic {
  /// <summary>
  /// A class to hold information for getting product options (AKA parts) from the database
  /// </summary>
  public class ProductSelectionPartDataParams {
    public Dictionary<int, List<PartTreeNode>> AllPartTreeNodesByAdditionalDatabaseID { get; set; }
    public bool CanAddParts { get; set; }
    public ZALDETIA.PartsConfigurator.Data.IDataAccess PartsDataAccess { get; set; }

    public ProductSelectionPartDataParams(Dictionary<int, List<PartTreeNode>> allPartTreeNodesByAdditionalDatabaseID, bool canAddParts, ZALDETIA.PartsConfigurator.Data.IDataAccess partsDataAccess) {
      AllPartTreeNodesByAdditionalDatabaseID = allPartTreeNodesByAdditionalDatabaseID;
      CanAddParts = canAddParts;
      PartsDataAccess = partsDataAccess;
    }
  }
}
