// IWTSBinarySerialization: an object that writes itself with a SerializationWriter and reads itself back; the
// WELLERIABinarySerialization* bases and their lists implement it.
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public interface IWTSBinarySerialization
    {
        byte[] GetBinarySerialization();
        byte[] GetBinarySerialization(SerializationWriter writer);
        void LoadBinarySerialization(byte[] data);
        void LoadBinarySerialization(SerializationReader reader);
    }
}
