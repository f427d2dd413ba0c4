namespace ZALDETIA.CommonLibrary.StockUnits
{
    public enum StockUnitConfiguratorTypes
    {
        WindowAndDoor,
        Part
    }

    public enum StockUnitHashMethods
    {
        NotSpecified,
        PartBasics,
        WindowSetBasics,
        WindowDetails,
        Custom,
        // PKSerializationParams.ForStockUnitHashing names the method of a serialization that hashes no stock unit (a
        // line's own unit configuration, its clone, a plain hash code): the one the parameters hold when none is set.
        ADPRules = NotSpecified,
        Explicit = 6,
        DynamicTreeSerialized,
        LocationBasedNoParams,
        LocationBasedWithParams,
        HashWithoutSubUnitsAndRecommendationDetails,
        ByProducts,
        ApplyPriceToCost = 12,
        ApplyPriceToSellingPrice = 13,
        // Members the business logic names (appended).
        FullWithFin = 14,
        SmallMergeWithFin = 15,
        SmallMergeWithoutFin = 16,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Manual = 17, ProductModelOption,
        // Named by the parts configurator (099): a part line's hash code, from its unit configuration.
        ProductKnowledge = 19,
        // Named by 059's window and door configurator (appended).
        ExcludeClientPrefixesNames = 20,
        IncludeClientPrefixesNames = 21,
        PKSetsOnly = 22
    }

    public enum StockUnitPriceModActions
    {
        None,
        SetTo,
        IncreaseBy,
        MultiplyBy
    }

    /// <summary>
    /// Backed by a byte so it fits a one-byte status column; 0 is Inactive, so a default value
    /// reads as inactive.
    /// </summary>
    public enum StockUnitStatuses : byte
    {
        Inactive = 0,
        Active = 1
    }
}
