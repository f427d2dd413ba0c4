/*
 * Covers a set of model helpers. The tests check stop type comparison, default-answer lookup and
 * the fallback when an answer is hidden. They also check BOM group lookup by name, a save and load
 * round trip of layout preferences, and named validation errors with lookup by ID.
 */
using System.Drawing;
using System.IO;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class ModelTests
    {
        [Fact]
        public void StricterStopTypeIsTheStricterMemberItself()
        {
            // Per the assertions, Alert beats SoftStop and SoftStop beats None, whichever argument
            // each comes in.
            var soft = ZALDETIA.CommonLibrary.StopTypeEnum.SoftStop;
            Assert.Equal(ZALDETIA.CommonLibrary.StopTypeEnum.Alert, CommonFunctions.GetStricterStopType(soft, ZALDETIA.CommonLibrary.StopTypeEnum.Alert));
            Assert.Equal(soft, CommonFunctions.GetStricterStopType(soft, ZALDETIA.CommonLibrary.StopTypeEnum.None));
        }

        /// <summary>
        /// A numeric question with answers 24 and 36, whose backend names W24 and W36 differ from
        /// their display text.
        /// </summary>
        static Question Sizes()
        {
            Question q = new Question("Width", QuestionTypes.MultiChoiceNumeric);
            q.Answers.Add(new Answer("24", true, 24f) { BackendName = "W24" });
            q.Answers.Add(new Answer("36", true, 36f) { BackendName = "W36" });
            return q;
        }

        [Fact]
        public void DefaultAnswerIsPickedByValueOrBackendName()
        {
            Question q = Sizes();
            // "36" matches the answer's display value, which selects W36.
            q.DefaultAnswer = "36";
            Assert.True(q.TrySetDefaultAnswer());
            Assert.Equal("W36", q.CurrentAnswer.BackendName);

            // "W24" matches a backend name instead, which selects the answer whose float value is
            // 24.
            q.DefaultAnswer = "W24";
            Assert.True(q.TrySetDefaultAnswer());
            Assert.Equal(24f, q.CurrentAnswer.FloatValue);
        }

        [Fact]
        public void HiddenCurrentAnswerFallsBackToFirstVisible()
        {
            Question q = Sizes();
            q.DefaultAnswer = "W24";
            q.TrySetDefaultAnswer();
            // Hiding the current answer makes it invalid. Validation then moves to the first
            // answer still visible, W36, and reports success.
            q.Answers[0].Visible = false;
            Assert.False(q.IsAssignedAnswerValid());
            Assert.True(q.ValidateCurrentAnswer());
            Assert.Equal("W36", q.CurrentAnswer.BackendName);
        }

        [Fact]
        public void BomGroupsAreAddedByNameOrAsGroups()
        {
            BOMGroupList boms = new BOMGroupList();
            boms.Add("Frame");
            boms.Add(new BOMGroup("Grilles"));
            Assert.Equal("Frame", boms[0].Name);
            // The lookup uses lower case while the group was added as "Grilles", so the name
            // indexer is expected to ignore case.
            Assert.NotNull(boms["grilles"]);
        }

        [Fact]
        public void LayoutPreferencesRoundTripThroughTheirFile()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            // The preferences path uses a Windows backslash under a random temporary folder. A
            // second instance built on the same path reads back what the first one saved.
            ApplicationPrefs prefs = new ApplicationPrefs(dir + @"\Data");
            prefs.AddFormSize = new Size(800, 600);
            prefs.AddFormSplitPosition = 250;
            prefs.HasAddFormSettings = true;
            prefs.Save();

            ApplicationPrefs read = new ApplicationPrefs(dir + @"\Data");
            read.Load();
            Assert.True(read.HasAddFormSettings);
            Assert.Equal(new Size(800, 600), read.AddFormSize);
            Assert.Equal(250, read.AddFormSplitPosition);
        }

        [Fact]
        public void ValidationErrorsAreNamedAndFoundById()
        {
            // The enumeration member's name equals its identifier. Its message fills in "<Not
            // Specified>" when no look ID is given.
            Assert.Equal("LookNoRatioSelected", LookRatioValidationError.LookNoRatioSelected.Name);
            Assert.Equal("Error: Look, LookID: <Not Specified> does not have a ratio selected", LookRatioValidationError.LookNoRatioSelected.ErrorMessage());
            Assert.Same(EntryDoorGroupSizeType.NominalSize, AEnumeration.TryGetFromId<EntryDoorGroupSizeType>(2));
            // Assert.Throws requires exactly System.Exception, not a derived type. Per the test,
            // building a new member with ID 5 is refused.
            Assert.Throws<System.Exception>(() => new LookRatioValidationError(5, "Custom", "{0}", 1));
        }
    }
}
