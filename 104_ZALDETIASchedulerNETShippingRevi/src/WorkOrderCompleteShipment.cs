namespace ZALDETIA.SchedulerNET.ShippingRevised
{
	/// <summary>
	/// What a shipment's completion does with the work orders not loaded. Used by frmShipmentComplete, whose choice and
	/// the configuration's default it names.
	/// </summary>
	public enum WorkOrderCompleteShipment
	{
		KeepUnLoadedInShipment,
		MoveUnLoadedToShipmentInList,
		MoveUnLoadedToSelectedShipment
	}
}
