// FaxDataParentIDTypes: what the parent ID of a fax queue entry names; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum FaxDataParentIDTypes
    {
		NoneSelected = 0
    }
}
