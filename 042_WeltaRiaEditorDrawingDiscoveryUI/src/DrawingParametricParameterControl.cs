/*
 * Shows the rule list for one drawing parametric parameter. The constructor sets which rule type
 * the list offers, and a DataContext change is passed straight to the base class.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI;

namespace WeltaRiaEditor.DrawingDiscovery.UI
{
    public partial class DrawingParametricParameterControl : GC_DrawingParametricParameterControl
    {
        public DrawingParametricParameterControl()
        {
            this.InitializeComponent();

            this.oRuleListing.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Parameter Value", SimpleRuleTypes.SetDrawingParameterValue));
        }

        protected override void OnDataContextChanged()
        {
            base.OnDataContextChanged();
        }
    }
}
