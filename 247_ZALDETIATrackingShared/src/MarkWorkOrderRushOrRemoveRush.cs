namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// A delegate for selecting the Mark Rush button
	/// </summary>
	public delegate void MarkWorkOrderRushOrRemoveRush (int workOrderID, bool MarkRush);
}
