// HeldItemDeliveryMethods: how a held item is delivered.
namespace ZALDETIA.CommonLibrary
{
    public enum HeldItemDeliveryMethods
    {
        None = 0,
        HandDeliver = 1,
        QuotePrint = 2,
        Sketch = 3,
        // Named by 123 (BaseQuoteHeader).
        Ship = 4,
        // Named by 214 (formNewClient, with the resource schedule module).
        ShipDirectlyToEndUser = 5
    }
}
