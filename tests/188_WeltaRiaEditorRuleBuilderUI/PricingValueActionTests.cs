/*
 * Checks that a PricingValueActionControl loaded with a plain Set rule adding 5 writes that value
 * over a rule that held a look-up value times 2, and clears MultiplierExists instead of leaving
 * the old multiplier active. The control is hosted and its handle created so it behaves as it does
 * on screen.
 */
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI;
using WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls;
using Xunit;

namespace Suite.Tests
{
    public class PricingValueActionTests
    {
        [Fact]
        public void AStandardValueSavedOverAMultipliedLookUpLeavesNoMultiplier()
        {
            using (Form host = new Form())
            {
                PricingValueActionControl action = new PricingValueActionControl();
                host.Controls.Add(action);
                host.CreateControl();
                RuleDetailLoadErrorManager loadErrors = new RuleDetailLoadErrorManager();
                Assert.True(action.LoadRuleDetails(new PricingRule { Action = SRActions.Set, Adder = 5 }, ref loadErrors));

                // the stored rule was a look-up value times 2 before
                PricingRule saved = new PricingRule { Action = SRActions.Set, MultiplierExists = true, Multiplier = 2 };
                RuleDetailSaveErrorManager saveErrors = new RuleDetailSaveErrorManager();
                Assert.True(action.SaveDetailsToRule(saved, ref saveErrors));
                Assert.Equal(5, saved.Adder);
                Assert.False(saved.MultiplierExists);
            }
        }
    }
}
