// CompressionTypes: whether data is compressed.
namespace ZALDETIA.CommonLibrary
{
    public enum CompressionTypes
    {
        Compress = 0,
        None = 1,
        Zip = 2,
        GZip = Compress
    }
}
