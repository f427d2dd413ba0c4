// CompressionTypes: missing from the first commit; written from its callers. Whether data is compressed.
namespace ZALDETIA.CommonLibrary
{
    public enum CompressionTypes
    {
        Compress = 0
    }
}
