/*
 * Names the parts schema versions as an enum whose members take implicit integer values from zero,
 * so Initial is 0.
 */
namespace ZALDETIA.PartsConfigurator.Data
{
    internal enum PartSchemaVersion
    {

        Initial,

        TokensAndTags,

        StockUnitColumns,

        PKBrandsToBrands,

        DiscountName,

        CutLengthUnit,

        ReplacementItemMasterCode,

        AdditionalPartsDBs,

        DiscountCodeName,

        TreeImages,

        PartTreeFiltering,

        LeadTime,

        PartClientGroups,

        /// <summary>
        /// Adding a member anywhere but the end shifts the value of every member after it.
        /// </summary>
        FractionalQuantityAvailable,
    }
}
