// Stand-in for Interop.SHDocVw, the COM interop of the Windows web browser (COM, not to be had here).
// Only what the callers name: 009's QuoteControl declares a WebBrowser_V1 field; 029's ctlFENMEROWebBrowser
// declares a WebBrowser field and a NewWindow3 handler.
namespace SHDocVw
{
    public interface WebBrowser_V1
    {
    }

    public interface WebBrowser
    {
    }

    public delegate void DWebBrowserEvents2_NewWindow3EventHandler(ref object ppDisp, ref bool Cancel, uint dwFlags, string bstrUrlContext, string bstrUrl);
}
