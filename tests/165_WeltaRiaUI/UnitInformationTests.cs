/*
 * Tests the layout dialog used when a unit is added. The first test passes a number-wide answer
 * into the constructor. It checks that the dialog records the answer on the window set as answered
 * by the front end, then judges whether any other question remains. The second test selects, or
 * leaves unselected, the only standard in the dialog's list. It passes the resulting unit type and
 * standard ID to the quick-code logic and checks whether loading the standard or applying layout
 * changes runs.
 */
using System;
using System.Windows.Forms;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.UI;
using Xunit;
using QuestionTypes = WeltaRia.QuestionTypes;

namespace Suite.Tests
{
    public class UnitInformationTests
    {
        // The product selection's layout dialog: a number wide picked on the product's image answers the windowset's number
        // wide question beforehand, so with nothing else to ask the form adds the unit (a custom one) without showing it.
        [Fact]
        public void ANumberWideChosenOnTheImageIsAnsweredAndLeavesNothingElseToAsk()
        {
            // Two answers, 1 and 2; the second is kept in a variable so the constructor and the
            // Verify call get that exact object.
            var numberWide = new Question("Number Wide", QuestionTypes.Question) { LayoutQuestionType = LayoutQuestionTypes.NumberWide };
            numberWide.Answers.Add(new Answer("1", true, 1f));
            var two = new Answer("2", true, 2f);
            numberWide.Answers.Add(two);
            var questions = new QuestionList { numberWide };
            // The mock returns the real list above, so adding to that list later changes what the
            // window set reports.
            var ws = new Mock<AWindowset>();
            ws.SetupGet(w => w.LayoutQuestions).Returns(questions);

            using (var dialog = new UnitInformation(ws.Object, new StandardList(), false, true, null, null, two))
            {
                // Verify without a Times argument passes if the call happened at least once with
                // these exact arguments.
                ws.Verify(w => w.TrackLayoutQuestionChange(numberWide, two, AnsweredBy.Frontend));
                Assert.False(dialog.HasAnyQuestionsOtherThanNumberWide);
                Assert.Equal(EUnitType.Custom, dialog.UnitType);
            }

            var hinge = new Question("Hinge", QuestionTypes.Question);
            hinge.Answers.Add(new Answer("Left", true, 0f));
            questions.Add(hinge);
            // A second dialog over the same mock after hinge is added: now a question other than
            // number wide remains.
            using (var dialog = new UnitInformation(ws.Object, new StandardList(), false, true, null, null, two))
                Assert.True(dialog.HasAnyQuestionsOtherThanNumberWide);
        }

        /// <summary>
        /// Depth-first search of the control tree: each child is tested before its own children are
        /// searched, and the first match in that order is returned, or null when nothing matches.
        /// </summary>
        private static T FindControl<T>(Control Parent) where T : Control
        {
            foreach (Control child in Parent.Controls)
            {
                T found = child as T ?? FindControl<T>(child);
                if (found != null)
                    return found;
            }
            return null;
        }

        // A quick code that stops at its layout: a standard chosen in the dialog adds the unit as that standard (its stored
        // layout is loaded), no standard chosen adds it custom (its layout questions applied).
        [Fact]
        public void AStandardChosenInTheLayoutDialogAddsTheUnitAsThatStandard()
        {
            var standard = new Standard { ID = Guid.NewGuid(), Name = "Picture 36 x 48" };
            var data = new Mock<IAppDataAccess>();
            data.SetupGet(d => d.CurrentBrandID).Returns(3);
            data.Setup(d => d.GetWindowSetStandard(standard.ID)).Returns("<windowset standard='36 x 48'/>");
            // The logic gets the mocked data access wrapped in MultiBrandDataAccess, with brand 3
            // on both the data access and the quick code.
            var logic = new AddFormBusinessLogic(new MultiBrandDataAccess(data.Object), null, false);
            var code = new QuickCode { BrandID = 3 };

            // Runs the same flow twice on fresh mocks, selecting the standard in the first pass
            // and leaving it unselected in the second.
            foreach (bool chooseStandard in new[] { true, false })
            {
                var ws = new Mock<AWindowset>();
                ws.SetupGet(w => w.LayoutQuestions).Returns(new QuestionList());
                var group = new Mock<AWindowGroup>();
                group.SetupGet(g => g.DataAccess).Returns(data.Object);
                group.SetupGet(g => g.WindowSets).Returns(new WindowSetList());
                AWindowGroup wg = group.Object;
                bool created;
                using (var dialog = new UnitInformation(ws.Object, new StandardList { standard }, true, true, null, null))
                {
                    dialog.Show();
                    // Item 0 of the first ListView found is the standard; its selection decides
                    // the UnitType and StandardID read on the next line.
                    FindControl<ListView>(dialog).Items[0].Selected = chooseStandard;
                    // wg is passed by ref, so the assertions below read whatever group the logic
                    // leaves in it.
                    logic.ApplyQuickCode(code, ws.Object, ref wg, dialog.UnitType, dialog.StandardID, out created);
                }

                // In both passes the window set ends up as the group's only window set.
                Assert.Same(ws.Object, Assert.Single(wg.WindowSets));
                // With a standard chosen, the XML the mock returns for its ID is loaded once and
                // layout changes are never applied; without one, the reverse holds.
                ws.Verify(w => w.LoadSerialization("<windowset standard='36 x 48'/>", false), chooseStandard ? Times.Once() : Times.Never());
                ws.Verify(w => w.ApplyLayoutChangesWrap(), chooseStandard ? Times.Never() : Times.Once());
            }
        }
    }
}
