/*
 * Declares a handler signature that is passed one History entry.
 */
using ZALDETIA.TrackingShared;

namespace ZALDETIA.TrackingShared
{
	public delegate void HistoryDoubleClickEvent (History history);
}
