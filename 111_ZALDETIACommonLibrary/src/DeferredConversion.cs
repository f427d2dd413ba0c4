// DeferredConversion: IDataAccess.HasDeferredConversionCompleted, 106 and 121 look the value up as the ID of a
// DeferredConversionData row. Numbered as WeltaRia.Data's enum of that name.
namespace ZALDETIA.CommonLibrary
{
    public enum DeferredConversion
    {
        LineItemIdentity = 1,
        LineItemPriceMods,
        LineItemCustomerPriceMods,
        MD5Hash,
        CheckpointZeroThousandth = 5,
        LineItemCustomerPriceModString = 6,
        LineItemData = 7,
        LineItemPriceModString = 8,
        LineItemPricingModCustomerData = 9,
        LineItemPricingModData = 10,
        LineItemPromotions = 11,
        LineItemTableSchemaVersion2Optional = 12,
        LineItemTableSchemaVersion2Required = 13,
    }
}
