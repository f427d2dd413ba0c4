// DueTypes: missing from the first commit; written from its callers. How a payment term's due date is worked out.
namespace ZALDETIA.CommonLibrary
{
    public enum DueTypes
    {
        None = 0
    }
}
