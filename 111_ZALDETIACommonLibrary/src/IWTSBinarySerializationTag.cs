// IWTSBinarySerializationTag: the state a caller hands through a tagged serialization (018's PKDataSerializationTag
// implements it); it has no members of its own.
namespace ZALDETIA.CommonLibrary
{
    public interface IWTSBinarySerializationTag
    {
    }
}
