/*
 * Client screen width, height and color depth as unsigned integers.
 */
namespace ZALDETIA.CommonLibrary.TerminalServer
{
    public struct FENMERO_CLIENT_DISPLAY
    {
        public uint HorizontalResolution;
        public uint VerticalResolution;
        public uint ColorDepth;
    }
}
