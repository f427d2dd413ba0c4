/*
 * Client address as a family code plus raw address bytes.
 */
namespace ZALDETIA.CommonLibrary.TerminalServer
{
    public struct FENMERO_CLIENT_ADDRESS
    {
       public uint AddressFamily;
       public byte[] Address;
    }
}
