using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
	/// <summary>
	/// Parameters to affect refreshing the UI controls after a change in a specific control
	/// </summary>
	public class AfterAChangeInNewQuoteControlRefreshUIParam : BaseQuoteProgrammingPointParams
	{
		/// <summary>
		/// Construstor
		/// </summary>
		/// <param name="changedControl">Control Changed in CreateQuote Control</param>
		/// <param name="controls">Controls that need to be changed</param>
		/// <param name="appObject">Application Object instance</param>
		/// <param name="clientID">ClientID selected in the quote UI</param>
		/// <param name="quote">Quote in the UI</param>
		public AfterAChangeInNewQuoteControlRefreshUIParam(Control changedControl, Dictionary<string, Control> controls, clsApplicationObject appObject, Guid clientID, clsQuotation quote)
			: base(appObject, quote)
		{
			// Stores the arguments; the hook reads ChangedControl and updates the controls in
			// UpdateControls.
			ChangedControl = changedControl;
			UpdateControls = controls;
			ClientID = clientID;
		}

		/// <summary>
		/// Control Changed in the CreateQuote Control
		/// </summary>
		public Control ChangedControl { get; set; }

		/// <summary>
		/// A Dictionary of Controls that need updating
		/// </summary>
		public Dictionary<string, Control> UpdateControls { get; set; }

		/// <summary>
		/// ClientID selected in the quote UI
		/// </summary>
		public Guid ClientID { get; set; }
	}
}
