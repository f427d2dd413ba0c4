namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// A delegate for selecting the clear data button
	/// </summary>
	public delegate void ClearClick ();
}
