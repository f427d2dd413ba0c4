// ClientFilter: IDataAccess.GetAllClients/GetClientsForUser, 106 and 121 filter the client list by it.
namespace ZALDETIA.CommonLibrary
{
    public enum ClientFilter
    {
        ShowAll = 0,
        ShowActive = 1,
        ShowInactive = 2,
        ProspectiveClients = 3,
        ActiveAndProspectiveClients = 4,
        // Names the administrative screens (214) use.
        USER = 5,
        Store = 6,
        Client = 7,
        ReportManagementEnabled = 8,
        AssociatedOnly = 9,
        ShowAllNormal = 10,
        // Named by the parts configurator (099): the sales rep's clients, to choose from under part filtering.
        SalesRep = 11,
        // No filter: every client the query finds, whatever its status (121's client lists add no condition for it).
        None = 12
    }
}
