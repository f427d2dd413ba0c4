// EmailPriority: the priority of an email message.
namespace ZALDETIA.CommonLibrary
{
    public enum EmailPriority
    {
        Normal = 0,
        MediumPriority = Normal,
    }
}
