namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// Summary description for ShipmentView.
	/// </summary>
	public enum ShipmentView
	{
		/// <summary>
		/// All is the zero value, so an unset field means All.
		/// </summary>
		All , 
		OpenShipments,
		ClosedShipments,
		None
	}
}
