using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// The custom action a rule runs in place of acting on its target; None runs no custom action.
    /// </summary>
    public enum RuleBuilderCustomActions
    {
        None = SimpleRule.CUSTOM_FUNCTION_NOTSPECIFIED
    }
}
