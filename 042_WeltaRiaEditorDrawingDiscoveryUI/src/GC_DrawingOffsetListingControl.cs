/*
 * Fixes the generic bindable control to a binding list of drawing offsets.
 */
using WeltaRiaEditor.PKScriptGenerator;
using System.ComponentModel;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public class GC_DrawingOffsetListingControl : ABindableControl<BindingList<ADrawingOffset>>
    {

    }
}
