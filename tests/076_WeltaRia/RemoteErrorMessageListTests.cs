using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class RemoteErrorMessageListTests
    {
        // The vendor's error list travels as XML (IVendorRemoteInterface.RemoteErrorMessages) and is read back, message by message, by the dealer side.
        [Fact]
        public void ErrorMessagesSurviveTheXmlRoundTrip()
        {
            var sent = new RemoteErrorMessageList();
            sent.AddErrorMessage("Quote is locked");
            sent.AddErrorMessage("Price <book> & expired");
            var received = new RemoteErrorMessageList();
            received.LoadSerialization(sent.GetSerialization());
            Assert.Equal(2, received.Count);
            Assert.Equal("Quote is locked", received[0].Message);
            Assert.Equal("Price <book> & expired", received[1].Message);
        }
    }
}
