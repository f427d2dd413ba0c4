/*
 * Closes ABindableControl over a BindingList of ADrawingParametricParameter for the parameter
 * listing control.
 */
using System.ComponentModel;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public class GC_DrawingParametricParameterListingControl : ABindableControl<BindingList<ADrawingParametricParameter>>
    {
    }
}
