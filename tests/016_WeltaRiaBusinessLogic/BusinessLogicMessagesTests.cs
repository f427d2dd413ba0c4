using System.Collections;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    public class BusinessLogicMessagesTests
    {
        [Fact]
        public void DrawingStatusListKeepsOneMessageATypeAndSwitchesItsText()
        {
            var list = new DrawingStatusMessageList();
            for (int i = 0; i < 3; i++)
                list.Add(new DrawingStatusMessage(false, false, DrawingStatusMessageType.Dimensions));
            list.Add(new DrawingStatusMessage(true, false, DrawingStatusMessageType.ProductSelection));

            Assert.Equal(2, list.Count);
            Assert.StartsWith("<br/><DIV><b>BEFORE YOU CONTINUE TO CONVERT TO PPU", list[0].DrawingMessage);
            Assert.Equal(DrawingStatusMessageType.ProductSelectionComplete, list[1].MessageType);
            Assert.Contains("STR/END COORDINATES are available", list[1].DrawingMessage);
        }

        [Fact]
        public void WindowSetSessionResultGivesItsMessageAndNoneOnSuccess()
        {
            Assert.Null(InitiateSessionFromWindowSetIDResultStatic.GetErrorMessage(InitiateSessionFromWindowSetIDResult.Success));
            Assert.Equal("Window set brand does not exist",
                InitiateSessionFromWindowSetIDResultStatic.GetErrorMessage(InitiateSessionFromWindowSetIDResult.InvalidBrand));
        }

        [Fact]
        public void OnlyHardStopLimitationsLeaveAUnitIncomplete()
        {
            var group = new WindowGroup(new Mock<IAppDataAccess>().Object, null);
            // A unit with no stops is complete; only hard-stop limitations hold it back.
            Assert.True(BusinessLogicDEC.DetermineIfUnitComplete(group, null));
            foreach (var level in new[] { LimitationLevels.SoftWarning, LimitationLevels.HardStopE, LimitationLevels.CannotBuild })
            {
                var limits = new ArrayList { new Limitations { LimitationLevel = level } };
                Assert.Equal(level == LimitationLevels.SoftWarning, BusinessLogicDEC.DetermineIfUnitComplete(limits, CurrentConfiguratorState.DEC, group));
            }
        }
    }
}
