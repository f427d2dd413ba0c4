/*
 * Declares a handler signature that receives a single integer container ID.
 */
namespace ZALDETIA.TrackingShared
{
	public delegate void WorkOrderContainer (int containerID);
}
