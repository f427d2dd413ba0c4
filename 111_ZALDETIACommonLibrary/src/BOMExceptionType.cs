// BOMExceptionType: missing from the first commit; written from its callers. The kind of a BOM exception.
namespace ZALDETIA.CommonLibrary
{
    public enum BOMExceptionType
    {
        Other = 0
    }
}
