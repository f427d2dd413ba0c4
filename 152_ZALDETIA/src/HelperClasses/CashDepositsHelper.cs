/*
 * Handles refund payments and the state changes that follow a void. CreatePaymentForRefund builds
 * an unprocessed refund payment from an existing one. ProcessRefundedPaymentAfterVoid runs after a
 * refund is voided and recomputes whether the original payment still has a valid refund.
 * UpdatesAfterProcessingVoid moves a voided payment's status fields to their final values, based
 * on its current PaymentStatus and PaymentType. All three change the QuotePayment objects they are
 * given rather than saving anything themselves.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.HelperClasses;

public static class CashDepositsHelper
{
    public static ZALDETIA.CommonLibrary.QuotePayment CreatePaymentForRefund(ZALDETIA.CommonLibrary.QuotePayment paymentToRefund, clsQuotation quote)
    {
        // Copies the original payment and then overrides the identity and status fields. QuoteID
        // becomes the given quote's, while RefundedPaymentQuoteID keeps the original payment's
        // quote. Amount is the full remaining refundable amount: a 100 payment with 40 already
        // refunded gives Amount 60.
        return new ZALDETIA.CommonLibrary.QuotePayment(paymentToRefund)
        {
            PaymentID = 0,
            PaymentStatus = CommonLibrary.TransactionStatuses.Not_Processed,
            QuoteID = quote.QuotationID,

            //Reset refund related flags for the new refund payment
            RefundedPaymentID = paymentToRefund.PaymentID,
            RefundedPaymentQuoteID = paymentToRefund.QuoteID,
            AmountRemainingForRefund = paymentToRefund.AmountRemainingForRefund,

            Amount = paymentToRefund.AmountRemainingForRefund
        };
    }

    public static void ProcessRefundedPaymentAfterVoid(ZALDETIA.CommonLibrary.QuotePayment voidedPayment, ZALDETIA.CommonLibrary.QuotePaymentList allPayments)
    {
        if (allPayments == null || voidedPayment == null)
            return;

        //check for other non-voided refunds for the payment being refunded in this refund
        if (voidedPayment.IsRefund && voidedPayment.VoidStatus != TransactionStatuses.VoidCriteriaNotMetVoidCanceled && voidedPayment.VoidStatus != TransactionStatuses.VoidTransactionDenied)
        {
            QuotePayment refundedPayment = null;
            bool hasAnotherValidRefund = false;

            // One pass does two things: it finds the original payment by RefundedPaymentID, and it
            // looks for any other refund of that same original that still stands.
            foreach (QuotePayment qp in allPayments)
            {
                //find the refunded payment
                if (qp.PaymentID == voidedPayment.RefundedPaymentID)
                    refundedPayment = qp;

                //does the refunded payment have other non-voided refunds associated with it?
                if (!hasAnotherValidRefund && qp.IsRefund && qp.PaymentID != voidedPayment.PaymentID && qp.RefundedPaymentID == voidedPayment.RefundedPaymentID)
                {
                    // A refund that was never voided, or whose own void was cancelled or denied,
                    // still stands, so the original payment keeps a refund.
                    if (qp.CanVoid() || qp.VoidStatus == TransactionStatuses.VoidCriteriaNotMetVoidCanceled || qp.VoidStatus == TransactionStatuses.VoidTransactionDenied)
                    {
                        hasAnotherValidRefund = true;
                    }
                }
            }

            // If the original payment is not in allPayments, nothing changes. Otherwise HasRefund
            // is set to false when this was its last standing refund.
            if (refundedPayment != null)
                refundedPayment.HasRefund = hasAnotherValidRefund;
        }
    }

    public static void UpdatesAfterProcessingVoid(ZALDETIA.CommonLibrary.QuotePayment voidedPayment)
    {
        // There is no null check here; a null voidedPayment throws on this access. Statuses not
        // listed are left unchanged.
        switch (voidedPayment.PaymentStatus)
        {
            case ZALDETIA.CommonLibrary.TransactionStatuses.Not_Processed:
            case ZALDETIA.CommonLibrary.TransactionStatuses.VoidTransactionDenied:
                // A PaymentID of 0 is left untouched. Any other payment in these two states has
                // both PaymentStatus and VoidStatus set to Voided.
                if (voidedPayment.PaymentID != 0) //it wasn't a refund
                {
                    //Void the ones we haven't tried yet
                    voidedPayment.PaymentStatus = CommonLibrary.TransactionStatuses.Voided;
                    voidedPayment.VoidStatus = CommonLibrary.TransactionStatuses.Voided;
                }
                break;

            // For refund payment types, VoidStatus becomes Refunded. Check and card refunds also
            // get RefundDate set to local now, but a full credit on account gets no date. Other
            // payment types are not changed.
            case ZALDETIA.CommonLibrary.TransactionStatuses.Refunded:
            case ZALDETIA.CommonLibrary.TransactionStatuses.Voided:
                switch (voidedPayment.PaymentType)
                {
                    case ZALDETIA.CommonLibrary.PaymentTypes.RefundAsCheck:
                    case ZALDETIA.CommonLibrary.PaymentTypes.RefundAsCreditCard:
                        voidedPayment.VoidStatus = CommonLibrary.TransactionStatuses.Refunded;
                        voidedPayment.RefundDate = System.DateTime.Now;
                        break;

                    case ZALDETIA.CommonLibrary.PaymentTypes.RefundAsFullCreditOnAccount:
                        voidedPayment.VoidStatus = CommonLibrary.TransactionStatuses.Refunded;
                        break;
                }
                break;
        }
    }
}
