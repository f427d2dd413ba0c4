/*
 * Checks that a quotation whose only line item master has the ProceedIfNotOrdered stop type allows
 * the Certify and Proceed send-in actions and withholds OrderOutside. Each assert masks the flags
 * result with a single flag, so the other bits cannot affect it.
 */
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;

namespace Suite.Tests
{
    public class SubmitOrderHelperTests
    {
        [Fact]
        public void AProceedIfNotOrderedLineStopsOnlyOrderingOutsideAndCertifyStaysAllowed()
        {
            var quote = new clsQuotation();
            var lim = new clsLineItemMaster();
            quote.LineItemMasters.Add(lim);
            lim.StopType = StopTypeEnum.ProceedIfNotOrdered;

            StopTypeAllowableAction actions = SubmitOrderHelper.DetermineAllowableSendInActionsFromLIMStopTypes(quote);

            Assert.Equal(StopTypeAllowableAction.Certify, actions & StopTypeAllowableAction.Certify);
            Assert.Equal(StopTypeAllowableAction.Proceed, actions & StopTypeAllowableAction.Proceed);
            Assert.Equal(StopTypeAllowableAction.None, actions & StopTypeAllowableAction.OrderOutside);
        }
    }
}
