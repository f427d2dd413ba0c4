namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// A delegate for selecting the goto button
	/// </summary>
	public delegate void SearchClick (int searchOption, string searchString);
}
