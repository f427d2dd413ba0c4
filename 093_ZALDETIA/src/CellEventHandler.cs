#region Using Directives

using System;

#endregion

namespace ZALDETIA
{
	/// <summary>
	/// CellEventHandler is used to raise events when some cell's events occur.
	/// It has two parameters.
	/// </summary>
	/// <param name="sender">Object that raises the event</param>
	/// <param name="e">CellEventArgs containing the affected cells</param>
	public delegate void CellEventHandler(object sender, CellEventArgs e);
}
