/*
 * Declares the data-access contract for a parts configurator along with a small position record. A
 * single Initialize call takes the database location, user, configuration, brand, client and
 * discount inputs. The other members look up parts, walk a part tree, and translate between brand
 * IDs, vendor backend names and additional database IDs. Parts and tree positions are identified
 * by a local ID paired with an additional database ID.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.User;


namespace ZALDETIA.PartsConfigurator.Data
{
    /// <summary>
    /// Identifies one tree position as a tree ID plus the additional database that holds it; the
    /// position lookups return lists of these, so one part may sit at several positions.
    /// </summary>
    public class ListTreeParent
    {
        public int TreeID;
        public int AdditionalDatabaseID;
        /// <summary>
        /// Copies both arguments into public fields that remain writable afterward.
        /// </summary>
        public ListTreeParent(int treeID, int AdditionalDbID)
        {
            this.TreeID = treeID;
            this.AdditionalDatabaseID = AdditionalDbID;
        }
    }

    public interface IDataAccess
    {
        /// <summary>
        /// The brand, client, discount and vendor-configuration values are all supplied in this one
        /// call rather than set one at a time.
        /// </summary>
        void Initialize(string dataBaseLocation,
                        bool debugMode,
                        clsUser user,
                        PartsAppConfig appConfig,
                        string securityXML,
                        int currentPKBrandID,
                        BrandList brands,
                        bool enableBrands,
                        List<int> customAllowedBrandIDs,
                        ClientInfo client,
                        DiscountInfoList discounts,
                        string tokenName,
                        bool vendorPKUsesVendorClients,
                        Dictionary<string, ConfiguratorInfoByPKVendor> pkVendorConfiguratorInfoByBackendName);

        bool DebugMode { get; set; }

        List<int> GetPartBrandIDsForPKBrand(int iPkBrandID);
        /// <summary>
        /// A part brand is resolved together with an additional part ID, while a PK brand can map
        /// to several part brands.
        /// </summary>
        int GetPKBrandID(int iPartBrandID, int iAdditionalPartID);
        string GetPKBrandName(int iPartBrandID, int iAdditionalPartID);
        // PART 
        Part GetPart(int partID, int AdditionalID);
        List<Part> SelectByNumber(string PartNumber);
        /// <summary>
        /// This overload also takes a client and a flag for including non-stock items.
        /// </summary>
        List<Part> SelectByNumber(string PartNumber, Guid clientID, bool includeNonStockItems);

        PartSearchResults ExtendedSearch(PartSearchOptions options);

        // TREE 
        List<PartTreeNode> GetAllTreeNodes(int AdditionalDatabaseID);
        List<PartTreeNode> GetTreeRootNodes();
        List<PartTreeNode> GetFullTree();
        List<PartTreeNode> GetTreeChildren(PartTreeNode parent);
        List<string> GetProductGroups(int TreeID);
        List<PartTreeNode> GetSpacerChildren(PartTreeNode parent);
        List<Part> GetAllParts();
        List<PartTreeNode> GetChildParts(PartTreeNode parent);
        /// <summary>
        /// Adds the same client and non-stock filter as the SelectByNumber overload.
        /// </summary>
        List<PartTreeNode> GetChildParts(PartTreeNode parent, Guid clientID, bool showNonStockItems);

        List<ListTreeParent> GetPartTreePosition(int PartID, int AdditionalID);
        List<ListTreeParent> GetMappedTreePosition(string WindowTreeID, string WindowSetID, int PKBrandID, bool LoadParentHierarchy);

        List<int> GetStyleWindowTreeIDs(int ID, int AdditionalDatabaseID);
        List<int> GetProductWindowTreeIDs(int ID, int AdditionalDatabaseID);
        List<int> GetCatalogWindowTreeIDs(int ID, int AdditionalDatabaseID);
        List<int> GetBrandWindowTreeIDs(int ID, int AdditionalDatabaseID);
        int GetTokenNodeID(string Name);

        string GetTokenNodeName(int ID);

        /// <summary>
        /// Maps an additional database ID to a backend name; GetAdditionalDataBaseID(string) takes
        /// a name and returns the ID.
        /// </summary>
        string GetPKVendorBackendNameForAddlDB(int intAdditionalDBID);

        int GetAdditionalDataBaseID(string PKVendorBackendName);
        /// <summary>
        /// Returns the ID of the additional database that contains the given PKB
        /// </summary>
        int GetAdditionalDataBaseID(int PKBrandID);
        /// <summary>
        /// Stock status is checked per client.
        /// </summary>
        bool IsPartStockPart(Guid clientID, Part part);
        Guid MasterClientID { get; set; }
        DiscountInfoList GetDiscounts(int additionalDatabaseId);
        ClientInfo GetClient(int additionalDatabaseId);
    }
}
