// Stand-in for Interop.SHDocVw, the COM interop of the Windows web browser (COM, not to be had here).
// Only what the callers name: 009's QuoteControl declares a WebBrowser_V1 field.
namespace SHDocVw
{
    public interface WebBrowser_V1
    {
    }
}
