/*
 * Drives a PricingModifierTargetControl, offered two price modifiers as pairs of name and ID
 * string, through loading and saving a pricing rule's target. A rule with no TargetPriceModID
 * fails to load with one error. ID 15 matches the pair whose value is "15", and saving writes both
 * that ID and the name Glass upcharge.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI;
using WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls;
using Xunit;

namespace Suite.Tests
{
    public class RuleDetailsTests
    {
        [Fact]
        public void APricingRulesTargetIsTheChosenModifier_AndARuleWithoutOneIsRefused()
        {
            using (Form host = new Form())
            {
                PricingModifierTargetControl target = new PricingModifierTargetControl();
                host.Controls.Add(target);
                target.AvailablePricingMods.Add(new KeyValuePair<string, string>("Sash upcharge", "12"));
                target.AvailablePricingMods.Add(new KeyValuePair<string, string>("Glass upcharge", "15"));
                host.CreateControl();

                // a rule without a modifier loads with an error
                RuleDetailLoadErrorManager loadErrors = new RuleDetailLoadErrorManager();
                Assert.False(target.LoadRuleDetails(new PricingRule(), ref loadErrors));
                Assert.Single(loadErrors.ErrorMessages);

                // a rule's modifier is selected, and saved into another rule with its name
                Assert.True(target.LoadRuleDetails(new PricingRule { TargetPriceModID = 15 }, ref loadErrors));
                // A fresh rule, so the ID and the name can only come from the selection.
                PricingRule saved = new PricingRule();
                RuleDetailSaveErrorManager saveErrors = new RuleDetailSaveErrorManager();
                Assert.True(target.SaveDetailsToRule(saved, ref saveErrors));
                Assert.Equal(15, saved.TargetPriceModID);
                Assert.Equal("Glass upcharge", saved.TargetPriceMod.Name);
                Assert.Empty(saveErrors.ErrorMessages);
            }
        }
    }
}
