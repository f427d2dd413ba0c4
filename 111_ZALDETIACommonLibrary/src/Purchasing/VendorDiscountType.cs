namespace ZALDETIA.CommonLibrary.Purchasing
{
	/// <summary>
	/// Its members match LandedCostCostType in name and order.
	/// </summary>
	public enum VendorDiscountType
	{
		Auto,			// System calcluated cost
		Fixed,		// User specified fixed cost
		Manual		// Manual entry cost
	}
}
