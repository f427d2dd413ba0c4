/*
 * Checks how RVPKRuleCollection nests groups. GroupedRules holds only the top-level group, whose
 * parent is -1. Subgroup 2, whose only rule has order 5, sorts between rule 10 (order 1) and rule
 * 11 (order 10), giving 10, 2, 11.
 */
using System.Linq;
using WeltaRiaEditor.RuleBuilder.UI;
using Xunit;

namespace Suite.Tests
{
    public class RVPKRuleCollectionTests
    {
        [Fact]
        public void AGroupKeepsTheLowestOrderBelowIt_WhenASubgroupIsPlacedAmongItsRules()
        {
            RVPKRuleCollection rules = new RVPKRuleCollection("");
            RVPKRule group = new RVPKRule { ID = 1, ParentGroupID = -1 };
            RVPKRule subgroup = new RVPKRule { ID = 2, ParentGroupID = 1 };
            rules.Groups.Add(group);
            rules.Groups.Add(subgroup);
            rules.Rules.Add(new RVPKRule { ID = 10, Order = 1, ParentGroupID = 1 });
            rules.Rules.Add(new RVPKRule { ID = 11, Order = 10, ParentGroupID = 1 });
            rules.Rules.Add(new RVPKRule { ID = 12, Order = 5, ParentGroupID = 2 });

            Assert.Same(group, rules.GroupedRules.Single());
            Assert.Equal(new[] { 10, 2, 11 }, group.ChildRules.Select(r => r.ID));
            // Values[1] is the order column; the group shows 1, the lowest order beneath it.
            Assert.Equal("1", group.Values[1]);
        }
    }
}
