/*
 * Where a quote sits: normal, outbox, inbox, server (3) or undefined (4).
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
	public enum QuoteLocations
	{
		Normal,
		OutBox,
		InBox,
		Server = 3,
		Undefined = 4
	}
}
