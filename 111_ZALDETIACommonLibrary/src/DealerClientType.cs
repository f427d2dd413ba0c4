// DealerClientType: the kind of a dealer's client.
namespace ZALDETIA.CommonLibrary
{
    public enum DealerClientType
    {
        NotSpecified = 0,
        Builder = 1,
        PropertyOwner = 2,
    }
}
