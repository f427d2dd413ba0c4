// FaxDataTypes: the format of a fax queue entry's data; stored as its integer.
namespace ZALDETIA.CommonLibrary
{
    public enum FaxDataTypes
    {
        PDF,
        HTML,
        Pdf = PDF
    }
}
