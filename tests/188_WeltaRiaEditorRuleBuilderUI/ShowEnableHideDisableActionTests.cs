/*
 * Loads rules into the rule builder's show/enable/hide/disable action control, hosted on a form,
 * and saves the control's state back out to fresh rules. A combined standard action round-trips
 * unchanged. A custom filter action is matched by its numeric function ID to an entry in the
 * control's available custom functions. An action the control does not offer is refused, and one
 * load error is recorded.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI;
using WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls;
using Xunit;

namespace Suite.Tests
{
    public class ShowEnableHideDisableActionTests
    {
        [Fact]
        public void AFilterRulesStandardOrCustomActionIsLoadedAndSaved_AndAnOtherActionIsRefused()
        {
            using (Form host = new Form())
            {
                ShowEnableHideDisableActionControl action = new ShowEnableHideDisableActionControl();
                host.Controls.Add(action);
                // The pair's value "7" is what the custom rule's CustomActionFunctionID of 7
                // matches; the saved function's Name is expected to be this pair's key.
                action.AvailableCustomFunctions.Add(new KeyValuePair<string, string>("Tall units", "7"));
                host.CreateControl();
                RuleDetailLoadErrorManager loadErrors = new RuleDetailLoadErrorManager();
                RuleDetailSaveErrorManager saveErrors = new RuleDetailSaveErrorManager();

                // "show and disable" comes back as both of its options
                Assert.True(action.LoadRuleDetails(new SimpleRule { Action = SRActions.ShowAndDisable }, ref loadErrors));
                SimpleRule saved = new SimpleRule();
                Assert.True(action.SaveDetailsToRule(saved, ref saveErrors));
                Assert.Equal(SRActions.ShowAndDisable, saved.Action);

                // a custom filter keeps its function and drops the question target
                SimpleRule custom = new SimpleRule { Action = SRActions.CustomFilterFunction, CustomActionFunctionID = 7 };
                Assert.True(action.LoadRuleDetails(custom, ref loadErrors));
                Assert.True(action.CustomFilter);
                // The rule starts with a question target so the test can see that saving a custom
                // filter sets Target to null.
                saved = new SimpleRule { Target = new SimpleRuleQuestion() };
                Assert.True(action.SaveDetailsToRule(saved, ref saveErrors));
                Assert.Equal(SRActions.CustomFilterFunction, saved.Action);
                Assert.Equal("Tall units", saved.CustomActionFunction.Name);
                Assert.Null(saved.Target);

                // Set is not one of this control's actions, so the load fails; Assert.Single also
                // shows that the two earlier loads into the same error manager added no messages.
                Assert.False(action.LoadRuleDetails(new SimpleRule { Action = SRActions.Set }, ref loadErrors));
                Assert.Single(loadErrors.ErrorMessages);
            }
        }
    }
}
