// IWTSBinarySerializationTag: missing from the first commit; written from its callers. The state a caller hands
// through a tagged serialization (018's PKDataSerializationTag implements it); it has no members of its own.
namespace ZALDETIA.CommonLibrary
{
    public interface IWTSBinarySerializationTag
    {
    }
}
