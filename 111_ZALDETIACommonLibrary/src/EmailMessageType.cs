// EmailMessageType: missing from the first commit; written from its callers. The event an email message is sent on.
namespace ZALDETIA.CommonLibrary
{
    public enum EmailMessageType
    {
        OnOrder = 0
    }
}
