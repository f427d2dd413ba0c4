/*
 * Pairs a quote parameter object with a list of result messages, each holding a MessageLevel and
 * text.
 */
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	public class BeforeSendInQuoteResults
	{
		// Default constructor for serialization
		public BeforeSendInQuoteResults()
		{
		}

		public MessageLevel MessageType { get; set; }

		public string Message { get; set; }
	}

	public class BeforeSendInQuoteParam : BaseQuoteProgrammingPointParams
	{
		public BeforeSendInQuoteParam(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
		{
		}

		/// <summary>
		/// The constructor does not set this list, so it stays null until a caller assigns one.
		/// </summary>
		public IList<BeforeSendInQuoteResults> Results { get; set; }
	}
}
