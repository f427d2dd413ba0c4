// EmailPriority: missing from the first commit; written from its callers. The priority of an email message.
namespace ZALDETIA.CommonLibrary
{
    public enum EmailPriority
    {
        Normal = 0,
        MediumPriority = Normal,
    }
}
