namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// Summary description for PlannedShipmentView.
	/// </summary>
	public enum PlannedShipmentView
	{
		/// <summary>
		/// All is the zero value, so an unset field means All.
		/// </summary>
		All ,
		PlannedShipments,
		NotPlannedShipments
	}
}
