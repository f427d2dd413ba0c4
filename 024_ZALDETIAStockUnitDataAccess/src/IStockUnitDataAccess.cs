/*
 * Declares the read-only contract for stock unit data: descriptions, pricing, effectiveness
 * checks, vendor lookup and hash-code matches, keyed by SKU and brand IDs. It extends IDisposable,
 * so callers should dispose instances when they are finished.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.StockUnitDataAccess
{
    public interface IStockUnitDataAccess : IDisposable
    {
        /// <summary>
        /// Takes the brand ID before the SKU ID, unlike most other per-SKU members here, so check
        /// the argument order at each call site.
        /// </summary>
        StockUnitDescription GetStockUnitDescription(int BrandID, int SKUID);

        StockUnitDescriptionList GetStockUnitDescriptions(StockUnitDescriptionSearchOptions searchOptions);

        StockUnitDescriptionList GetAssociatedLIStockUnitDescriptionsForLIMStockUnit(int LIMSKUID, int BrandID);

        StockUnitPriceList GetStockUnitPricing(int SKUID, int BrandID);

        StockUnitPriceList GetStockUnitPricing(int SKUID, int BrandID, Guid ClientID, DateTime EffectiveDate);

        StockUnit GetStockUnit(int SKUID, int BrandID);

        bool IsStockUnitEffective(int SKUID, int BrandID, DateTime DateToCheck);

        bool DatesHaveSamePricing(int SKUID, int BrandID, Guid ClientID, DateTime FirstDate, DateTime SecondDate);

        int? GetSKUPKVendor(int SKUID, int BrandID);

        /// <summary>
        /// Returns another instance of this contract built for the given list of brand IDs.
        /// </summary>
        IStockUnitDataAccess Clone(List<int> BrandIDs);

        int GetFirstHashCodeMatchID(StockUnitHashCode HashCode, ClientInfo Client, int BrandID, DateTime EffectiveDate);
    }
}
