/*
 * How an order acknowledgement is sent; EDI is 5, Both 6, Email 7 and Fax 8.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum OrderAcknowledgementTypes
	{
        None,
        ShortEmail,
        LongEmail,
        FaxLongForm,
        FaxShortForm,
        EDI,
        Both = 6,
        Email = 7,
        Fax = 8
	}
}
