/*
 * Exercises window group mulls, using windows whose size comes from their own width and height
 * answers. It covers vertical mull generation between window sets and merging two stacked vertical
 * mulls. It also covers WindowList's removal and replacement events and united-inch post-rounding
 * for pricing. Each group is built on a bare mocked IDataAccess, so only the positions and sizes
 * set in each test drive the results.
 */
using System.Collections.Generic;
using Moq;
using WeltaRia;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    public class WindowGroupMullTests
    {
        // A window whose size comes from the answers of its width and height dimensions.
        private static Window MakeWindow(float startX, float startY, float width, float height)
        {
            Window w = new Window();
            foreach (Dimension d in new[] { new Dimension("Width", MeasurementTypes.Width, QuestionTypes.MultiChoiceNumeric), new Dimension("Height", MeasurementTypes.Height, QuestionTypes.MultiChoiceNumeric) })
            {
                // The answer's value is the width or height argument, chosen by the dimension's
                // measurement kind.
                Answer a = new Answer(d.DisplayName, true, d.MeasurementKind == MeasurementTypes.Width ? width : height);
                d.Answers.Add(a);
                // The answer is both added and made current; only the current answer carries the
                // size.
                d.CurrentAnswer = a;
                w.Dimensions.Add(d);
            }
            w.StartX = startX;
            w.StartY = startY;
            return w;
        }

        [Fact]
        public void TwoWindowsSideBySideGetOneVerticalMullInTheGapWhereTheyOverlap()
        {
            IDataAccess da = new Mock<IDataAccess>().Object;
            WindowGroup group = new WindowGroup(da, null);
            // Left spans x 0 to 36 and y 0 to 48. Right starts at x 37, leaving a 1-wide gap, and
            // spans y 12 to 60. They overlap vertically from 12 to 48.
            Window left = MakeWindow(0, 0, 36, 48), right = MakeWindow(37, 12, 30, 48);
            foreach (Window w in new[] { left, right })
            {
                Windowset ws = new Windowset(da);
                ws.Windows.Add(w);
                group.WindowSets.Add(ws);
            }

            MullList mulls = MullCreationHelper.GenerateVMullSegments(group.WindowSets);

            Mull m = (Mull)Assert.Single(mulls);
            Assert.Same(left, m.LeftWindows[0]);
            Assert.Same(right, m.RightWindows[0]);
            // Traced from 362, the mull sits in the gap at x 36, y 12, is 1 wide and is 36 tall
            // (48 minus 12).
            Assert.Equal(new[] { 36f, 12f, 1f, 36f }, new[] { m.StartX, m.StartY, m.Width, m.Height });
            // Each window lives in its own set, so one set falls on each side.
            Assert.Equal(2, m.LeftWindowSets.Count + m.RightWindowSets.Count);
        }

        [Fact]
        public void WindowsThatDoNotOverlapVerticallyGetNoMull()
        {
            IDataAccess da = new Mock<IDataAccess>().Object;
            WindowGroup group = new WindowGroup(da, null);
            Windowset ws = new Windowset(da);
            ws.Windows.Add(MakeWindow(0, 0, 36, 48));
            // This window starts at y 60, below the first window's bottom at 48, so the two share
            // no height range.
            ws.Windows.Add(MakeWindow(37, 60, 30, 48));
            group.WindowSets.Add(ws);

            Assert.Empty(MullCreationHelper.GenerateVMullSegments(group.WindowSets));
        }

        [Fact]
        public void AVerticalMullMergedIntoTheOneBelowItSpansBoth()
        {
            IDataAccess da = new Mock<IDataAccess>().Object;
            WindowGroup group = new WindowGroup(da, null) { ParadigmPlusAppConfig = new ParadigmPlusAppConfig(string.Empty) };
            Mull lower = new Mull(MullOrientations.Vertical) { StartX = 36, StartY = 50, Width = 1, Height = 50 };
            Mull upper = new Mull(MullOrientations.Vertical) { StartX = 36, StartY = 0, Width = 1, Height = 50 };
            group.mulls.Add(lower);
            group.mulls.Add(upper);

            // Upper spans y 0 to 50 and lower spans 50 to 100. After the merge, lower starts at 0
            // and is 100 tall.
            new MullHelper(lower, group).MergeSegmentPair(upper);

            Assert.Equal(new[] { 0f, 100f }, new[] { lower.StartY, lower.Height });
        }

        [Fact]
        public void RemovingOrReplacingARangeReportsTheWindowsTakenOut()
        {
            Window a = new Window(), b = new Window(), c = new Window(), d = new Window();
            WindowList list = new WindowList();
            list.AddRange(new[] { a, b, c });
            List<AWindow> removed = new List<AWindow>(), replaced = new List<AWindow>();
            list.WindowRemoved += w => removed.Add(w);
            list.WindowReplaced += (wOld, wNew) => replaced.Add(wOld);

            // Index 2 holds c, so SetRange replaces c with d and reports c as replaced.
            // RemoveRange then takes out a and b, leaving only d.
            list.SetRange(2, new[] { d });
            list.RemoveRange(0, 2);

            Assert.Equal(new AWindow[] { c }, replaced);
            Assert.Equal(new AWindow[] { a, b }, removed);
            Assert.Same(d, Assert.Single(list));
        }

        [Fact]
        public void AWindowsetsUnitedInchesArePostRoundedInThePostRoundingDirection()
        {
            // Only Width and Height are mocked; the sum of these two is the united inches.
            Mock<AWindowset> ws = new Mock<AWindowset>();
            ws.SetupGet(w => w.Width).Returns(36f);
            ws.SetupGet(w => w.Height).Returns(50f);
            // 36 + 50 = 86 united inches, rounded up to the next 10
            WindowsetPricingCalculationParams p = new WindowsetPricingCalculationParams(ws.Object, PricingVariableDimensions.Windowset,
                RoundingDirectionsApplication.None, 0f, RoundingDirectionsApplication.Up, 10f);

            // The first rounding pair (None, 0) is not applied. Only the Up by 10 pair moves 86 to
            // 90.
            Assert.Equal(90f, VSALibrary.CalculateUnitedInch(p));
        }
    }
}
