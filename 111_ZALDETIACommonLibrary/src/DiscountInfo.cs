// DiscountInfo: missing from the first commit; written from its callers (QuoteSaveContainer (ClientInformationPassedToConfigurator for DiscountInfo) writes and reads it inside its
// own XML and binary forms): a discount handed to the configurator with the client information (121 builds them from client and promotion discounts);
// its ID, name and value are those of the name/value pair it is (084 and 003 hand DiscountInfoList and clsNamefValueList to each other).
namespace ZALDETIA.CommonLibrary
{
    public class DiscountInfo : NameValue.clsNamefValue
    {
    }
}
