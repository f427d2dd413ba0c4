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
                Answer a = new Answer(d.DisplayName, true, d.MeasurementKind == MeasurementTypes.Width ? width : height);
                d.Answers.Add(a);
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
            Assert.Equal(new[] { 36f, 12f, 1f, 36f }, new[] { m.StartX, m.StartY, m.Width, m.Height });
            Assert.Equal(2, m.LeftWindowSets.Count + m.RightWindowSets.Count);
        }

        [Fact]
        public void WindowsThatDoNotOverlapVerticallyGetNoMull()
        {
            IDataAccess da = new Mock<IDataAccess>().Object;
            WindowGroup group = new WindowGroup(da, null);
            Windowset ws = new Windowset(da);
            ws.Windows.Add(MakeWindow(0, 0, 36, 48));
            ws.Windows.Add(MakeWindow(37, 60, 30, 48));
            group.WindowSets.Add(ws);

            Assert.Empty(MullCreationHelper.GenerateVMullSegments(group.WindowSets));
        }
    }
}
