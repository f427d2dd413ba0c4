/*
 * Lists the ways a pricing action can get its value, from an existing price modifier or variable
 * to a table lookup or custom function.
 */
#region Using Statements
using System.Windows.Forms;
using TenTec.Windows.iGridLib;
using WeltaRiaEditor.TemplatesLogicCore;
using WeltaRiaEditor.PKScriptGenerator;
#endregion

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    public enum PricingValueLookupTypes : int { NotSpecified = 0, ExistingPriceMod, PricingVariable, CustomPricingVariable, TableLookup, CustomValueFunction }
}
