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
	public class AfterCustomMenuOptionClickEventInfo : BaseProgrammingPointParams
	{
		#region Private Variables

		/// <summary>
		/// Created up front and exposed without a setter, so custom code adds to this one list and
		/// cannot replace it.
		/// </summary>
		private List<Guid> m_lIDsOfQuotesCreated = new List<Guid>();
		#endregion

		#region Public Properties

		/// <summary>
		/// Will be iterated throught to find the menu item that corresponds to the one that was clicked
		/// </summary>
		public CustomerCPMenuOption CustomMenuOption { get; set; }

		/// <summary>
		/// The list of IDs to add to
		/// </summary>
		public List<Guid> IDsOfQuotesCreated { get { return m_lIDsOfQuotesCreated; } }

		/// <summary>
		/// Should mimic whatever Prism does, due to the way it implements the upgrade
		/// Just pass in the necessary variables
		/// </summary>
		public SimpleQuoteOperations SimpleQuoteOperations { get; set; }
		#endregion

		#region Constructors

		/// <summary>
		/// Only the base data is set; CustomMenuOption and SimpleQuoteOperations start null.
		/// </summary>
		public AfterCustomMenuOptionClickEventInfo(clsApplicationObject appObject) : base(appObject)
		{
		}

		#endregion
	}
}
