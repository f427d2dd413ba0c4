/*
 * Closes ABindableControl over a BindingList of ADrawingParametric for
 * DrawingParametricsBrowserControl's grid.
 */
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using System.ComponentModel;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public class GC_DrawingParametricsBrowserControl : ABindableControl<BindingList<ADrawingParametric>>
    {
    }
}
