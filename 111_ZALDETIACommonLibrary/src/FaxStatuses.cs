// FaxStatuses: the state of a fax queue entry; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum FaxStatuses
    {
        ALL = -1,
        Pending = 0,
        PendingFax = Pending
    }
}
