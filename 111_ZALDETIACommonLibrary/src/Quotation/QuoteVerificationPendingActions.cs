/*
 * Action pending on quote verification. None comes last (3), so the zero default is CertifyQuote.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum QuoteVerificationPendingActions
	{
		CertifyQuote,
		EngineerQuote,
        OrderQuote,
        None
	}
}
