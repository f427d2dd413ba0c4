using System.Collections;
using System.Drawing;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Describes the custom quote toolbar button; custom code fills it in during initialisation.
	/// </summary>
	public class InitCustomToolbarButtonParams : BaseProgrammingPointParams
	{
		#region Public Properties

		/// <summary>
		/// Visible property of our new custom quote toolbar button
		/// </summary>
		public bool Visible { get; set; }

		/// <summary>
		/// Enabled property of our new custom quote toolbar button
		/// </summary>
		public bool Enabled { get; set; }

		/// <summary>
		/// Text property of our new custom quote toolbar button
		/// </summary>
		public string ButtonText { get; set; }

		/// <summary>
		/// Image property of our new custom quote toolbar button
		/// </summary>
		public Image ButtonImage { get; set; }

		/// <summary>
		/// Reference to the current quote - might be null
		/// </summary>
		public clsQuotation Quote { get; set; }

		#endregion

		#region Constructors

		public InitCustomToolbarButtonParams(clsApplicationObject appObject) : base(appObject)
		{
			// The button starts hidden, disabled, with empty text and no image, so it shows only
			// when custom code turns it on.
			Visible = false;
			Enabled = false;
			ButtonText = string.Empty;
			ButtonImage = null;
			// Stays null when no quote is selected; custom code must check it before use.
			Quote = null;
		}

		#endregion
	}

	/// <summary>
	/// Options custom code sets before the host handles a custom toolbar button click; both flags
	/// start false.
	/// </summary>
	public class BeforeCustomToolbarButtonClickParams : BaseProgrammingPointParams
	{
		#region Public Properties

		/// <summary>
		/// Set this to TRUE to tell Paradigm that you would like it to perform a check on the number of other users currently working on the selected quote.
		/// If that number is > 0, then Paradigm will prompt the user indicating others are currently working on the selected quote.
		/// </summary>
		public bool PerformCheckForCanOpenQuote { get; set; }

		/// <summary>
		/// Set this variable to TRUE if you would like Paradigm to run a Consistency Check before it opens the quote for you.
		/// If Paradigm is NOT going to open the quote (there is no selected quote), then this property does nothing.
		/// </summary>
		public bool RunConsistencyCheck { get; set; }

		#endregion

		#region Constructors

		public BeforeCustomToolbarButtonClickParams(clsApplicationObject appObject) : base(appObject)
		{

		}

		#endregion
	}

	/// <summary>
	/// Lets custom code require a consistency check before engineering opens; the flag starts
	/// false.
	/// </summary>
	public class BeforeEngineeringParameters : BaseQuoteProgrammingPointParams
	{
		#region Public Properties

		/// <summary>
		/// Setting this property to true will cause the consistency check to be run before opening engineering
		/// </summary>
		public bool RunConsistencyCheck { get; set; }

		#endregion

		#region Constructors

		public BeforeEngineeringParameters(clsApplicationObject appObject, clsQuotation quote) : base(appObject, quote)
		{
		}

		#endregion
	}

	/// <summary>
	/// Result of a custom toolbar button click; the host reads ReturnCode to decide what to do
	/// next.
	/// </summary>
	public class CustomToolbarButtonClickParams : BaseProgrammingPointParams
	{
		#region Public Properties

		/// <summary>
		/// Enumeration that lists the action codes that the customized code will return
		/// </summary>
		public CustomActionCode ReturnCode { get; set; }

		/// <summary>
		/// Class to contain the quote information
		/// </summary>
		public QuoteInfo QuoteInformation { get; set; }

		/// <summary>
		/// DEPRECATED: Replaced by handling at Paradigm level when needed
		/// ArrayList of project names that the new quote should be added into
		/// </summary>
		public ArrayList ProjectList { get; set; }

		/// <summary>
		/// Holds a full quote object.  Not available during the New Quote programming point, but is available in the Open Quote programming point
		/// </summary>
		public clsQuotation Quote { get; set; }
		#endregion

		#region Constructors

		public CustomToolbarButtonClickParams(clsApplicationObject appObject) : base(appObject)
		{
			// Defaults to no action, so the host does nothing unless custom code picks an action.
			ReturnCode = CustomActionCode.NoAction;
			// QuoteInformation starts as a non-null empty QuoteInfo that custom code can fill in
			// directly.
			QuoteInformation = new QuoteInfo();
			ProjectList = new ArrayList();

			// Quote starts null and is assigned only when a full quote exists.
			Quote = null;
		}

		#endregion
	}
}
