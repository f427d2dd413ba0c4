namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// A delegate for when the search option has changed
	/// </summary>
	/// <param name="choice">the choice value</param>
	public delegate void SearchOptionChanged (int choice);
}
