using System.ComponentModel;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    /// <summary>
    /// Fixes the bindable control's data context to a list of offset groups.
    /// </summary>
    public class GC_DrawingOffsetGroupListingControl : ABindableControl<BindingList<DrawingOffsetGroup>>
    {
    }
}
