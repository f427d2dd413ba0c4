// IWTSBinarySerializationWithTag: an object that serializes itself with a tag passed along
// (WELLERIABinarySerializationWithTag implements it).
using System.IO;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public interface IWTSBinarySerializationWithTag
    {
        void GetBinarySerialization(IWTSBinarySerializationTag tag, string fileLocation);
        void GetBinarySerialization(SerializationWriter writer, IWTSBinarySerializationTag tag);
        void LoadBinarySerialization(Stream stream, IWTSBinarySerializationTag tag);
        void LoadBinarySerialization(SerializationReader reader, IWTSBinarySerializationTag tag);
    }
}
