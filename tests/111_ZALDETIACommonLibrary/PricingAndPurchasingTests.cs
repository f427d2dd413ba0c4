/*
 * Tests for dealer markup pricing, product group visibility, centralized filter rules and an
 * account list. The markup test calls an internal static method by reflection with positional
 * arguments, so the parameter order and the Tuple return type must match the library's. The
 * visibility test expects a single group that is already open to be enough. The rule test builds
 * the rules' lookup table once and then asks for the filter type of two keys that differ only in
 * their last ID. The last test sends an account list through bytes and back.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class PricingAndPurchasingTests
    {
        [Fact]
        public void DealerMarkupPercentUpdateKeepsTheMarkupAmount()
        {
            // 100 marked up by 10 percent and 11 gives 121; a new percentage of 20 keeps the 11.
            var charge = new Charge { DealerPrice = 121, DealerMarkupPct = 0.1, DealerMarkupAmt = 11 };
            // CalculateNewDealerMarkupValues is internal to the library: reached by name.
            MethodInfo calc = typeof(Pricing).GetMethod("CalculateNewDealerMarkupValues", BindingFlags.NonPublic | BindingFlags.Static);
            // The arguments are the charge, the markup type, the new percentage 0.2, then null and
            // false for the remaining parameters. Traced: 121 came from a base of 100 marked up 10
            // percent to 110, plus 11. At 20 percent the base gives 120, and with the kept 11 that
            // is 131. Item2 is the new percentage and Item3 the unchanged amount.
            var result = (Tuple<double, double, double>)calc.Invoke(null, new object[] { charge, MarkupTypes.Markup, (double?)0.2, null, false });
            // The results are doubles, so they are compared to six decimal places.
            Assert.Equal(131, result.Item1, 6);
            Assert.Equal(0.2, result.Item2, 6);
            Assert.Equal(11, result.Item3, 6);
        }

        [Fact]
        public void OneOpenProductGroupMakesTheObjectVisible()
        {
            // IsInclude false with no clients affects every client.
            var open = new clsProductGroup(1, "Open", new DateTime(2020, 1, 1), DateTime.MinValue, DateTime.MinValue,
                DateTime.MinValue, DateTime.MinValue, DateTime.MinValue, false, ProductGroupTypes.Normal, new List<Guid>(), new List<string>());
            // This group's start date lies after the date checked below, so it cannot make the
            // object visible by itself; the assertion rests on the first group.
            var notYetOpen = new clsProductGroup(2, "Later", new DateTime(2030, 1, 1), DateTime.MinValue, DateTime.MinValue,
                DateTime.MinValue, DateTime.MinValue, DateTime.MinValue, false, ProductGroupTypes.Normal, new List<Guid>(), new List<string>());
            var groups = new List<clsProductGroup> { open, notYetOpen };
            // Neither group lists any clients, so the random client Guid and the empty string
            // cannot affect the result.
            Assert.True(clsProductGroupsHelper.AmIVisible(true, groups, new DateTime(2026, 6, 1), Guid.NewGuid(), string.Empty));
        }

        [Fact]
        public void CentralRuleForOneGrilleAppLeavesTheOtherAlone()
        {
            var rules = new CentralizedProductFilterRuleSet();
            rules.Add(new CentralizedProductFilterRule { RuleID = 1, RuleOrder = 1, TargetType = LinkedObjectsForProductGroups.GrilleApp, ActionType = CentralizedProductFilteringActions.hide, ObjectIDInt2 = 5 });
            rules.Add(new CentralizedProductFilterRule { RuleID = 2, RuleOrder = 2, TargetType = LinkedObjectsForProductGroups.GrilleApp, ActionType = CentralizedProductFilteringActions.show, ObjectIDInt2 = 6 });
            // The lookup table is built once both rules are in and before any call to
            // DetermineObjectRuleFilterType.
            rules.BuildFilterRulesHashTable();

            var key = new ProductGroupKey();
            // Only the target type and the last ID are set, and the 5 matches ObjectIDInt2 of the
            // hide rule.
            key.SetData(LinkedObjectsForProductGroups.GrilleApp, null, null, null, 5);
            Assert.Equal(FilteringTypes.RemovedByCentralizedProductRules, rules.DetermineObjectRuleFilterType(key));
            // The same key object is reset to 6, so the hide rule for 5 must not carry over to it.
            key.SetData(LinkedObjectsForProductGroups.GrilleApp, null, null, null, 6);
            Assert.Equal(FilteringTypes.ShowedByCentralizedProductRules, rules.DetermineObjectRuleFilterType(key));
        }

        [Fact]
        public void QbmsAccountListBinaryRoundTripGivesBackTheAccounts()
        {
            var list = new QBMSAccountList();
            list.Add(new QBMSAccount { IntegrationGroup = "Main", AccountName = "Store 1", ConnectionTicket = "T-42" });
            var loaded = new QBMSAccountList();
            // Assert.Single also checks that reading back adds no extra or empty entries.
            loaded.LoadBinarySerialization(list.GetBinarySerialization());
            Assert.Single(loaded);
            Assert.Equal("Store 1", loaded[0].AccountName);
            Assert.Equal("T-42", loaded[0].ConnectionTicket);
        }
    }
}
