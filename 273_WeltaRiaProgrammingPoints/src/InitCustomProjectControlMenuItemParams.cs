using System;
using System.Collections;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Describes the custom item on the project control's right-click menu; custom code fills it in
	/// at initialisation.
	/// </summary>
	public class InitCustomProjectControlMenuItemParams : BaseProgrammingPointParams
	{
		/// <summary>
		/// Property to set the visibility of project control menu item displayed when right-clicking in the project control
		/// </summary>
		public bool Visible { get; set; }

		/// <summary>
		/// Property to set the enabled state of project control menu item displayed when right-clicking in the project control
		/// </summary>
		public bool Enabled { get; set; }

		/// <summary>
		/// Property to set the text of project control menu item displayed when right-clicking in the project control
		/// </summary>
		public string ItemText { get; set; }

		/// <summary>
		/// Property to return the any value defined to indicate the type of menu item that should be displayed
		/// </summary>
		public CustomProjectControlMenuItemType ItemTypeCode { get; set; }

		/// <summary>
		/// Informative property to indicate the total number of projects and/or estimates that are currently selected
		/// </summary>
		public int NumberOfItemsSelected { get; set; }

		public InitCustomProjectControlMenuItemParams(clsApplicationObject appObject, int numberOfItemsSelected) : base(appObject)
		{
			// The item starts hidden and disabled with empty text and an Unknown type, so it
			// appears only when custom code sets it.
			Visible = false;
			Enabled = false;
			ItemText = string.Empty;
			ItemTypeCode = CustomProjectControlMenuItemType.Unknown;
			// The only value taken from the caller, telling custom code how many projects or
			// estimates are selected, for example 0 when nothing is selected.
			NumberOfItemsSelected = numberOfItemsSelected;
		}
	}	

	/// <summary>
	/// Result of a click on the custom project control menu item; the host reads ReturnCode.
	/// </summary>
	public class CustomProjectControlMenuItemClickParams : BaseProgrammingPointParams
	{
		/// <summary>
		/// Holds the enumerated values of the actions that should be taken in response to this programming point
		/// </summary>
		public CustomActionCode ReturnCode { get; set; }

		/// <summary>
		/// Holds the quote header information for the new quote being created
		/// </summary>
		public QuoteInfo QuoteInformation { get; set; }

		/// <summary>
		/// DEPRECATED: Replaced by handling at Paradigm level when needed
		/// </summary>
		public ArrayList ProjectList { get; set; }

		public CustomProjectControlMenuItemClickParams(clsApplicationObject appObject,
			string quoteName,
			string projectName,
			ArrayList projectList,
			CommonLibrary.Quotation.ChildQuoteTypes quoteType,
			Guid quoteID) : base(appObject)
		{
			// Defaults to no action, so the host changes nothing unless custom code asks.
			ReturnCode = CustomActionCode.NoAction;
			QuoteInformation = new QuoteInfo { QuoteName = quoteName, ProjectName = projectName, QuoteType = quoteType, QuoteID = quoteID };
			// Keeps the caller's list reference as given, which may be null.
			ProjectList = projectList;
		}
	}

	/// <summary>
	/// Quote header data exchanged with custom code; a new instance holds empty strings, the
	/// default child quote type and an empty GUID.
	/// </summary>
	public class QuoteInfo
	{
		public string QuoteName { get; set; }
		public string ProjectName { get; set; }
		public CommonLibrary.Quotation.ChildQuoteTypes QuoteType { get; set; }
		public Guid QuoteID { get; set; }
		public QuoteInfo()
		{
			QuoteName = string.Empty;
			ProjectName = string.Empty;
			QuoteType = default(CommonLibrary.Quotation.ChildQuoteTypes);
			QuoteID = Guid.Empty;
		}
	}
}
