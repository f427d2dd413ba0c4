namespace ZALDETIA.CommonLibrary.Purchasing
{
	/// <summary>
	/// How a landed cost is determined: calculated by the system, fixed by the user, or entered
	/// manually.
	/// </summary>
	public enum LandedCostCostType
	{
		Auto,			// System calcluated cost
		Fixed,		// User specified fixed cost
		Manual		// Manual entry cost
	}
}
