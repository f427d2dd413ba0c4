using ZALDETIA.TrackingShared;

namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// A delegate for bringing up the comment form
	/// </summary>
	public delegate void Comment (WorkOrder workOrder);
}
