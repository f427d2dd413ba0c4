// Where a client's tax codes are kept.
namespace ZALDETIA.CommonLibrary
{
    public enum ClientTaxCodeLocations
    {
        OnClient = 0,
        CenterPointDb,
        ClientsDb,
        HostServer,
        AlternateAddress,
        Tax = OnClient
    }
}
