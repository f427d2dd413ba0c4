// ClientFilter: missing from the first commit; written from its callers (IDataAccess.GetAllClients/GetClientsForUser,
// 106 and 121 filter the client list by it). Several names of one filter share its value.
namespace ZALDETIA.CommonLibrary
{
    public enum ClientFilter
    {
        ShowAll = 0,
        ShowActive = 1,
        ShowInactive = 2,
        ProspectiveClients = 3,
        ActiveAndProspectiveClients = 4,
        None = ShowAll,
        AllClients = ShowAll,
        AllActiveInactive = ShowAll,
        ActiveInactive = ShowAll,
        ActiveOnly = ShowActive,
        ActiveClientsOnly = ShowActive,
        ActiveClients = ShowActive,
        InactiveOnly = ShowInactive,
        filterCurrentCustomers = ShowActive,
        // Names the administrative screens (214) use.
        All = ShowAll, ALL = ShowAll, ShowAllClients = ShowAll, NoFilter = ShowAll,
        Active = ShowActive, ShowActiveClients = ShowActive,
        USER = 5,
        Store = 6,
        Client = 7,
        ReportManagementEnabled = 8,
        AssociatedOnly = 9,
        ShowAllNormal = 10,
        // Named by the parts configurator (099): the sales rep's clients, to choose from under part filtering.
        SalesRep = 11
    }
}
