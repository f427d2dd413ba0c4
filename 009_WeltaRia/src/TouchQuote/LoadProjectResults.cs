/*
 * Holds the data passed to and returned by the batch save and load routines: a quotation paired
 * with its quote flag, and the outcome of loading a project with its child quotes.
 */
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections.Generic;

namespace WeltaRia.TouchQuote
{
	internal class SaveProjectOrQuoteInfo
	{
		public clsQuotation ProjectOrQuote;
		public bool IsQuote;

		public SaveProjectOrQuoteInfo(clsQuotation ProjectOrQuote, bool IsQuote)
		{
			this.ProjectOrQuote = ProjectOrQuote;
			this.IsQuote = IsQuote;
		}
	}

	internal class LoadProjectResults
	{
		public bool UserCancelled = false;
		public clsQuotation Project = null;  //Project may be in here, most likely quotes only.
		public List<clsQuotation> Quotes = new List<clsQuotation>();
		public List<System.Guid> FailedQuotes = new List<System.Guid>();
	}
}
