namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// What a shipment's completion does with the work orders not loaded. Missing from the first commit; written from
	/// its caller (frmShipmentComplete, whose choice and the configuration's default it names).
	/// </summary>
	public enum WorkOrderCompleteShipment
	{
		KeepUnLoadedInShipment,
		MoveUnLoadedToShipmentInList,
		MoveUnLoadedToSelectedShipment
	}
}
