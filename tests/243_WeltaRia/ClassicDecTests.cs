/*
 * Tests the classic DEC controls against a unit built by hand. Unit builds a WindowGroup over a
 * mocked IAppDataAccess with one window set (free numeric width 30) and one window, whose Options
 * group holds a Color question with two text answers. Row finds a labelled row in a control's
 * single PropControl. Answer calls PropControl's non-public OnPropChanged, so a change reaches the
 * owning control as a user's edit would. The tests read rows, push answers and check that the
 * model changed; the last test checks that CustomGrilleBars calls GetPrimeContainers on the group
 * it is given.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DorroTo.PropControl;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DEC;
using Xunit;
using ZALDETIA.CommonLibrary;
using QuestionTypes = WeltaRia.QuestionTypes;

namespace Suite.Tests
{
    // The classic DEC's rows (243's window set and window controls, as its DECForm builds them) for a one-window unit with the
    // types a product database gives: a free numeric width on the window set, and a colour question with text answers.
    public class ClassicDecTests
    {
        private static WindowGroup Unit(out Question color)
        {
            // With DefaultValue.Mock, members not set up return mocks instead of null, so the
            // controls' other calls on data access get objects.
            Mock<IAppDataAccess> da = new Mock<IAppDataAccess> { DefaultValue = DefaultValue.Mock };
            da.Setup(d => d.GetGrilleEngine()).Returns(new Mock<AGrilleEngine>().Object);
            // Any standards lookup returns an empty StandardList.
            da.Setup(d => d.GetAllWindowSetStandards(It.IsAny<int>(), It.IsAny<ZALDETIAArrayList>())).Returns(new StandardList());
            WindowGroup group = new WindowGroup(da.Object, null) { ParadigmPlusAppConfig = new ParadigmPlusAppConfig((string)null) };
            group.LibraryObject = new Mock<MIREVELLibrary> { DefaultValue = DefaultValue.Mock }.Object;
            color = new Question("Color", QuestionTypes.MultiChoiceText) { BackendName = "Color", QuestionID = Guid.NewGuid(), Visible = true };
            color.Answers.Add(new Answer("Almond", true, 0f));
            color.Answers.Add(new Answer("Forest Green", true, 0f));
            // The first answer is made current so the Color row starts at "Almond".
            color.CurrentAnswer = color.Answers[0];
            QuestionGroup options = new QuestionGroup("Options") { BackendName = "Options" };
            options.Questions.Add(color);
            Window window = new Window { SubUnitType = SubUnitTypes.NotSpecified, ID = Guid.NewGuid() };
            window.QuestionGroups.Add(options);
            Windowset ws = new Windowset(da.Object);
            // Value 30 is what the Width row is expected to show as "30".
            ws.Dimensions.Add(new Dimension("Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric) { DimensionID = Guid.NewGuid(), Visible = true, Value = 30 });
            ws.Windows.Add(window);
            group.WindowSets.Add(ws);
            MullWindowGroups line = new MullWindowGroups();
            line.CommonDLL = new Mock<MIREVELCommon> { DefaultValue = DefaultValue.Mock }.Object;
            line.WrappingDLL = new Mock<MIREVELWrapping> { DefaultValue = DefaultValue.Mock }.Object;
            // The group gets exactly one line entry, with mocked common and wrapping libraries.
            group.mullWindowGroups = new MullWindowGroupList { line };
            return group;
        }

        private static PropAttributeItem Row(Control control, string name)
        {
            // Single throws if the control holds no PropControl or more than one.
            PropControl props = control.Controls.OfType<PropControl>().Single();
            // Rows from all categories are flattened, so a label must be unique across the whole
            // grid.
            return props.Categories.Cast<PropCategoryItem>().SelectMany(c => c.AttributePropItems.Cast<PropAttributeItem>())
                .Single(item => item.Label == name);
        }

        // The user's answer, as the property control hands it to its owner.
        private static void Answer(Control control, PropChangeEventArgs answer)
        {
            PropControl props = control.Controls.OfType<PropControl>().Single();
            // OnPropChanged is invoked by reflection because it is not public; it is the route by
            // which a user's edit reaches the owner.
            typeof(PropControl).GetMethod("OnPropChanged", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(props, new object[] { answer });
        }

        private static NumericDisplayParameters Inches()
        {
            // Both measurement types are Imperial, so the width of 30 is shown unconverted as
            // "30".
            return new NumericDisplayParameters(ManufacturerMeasurementTypes.Imperial, ManufacturerMeasurementTypes.Imperial, 0f);
        }

        [Fact]
        public void TheWindowsQuestionIsListedWithItsAnswersAndTakesTheOnePicked()
        {
            Question color;
            WindowGroup group = Unit(out color);
            AWindowset ws = group.WindowSets[0];
            using (WindowQuestionControlB control = new WindowQuestionControlB())
            {
                control.Initialize(ws.Windows[0], ws, group.DataAccess, Inches(), null, "", "", group, false, group.ParadigmPlusAppConfig,
                    new ConfiguratorAppObject(AppDomain.CurrentDomain.BaseDirectory, group.ParadigmPlusAppConfig, null));
                control.Refresh();

                PropAttributeItem row = Row(control, "Color");
                Assert.Equal("Almond", row.Attribute);
                Assert.Equal(new[] { "Almond", "Forest Green" }, row.Values.Cast<PropListAnswer>().Select(a => a.DisplayName));

                // The last listed value is "Forest Green", and the Color question's current answer
                // must follow it.
                Answer(control, new PropChangeEventArgs(row, row.Values.Cast<PropListAnswer>().Last()));
                Assert.Equal("Forest Green", color.CurrentAnswer.DisplayName);
            }
        }

        [Fact]
        public void AWidthTypedOnTheWindowSetsRowIsTheWindowSetsWidth()
        {
            Question color;
            WindowGroup group = Unit(out color);
            AWindowset ws = group.WindowSets[0];
            using (WindowsetControlB control = new WindowsetControlB())
            {
                control.Initialize(ws, group.DataAccess, group, Inches(), group.ParadigmPlusAppConfig, null);
                // UpdateMe is called before any row is read.
                control.UpdateMe();

                PropAttributeItem row = Row(control, "Width");
                Assert.Equal("30", row.Attribute);

                // The row's text is set first, as an edit leaves it, and then the change is
                // raised; "26" must arrive as 26f on the window set's only dimension.
                row.Attribute = "26";
                Answer(control, new PropChangeEventArgs(row, "26"));
                Assert.Equal(26f, ws.Dimensions[0].Value);
            }
        }

        // The dialog that combines a group's grille bars (132's screens open it) takes the drawing of the group it is given.
        [Fact]
        public void TheGrilleBarDialogDrawsTheGroupItIsGiven()
        {
            // Only ParadigmPlusAppConfig is set up; with DefaultValue.Mock every other member
            // returns a mock, and each call is recorded.
            Mock<AWindowGroup> group = new Mock<AWindowGroup> { DefaultValue = DefaultValue.Mock };
            group.Setup(g => g.ParadigmPlusAppConfig).Returns(new ParadigmPlusAppConfig((string)null));
            using (CustomGrilleBars dialog = new CustomGrilleBars())
            {
                dialog.Initialize(group.Object);

                // Drawing is checked through the recorded calls: the dialog must have asked the
                // group for GetPrimeContainers.
                Assert.Contains(group.Invocations, call => call.Method.Name == "GetPrimeContainers");
            }
        }
    }
}
