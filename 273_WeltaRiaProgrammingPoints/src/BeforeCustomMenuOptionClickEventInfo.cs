using System;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Parameters that need to contain more information other than BaseProgrammingPointParams information
	/// </summary>
	public class BeforeCustomMenuOptionClickEventInfo : BaseProgrammingPointParams
	{
		#region Public Properties

		/// <summary>
		/// Will be iterated throught to find the menu item that corresponds to the one that was clicked
		/// </summary>
		public CustomerCPMenuOption CustomMenuOption { get; set; }
		
		/// <summary>
		/// Should mimic whatever Prism does, due to the way it implements the upgrade
		/// Just pass in the necessary variables
		/// </summary>
		public SimpleQuoteOperations SimpleQuoteOperations { get; set; }

		/// <summary>
		/// Allows for access to the internals of the quote... required for some things, like saving as text to generate building chart
		/// </summary>
		public Dictionary<Guid, CurrentQuote> CurrentQuotes { get; set; }
		#endregion

		#region Constructors

		/// <summary>
		/// Only the base data is set; the menu option, quote operations and quote map stay null
		/// until the host assigns them.
		/// </summary>
		public BeforeCustomMenuOptionClickEventInfo(clsApplicationObject appObject) : base(appObject)
		{
		}

		#endregion
	}
}
