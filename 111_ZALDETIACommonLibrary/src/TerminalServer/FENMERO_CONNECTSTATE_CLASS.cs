// FENMERO_CONNECTSTATE_CLASS: the connect state of a terminal session as the native session list marshals it (an int)
// into FENMERO_SESSION_INFO.State; no code reads a named state.
namespace ZALDETIA.CommonLibrary.TerminalServer
{
    public enum FENMERO_CONNECTSTATE_CLASS
    {
    }
}
