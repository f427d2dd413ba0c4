// Stand-in for WPF's RenderCapability (PresentationCore), which Mono lacks: the main window's close (009 Form1.Dispose,
// the BaseCamp render tier file) and the options' line item page (029 LineItemOptionsControl) read its Tier. There is no
// WPF renderer here: rendering tier 0, no hardware acceleration (the tier stands in the high word, so the value is 0).
namespace System.Windows.Media
{
    public static class RenderCapability
    {
        public static int Tier
        {
            get { return 0; }
        }
    }
}
