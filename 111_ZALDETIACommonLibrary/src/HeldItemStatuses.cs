// HeldItemStatuses: the state of a held item.
namespace ZALDETIA.CommonLibrary
{
    public enum HeldItemStatuses
    {
        None = 0,
        COMPLETED = 1
    }
}
