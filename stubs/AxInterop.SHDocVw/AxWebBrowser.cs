// Stand-in for AxInterop.SHDocVw, the ActiveX wrapper of the Windows web browser (COM, not to be had here).
// Only what the callers name: 009's QuoteControl declares an AxWebBrowser field and adds it to its start page.
// A plain, empty control.
namespace AxSHDocVw
{
    public class AxWebBrowser : System.Windows.Forms.Control
    {
    }
}
