// DueTypes: how a payment term's due date is worked out.
namespace ZALDETIA.CommonLibrary
{
    public enum DueTypes
    {
        None = 0
    }
}
