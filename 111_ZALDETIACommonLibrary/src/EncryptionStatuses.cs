// EncryptionStatuses: whether a value is encrypted.
namespace ZALDETIA.CommonLibrary
{
    public enum EncryptionStatuses
    {
        Enabled = 0,
        NoEncryption = 1,
        OptionalEncryption = Enabled
    }
}
