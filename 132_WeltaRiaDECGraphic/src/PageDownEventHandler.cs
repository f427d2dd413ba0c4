using System;

namespace WeltaRia.DECGraphic
{
	/// <summary>
	/// Represents method that hanldes a PageDown event.
	/// </summary>
	public delegate void PageDownEventHandler( object sender, EventArgs e );
}
