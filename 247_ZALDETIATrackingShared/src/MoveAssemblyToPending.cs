namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// A delegate for selecting the MoveAssemblyToPending
	/// </summary>
	public delegate void MoveAssemblyToPending (AssemblySequenceSchedule assm);
}
