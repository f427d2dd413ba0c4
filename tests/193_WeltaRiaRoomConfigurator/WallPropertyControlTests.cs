/*
 * Drives the room editor's wall property panel with a mocked wall that holds one true/false list
 * dimension. The test selects that dimension, picks an answer in the panel's combo box and checks
 * through Moq that the pick reached the wall.
 */
using System.Linq;
using System.Windows.Forms;
using DorroTo.PropControl;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.RoomConfigurator;
using Xunit;

namespace Suite.Tests
{
    public class WallPropertyControlTests
    {
        // The room editor's wall properties: a wall's yes/no dimension is a row of the answers to pick from, and the answer
        // picked there is applied to the wall.
        [Fact]
        public void AWallsListDimensionTakesTheAnswerPickedInItsRow()
        {
            Answer yes = new Answer("Yes"), no = new Answer("No");
            Dimension kneeWall = new Dimension("Knee wall", MeasurementTypes.Other, QuestionTypes.ListTrueFalse) { BackendName = "KneeWall" };
            kneeWall.Answers.Add(yes);
            kneeWall.Answers.Add(no);
            // The dimension starts on "No", so choosing index 0 ("Yes") later is a real change of
            // answer.
            kneeWall.CurrentAnswer = no;
            var wall = new Mock<AWindowGroup>();
            wall.SetupGet(w => w.Dimensions).Returns(new DimensionList { kneeWall });
            wall.SetupGet(w => w.SubUnits).Returns(new SubUnitList());
            // The cast to string chooses the string overload of the constructor.
            wall.SetupGet(w => w.ParadigmPlusAppConfig).Returns(new ParadigmPlusAppConfig((string)null));

            using (Form form = new Form())
            {
                WallPropertyControl panel = new WallPropertyControl { Dock = DockStyle.Fill };
                form.Controls.Add(panel);
                // The form is shown before the checks because a WinForms control reports Visible
                // as true only when its parents are visible too.
                form.Show();
                panel.Initialize(new NumericDisplayParameters(ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial, ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial, 0.0625f), null);
                // Each of the three events gets an empty handler; the test checks only the call
                // made on the wall.
                panel.DimensionChanged += delegate { };
                panel.CalculateLimitations += delegate { };
                panel.RefreshLimitations += delegate { };
                panel.ActiveWindowGroup = wall.Object;

                panel.SetSelectedDimension(kneeWall);
                // Single() demands exactly one PropControl among the panel's direct children, and
                // the editor under test is its active combo box.
                ComboBox editor = panel.Controls.OfType<PropControl>().Single().ActiveComboBox;
                Assert.True(editor.Visible);
                Assert.Equal(new[] { "Yes", "No" }, editor.Items.Cast<object>().Select(o => o.ToString()));
                // Index 0 is "Yes", the first answer added to the dimension.
                editor.SelectedIndex = 0;
            }
            // The check runs after the form is disposed, on the call the wall mock recorded when
            // the answer was picked.
            wall.Verify(w => w.TrackDimensionChange(kneeWall, yes, AnsweredBy.AccessAnswer));
        }
    }
}
