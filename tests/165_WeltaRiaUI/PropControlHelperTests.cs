/*
 * Covers the property-grid helper and the side-by-side number-wide dialog. The first test feeds a
 * two-answer question to the helper that fills a grid row, and expects a drop list holding one
 * answer. The second builds the dialog over a window set fetched through mocked data access. It
 * then checks when the dialog needs to show itself in each context and question set.
 */
using System.Collections;
using DorroTo.PropControl;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.UI;
using Moq;
using WeltaRia.Data;
using Xunit;
using ZALDETIA.CommonLibrary;
using QuestionTypes = WeltaRia.QuestionTypes;

namespace Suite.Tests
{
    public class PropControlHelperTests
    {
        /// <summary>
        /// Only the answer constructed with true is expected in the list; the one constructed with
        /// false is left out.
        /// </summary>
        [Fact]
        public void AQuestionFillsThePropertyGridWithItsVisibleAnswersAsAPickList()
        {
            var display = new NumericDisplayParameters(ManufacturerMeasurementTypes.ImperialInches, ManufacturerMeasurementTypes.ImperialInches, CommonFunctions.GetTolerance(MeasurementTypesFractionTolerance.Sixteen));
            var question = new Question("Color", QuestionTypes.MultiChoiceText);
            var white = new Answer("White", true, 0f);
            question.Answers.Add(white);
            question.Answers.Add(new Answer("Bronze", false, 0f));
            question.CurrentAnswer = white;

            var values = new ArrayList();
            // The type starts as StaticText and the invalid flag as false; both are ref arguments,
            // so the assertions see what the helper wrote into them.
            PropAttributeType type = PropAttributeType.StaticText;
            bool invalid = false;
            PropControlHelper.GetQuestionAnswerString(question, "(differ)", false, values, ref type, ref invalid, display);

            Assert.Equal(PropAttributeType.DropList, type);
            // Assert.Single returns the lone element, which is cast to PropListAnswer to read its
            // DisplayName.
            Assert.Equal(new[] { "White" }, new[] { ((PropListAnswer)Assert.Single(values)).DisplayName });
        }
    }
}

namespace Suite.Tests
{
    public class LayoutQuestionsPanelTests
    {
        // A window set put on the side-by-side grid is asked its layout questions only when it has one besides number
        // wide (the grid's cells give that); in the room configurator several cells also offer a unit in each.
        [Fact]
        public void TheGridAsksALayoutOnlyWhenThereIsSomethingToAnswer()
        {
            // The window set starts with number wide as its only layout question, with a single
            // answer of 2.
            var ws = new Windowset();
            var numberWide = new Question("Number Wide", QuestionTypes.Question) { LayoutQuestionType = LayoutQuestionTypes.NumberWide };
            numberWide.Answers.Add(new Answer("2", true, 2f));
            ws.LayoutQuestions = new QuestionList { numberWide };
            var data = new Mock<IDataAccess>();
            // The setup matches only ID 12 with false; every dialog below is built with ID 12,
            // which reaches this window set.
            data.Setup(d => d.GetWindowSet(12, false)).Returns(ws);
            var grid = FormSideBySideNumberWide.SideBySideNumberWideContext.CustomMullingGrid;

            // Same arguments except the context: the custom mulling grid does not show the dialog,
            // while the room configurator does, with its unit-in-each option not selected.
            using (var dialog = new FormSideBySideNumberWide(null, 12, data.Object, 1, 2, grid, null))
                Assert.False(dialog.DisplayUI);
            using (var dialog = new FormSideBySideNumberWide(null, 12, data.Object, 1, 2, FormSideBySideNumberWide.SideBySideNumberWideContext.RoomConfigurator, null))
            {
                Assert.True(dialog.DisplayUI);
                Assert.False(dialog.UnitInEachSelectedCellIsSelected);
            }

            // Adding a second layout question gives the grid something besides number wide to ask,
            // so the dialog now shows and exposes the window set's own list instance.
            var hinge = new Question("Hinge", QuestionTypes.Question);
            hinge.Answers.Add(new Answer("Left", true, 0f));
            ws.LayoutQuestions.Add(hinge);
            using (var dialog = new FormSideBySideNumberWide(null, 12, data.Object, 1, 1, grid, null))
            {
                Assert.True(dialog.DisplayUI);
                Assert.Same(ws.LayoutQuestions, dialog.AnsweredLayoutQuestions);
            }
        }
    }
}
