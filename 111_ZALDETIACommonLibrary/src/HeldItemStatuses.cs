// HeldItemStatuses: missing from the first commit; written from its callers. The state of a held item.
namespace ZALDETIA.CommonLibrary
{
    public enum HeldItemStatuses
    {
        None = 0,
        COMPLETED = 1
    }
}
