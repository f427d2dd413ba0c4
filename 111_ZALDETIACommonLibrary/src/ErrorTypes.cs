// ErrorTypes: the severity of a recorded error.
namespace ZALDETIA.CommonLibrary
{
    public enum ErrorTypes
    {
        Error = 0,
        ClientErrors = 1,
        Validation = 2,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        HardStop = 3, LeadTimeSkipLines, Warning,
        // Named by 123 (BaseQuoteHeader).
        Required = 6, StopProcess, CUSTOM_ERROR,
        // Named by 009 (WeltaRia.ClientApplication).
        ErrorOK = 16, ErrorYesOrNo = 17, Message = 18
    }
}
