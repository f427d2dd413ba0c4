/*
 * Closes ABindableControl over ADrawingParametricParameter, giving
 * DrawingParametricParameterControl a parameter-typed DataContext.
 */
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public class GC_DrawingParametricParameterControl : ABindableControl<ADrawingParametricParameter>
    {
    }
    
}
