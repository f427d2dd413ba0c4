/*
 * Binds ADrawingParametric values through the generic ABindableControl base and adds no members of
 * its own.
 */
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public class GC_DrawingParametricControl : ABindableControl<ADrawingParametric>
    {
        public GC_DrawingParametricControl() : base() {
        }

    }
}
