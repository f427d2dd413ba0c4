/*
 * Drives a DrawingParameterValueActionControl hosted in a form through loading, saving and
 * validating a set-parameter-value drawing rule, switching its SourceParameter between a numeric
 * and a text parameter. The value type of SourceParameter decides whether FloatValue or
 * StringValue is read and written.
 */
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI;
using WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls;
using Xunit;

namespace Suite.Tests
{
    public class DrawingParameterValueActionTests
    {
        [Fact]
        public void ADrawingParameterRulesActionAndValueAreLoadedAndSaved_AndARuleWithoutAParameterIsRefused()
        {
            using (Form host = new Form())
            {
                DrawingParameterValueActionControl action = new DrawingParameterValueActionControl();
                host.Controls.Add(action);
                // Creates the handles of the host and the control so their child controls behave
                // as they do on screen.
                host.CreateControl();

                // without a parameter the value can't be read
                RuleDetailLoadErrorManager loadErrors = new RuleDetailLoadErrorManager();
                // With no SourceParameter set, the load fails and records exactly one error
                // message.
                Assert.False(action.LoadRuleDetails(new SetParameterValueDrawingRule { Action = SRActions.PlusEquals }, ref loadErrors));
                Assert.Single(loadErrors.ErrorMessages);

                // a numeric parameter: "increase by 2.5" comes back as it was built
                action.SourceParameter = new DrawingParametricParameter { ValueType = ParametricParameterValueTypes.NumericValue };
                // The same error manager variable is passed by ref again after the failed load.
                Assert.True(action.LoadRuleDetails(new SetParameterValueDrawingRule { Action = SRActions.PlusEquals, FloatValue = 2.5 }, ref loadErrors));
                SetParameterValueDrawingRule saved = new SetParameterValueDrawingRule();
                RuleDetailSaveErrorManager saveErrors = new RuleDetailSaveErrorManager();
                // Saved into a fresh rule, so Action and FloatValue can only come from the
                // control.
                Assert.True(action.SaveDetailsToRule(saved, ref saveErrors));
                Assert.Equal(SRActions.PlusEquals, saved.Action);
                Assert.Equal(2.5, saved.FloatValue);
                RuleDetailValidationErrorManager validationErrors = new RuleDetailValidationErrorManager();
                Assert.True(action.AreRuleDetailsValid(saved, ref validationErrors));

                // a text parameter takes its value as text
                action.SourceParameter = new DrawingParametricParameter { ValueType = ParametricParameterValueTypes.StringValue };
                // saved still holds the numeric rule, so saving again must overwrite Action with
                // Set and fill StringValue.
                Assert.True(action.LoadRuleDetails(new SetParameterValueDrawingRule { Action = SRActions.Set, StringValue = "Oak" }, ref loadErrors));
                Assert.True(action.SaveDetailsToRule(saved, ref saveErrors));
                Assert.Equal(SRActions.Set, saved.Action);
                Assert.Equal("Oak", saved.StringValue);
            }
        }
    }
}
