// The inventory manager's business logic as its application object hands it on (used by 135: its start date change
// keeps it, the schedule lists hand it to the tracking form). They call no member of it.
namespace ZALDETIA.InventoryManager
{
    public interface IBusinessLogic
    {
    }
}
