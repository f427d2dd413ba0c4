using System;
using WeltaRia;
using ZALDETIA.CommonLibrary;
using Xunit;

namespace Suite.Tests
{
    public class QuoteInputDataTests
    {
        // A line edit sent to the vendor system (as the quote grid asks for it) reaches the vendor side with its line,
        // its request and the keep-custom-pricing choice.
        [Fact]
        public void LineEditRequestReachesTheVendorSide()
        {
            var sent = new QuoteInputData(RunFunctionAction.EditQuote);
            sent.QuoteID = Guid.NewGuid();
            sent.LineItemMasterID = Guid.NewGuid();
            sent.LineEditRequest = LineEditRequestType.EditLine;
            sent.KeepCustomPricingOnlyForLIM = true;

            var received = new QuoteInputData();
            received.LoadSerialization(sent.GetSerialization());

            Assert.Equal(RunFunctionAction.EditQuote, received.Action);
            Assert.Equal(sent.QuoteID, received.QuoteID);
            Assert.Equal(sent.LineItemMasterID, received.LineItemMasterID);
            Assert.Equal(LineEditRequestType.EditLine, received.LineEditRequest);
            Assert.True(received.KeepCustomPricingOnlyForLIM);
            Assert.True(float.IsNaN(received.NewQuantity));
        }
    }
}
