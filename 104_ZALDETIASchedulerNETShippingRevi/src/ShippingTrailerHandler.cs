using System;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// Summary description for ShippingTrailerHandler.
	/// </summary>
	public delegate void ShippingTrailerEventHandler (Object sender , bool isNeeded, EventArgs e);
}
