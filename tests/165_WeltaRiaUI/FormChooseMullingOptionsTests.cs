/*
 * Tests which mulling actions the side-by-side add is offered for a two-unit window group. A
 * custom-mulled group gets remove and replace, and a stacking group gets none. A helper builds
 * each group from mocks that set up only the properties the logic reads, and it varies nothing but
 * the workflow.
 */
using System.Collections.Generic;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    public class FormChooseMullingOptionsTests
    {
        // The workflows the mulling options form's side-by-side add asks the allowed actions for.
        static readonly List<MullingWorkflows> SideBySideWorkflows = new List<MullingWorkflows> { MullingWorkflows.Mulling, MullingWorkflows.UnitRemoval };

        /// <summary>
        /// Builds a mocked group of two mocked window sets, each of which allows user delete.
        /// Because only the workflow argument changes between calls, any difference in the two
        /// results comes from the workflow alone.
        /// </summary>
        static AWindowGroup TwoUnitGroup(MullingWorkflows workflow)
        {
            var group = new Mock<AWindowGroup>();
            var sets = new WindowSetList();
            for (int i = 0; i < 2; i++)
            {
                var set = new Mock<AWindowset>();
                set.SetupGet(s => s.AllowUserDelete).Returns(true);
                sets.Add(set.Object);
            }
            group.SetupGet(g => g.WindowSets).Returns(sets);
            group.SetupGet(g => g.MullingWorkflow).Returns(workflow);
            // The config is built from a null string with HideMullUnit switched on; GrowSize true
            // and a mocked data access fill the remaining getters.
            group.SetupGet(g => g.ParadigmPlusAppConfig).Returns(new ParadigmPlusAppConfig((string)null) { HideMullUnit = true });
            group.SetupGet(g => g.GrowSize).Returns(true);
            group.SetupGet(g => g.DataAccess).Returns(new Mock<IDataAccess>().Object);
            return group.Object;
        }

        [Fact]
        public void TheSideBySideAddOffersItsActionsForACustomMulledGroupOnlyNotForAStackedOne()
        {
            // Assert.Equal on lists compares item by item, so RemoveUnit must come before
            // ReplaceUnit in the returned list.
            var mulled = BusinessLogicDEC.DetermineAllowedMullingActions(TwoUnitGroup(MullingWorkflows.CustomMulling), false, false, false, false, true, SideBySideWorkflows, 0);
            Assert.Equal(new List<MullingActions> { MullingActions.RemoveUnit, MullingActions.ReplaceUnit }, mulled);

            var stacked = BusinessLogicDEC.DetermineAllowedMullingActions(TwoUnitGroup(MullingWorkflows.StandardStacking), false, false, false, false, true, SideBySideWorkflows, 0);
            Assert.Empty(stacked);
        }
    }
}
