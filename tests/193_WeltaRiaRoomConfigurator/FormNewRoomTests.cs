using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.RoomConfigurator;
using Xunit;

namespace Suite.Tests
{
    public class FormNewRoomTests
    {
        // The sun room's first dialog asks the room's visible questions; a room with none to ask needs no dialog
        // (the sun room configurator then goes straight on to the walls).
        [Fact]
        public void ANewRoomAsksOnlyItsVisibleQuestionsAndNeedsNoDialogWithoutAny()
        {
            Question style = new Question("Room style", QuestionTypes.StringValue), roof = new Question("Roof pitch", QuestionTypes.FloatValue);
            roof.Visible = false;
            QuestionList questions = new QuestionList { roof };
            Mock<ARoom> room = new Mock<ARoom> { CallBase = true };
            room.SetupGet(r => r.RoomQuestions).Returns(questions);
            room.SetupGet(r => r.Walls).Returns(new WindowGroupList());
            room.Object.ParadigmPlusAppConfig = new ParadigmPlusAppConfig((string)null);

            using (FormNewRoom form = new FormNewRoom(room.Object, new NumericDisplayParameters(ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial, ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial, 0.0625f), null))
                Assert.True(form.NoUINeeded);

            questions.Add(style);
            using (FormNewRoom form = new FormNewRoom(room.Object, new NumericDisplayParameters(ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial, ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial, 0.0625f), null))
                Assert.False(form.NoUINeeded);
        }
    }
}
