using System.Collections.Generic;
using ZALDETIA.TrackingShared;

namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// A delegate for selecting a change status button
	/// </summary>
	public delegate void ChangeStatus (List<WorkOrder> alWorkOrders);
}
