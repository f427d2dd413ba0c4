/*
 * Session record: numeric ID, station name marshaled as an ANSI string pointer, and connection
 * state.
 */
using System.Runtime.InteropServices;

namespace ZALDETIA.CommonLibrary.TerminalServer
{
    public struct FENMERO_SESSION_INFO
    {
        public int sessionID;
        
        [MarshalAs(UnmanagedType.LPStr)]
        public string pWinStationName;
        
        public FENMERO_CONNECTSTATE_CLASS State;
    }
}
