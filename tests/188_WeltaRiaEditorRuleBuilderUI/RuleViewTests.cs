/*
 * Builds an RVPKRule view node from a selection rule and the description CoreRoutines generates
 * for it, then checks the node's columns: ID, order, and the description split over two entries.
 * The filter matches Tint whatever its case and rejects text that is absent from the rule.
 */
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI;
using WeltaRiaEditor.TemplatesLogicCore;
using Xunit;

namespace Suite.Tests
{
    public class RuleViewTests
    {
        [Fact]
        public void TheRuleViewShowsARulesDescriptionOnTwoLinesAndFindsIt()
        {
            SimpleRule rule = new SimpleRule { ID = 7, RuleType = SimpleRuleTypes.SelectionRule, Action = SRActions.Show };
            rule.Target = new SimpleRuleQuestion { QuestionName = "Tint" };
            RVPKRule node = new RVPKRule { ID = rule.ID, Order = 2, RuleType = rule.RuleType, Action = rule.Action, FullDescription = CoreRoutines.GenerateRuleDescription(rule) };

            Assert.Equal(new[] { "7", "2", "Show the \"Tint\" question", "for all units." }, node.Values);
            Assert.True(node.MatchesFilterString("TINT"));
            Assert.False(node.MatchesFilterString("Bronze"));
        }
    }
}
