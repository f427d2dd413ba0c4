using System;

namespace WeltaRia.DaltaRix
{
	/// <summary>
	/// Summary description for QuoteData.
	/// </summary>
	public class QuoteData
	{

		/// <summary>
		/// Number of a user's quote, kept with when the server last updated it.
		/// </summary>
		public string UserQuoteNumber;
		public DateTime LastServerUpdate;

		public QuoteData()
		{
		}
	}
}
