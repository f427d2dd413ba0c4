using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// The base of the rule details controls (target, action, condition and the whole rule): each
    /// checks, loads and saves its part of a rule, and says which part it is.
    /// </summary>
    public class BaseControl : UserControl, IRuleDetailControl
    {
        public virtual RuleDetailControlTypes Type
        {
            get { return RuleDetailControlTypes.NotSpecified; }
        }

        public virtual bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors) { return true; }

        public virtual bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors) { return true; }

        public virtual bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors) { return true; }

        public virtual void ReloadCustomFunctions() { }
    }
}
