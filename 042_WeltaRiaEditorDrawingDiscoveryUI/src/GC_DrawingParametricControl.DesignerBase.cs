/*
 * Closes ABindableControl over ADrawingParametric, giving DrawingParametricControl a
 * parametric-typed DataContext.
 */
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public class GC_DrawingParametricControl : ABindableControl<ADrawingParametric>
    {
    }
}
