/*
 * Holds a server name field declared as an unsigned 32-bit integer.
 */
namespace ZALDETIA.CommonLibrary.TerminalServer
{
    public struct FENMERO_SERVER_INFO
    {
        public uint pServerName;
    }
}
