// How a line item master was first configured (missing from the first commit); kept only as the stored number.
namespace ZALDETIA.CommonLibrary.Quotation
{
    public enum InitialConfigurationMethods
    {
        Unknown = 0,
    }
}
