namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// A delegate for selecting the Mark Back Order button
	/// </summary>
	public delegate void MarkBackOrder (int workOrderID);
}
