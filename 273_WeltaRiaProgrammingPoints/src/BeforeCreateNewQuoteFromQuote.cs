using System;
using System.Collections;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Raised before a new quote is created from an existing one; custom code may change the header
	/// details or choose an action.
	/// </summary>
	public class BeforeCreateNewQuoteFromQuoteParams : BaseProgrammingPointParams
	{
		#region Public Properties

		/// <summary>
		/// Holds the enumerated values of the actions that should be taken in response to this programming point
		/// </summary>
		public CustomActionCode ReturnCode { get; set; }

		/// <summary>
		/// Holds the quote header information for the new quote being created
		/// </summary>
		public QuoteInfo QuoteInformation{ get; set;}

		/// <summary>
		/// DEPRECATED: Replaced by handling at Paradigm level when needed
		/// </summary>
		public ArrayList ProjectList { get; set; }	

		#endregion

		#region Constructors

		public BeforeCreateNewQuoteFromQuoteParams(clsApplicationObject appObject,
			string quoteName,
			string projectName,
			ArrayList projectList,
			ChildQuoteTypes quoteType,
			Guid quoteID) : base(appObject)
		{
			// Starts at Default, not the NoAction used by the other click parameters in these
			// files.
			ReturnCode = CustomActionCode.Default;
			// Seeds the header with the caller's values so custom code sees the proposed name,
			// project, type and ID.
			QuoteInformation = new QuoteInfo{QuoteName = quoteName, ProjectName = projectName, QuoteType = quoteType, QuoteID = quoteID };
			// Keeps the caller's list reference as given, which may be null.
			ProjectList = projectList;
		}

		#endregion
	}

	/// <summary>
	/// Passes the new quote and the quote it is copied from.
	/// </summary>
	public class BeforeCreateNewQuoteFormParameter : BaseQuoteProgrammingPointParams
	{
		#region Public Properties

		/// <summary>
		/// Quote object representing the original quote to be copied
		/// </summary>
		public clsQuotation ParentQuote { get; set; }

		#endregion

		#region Constructors

		public BeforeCreateNewQuoteFormParameter(clsApplicationObject appObject, clsQuotation quote, clsQuotation parentQuote) 
			: base(appObject, quote)
		{
			ParentQuote = parentQuote;
		}

		#endregion
	}
}
