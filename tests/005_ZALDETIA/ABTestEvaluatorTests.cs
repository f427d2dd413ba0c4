/*
 * Checks that an evaluator holding an active test code records another action's test as inactive.
 * The broker throws on every call, so the test fails if the evaluator tries to evaluate the second
 * definition.
 */
using System;
using System.Collections.Generic;
using ApplicationQuery.Broker;
using Xunit;
using ZALDETIA.CommonLibrary.ABTesting;

namespace Suite.Tests
{
    public class ABTestEvaluatorTests
    {
        // Only one test may be active at a time: with an active code already recorded, another action's test is recorded
        // inactive without asking the broker.
        [Fact]
        public void IsActionCodeActive_WithAnActiveCode_RecordsTheOtherTestInactiveUnevaluated()
        {
            var codes = new ABTestCodeCollection();
            codes.AddTestCode("T1", "ShowBanner", ABTestGroup.Active, ABTestGroupReason.Assigned);
            var definitions = new ABTestDefinitionCollection();
            // This definition starts today with Percent 100. The test expects T2 to be recorded
            // inactive even so.
            definitions.Add(new ABTestDefinition { Code = "T2", ActionCode = "NewCheckout", StartDate = DateTime.Today,
                TestDefinition = "<ABTest Code='T2' ActionCode='NewCheckout' Percent='100'/>" });

            var evaluator = new ABTestEvaluator(codes, definitions, new UnaskedBroker());

            Assert.True(evaluator.IsActionCodeActive("ShowBanner"));
            Assert.False(evaluator.IsActionCodeActive("NewCheckout"));
            Assert.Equal(ABTestGroup.Inactive, codes.GetTestCodeGroup("T2"));
        }

        /// <summary>
        /// Every member throws InvalidOperationException. The test passes only if the evaluator
        /// never queries the broker.
        /// </summary>
        private class UnaskedBroker : IQueryBroker
        {
            public IEnumerable<string> GetDataDomains() { throw new InvalidOperationException(); }
            public QueryFieldValue RequestData(SingleValueQuery request, ContextQueryResultTree contextTree) { throw new InvalidOperationException(); }
            public ContextQueryResultTree RequestData(ContextQuery request, ContextQueryResultTree contextTree) { throw new InvalidOperationException(); }
        }
    }
}
