using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.HelperClasses;

namespace Suite.Tests
{
    public class CashDepositRefundVoidTests
    {
        // Voiding one of two refunds of a payment: the other refund was never voided, so the payment still has a refund.
        [Fact]
        public void VoidingOneRefundKeepsHasRefundWhileAnotherRefundStands()
        {
            var payment = new QuotePayment { PaymentID = 1, HasRefund = true };
            var standingRefund = new QuotePayment { PaymentID = 2, RefundedPaymentID = 1 };
            var voidedRefund = new QuotePayment { PaymentID = 3, RefundedPaymentID = 1, VoidStatus = TransactionStatuses.Voided };
            var payments = new QuotePaymentList { payment, standingRefund, voidedRefund };

            CashDepositsHelper.ProcessRefundedPaymentAfterVoid(voidedRefund, payments);

            Assert.True(payment.HasRefund);
        }
    }
}
