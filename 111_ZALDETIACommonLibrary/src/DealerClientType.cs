// DealerClientType: missing from the first commit; written from its callers. The kind of a dealer's client.
namespace ZALDETIA.CommonLibrary
{
    public enum DealerClientType
    {
        NotSpecified = 0,
        Builder = 1,
        PropertyOwner = 2,
    }
}
