/*
 * Holds the shared names, message templates and display values that the maintenance forms and
 * SharedFunctions look up at run time. The table, relation and key names are keys into a DataSet's
 * collections, so they must match the names used when the schema is built. The UI values drive
 * grid coloring and combo-box paste mapping in SharedFunctions.
 */
using System.Drawing;

namespace TrackPointMaintenance
{
    public static class SharedConstants
    {
        #region DataTable Names

        /// <summary>
        /// Each value is a DataTable name in the shared DataSet; a name that matches no table makes
        /// a Tables[name] lookup return null instead of the table.
        /// </summary>
        public static string BRANCHES_TABLE = "Branches";
        public static string BRANDS_TABLE = "Brands";
        public static string COMPANIES_TABLE = "Companies";
        public static string CURRENCIES_TABLE = "Currencies";
        public static string DISCOUNT_TABLE = "Discounts";
        public static string INTEGRATIONGROUPS_TABLE = "IntegrationGroups";
        public static string ITEMGROUPS_TABLE = "ItemGroups";
        public static string ITEMLOCATIONS_TABLE = "ItemLocations";
        public static string ITEMMASTERS_TABLE = "ItemMasters";
        public static string ITEMMASTERS_LIMITED_INFO_TABLE = "ItemMastersLimitedInfo";
        public static string MULTISITES_TABLE = "MultiSites";
        public static string PARENTBRANCHES_TABLE = "ParentBranches";
        public static string STANDARDCOSTING_TABLE = "ItemMasterStandardCosting";
        public static string UNITSOFMEASURE_TABLE = "UnitsOfMeasure";
        public static string VENDORS_TABLE = "Vendors";
        public static string VENDORPARTLOCATIONS_TABLE = "VendorPartLocations";
        public static string VENDORTERMS_TABLE = "VendorTerms";

        public static string PARADIGMPLUSPARTS_PARTS_TABLE = "ParadigmPlusParts_Parts";
        public static string PARADIGMPLUSPARTS_PRODUCTS_TABLE = "ParadigmPlusParts_Products";
        public static string PARADIGMPLUSPARTS_CATALOGS_TABLE = "ParadigmPlusParts_Catalogs";
        public static string PARADIGMPLUSPARTS_BRANDS_TABLE = "ParadigmPlusParts_Brands";
        public static string PARADIGMPLUSPARTS_STYLESSHAPES_TABLE = "ParadigmPlusParts_StylesShapes";
        #endregion

        #region Dataset Relations

        /// <summary>
        /// Relation names must equal those given when each DataRelation is added, since lookups and
        /// SetParentToCurrentItemMaster depend on the matching relation.
        /// </summary>
        public static string BRANCHES_TO_ITEMLOCATIONS_RELATION = "BranchesToItemLocations";
        public static string BRANCHES_TO_VENDORPARTLOCATIONS_RELATION = "BranchesToVendorPartLocations"; 
        public static string ITEMGROUPS_TO_ITEMMASTERS_RELATION = "ItemGroupsToItemMasters";
        public static string ITEMMASTERS_TO_ITEMLOCATIONS_RELATION = "ItemMastersToItemLocations";
        public static string ITEMMASTERS_TO_STANDARDCOSTING_RELATION = "ItemMastersToItemMasterStandardCosting";
        public static string ITEMMASTERS_TO_UNITSOFMEASURE_RELATION = "ItemMastersToUnitsOfMeasure";
        public static string ITEMMASTERS_TO_VENDORPARTLOCATIONS_RELATION = "ItemMastersToVendorPartLocations";
        public static string PARENTBRANCHES_TO_BRANCHES_RELATION = "ParentBranchesToBranches";
        public static string VENDORS_TO_VENDORPARTLOCATIONS_RELATION = "VendorsToVendorPartLocations";
        public static string ITEMMASTERS_TO_PARADIGMPLUSPARTS_PARTS_RELATION = "ItemMastersToParadigmPlusParts";

        #endregion

        #region Primary Keys

        /// <summary>
        /// Names of the primary key constraints; PasteToDataGrid skips primary key columns so
        /// pasted IDs cannot break these constraints.
        /// </summary>
        public static string BRANCHES_PK = "PK_Branches";
        public static string ITEMGROUPS_PK = "PK_ItemGroups";
        public static string ITEMLOCATIONS_PK = "PK_ItemLocations";
        public static string ITEMMASTERS_PK = "PK_ItemMasters";
        public static string PARENTBRANCHES_PK = "PK_ParentBranches";
        public static string STANDARDCOSTING_PK = "PK_ItemMasterStandardCosting";
        public static string UNITSOFMEASURE_PK = "PK_UnitsOfMeasure";
        public static string VENDORS_PK = "PK_Vendors";
        public static string VENDORPARTLOCATIONS_PK = "PK_VendorPartLocations";

        public static string PARADIGMPLUSPARTS_PK = "PK_ParadigmPlusParts";

        #endregion

        #region Validation Error Messages

        /// <summary>
        /// The templates take one argument via string.Format, e.g. REQUIRED_FORMAT with "Vendor"
        /// gives "The Vendor is required"; the two "greater than or equal to zero" texts match the
        /// IsDecimalGreaterThanOrEqualTo0 and IsIntGreaterThanOrEqualTo0 checks.
        /// </summary>
        public static string ROW_MISSING_DATA = "This row is missing required data";
        public static string REQUIRED_FORMAT = "The {0} is required";
        public static string NUMERIC_DECIMAL_FORMAT = "The {0} must be a numeric value greater than or equal to zero";
        public static string NUMERIC_INTEGER_FORMAT = "The {0} must be an integer value greater than or equal to zero";
        public static string NUMERIC_DECIMAL_FORMAT_ALLOW_ALL_VALUES = "The {0} must be a numeric value";

        #endregion

        #region Miscellaneous UI Text

        public static string MESSAGE_BOX_TITLE = "Maintenance";

        /// <summary>
        /// The leading backslash lets plain concatenation onto a folder path without a trailing
        /// separator form a full file path.
        /// </summary>
        public static string XML_FILE_NAME = @"\MassMaintenance.xml";

        /// <summary>
        /// FormatModifiedRows paints rows whose DataRow is Added or Modified with this color and
        /// resets all other rows to the grid default.
        /// </summary>
        public static Color MODIFIED_ROW_COLOR = Color.LightBlue;

        public static string PARADIGMPLUS_PARTS_TAB_NAME = "Part Tree Info";

        /// <summary>
        /// When pasting into a combo column backed by a byte-to-string dictionary, PasteToDataGrid
        /// maps this text to byte 1 and the cut-length text to byte 2; any other text leaves the
        /// cell unchanged.
        /// </summary>
        public static string PART_UNITOFMEASURE_SOURCE_RESELL = "Resell Unit";
        public static string PART_UNITOFMEASURE_SOURCE_CUT_LENGTH = "Cut Length Unit";

        #endregion
    }

}
