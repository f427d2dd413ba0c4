// IPCStatus: whether another running copy of a program answers (FENMEROProcess.CheckIPC).
namespace ZALDETIA.CommonLibrary
{
    public enum IPCStatus
    {
        False = 0,
        True = 1,
        Error = 2
    }
}
