// EmailMessageType: the event an email message is sent on.
namespace ZALDETIA.CommonLibrary
{
    public enum EmailMessageType
    {
        OnOrder = 0
    }
}
