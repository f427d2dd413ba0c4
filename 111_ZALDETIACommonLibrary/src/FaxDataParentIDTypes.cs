// FaxDataParentIDTypes: missing from the first commit; written from its callers. What the parent ID of a fax queue entry names; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum FaxDataParentIDTypes
    {
		NoneSelected = 0
    }
}
