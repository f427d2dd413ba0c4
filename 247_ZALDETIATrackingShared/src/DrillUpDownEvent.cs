namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// A delegate for drill up or drill down events
	/// This will change the periodicity of the grid view that will be displayed
	/// </summary>
	/// <param name="display">the new periodicity setting</param>
	/// <param name="searchID">the ID to search on</param>
	public delegate void DrillUpDownEvent (DisplayOptions display, string searchID);

	/// <summary>
	/// Same as DrillUpDownEvent but with two search keys, for levels that one ID cannot identify.
	/// </summary>
	public delegate void DrillUpDownEvent2 (DisplayOptions display, string searchID1, string searchID2);

	/// <summary>
	/// Where are we drilling down to?
	/// </summary>
	public enum DisplayOptions
	{
		/// <summary>
		/// None is -1 so that the real levels number from zero, starting at SalesOrder.
		/// </summary>
		None = -1,
		SalesOrder,
		LineItem,
		WorkOrder,
		Assembly,
		AssemblySequence,
		Shipment,
		Explorer,
		LineItemDetails,
		ORDERMANAGEDWORKORDER,
	}
}
