// FaxEmailMethods: missing from the first commit; written from its callers. How a fax queue entry is sent; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum FaxEmailMethods
    {
    }
}
