/*
 * Carries the quote and application object with a message string that stays null until assigned.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class RejectQuoteParams : BaseQuoteProgrammingPointParams
	{
		public RejectQuoteParams(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote) { }
		public string Message { get; set; }
	}
}
