/*
 * Checks adding a unit to the right of a one-unit window group. GetMullingSites lists the group's
 * sites. Then AddFormBusinessLogic runs its side-by-side steps in order on the right site.
 * Afterwards the group holds both units, joined by one vertical mull that both of them point to.
 * The mocked data access supplies the mull as the data gives it, one wide.
 */
using System;
using System.Linq;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    public class SideBySideMullingTests
    {
        // A one-window unit of the given size.
        private static Windowset Unit(IDataAccess da, float width, float height)
        {
            Windowset ws = new Windowset(da);
            // Each dimension gets the width or the height according to its measurement kind.
            foreach (Dimension d in new[] { new Dimension("Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric), new Dimension("Height", MeasurementTypes.Height, QuestionTypes.FreeNumeric) })
            {
                d.Value = d.MeasurementKind == MeasurementTypes.Width ? width : height;
                ws.Dimensions.Add(d);
            }
            // One window with an unspecified subunit type makes the window set a one-window unit.
            ws.Windows.Add(new Window { SubUnitType = SubUnitTypes.NotSpecified, ID = Guid.NewGuid() });
            return ws;
        }

        [Fact]
        public void AUnitAddedOnTheRightSiteIsMulledBesideTheFirstAndTakesTheSitesHeight()
        {
            // The unit's vertical mull as its data gives it: one wide.
            Mock<IAppDataAccess> da = new Mock<IAppDataAccess>();
            // The lambda builds a new Mull on each call, so no mull instance is shared between
            // calls.
            da.Setup(d => d.GetWindowSetVMull(It.IsAny<int>())).Returns(() => new Mull(MullOrientations.Vertical) { MinValue = 1, MaxValue = 1, Value = 1, Width = 1 });
            WindowGroup group = new WindowGroup(da.Object, null) { LibraryObject = new VSALibrary(), ParadigmPlusAppConfig = new ParadigmPlusAppConfig((string)null) };
            Windowset first = Unit(da.Object, 36, 48);
            group.WindowSets.Add(first);
            MullingSiteList sites;
            MullingSite defaultSite;
            // The sites come in the order Bottom, Top, Left, Right, so sites[3] below is the right
            // site.
            BusinessLogicStacking.GetMullingSites(group, out sites, out defaultSite);
            Assert.Equal(new[] { MullingSides.Bottom, MullingSides.Top, MullingSides.Left, MullingSides.Right }, sites.Select(s => s.Side).ToArray());

            // The steps the product selection's side-by-side add runs, with no stacking rules to ask.
            Windowset added = Unit(da.Object, 30, 40);
            SideBySideStackingParams sideBySide = new SideBySideStackingParams(group, added, new MullingSiteList { sites[3] }, false);
            AddFormBusinessLogic logic = new AddFormBusinessLogic(null, null, false);
            // The four steps run in this order, the same order the side-by-side add uses.
            logic.PerformSideBySideInitialLogic(sideBySide);
            logic.PerformBeforeSideBySideStackStart(sideBySide);
            Assert.False(logic.PerformSideBySideStackCheckCustom(sideBySide));
            logic.PerformBeforeSideBySideStackFinish(sideBySide, false);

            Assert.Equal(new AWindowset[] { first, added }, group.WindowSets.Cast<AWindowset>().ToArray());
            Mull mull = Assert.Single(group.mulls.Cast<Mull>());
            // The mull starts at x 36, the first unit's width, is 1 wide, and spans the first
            // unit's full height of 48.
            Assert.Equal(new[] { 36f, 0f, 1f, 48f }, new[] { mull.StartX, mull.StartY, mull.Width, mull.Height });
            Assert.Same(first, Assert.Single(mull.LeftWindowSets));
            Assert.Same(added, Assert.Single(mull.RightWindowSets));
            // The links run both ways: from the mull to the units, and from each unit to the mull.
            Assert.Same(mull, Assert.Single(first.RightMulls));
            Assert.Same(mull, Assert.Single(added.LeftMulls));
            // The added unit starts at 36 + 1 = 37 and keeps its width of 30, but its height of 40
            // becomes the site's 48.
            Assert.Equal(new[] { 37f, 0f, 30f, 48f }, new[] { added.StartX, added.StartY, added.Width, added.Height });
            Assert.True(first.CustomMulling && added.CustomMulling);
            // After the add, the group's mulling workflow is Stacking.
            Assert.Equal(MullingWorkflows.Stacking, group.MullingWorkflow);
        }
    }
}
