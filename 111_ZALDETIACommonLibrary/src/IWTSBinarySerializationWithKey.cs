// IWTSBinarySerializationWithKey: a binary-serialized object that names its own dictionary key
// (WELLERIABinarySerializationDictionary adds each loaded child by it).
namespace ZALDETIA.CommonLibrary
{
    public interface IWTSBinarySerializationWithKey : IWTSBinarySerialization
    {
        object Key { get; }
    }
}
