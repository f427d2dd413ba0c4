/*
 * Checks two CoreRoutines helpers. One is the English sentence built for a selection rule from its
 * action and its target answer, question and group. The other is the validity check of a
 * bill-of-materials rule, which fails while no part object is attached, even though a part ID is
 * set.
 */
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;
using Xunit;

namespace Suite.Tests
{
    public class CoreRoutinesTests
    {
        [Fact]
        public void ASelectionRuleIsDescribedVerbFirst()
        {
            SimpleRule rule = new SimpleRule();
            rule.RuleType = SimpleRuleTypes.SelectionRule;
            rule.Action = SRActions.Hide;
            rule.Target = new SimpleRuleQuestion();
            rule.Target.GroupName = "Glass";
            rule.Target.QuestionName = "Tint";
            rule.Target.AnswerName = "Bronze";
            string d = CoreRoutines.GenerateRuleDescription(rule);
            Assert.Equal("Hide the \"Bronze\" answer assigned to the \"Tint\" question under the \"Glass\" group for all units.", d);
        }

        [Fact]
        public void ABOMRuleWhosePartIsGoneIsInvalid()
        {
            BOMRule rule = new BOMRule();
            rule.RuleType = SimpleRuleTypes.AddPartRule;
            rule.TargetPartID = 5;
            string[] errors;
            Assert.False(CoreRoutines.IsRuleValid(rule, out errors));
            Assert.Equal(new[] { "The assembly part for this rule no longer exists" }, errors);

            // Attaching a part object with the same ID is enough for the same rule to pass.
            rule.TargetPart = new BOMPart(5, "Sill");
            Assert.True(CoreRoutines.IsRuleValid(rule, out errors));
        }
    }
}
