// IWTSBinarySerializationWithKey: missing from the first commit; written from its callers. A binary-serialized
// object that names its own dictionary key (WELLERIABinarySerializationDictionary adds each loaded child by it).
namespace ZALDETIA.CommonLibrary
{
    public interface IWTSBinarySerializationWithKey : IWTSBinarySerialization
    {
        object Key { get; }
    }
}
