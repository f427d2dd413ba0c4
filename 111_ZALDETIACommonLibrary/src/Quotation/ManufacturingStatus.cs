// ManufacturingStatus: the values of a line item's ManufacturingStatus number (an int on clsLineItem): 0 none yet, 2
// manufactured (the line item control shows 2 so).
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum ManufacturingStatus
    {
        NotYetManufactured = 0,
        Manufactured = 2,
        Approved = 3,
        Canceled = 4,
        SpecialInstructions = 5,
        PartiallyComplete = 6,
        Manufacturing = 7,
        Hold = 8,
        CompleteInvoiced = 9,
        Complete = Manufactured,
    }
}
