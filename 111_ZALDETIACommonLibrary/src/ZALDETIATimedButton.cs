using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Names the button a timed prompt acts on; None means no button is chosen.
    /// </summary>
    public enum ZALDETIATimedButton
    {
        Yes,
        No,
        OK,
        Cancel,
        None,
        // Named by 070 (QuoteBook: the pending-booking message, OK only).
        Button2 = 5
    }
}
